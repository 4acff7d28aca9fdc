''' <summary>
''' One form with a few of the library's intrinsic controls: the button adds the text box's text to
''' the list and shows the count in the label.
''' </summary>
Public Class MainForm
    Inherits VB6Form

    Friend WithEvents Text1 As New VB6TextBox
    Friend WithEvents List1 As New VB6ListBox
    Friend WithEvents Command1 As New VB6CommandButton
    Friend WithEvents Label1 As New VB6Label

    Public Sub New()
        Text = "VBLibrary example"
        ClientSize = New Size(320, 240)
        Text1.SetBounds(12, 12, 200, 24)
        Command1.SetBounds(220, 12, 88, 24)
        Command1.Caption = "&Add"
        List1.SetBounds(12, 44, 296, 150)
        Label1.SetBounds(12, 204, 296, 24)
        Controls.AddRange(New Control() {Text1, Command1, List1, Label1})
    End Sub

    Private Sub Command1_Click() Handles Command1.Click
        Dim item As String = VB6Helpers.Trim(Text1.Text)
        If VB6Helpers.Len(item) = 0 Then Return
        List1.AddItem(item)
        Label1.Caption = VB6Helpers.Format(List1.ListCount, "0") & " item(s)"
        Text1.Text = ""
    End Sub

End Class
