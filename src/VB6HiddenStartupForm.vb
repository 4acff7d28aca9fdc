Imports System.Reflection

Partial Friend Class VB6HiddenStartupForm
    Inherits System.Windows.Forms.Form

    Private Shared s_instance As VB6HiddenStartupForm
    Private Shared s_mainArguments() As Object
    Private Shared s_mainMethod As MethodBase

    ''' <summary>
    ''' Closing the instance ends the message loop started in Run.
    ''' </summary>
    Public Shared Sub NotifyFormClosed(ByVal form As Form)
        If s_instance IsNot Nothing AndAlso Not VB6Methods.Forms6.HasOpenForms(form) Then
            s_instance.Close()
        End If
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        MyBase.OnActivated(e)
        Hide()

        If s_mainMethod.GetParameters().Length = 0 Then
            s_mainMethod.Invoke(Nothing, Nothing)
        Else
            ' The whole argument array goes in as the single parameter of the entry routine.
            s_mainMethod.Invoke(Nothing, New Object() {s_mainArguments})
        End If

        If Not VB6Methods.Forms6.HasOpenForms(Nothing) Then
            Me.Close()
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Get the form off the screen so it cannot be seen during loading
        Left = -Width
    End Sub

    ''' <summary>
    ''' Returns False without starting if a start-up form already exists; otherwise blocks in
    ''' Application.Run until this form closes.
    ''' </summary>
    Friend Shared Function Run(ByVal ParamArray arguments() As String) As Boolean
        If s_instance IsNot Nothing Then Return False
        s_mainArguments = arguments
        s_mainMethod = Assembly.GetEntryAssembly().EntryPoint
        s_instance = New VB6HiddenStartupForm
        Running = True
        Application.Run(s_instance)
        Running = False
        Return True
    End Function

    ''' <summary>
    ''' True while the loop started in Run runs. Application.MessageLoop is False inside it once a
    ''' modal dialog has closed.
    ''' </summary>
    Friend Shared Property Running As Boolean
End Class
