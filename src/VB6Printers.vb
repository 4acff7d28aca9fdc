' Holds one VB6Printer for each installed printer name, keyed by that name, plus a separate
' instance for the default printer. The constructor fills the list through Refresh, which can be
' called again to rebuild it.
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Reflection

' VB6 printers collection.
<VB6Object("VB.Printers", DefaultMember:="Item")>
Partial Public Class VB6Printers

    Inherits VB6ReadOnlyCollection(Of VB6Printer)

    ''' <summary>
    ''' Created by the field initializer before the constructor runs Refresh, and not rebuilt by
    ''' Refresh.
    ''' </summary>
    Private _default As New VB6Printer()

    Public Sub New()
        Refresh()
    End Sub

    Public Shared Widening Operator CType(ByVal obj As VB6Printers) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Printers
        Return VB6Variant.ConvertToType(Of VB6Printers)(var)
    End Operator

    Public Sub Refresh()
        Clear()

        ' Distinct keeps a single entry for each printer name, so each key is added once.
        For Each printerName As String In PrinterSettings.InstalledPrinters.Cast(Of String).Distinct()
            Add(printerName, New VB6Printer(printerName))
        Next

        'This forces the creation of printer objects to pick up any changes in the configuration.
        VB6Methods.t_internal_Printers6 = Nothing
    End Sub

    Public ReadOnly Property [Default] As VB6Printer
        Get
            Return _default
        End Get
    End Property

End Class
