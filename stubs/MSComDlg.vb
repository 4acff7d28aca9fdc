' Stands in for the printer dialog of MSComDlg.CommonDialog, which VB6CommonDialog.ShowPrinter
' creates with CreateObject. ShowPrinter shows Windows Forms' PrintDialog with the values set on it
' and hands back the choice: copies and page range (Flags, FromPage, ToPage); with PrinterDefault
' the chosen printer becomes CUPS's default (lpoptions -d), as the system default on Windows.
' Cancel raises cdlCancel (32755) when CancelError is set. Named apart from src's MSComDlg
' constants class; only its ProgId ties it to the dialog.
Imports System.Runtime.InteropServices

<ProgId("MSComDlg.CommonDialog")>
Public Class MSComDlgCommonDialog
    Public Property CancelError As Boolean
    Public Property Copies As Short
    Public Property DialogTitle As String = ""
    Public Property Flags As Integer
    Public Property FromPage As Short
    Public Property Max As Short
    Public Property Min As Short
    Public Property Orientation As Integer
    Public Property PrinterDefault As Boolean
    Public Property ToPage As Short
    Public ReadOnly Property hDC As Integer

    Public Sub ShowPrinter()
        ' Flags: cdlPDSelection 1, cdlPDPageNums 2, cdlPDNoSelection 4, cdlPDNoPageNums 8.
        Using dlg As New System.Windows.Forms.PrintDialog With {.AllowSomePages = (Flags And 8) = 0, .AllowSelection = (Flags And 4) = 0}
            Dim ps = dlg.PrinterSettings
            ps.Copies = Math.Max(Copies, 1S)
            ps.MinimumPage = Min
            ps.MaximumPage = Max
            ps.FromPage = FromPage
            ps.ToPage = ToPage
            ps.PrintRange = If((Flags And 2) <> 0, System.Drawing.Printing.PrintRange.SomePages, If((Flags And 1) <> 0, System.Drawing.Printing.PrintRange.Selection, System.Drawing.Printing.PrintRange.AllPages))
            If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                If CancelError Then Err.Raise(32755, , "Cancel was selected.")
                Return
            End If
            Copies = ps.Copies
            FromPage = CShort(ps.FromPage)
            ToPage = CShort(ps.ToPage)
            Flags = (Flags And Not 3) Or If(ps.PrintRange = System.Drawing.Printing.PrintRange.SomePages, 2, If(ps.PrintRange = System.Drawing.Printing.PrintRange.Selection, 1, 0))
            If PrinterDefault AndAlso ps.PrinterName <> New System.Drawing.Printing.PrinterSettings().PrinterName Then
                Process.Start("lpoptions", "-d " & ps.PrinterName).WaitForExit()
                ' Mono's System.Drawing keeps the printer list and default it loaded first, and loads
                ' them again when InstalledPrinters is read: so the next PrinterSettings sees the new default.
                Dim reloaded = System.Drawing.Printing.PrinterSettings.InstalledPrinters
            End If
        End Using
    End Sub
End Class
