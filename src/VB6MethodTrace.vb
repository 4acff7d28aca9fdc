<VB6Object("VB6TraceLib.VB6MethodTrace")> _
Public Class VB6MethodTrace
    Public HasExited As Boolean
    Public InsideFinalization As Boolean
    Public MethodName As String
    Public Parent As VB6AppTrace
    Public SaveExcludeMode As Boolean
    Public StackTrace As System.Diagnostics.StackTrace
    ''' <summary>
    ''' Snapshots the parent's finalization-thread check and exclude mode at construction, so later
    ''' changes on the parent leave these fields unchanged.
    ''' </summary>
    Friend Sub New(ByVal parentTrace As VB6AppTrace, ByVal nameOfMethod As String, ByVal callStack As System.Diagnostics.StackTrace)
        Me.Parent = parentTrace
        Me.MethodName = nameOfMethod
        Me.InsideFinalization = parentTrace.IsFinalizationThread()
        Me.SaveExcludeMode = parentTrace.ExcludeMode

        Me.StackTrace = callStack
    End Sub

    Public Sub Trace(ByVal [text] As String)
        ' Prefixes the text with the method name, so method "Load" tracing "done" sends "Load:
        ' done" to the parent.
        Parent.[Trace](Me.MethodName + ": " + [text])
    End Sub
End Class
