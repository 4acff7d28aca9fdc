' Stands in for MSScriptControl, the script engine host that VB6ScriptControl creates with
' CreateObject("MSScriptControl.ScriptControl"). With Language "JScript" it hands code, objects,
' statements, expressions and procedure calls to Jint (NuGet), a JavaScript engine; a script error
' is kept in Error, raises the Error event (Timeout when the script runs past Timeout) and reaches
' the caller. Other languages (VBScript: no served engine) keep a plain stand-in that keeps the
' values, code and objects given to it and runs no script.
Imports System.Runtime.InteropServices

Namespace MSScriptControl
    Public Enum ScriptControlStates
        Initialized = 0
        Connected = 1
    End Enum

    Public Interface [Error]
        ReadOnly Property Description As String
    End Interface

    Public Interface Modules
    End Interface

    Public Interface Procedures
    End Interface

    Public Interface IScriptControl
        Property Timeout As Integer
        Sub AddObject(Name As String, [Object] As Object, AddMembers As Boolean)
        Function Run(ProcedureName As String, ParamArray Parameters() As Object) As Object
    End Interface

    Public Interface DScriptControlSource_Event
        Event [Error]()
        Event Timeout()
    End Interface

    ''' <summary> The control as VB6ScriptControl holds it: its methods and properties with its events
    ''' (Timeout is both, so the property is read through IScriptControl; Error, both too, is read late-bound). </summary>
    Public Interface ScriptControl
        Inherits IScriptControl, DScriptControlSource_Event
        Property AllowUI As Boolean
        Property Language As String
        Property SitehWnd As Integer
        Property State As ScriptControlStates
        Property UseSafeSubset As Boolean
        ReadOnly Property CodeObject As Object
        ReadOnly Property Modules As Modules
        ReadOnly Property Procedures As Procedures
        Sub _AboutBox()
        Sub AddCode(Code As String)
        Function Eval(Expression As String) As Object
        Sub ExecuteStatement(Statement As String)
        Sub Reset()
    End Interface

    <ProgId("MSScriptControl.ScriptControl")>
    Public Class ScriptControlClass
        Implements ScriptControl

        Private _code As String = ""
        Private ReadOnly _objects As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ''' <summary> The JScript engine, made on first use with the objects added so far. </summary>
        Private _engine As Jint.Engine
        Private _error As New ScriptError("")

        Public Event ScriptError() Implements DScriptControlSource_Event.Error
        Public Event ScriptTimeout() Implements DScriptControlSource_Event.Timeout

        Public Property AllowUI As Boolean = True Implements ScriptControl.AllowUI
        Public Property Language As String = "" Implements ScriptControl.Language
        Public Property SitehWnd As Integer Implements ScriptControl.SitehWnd
        Public Property State As ScriptControlStates Implements ScriptControl.State
        ''' <summary> Milliseconds; 0 or less runs without a limit. </summary>
        Public Property Timeout As Integer = 10000 Implements IScriptControl.Timeout
        Public Property UseSafeSubset As Boolean Implements ScriptControl.UseSafeSubset
        Public ReadOnly Property CodeObject As Object Implements ScriptControl.CodeObject
        Public ReadOnly Property Modules As Modules Implements ScriptControl.Modules
        Public ReadOnly Property Procedures As Procedures Implements ScriptControl.Procedures

        Public ReadOnly Property [Error] As [Error]
            Get
                Return _error
            End Get
        End Property

        Private ReadOnly Property IsJScript As Boolean
            Get
                Return String.Equals(Language, "JScript", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary> Runs work on the JScript engine. A script error is kept in Error, raised as the
        ''' Error (or Timeout) event and thrown on to the caller. </summary>
        Private Function Script(ByVal work As Func(Of Jint.Engine, Object)) As Object
            If _engine Is Nothing Then
                _engine = New Jint.Engine(Sub(o As Jint.Options)
                                              If Timeout > 0 Then Jint.ConstraintsOptionsExtensions.TimeoutInterval(o, TimeSpan.FromMilliseconds(Timeout))
                                          End Sub)
                For Each o In _objects
                    _engine.SetValue(o.Key, o.Value)
                Next
            End If
            Try
                Return work(_engine)
            Catch ex As Exception
                _error = New ScriptError(ex.Message)
                If ex.GetType().Name = "TimeoutException" Then RaiseEvent ScriptTimeout() Else RaiseEvent ScriptError()
                Throw
            End Try
        End Function

        Public Sub _AboutBox() Implements ScriptControl._AboutBox
        End Sub

        Public Sub AddCode(Code As String) Implements ScriptControl.AddCode
            _code &= Code & vbCrLf
            If IsJScript Then Script(Function(e) e.Execute(Code))
        End Sub

        Public Sub AddObject(Name As String, [Object] As Object, AddMembers As Boolean) Implements IScriptControl.AddObject
            _objects(Name) = [Object]
            If IsJScript Then Script(Function(e) e.SetValue(Name, [Object]))
        End Sub

        Public Function Eval(Expression As String) As Object Implements ScriptControl.Eval
            Return If(IsJScript, Script(Function(e) e.Evaluate(Expression).ToObject()), Nothing)
        End Function

        Public Sub ExecuteStatement(Statement As String) Implements ScriptControl.ExecuteStatement
            If IsJScript Then Script(Function(e) e.Execute(Statement))
        End Sub

        Public Function Run(ProcedureName As String, ParamArray Parameters() As Object) As Object Implements IScriptControl.Run
            Return If(IsJScript, Script(Function(e) e.Invoke(ProcedureName, Parameters).ToObject()), Nothing)
        End Function

        Public Sub Reset() Implements ScriptControl.Reset
            _code = ""
            _objects.Clear()
            _engine = Nothing
            Language = ""
            State = ScriptControlStates.Initialized
        End Sub
    End Class

    Friend Class ScriptError
        Implements [Error]

        Public Sub New(ByVal description As String)
            Me.Description = description
        End Sub

        Public ReadOnly Property Description As String Implements [Error].Description
    End Class
End Namespace
