' Stands in for MSMAPI, the mail controls that VB6MAPISession and VB6MAPIMessages wrap. A mail
' service: a plain stand-in that keeps the values set on it and sends nothing.
Namespace MSMAPI
    ''' <summary>
    ''' Stores what is set on it and does no mail work. SignOn only numbers sessions 1, 2, 3 from a
    ''' counter shared by all instances, and setting Action starts nothing. Send, Fetch, Compose and
    ''' the other message methods have empty bodies, unlike the real controls, which log on to MAPI
    ''' and send or read mail.
    ''' </summary>
    Public Class MAPISession
        Private Shared s_lastSession As Integer

        Public Property Action As Short
        Public Property DownLoadMail As Boolean = True
        Public Property LogonUI As Boolean = True
        Public Property NewSession As Boolean
        Public Property Password As String = ""
        Public Property SessionID As Integer
        Public Property UserName As String = ""

        Public Sub AboutBox()
        End Sub

        Public Sub SignOn()
            s_lastSession += 1
            SessionID = s_lastSession
        End Sub

        Public Sub SignOff()
            SessionID = 0
        End Sub
    End Class

    Public Interface IMapiMessages
        Sub Delete(vObj As Object)
        Sub Send(vDialog As Object)
        Sub Show(vDetails As Object)
    End Interface

    Public Class MAPIMessages
        Implements IMapiMessages

        Public Property Action As Short
        Public Property AddressCaption As String = ""
        Public Property AddressEditFieldCount As Short = 1
        Public Property AddressLabel As String = ""
        Public Property AddressModifiable As Boolean
        Public Property AddressResolveUI As Boolean
        Public Property AttachmentCount As Integer
        Public Property AttachmentIndex As Integer
        Public Property AttachmentName As String = ""
        Public Property AttachmentPathName As String = ""
        Public Property AttachmentPosition As Integer
        Public Property AttachmentType As Short
        Public Property FetchMsgType As String = ""
        Public Property FetchSorted As Boolean
        Public Property FetchUnreadOnly As Boolean
        Public Property MsgConversationID As String = ""
        Public Property MsgCount As Integer
        Public Property MsgDateReceived As String = ""
        Public Property MsgID As String = ""
        Public Property MsgIndex As Integer
        Public Property MsgNoteText As String = ""
        Public Property MsgOrigAddress As String = ""
        Public Property MsgOrigDisplayName As String = ""
        Public Property MsgRead As Boolean
        Public Property MsgReceiptRequested As Boolean
        Public Property MsgSent As Boolean
        Public Property MsgSubject As String = ""
        Public Property MsgType As String = ""
        Public Property RecipAddress As String = ""
        Public Property RecipCount As Integer
        Public Property RecipDisplayName As String = ""
        Public Property RecipIndex As Integer
        Public Property RecipType As Short
        Public Property SessionID As Integer

        Public Sub AboutBox()
        End Sub
        Public Sub Compose()
        End Sub
        Public Sub Copy()
        End Sub
        Public Sub Fetch()
        End Sub
        Public Sub Forward()
        End Sub
        Public Sub Reply()
        End Sub
        Public Sub ReplyAll()
        End Sub
        Public Sub ResolveName()
        End Sub
        Public Sub Save()
        End Sub
        Public Sub Delete(vObj As Object) Implements IMapiMessages.Delete
        End Sub
        Public Sub Send(vDialog As Object) Implements IMapiMessages.Send
        End Sub
        Public Sub Show(vDetails As Object) Implements IMapiMessages.Show
        End Sub
    End Class
End Namespace
