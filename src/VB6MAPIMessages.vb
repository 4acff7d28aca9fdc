' Wraps the MSMAPI.MAPIMessages ActiveX object as a VB6Component so that converted VB6 code can
' keep using its member names. One MSMAPI.MAPIMessages instance is created with the wrapper, and
' every property and method forwards straight to it. All message, attachment and recipient state
' therefore lives in that COM object, not here. The two CType operators let the wrapper move in
' and out of VB6Variant implicitly. Delete, Send and Show take an optional Object argument, turn
' an omitted or Nothing argument into System.Reflection.Missing.Value, and then call through the
' IMapiMessages interface.
Imports System.ComponentModel
Imports Microsoft.VisualBasic

''' <summary>
''' The VB6Object attribute ties this wrapper to the MSMAPI.MAPIMessages ProgID and the MSMAPI type
''' library, names MSMapi.dll in DependsOnAssemblies and lists Left and Top under IgnoreMembers;
''' ToolboxItem(True) lets it appear in the designer toolbox.
''' </summary>
<ToolboxItem(True)> _
<VB6Object("MSMAPI.MAPIMessages", IgnoreMembers := "Left|Top", DependsOnAssemblies := "MSMapi.dll", TypeLibrary := "MSMAPI")> _
Public Class VB6MAPIMessages
    Inherits VB6Component
    ''' <summary>
    ''' Assigned once in the constructor and never reassigned; it is the only state the wrapper
    ''' holds, so every getter reads the live value from the COM object and two wrappers never share
    ''' message data.
    ''' </summary>
    Private ReadOnly _control As MSMAPI.MAPIMessages

    Sub New()
        ' The COM object is created as soon as the wrapper is constructed, so the MSMAPI library
        ' must be registered and loadable wherever this class is instantiated, the designer
        ' included.
        _control = New MSMAPI.MAPIMessages()
    End Sub

    ''' <summary>
    ''' Widening makes this conversion implicit, so a wrapper can be assigned or passed wherever a
    ''' VB6Variant is expected, and VB6Variant.ConvertFromType does the packing.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal obj As VB6MAPIMessages) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    ''' <summary>
    ''' Also implicit, so assigning a VB6Variant to a VB6MAPIMessages variable compiles without a
    ''' cast; ConvertToType(Of VB6MAPIMessages) decides at run time whether the variant's content
    ''' fits.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MAPIMessages
        Return VB6Variant.ConvertToType(Of VB6MAPIMessages)(var)
    End Operator

    ' Properties
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Action As Short

        Get
            ' Browsable(False) together with DesignerSerializationVisibility.Hidden keeps Action
            ' out of the property grid and out of designer-generated code, so it is only set from
            ' code at run time.
            Return _control.Action
        End Get

        Set(ByVal value As Short)
            _control.Action = value
        End Set
    End Property

    ''' <summary>
    ''' Properties marked Category("Behavior") with a DefaultValue show in the property grid, and
    ''' the designer writes them into generated code only when they differ from that default.
    ''' </summary>
    <Category("Behavior")> _
    <DefaultValue("")> _
    Public Property AddressCaption As String

        Get
            Return _control.AddressCaption
        End Get

        Set(ByVal value As String)
            _control.AddressCaption = value
        End Set
    End Property

    ''' <summary>
    ''' The default is given as CShort(1) so that its type matches the Short property; a plain 1
    ''' would be an Integer, would never compare equal to the value, and the property would always
    ''' be serialized.
    ''' </summary>
    <Category("Behavior")> _
    <DefaultValue(CShort(1))> _
    Public Property AddressEditFieldCount As Short

        Get
            Return _control.AddressEditFieldCount
        End Get

        Set(ByVal value As Short)
            _control.AddressEditFieldCount = value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue("")> _
    Public Property AddressLabel As String

        Get
            Return _control.AddressLabel
        End Get

        Set(ByVal Value As String)
            _control.AddressLabel = Value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(False)> _
    Public Property AddressModifiable As Boolean

        Get
            Return _control.AddressModifiable
        End Get

        Set(ByVal value As Boolean)
            _control.AddressModifiable = value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(False)> _
    Public Property AddressResolveUI As Boolean

        Get
            Return _control.AddressResolveUI
        End Get

        Set(ByVal value As Boolean)
            _control.AddressResolveUI = value
        End Set
    End Property

    ''' <summary>
    ''' The Attachment properties are hidden and never serialized, so their values exist only while
    ''' the program runs and are not restored from a form's designer code.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property AttachmentCount As Integer

        Get
            Return _control.AttachmentCount
        End Get

        Set(ByVal Value As Integer)
            _control.AttachmentCount = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property AttachmentIndex As Integer

        Get
            ' Index and count properties are plain Integer pass-throughs with no range check here,
            ' so an out-of-range value reaches the COM object unchanged and any error comes from
            ' it.
            Return _control.AttachmentIndex
        End Get

        Set(ByVal Value As Integer)
            _control.AttachmentIndex = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property AttachmentName As String

        Get
            Return _control.AttachmentName
        End Get

        Set(ByVal Value As String)
            _control.AttachmentName = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property AttachmentPathName As String

        Get
            Return _control.AttachmentPathName
        End Get

        Set(ByVal Value As String)
            _control.AttachmentPathName = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property AttachmentPosition As Integer

        Get
            Return _control.AttachmentPosition
        End Get

        Set(ByVal Value As Integer)
            _control.AttachmentPosition = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property AttachmentType As Short

        Get
            Return _control.AttachmentType
        End Get

        Set(ByVal Value As Short)
            _control.AttachmentType = Value
        End Set
    End Property

    ''' <summary>
    ''' The three Fetch settings are designer-visible and serialized when changed, unlike the Msg
    ''' properties below, so they can be set on the form before Fetch is ever called.
    ''' </summary>
    <Category("Behavior")> _
    <DefaultValue("")> _
    Public Property FetchMsgType As String

        Get
            Return _control.FetchMsgType
        End Get

        Set(ByVal Value As String)
            _control.FetchMsgType = Value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(False)> _
    Public Property FetchSorted As Boolean

        Get
            Return _control.FetchSorted
        End Get

        Set(ByVal value As Boolean)
            _control.FetchSorted = value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(False)> _
    Public Property FetchUnreadOnly As Boolean

        Get
            Return _control.FetchUnreadOnly
        End Get

        Set(ByVal value As Boolean)
            _control.FetchUnreadOnly = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgConversationID As String

        Get
            Return _control.MsgConversationID
        End Get

        Set(ByVal Value As String)
            _control.MsgConversationID = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgCount As Integer

        Get
            Return _control.MsgCount
        End Get

        Set(ByVal Value As Integer)
            _control.MsgCount = Value
        End Set
    End Property

    ''' <summary>
    ''' The date is passed through as a String; the wrapper does no date parsing or formatting.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgDateReceived As String

        Get
            Return _control.MsgDateReceived
        End Get

        Set(ByVal Value As String)
            _control.MsgDateReceived = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgID As String

        Get
            Return _control.MsgID
        End Get

        Set(ByVal Value As String)
            _control.MsgID = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgIndex As Integer

        Get
            Return _control.MsgIndex
        End Get

        Set(ByVal Value As Integer)
            _control.MsgIndex = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgNoteText As String

        Get
            Return _control.MsgNoteText
        End Get

        Set(ByVal Value As String)
            _control.MsgNoteText = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgOrigAddress As String

        Get
            Return _control.MsgOrigAddress
        End Get

        Set(ByVal Value As String)
            _control.MsgOrigAddress = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgOrigDisplayName As String

        Get
            Return _control.MsgOrigDisplayName
        End Get

        Set(ByVal Value As String)
            _control.MsgOrigDisplayName = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgRead As Boolean

        Get
            Return _control.MsgRead
        End Get

        Set(ByVal Value As Boolean)
            _control.MsgRead = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgReceiptRequested As Boolean

        Get
            Return _control.MsgReceiptRequested
        End Get

        Set(ByVal Value As Boolean)
            _control.MsgReceiptRequested = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgSent As Boolean

        Get
            Return _control.MsgSent
        End Get

        Set(ByVal Value As Boolean)
            _control.MsgSent = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgSubject As String

        Get
            Return _control.MsgSubject
        End Get

        Set(ByVal Value As String)
            _control.MsgSubject = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MsgType As String

        Get
            Return _control.MsgType
        End Get

        Set(ByVal Value As String)
            _control.MsgType = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property RecipAddress As String

        Get
            Return _control.RecipAddress
        End Get

        Set(ByVal Value As String)
            _control.RecipAddress = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property RecipCount As Integer

        Get
            Return _control.RecipCount
        End Get

        Set(ByVal Value As Integer)
            _control.RecipCount = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property RecipDisplayName As String

        Get
            Return _control.RecipDisplayName
        End Get

        Set(ByVal Value As String)
            _control.RecipDisplayName = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property RecipIndex As Integer

        Get
            Return _control.RecipIndex
        End Get

        Set(ByVal Value As Integer)
            _control.RecipIndex = Value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property RecipType As Short

        Get
            Return _control.RecipType
        End Get

        Set(ByVal Value As Short)
            _control.RecipType = Value
        End Set
    End Property

    ''' <summary>
    ''' SessionID is a plain Integer here and on VB6MAPISession, so a value read from one wrapper
    ''' can be assigned to the other without conversion.
    ''' </summary>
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

    ' Methods
    Public Sub AboutBox()
        ' Parameterless methods call the wrapped object directly and return nothing; the
        ' properties above read from that object on every access, so no refresh step is needed
        ' afterwards.
        _control.AboutBox()
    End Sub

    Public Sub Compose()
        _control.Compose()
    End Sub

    Public Sub Copy()
        _control.Copy()
    End Sub

    ''' <summary>
    ''' An omitted argument and an explicit Nothing are handled the same way, so Nothing itself can
    ''' never be passed through to the COM method.
    ''' </summary>
    Public Sub Delete(Optional ByVal vObj As Object = Nothing)
        If vObj Is Nothing Then
            ' Missing.Value is the interop marker for an omitted optional argument, so the COM
            ' method treats the parameter as not supplied.
            vObj = System.Reflection.Missing.Value
        End If
        ' The call goes through the IMapiMessages interface, whose Delete accepts the argument as
        ' an Object, so either a real value or the Missing marker can be passed.
        CType(_control, MSMAPI.IMapiMessages).Delete(vObj)
    End Sub

    Public Sub Fetch()
        _control.Fetch()
    End Sub

    Public Sub Forward()
        _control.Forward()
    End Sub

    Public Sub Reply()
        _control.Reply()
    End Sub

    Public Sub ReplyAll()
        _control.ReplyAll()
    End Sub

    Public Sub ResolveName()
        _control.ResolveName()
    End Sub

    Public Sub Save()
        _control.Save()
    End Sub

    ''' <summary>
    ''' Same pattern as Delete: Nothing becomes Missing.Value, and the call is made through
    ''' IMapiMessages.
    ''' </summary>
    Public Sub Send(Optional ByVal vDialog As Object = Nothing)
        If vDialog Is Nothing Then
            vDialog = System.Reflection.Missing.Value
        End If
        CType(_control, MSMAPI.IMapiMessages).Send(vDialog)
    End Sub

    ''' <summary>
    ''' vDetails follows the same rule, so Show() and Show(Nothing) behave identically.
    ''' </summary>
    Public Sub Show(Optional ByVal vDetails As Object = Nothing)
        If vDetails Is Nothing Then
            vDetails = System.Reflection.Missing.Value
        End If
        CType(_control, MSMAPI.IMapiMessages).Show(vDetails)
    End Sub
End Class
