Imports System.Reflection

''' <summary>
''' Traces method entry and exit. One call stack serves the thread that created this object, and
''' a second one serves every other thread, which is treated as finalization.
''' </summary>
<VB6Object("VB6TraceLib.VB6AppTrace")>
Public Class VB6AppTrace : Implements IDisposable

    'Platform invokes
    Private Declare Sub OutputDebugString Lib "kernel32.dll" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

    Private ReadOnly _callStack As Generic.Stack(Of VB6MethodTrace) = New Generic.Stack(Of VB6MethodTrace)
    Private ReadOnly _finalizeStack As Generic.Stack(Of VB6MethodTrace) = New Generic.Stack(Of VB6MethodTrace)
    Private ReadOnly _mainThread As Threading.Thread = Threading.Thread.CurrentThread
    Private _enabled As Boolean = True
    Private _excludeRegex As Text.RegularExpressions.Regex
    Private _excludeMode, _excludeModeFinalization As Boolean
    Private _methodLevel As Integer
    Private _options As AppTraceOptions = AppTraceOptions.None
    Private _startTime As Single = -1
    Private _traceFileName As String = "C:\TRACE_NET.TXT"
    Private _writer As IO.StreamWriter

    Private Shared ReadOnly s_isTerminateMethodRegex As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("\.(Class|Form|UserControl|UserDocument)_Terminate$", Text.RegularExpressions.RegexOptions.IgnoreCase)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Running pending finalizers first lets their traces land before the END line.
        GC.Collect()
        GC.WaitForPendingFinalizers()

        'Sync the call/finalize Stacks... 
        While _finalizeStack.Count
            TraceImplicitExit(_finalizeStack.Pop)
        End While
        While _callStack.Count
            TraceImplicitExit(_callStack.Pop)
        End While

        SendToTrace("--- END   -------------------------")
        If _writer IsNot Nothing Then
            _writer.Close()
        End If
    End Sub

    Public Function EnterMethod(methodName As String, ParamArray args() As Object) As VB6MethodTrace
        ' A tracer is still returned so calling code stays the same. ExitMethod returns at
        ' once while tracing is disabled.
        If _enabled = False Then Return New VB6MethodTrace(Me, methodName, Nothing)

        'Keep track of the start time... the first time we call the Timer function
        'is the start time..
        If _startTime < 0 Then
            _startTime = VB6Methods.Timer6()
            SendToTrace("--- START -------------------------")
        End If

        If (_options And AppTraceOptions.AutoGC) Then
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If

        '2 frames down is the real method calling this function...
        Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(2)

        'At the time we call EnterMethod, several of the functions we've traced may
        '  be in process of exiting, so for many method calls, we don't receive an 
        '  exit method, but the Stack in the MethodTrace object knows the call stack
        'And we compare the  FramCount so keep
        '  reducing the stack until we get the correct for the calling method.
        Dim cs As Generic.Stack(Of VB6MethodTrace) = Me.GetCallStack
        ' Entries at least as deep as the new caller belong to methods that returned without
        ' ExitMethod. Example: A at depth 5 called B at depth 6, and B returned silently. When
        ' A next calls C at depth 6, B is popped because 6 >= 6.
        While cs.Count > 0 AndAlso cs.Peek.StackTrace.FrameCount >= st.FrameCount
            'Remove anything above our current frame... since it is the same method 
            '   or a calling method, it is not going to exit
            Dim t As VB6MethodTrace = cs.Pop
            _methodLevel -= 1
            TraceImplicitExit(t)
            Me.ExcludeMode = t.SaveExcludeMode
        End While

        Dim mt As New VB6MethodTrace(Me, methodName, st)
        cs.Push(mt)

        ' Once a method matches the pattern, exclusion stays on for its nested calls until
        ' ExitMethod, or its implicit exit, restores the tracer's saved mode.
        If Not Me.ExcludeMode AndAlso _excludeRegex IsNot Nothing Then
            Me.ExcludeMode = _excludeRegex.IsMatch(methodName)
        End If
        Me.SendToTrace("Enter " & methodName & " " & Me.GetParamText(args))

        ' The level rises after the Enter line is written, so that line indents at the
        ' caller's level. SyncCallStack lowers it before the Exit line, so Enter and Exit line
        ' up.
        _methodLevel += 1
        Return mt
    End Function

    Public Sub ExitMethod(tracer As VB6MethodTrace, ParamArray args() As Object)
        If _enabled = False Then Return

        ' Entries above the tracer are popped as implicit exits. If the tracer is absent, the
        ' stack is emptied and a warning line is written.
        SyncCallStack(tracer)

        tracer.HasExited = True
        SendToTrace("Exit  " & tracer.MethodName & " " & GetParamText(args))
        Me.ExcludeMode = tracer.SaveExcludeMode
    End Sub

    ' Note that although the Call Stack is processed on a single thread
    ' the Finalize Stack is accessed on the Finalize thread. So if you want
    ' to trace methods called from the Finalize method, then you have to do some
    ' extra work.
    Private Function GetCallStack() As Generic.Stack(Of VB6MethodTrace)
        Dim retVal As Generic.Stack(Of VB6MethodTrace)
        If Not Me.IsFinalizationThread Then
            retVal = _callStack
        Else
            retVal = _finalizeStack
        End If
        Return retVal
    End Function

    Private Function GetParamText(ParamArray args() As Object) As String
        Dim retVal As String = ""
        For x As Integer = 0 To args.Length - 1
            Dim o As Object = args(x)
            If Len(retVal) > 0 Then
                retVal &= ", "
            End If
            retVal &= GetValueText(o)
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' Any exception while formatting, such as a failing ToString, yields empty text.
    ''' </summary>
    Private Function GetValueText(ByVal var As Object) As String
        Try
            If TypeOf var Is String Then
                Return """" & CType(var, String) & """"
            ElseIf TypeOf var Is Date Then
                Return "#" & var.ToString & "#"
            ElseIf TypeOf var Is Array Then
                Return "{Array}"
            End If
            If VB6VariantMethods.IsNull6(var) Then
                Return "{Null}"
            ElseIf VB6VariantMethods.IsObject6(var) Then
                'Unfortunately, TypeName of Nothing returns 'Object" and Typename of a 
                '   an Object returns 'system.object' So test for Nothing
                If var Is Nothing Then
                    Return "{Nothing}"
                Else
                    Return "{" & TypeName(var) & "}"
                End If
            Else
                Return var.ToString
            End If
        Catch
            Return ""
        End Try
    End Function

    Public Sub Init(Optional options As AppTraceOptions = AppTraceOptions.None, Optional excludePattern As String = "", Optional traceFileName As String = "(Missing Value)" & vbVerticalTab & vbFormFeed)
        If Not String.IsNullOrEmpty(excludePattern) Then
            _excludeRegex = New Text.RegularExpressions.Regex(excludePattern, Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If
        ' A given file name clears OmitFile, so the file is written, and "VB6" in the name
        ' becomes "NET". Example: "C:\VB6trace.txt" becomes "C:\NETtrace.txt".
        If Not VB6VariantMethods.IsMissing6(traceFileName) Then
            _traceFileName = traceFileName.Replace("VB6", "NET")

            'Remove the OmitFile option from the Options... We do not want to show this
            '   option in the UI. It is true and folks can override it if they like.
            options = options And Not AppTraceOptions.OmitFile
        End If
        _options = options
    End Sub

    Friend Function IsFinalizationThread() As Boolean
        ' Any thread other than the one that built this object counts as the finalization
        ' thread.
        Return Not System.Threading.Thread.CurrentThread Is _mainThread
    End Function

    Private Function IsTerminateMethod(ByVal methodName As String) As Boolean
        Return s_isTerminateMethodRegex.IsMatch(methodName)
    End Function

    ' We are allowing Ex. and Implicit Exits only if
    ' Include Terminate is turned on.
    Private Sub SendToTrace(text As String, Optional ByVal omitTime As Boolean = False)
        If _enabled = False Then Return
        ' Lines from other threads are written only when IncludeTerminate is set.
        If Me.IsFinalizationThread And
            Not CBool(_options And AppTraceOptions.IncludeTerminate) Then Return

        If Not Me.ExcludeMode Then
            If _options And AppTraceOptions.IndentTrace Then text = Space(_methodLevel * 2) & text
            If Me.IsFinalizationThread Then text = "**" & text
            If (_options And AppTraceOptions.ShowTime) Then
                Dim s As String = Format(VB6Methods.Timer6() - _startTime, "0000.00") & ":"

                'Only the calling routine tells us to omit the time.. it is for those
                '  implicit exits.
                If Not omitTime Then
                    text = s & text
                Else
                    ' Implicit exits get blanks of the same width as the time prefix, for
                    ' example 8 blanks for "0012.34:".
                    text = Space(s.Length) & text
                End If
            End If

            OutputDebugString(text)
            If (_options And AppTraceOptions.OmitFile) = 0 Then
                If Len(_traceFileName) > 0 Then
                    Try
                        If _writer Is Nothing Then
                            ' The writer is created on the first line and stays open until
                            ' Dispose. Without FastWrite, each line is flushed.
                            _writer = New System.IO.StreamWriter(_traceFileName)
                        End If
                        _writer.WriteLine(text)
                        If (_options And AppTraceOptions.FastWrite) = 0 Then
                            _writer.Flush()
                        End If
                    Catch
                    End Try
                End If
            End If
        End If
    End Sub

    Public Sub Trace(ByVal text As String)
        SendToTrace(text)
    End Sub

    Private Sub TraceImplicitExit(tracer As VB6MethodTrace)
        If (_options And AppTraceOptions.IncludeImplicit) Then
            SendToTrace("Exit  " & tracer.MethodName, True)
        End If
    End Sub

    Private Sub SyncCallStack(tracer As VB6MethodTrace)
        Dim cs As Generic.Stack(Of VB6MethodTrace) = Me.GetCallStack
        While cs.Count
            Dim t As VB6MethodTrace = cs.Pop()
            _methodLevel -= 1
            If t Is tracer Then Return
            TraceImplicitExit(t)
            Me.ExcludeMode = t.SaveExcludeMode
        End While
        SendToTrace(">>> Call stack is empty!!!", True)
    End Sub

    Friend Property ExcludeMode() As Boolean
        Get
            If IsFinalizationThread() Then
                Return _excludeModeFinalization
            Else
                Return _excludeMode
            End If
        End Get
        Set(value As Boolean)
            If IsFinalizationThread() Then
                _excludeModeFinalization = value
            Else
                _excludeMode = value
            End If
        End Set
    End Property
End Class
