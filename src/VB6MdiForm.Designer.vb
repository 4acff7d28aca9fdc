Partial Class VB6MdiForm
	Inherits VB6Form

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		s_instance = Nothing
		MyBase.Dispose(disposing)
	End Sub

	Private Sub InitializeComponent()
		SuspendLayout()
		ClientSize = New System.Drawing.Size(485, 308)
		Name = "VB6MdiForm"
		ResumeLayout(False)
	End Sub

End Class
