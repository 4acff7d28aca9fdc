Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports VBLibrary.VB6Utils
Imports RDO
Imports VBLibrary.Conversion
Partial Public Class VB6RemoteData
    Inherits VB6DataControlBase
    Private Sub InitializeComponent()
        CType(Me, ISupportInitialize).BeginInit()
        SuspendLayout()
        '
        'lblPosition
        '
        lblPosition.Text = "MSRDC"
        '
        'VB6RemoteData
        '
        Caption = "MSRDC"
        Name = "VB6RemoteData"
        CType(Me, ISupportInitialize).EndInit()
        ResumeLayout(False)

    End Sub
End Class
