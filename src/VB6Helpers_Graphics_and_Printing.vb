' Passes colour arithmetic to Microsoft.VisualBasic.Information and exposes the printer objects
' held by VB6Methods. Setting Printer replaces that shared instance for every later caller.
Partial Public Class VB6Helpers

#Region " Reference "

#Region " QBColor "

    Public Shared Function QBColor(ByVal color As Integer) As Integer
      Return Information.QBColor(color)
    End Function

#End Region

#Region " RGB "

    Public Shared Function RGB(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Integer
      ' Information.RGB packs red + green×256 + blue×65536, so RGB(255, 0, 0) is 255.
      Return Information.RGB(red, green, blue)
    End Function

#End Region

#End Region

#Region " Printing "

    Public Shared Property Printer() As VB6Printer
      Get
        Return VB6Methods.Printer6
      End Get
      Set(ByVal value As VB6Printer)
        VB6Methods.Printer6 = value
      End Set
    End Property

    Public Shared ReadOnly Property Printers() As VB6Printers
      Get
        Return VB6Methods.Printers6
      End Get
    End Property

#End Region

  End Class
