' Stands in for MSScriptControl, the script engine host that VB6ScriptControl creates with
' CreateObject("MSScriptControl.ScriptControl"). An engine: a plain stand-in that keeps the values,
' code and objects given to it and runs no script.
Imports System.Runtime.InteropServices

Namespace MSScriptControl
    Public Enum ScriptControlStates
        Initialized = 0
        Connected = 1
    End Enum

    Public Interface [Error]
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

    <ProgId("MSScriptControl.ScriptControl")>
    Public Class ScriptControl
        Implements IScriptControl

        Private _code As String = ""
        Private ReadOnly _objects As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Property AllowUI As Boolean = True
        Public Property Language As String = ""
        Public Property SitehWnd As Integer
        Public Property State As ScriptControlStates
        Public Property Timeout As Integer = 10000 Implements IScriptControl.Timeout
        Public Property UseSafeSubset As Boolean
        Public ReadOnly Property CodeObject As Object
        Public ReadOnly Property [Error] As [Error]
        Public ReadOnly Property Modules As Modules
        Public ReadOnly Property Procedures As Procedures

        Public Sub _AboutBox()
        End Sub

        Public Sub AddCode(Code As String)
            _code &= Code & vbCrLf
        End Sub

        Public Sub AddObject(Name As String, [Object] As Object, AddMembers As Boolean) Implements IScriptControl.AddObject
            _objects(Name) = [Object]
        End Sub

        Public Function Eval(Expression As String) As Object
            Return Nothing
        End Function

        Public Sub ExecuteStatement(Statement As String)
        End Sub

        Public Function Run(ProcedureName As String, ParamArray Parameters() As Object) As Object Implements IScriptControl.Run
            Return Nothing
        End Function

        Public Sub Reset()
            _code = ""
            _objects.Clear()
            Language = ""
            State = ScriptControlStates.Initialized
        End Sub
    End Class
End Namespace
