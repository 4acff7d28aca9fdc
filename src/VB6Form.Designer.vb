<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VB6Form
    Inherits System.Windows.Forms.Form

    'Form sobrescreve Dispose para liberar os recursos do formulário.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not HasBeenDisposed Then
            HasBeenDisposed = True
            VB6Forms.RemoveLoadedForm(Me)
            If Not VB6Utils.IsDesignMode Then
                Form_Terminate_VB6()
            End If
            ReleaseHdc()
            Functions.DisposeClear(_mouseIcon)
            If AutoRedrawGraphics IsNot Nothing AndAlso AutoRedrawGraphics.Graphics IsNot Nothing Then
                AutoRedrawGraphics.Graphics.Dispose()
            End If
            Functions.DisposeClear(AutoRedrawGraphics)
            Functions.DisposeClear(AutoRedrawContext)
            If disposing AndAlso components IsNot Nothing Then
                Me.ContextMenuStrip = Nothing
                components.Dispose()
            End If
            VB6SpecialMethods.SetNothing6(_ddeHelper)
            MyBase.Dispose(disposing)
            ResetVariables()
        End If
    End Sub

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer. 
    'Não o modifique usando o editor de códigos.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'VB6Form
        '
        Me.ClientSize = New System.Drawing.Size(485, 308)
        Me.Name = "VB6Form"
        Me.ResumeLayout(False)

    End Sub
End Class
