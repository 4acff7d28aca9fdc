' Presents one DAO.Error as read-only properties forwarded to the COM object, with Description as
' the default member.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<DefaultProperty("Description")> _
<VB6Object("DAO.Error")> _
Public Class DAOError
    ''' <summary>
    ''' Set only in the constructor.
    ''' </summary>
    Private ReadOnly _obj As DAO.Error

    Friend Sub New(ByVal obj As DAO.Error)
        _obj = obj
    End Sub

    ''' <summary>
    ''' DispId 0 makes Description what late-bound callers get from the object itself;
    ''' DefaultProperty names it for designers.
    ''' </summary>
    <DispId(0)> _
    Public ReadOnly Property Description() As String
        Get
            Return _obj.Description
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer
        Get
            Return _obj.HelpContext
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String
        Get
            Return _obj.HelpFile
        End Get
    End Property

    Public ReadOnly Property Number() As Integer
        Get
            Return _obj.Number
        End Get
    End Property

    Public ReadOnly Property Source() As String
        Get
            Return _obj.Source
        End Get
    End Property
End Class
