' Wraps the MSMAPI.MAPISession ActiveX object as a VB6Component, following the same pattern as
' VB6MAPIMessages: one session object is created with the wrapper, and every property and method
' forwards to it. DownLoadMail, LogonUI, NewSession, Password and UserName are designer-visible
' and are serialized when they differ from their defaults. Action and SessionID exist only at run
' time. SessionID is read from the wrapped object on each access, so it shows whatever that object
' currently holds after SignOn or SignOff.
Imports System.ComponentModel
Imports Microsoft.VisualBasic

<ToolboxItem(True)> _
<VB6Object("MSMAPI.MAPISession", IgnoreMembers := "Left|Top", DependsOnAssemblies := "MSMapi.dll", TypeLibrary := "MSMAPI")> _
Public Class VB6MAPISession
    Inherits VB6Component
    Private ReadOnly _control As MSMAPI.MAPISession

    Sub New()
        ' As in VB6MAPIMessages, the COM object is created in the constructor and is the wrapper's
        ' only state.
        _control = New MSMAPI.MAPISession()
    End Sub

    Public Overloads Shared Widening Operator CType(ByVal obj As VB6MAPISession) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MAPISession
        Return VB6Variant.ConvertToType(Of VB6MAPISession)(var)
    End Operator

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Action As Short

        Get
            Return _control.Action
        End Get

        Set(ByVal value As Short)
            _control.Action = value
        End Set
    End Property

    ''' <summary>
    ''' DownLoadMail and LogonUI default to True in the designer metadata, so they appear in
    ''' generated code only when set to False.
    ''' </summary>
    <Category("Behavior")> _
    <DefaultValue(True)> _
    Public Property DownLoadMail As Boolean

        Get
            Return _control.DownLoadMail
        End Get

        Set(ByVal value As Boolean)
            _control.DownLoadMail = value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(True)> _
    Public Property LogonUI As Boolean

        Get
            Return _control.LogonUI
        End Get

        Set(ByVal value As Boolean)
            _control.LogonUI = value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(False)> _
    Public Property NewSession As Boolean

        Get
            Return _control.NewSession
        End Get

        Set(ByVal Value As Boolean)
            _control.NewSession = Value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue("")> _
    Public Property Password As String

        Get
            Return _control.Password
        End Get

        Set(ByVal Value As String)
            _control.Password = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SessionID As Integer

        Get
            Return _control.SessionID
        End Get

        Set(ByVal Value As Integer)
            _control.SessionID = Value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue("")> _
    Public Property UserName As String

        Get
            Return _control.UserName
        End Get

        Set(ByVal Value As String)
            _control.UserName = Value
        End Set
    End Property

    Public Sub AboutBox()
        _control.AboutBox()
    End Sub

    Public Sub SignOff()
        ' SignOff and SignOn take no arguments here, so any settings they depend on must be made
        ' through the properties above before the call.
        _control.SignOff()
    End Sub

    Public Sub SignOn()
        _control.SignOn()
    End Sub
End Class
