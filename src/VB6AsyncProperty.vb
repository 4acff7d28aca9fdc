' Describes a finished asynchronous property whose Target is a file path. It adds byte counts and
' a status to the type, name and value held by the VB5 base class. Byte counts come from reading
' the target file, and the status depends only on whether the inherited Value is Nothing. A second
' class, VB6ArrayNew, is an array that fills empty slots with a new T when they are read.
Imports System.IO

<VB6Object("VBRUN.AsyncProperty", _
    DefaultMember:="Value")> _
Public Class VB6AsyncProperty
    Inherits VB6AsyncProperty_VB5

    Private _target As String

    Friend Sub New(ByVal target As String, ByVal asyncType As VBRUN.AsyncTypeConstants, ByVal propertyName As String, ByVal value As Object)

        MyBase.New(asyncType, propertyName, value)
        _target = target

    End Sub

    Public ReadOnly Property BytesMax() As Integer
        Get
            If File.Exists(Target) Then
                ' Every read of BytesMax loads the whole file to count its bytes. A missing file
                ' gives 0.
                Return File.ReadAllBytes(Target).Length
            End If

            Return 0
        End Get
    End Property

    Public ReadOnly Property BytesRead() As Integer
        Get
            ' BytesRead equals BytesMax, so progress reads as complete as soon as the file exists.
            Return BytesMax
        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property StatusCode() As VBRUN.AsyncStatusCodeConstants
        Get
            ' A Nothing Value maps to the error code, and any other value maps to end of
            ' synchronous operation.
            If Value Is Nothing Then Return VBRUN.AsyncStatusCodeConstants.vbAsyncStatusCodeError

            Return VBRUN.AsyncStatusCodeConstants.vbAsyncStatusCodeEndSyncOperation
        End Get
    End Property

    Public ReadOnly Property Target() As String
        Get
            Return _target
        End Get
    End Property

End Class

Public Class VB6ArrayNew(Of T As New)
    Inherits VB6Array(Of T)

    Public Sub New(ParamArray bounds() As Integer)
        MyBase.New(bounds)
    End Sub


    Protected Overrides Function GetItemIndex(index As Integer, Optional reading As Boolean = False) As Integer
        Dim result = MyBase.GetItemIndex(index, reading)
        ' When reading is True, a slot still holding Nothing gets a new T before its index is
        ' returned, so the read finds an instance. When reading is False, the slot is left as it
        ' is.
        If reading AndAlso Items(result) Is Nothing Then Items(result) = New T
        Return result
    End Function

    Protected Overrides Function GetItemIndex(index As Integer, ByVal index2 As Integer, Optional reading As Boolean = False) As Integer
        Dim result = MyBase.GetItemIndex(index, index2, reading)
        ' This is the same fill-on-read rule for two-index access.
        If reading AndAlso Items(result) Is Nothing Then Items(result) = New T
        Return result
    End Function

    Protected Overrides Function GetItemIndex(index As Integer, ByVal index2 As Integer, ByVal index3 As Integer, Optional reading As Boolean = False) As Integer
        Dim result = MyBase.GetItemIndex(index, index2, index3, reading)
        ' This is the same fill-on-read rule for three-index access.
        If reading AndAlso Items(result) Is Nothing Then Items(result) = New T
        Return result
    End Function


    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ArrayNew(Of T)
        Return VB6Variant.ConvertToType(Of VB6ArrayNew(Of T))(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6ArrayNew(Of T)) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator


End Class
