' Holds the settings of one binding between a named property and a data field: the source object,
' member name, field name, format and a changed flag. Each settable property is a plain wrapper
' over its backing field with no checks, so null or empty names are stored as given. The two
' widening operators move an instance to and from VB6Variant through its generic conversion
' helpers, and the class attribute names DataField as the default member.
Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic

<VB6Object("VBRUN.DataBinding", DefaultMember:="DataField")>
Public Class VB6DataBinding
    ''' <summary>
    ''' Nothing in this class sets or clears this flag except the DataChanged property itself.
    ''' </summary>
    Private _DataChanged As Boolean
    Private _DataField As String
    Private _DataFormat As VB6StdDataFormat
    Private _DataMember As String
    Private _DataSource As Object
    Private _PropertyName As String

    Private ReadOnly _isBindable As Boolean
    Private ReadOnly _isDataSource As Boolean

    Public Shared Widening Operator CType(ByVal obj As VB6DataBinding) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataBinding)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataBinding
        Return VB6Variant.ConvertToType(Of VB6DataBinding)(var)
    End Operator

    Public Property DataChanged() As Boolean
        Get
            Return (Me._DataChanged)
        End Get
        Set(ByVal Value As Boolean)
            Me._DataChanged = Value
        End Set
    End Property


    Public Property DataField() As String
        Get
            Return (Me._DataField)
        End Get
        Set(ByVal Value As String)
            Me._DataField = Value
        End Set
    End Property

    Public Property DataFormat() As VB6StdDataFormat
        Get
            Return (Me._DataFormat)
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            Me._DataFormat = Value
        End Set
    End Property

    Public Property DataMember() As String
        Get
            Return (Me._DataMember)
        End Get
        Set(ByVal Value As String)
            Me._DataMember = Value
        End Set
    End Property

    Public Property DataSource() As Object
        Get
            Return (Me._DataSource)
        End Get
        Set(ByVal Value As Object)
            Me._DataSource = Value
        End Set
    End Property

    Public ReadOnly Property IsBindable() As Boolean
        Get
            Return Me._isBindable
        End Get
    End Property

    Public ReadOnly Property IsDataSource() As Boolean
        Get
            Return Me._isDataSource
        End Get
    End Property

    ''' <summary>
    ''' VB6DataBindings uses this as the key for its name lookup and compares it case-insensitively
    ''' there.
    ''' </summary>
    Public Property PropertyName() As String
        Get
            Return (Me._PropertyName)
        End Get
        Set(ByVal Value As String)
            Me._PropertyName = Value
        End Set
    End Property
End Class
