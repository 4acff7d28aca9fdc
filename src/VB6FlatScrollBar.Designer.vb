<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class VB6FlatScrollBar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.VScrollBar = New System.Windows.Forms.VScrollBar()
        Me.HScrollBar = New System.Windows.Forms.HScrollBar()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'VScrollBar
        '
        Me.VScrollBar.LargeChange = 1
        Me.VScrollBar.Location = New System.Drawing.Point(0, 0)
        Me.VScrollBar.Maximum = 32767
        Me.VScrollBar.Name = "VScrollBar"
        Me.VScrollBar.Size = New System.Drawing.Size(20, 50)
        Me.VScrollBar.TabIndex = 0
        Me.VScrollBar.Visible = False
        '
        'HScrollBar
        '
        Me.HScrollBar.LargeChange = 1
        Me.HScrollBar.Location = New System.Drawing.Point(35, 0)
        Me.HScrollBar.Maximum = 32767
        Me.HScrollBar.Name = "HScrollBar"
        Me.HScrollBar.Size = New System.Drawing.Size(58, 23)
        Me.HScrollBar.TabIndex = 1
        '
        'VB6FlatScrollBar
        '
        Me.Controls.Add(Me.HScrollBar)
        Me.Controls.Add(Me.VScrollBar)
        Me.Name = "VB6FlatScrollBar"
        Me.Size = New System.Drawing.Size(93, 30)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HScrollBar As System.Windows.Forms.HScrollBar
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents VScrollBar As System.Windows.Forms.VScrollBar

End Class
