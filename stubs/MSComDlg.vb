' Stands in for the printer dialog of MSComDlg.CommonDialog, which VB6CommonDialog.ShowPrinter
' creates with CreateObject. A device dialog: a plain stand-in that keeps the values set on it and
' returns from ShowPrinter as if OK were chosen. Named apart from src's MSComDlg constants class;
' only its ProgId ties it to the dialog.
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
    End Sub
End Class
