<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VB6UserControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Releases the unmanaged resources used by the control and optionally releases 
    ''' the managed resources.
    ''' </summary>
    ''' <param name="disposing">true to release both managed and unmanaged resources;
    ''' false to release only unmanaged resources.</param>
    ''' <remarks>This code prevents a control to be disposed twice </remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Avoid being disposed twice
        If _hasBeenDisposed Then Exit Sub
        ' Flag this control as already disposed
        _hasBeenDisposed = True

        ' Fire the Terminate event
        If Not EventsAreDisabled() Then UserControl_Terminate_VB6()

        ' Release the resources related to hDC method
        ReleaseHdc()
        ' also release MouseIcon resource
        Functions.DisposeClear(_mouseIcon)
        ' Release the associated Bitmap
        If AutoRedrawGraphics IsNot Nothing AndAlso AutoRedrawGraphics.Graphics IsNot Nothing Then
            AutoRedrawGraphics.Graphics.Dispose()
        End If
        Functions.DisposeClear(AutoRedrawGraphics)
        Functions.DisposeClear(AutoRedrawContext)
        PrintFont = Nothing
        If _ambientProps IsNot Nothing Then
            _ambientProps.SetContainer(Nothing)
            _ambientProps = Nothing
        End If

        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        ' reset variables so that we can drag&drop instances of this control
        ' in the IDE without conflicting with other instances of this control
        ResetVariables()
        ' let .NET framework to complete the object disposal
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'VB6UserControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Name = "VB6UserControl"
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
