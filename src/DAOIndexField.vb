' Wraps a DAO field and the DAO fields collection. DAOField forwards its properties and chunk
' methods to one DAO.Field, except Value. On read, Value turns a database null into one of the
' DAONull sentinels. On write, it turns either sentinel back into DBNull.Value, so a null read
' from one field is stored as a real null when written into another. DAOFields holds a DAO.Fields
' collection; Append unwraps fields and NewObject wraps raw elements. Several rarely used members
' are hidden from the debugger view.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
#If DEBUG Then
#End If

<DefaultProperty("Value"), DebuggerDisplay("Name={Name}")> _
<VB6Object("DAO.Field")> _
Public Class DAOField
    Inherits DAOObject

    ''' <summary>
    ''' Set only in the constructor. Because that constructor is Friend, instances come from the
    ''' CreateField methods or from DAOFields.NewObject.
    ''' </summary>
    Private ReadOnly _obj As DAO.Field

    Friend Sub New(ByVal obj As DAO.Field)
        _obj = obj
    End Sub

    Public Sub AppendChunk(ByVal val As Object)
        _obj.AppendChunk(val)
    End Sub

    ''' <summary>
    ''' Returns the requested slice of the field's data typed as Object, exactly as DAO gives it;
    ''' offset and bytes are not checked here.
    ''' </summary>
    Public Function GetChunk(ByVal offset As Integer, ByVal bytes As Integer) As Object
        Return _obj.GetChunk(offset, bytes)
    End Function
    Protected Friend Overrides Function GetObject() As Object
        Return _obj
    End Function

    Public Property AllowZeroLength As Boolean
        Get
            Return _obj.AllowZeroLength
        End Get
        Set(ByVal value As Boolean)
            _obj.AllowZeroLength = value
        End Set
    End Property

    Public Property Attributes As Integer
        Get
            Return _obj.Attributes
        End Get
        Set(ByVal value As Integer)
            _obj.Attributes = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property CollatingOrder As Integer
        Get
            Return _obj.CollatingOrder
        End Get
    End Property

    Public ReadOnly Property DataUpdatable As Boolean
        Get
            Return _obj.DataUpdatable
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property DefaultValue As Object
        Get
            Return _obj.DefaultValue
        End Get
        Set(ByVal value As Object)
            _obj.DefaultValue = value
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property FieldSize As Integer
        Get
            Return _obj.FieldSize
        End Get
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property ForeignName As String
        Get
            Return _obj.ForeignName
        End Get
        Set(ByVal value As String)
            _obj.ForeignName = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _obj.Name
        End Get
        Set(ByVal value As String)
            _obj.Name = value
        End Set
    End Property

    Public Property OrdinalPosition As Short
        Get
            Return _obj.OrdinalPosition
        End Get
        Set(ByVal value As Short)
            _obj.OrdinalPosition = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property OriginalValue As Object
        Get
            Return _obj.OriginalValue
        End Get
    End Property


    Public Property Required As Boolean
        Get
            Return _obj.Required
        End Get
        Set(ByVal value As Boolean)
            _obj.Required = value
        End Set
    End Property

    Public Property Size As Integer
        Get
            Return _obj.Size
        End Get
        Set(ByVal value As Integer)
            _obj.Size = value
        End Set
    End Property

    Public ReadOnly Property SourceField As String
        Get
            Return _obj.SourceField
        End Get
    End Property

    Public ReadOnly Property SourceTable As String
        Get
            Return _obj.SourceTable
        End Get
    End Property

    Public Property Type As Short
        Get
            Return _obj.Type
        End Get
        Set(ByVal value As Short)
            _obj.Type = value
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property ValidateOnSet As Boolean
        Get
            Return _obj.ValidateOnSet
        End Get
        Set(ByVal value As Boolean)
            _obj.ValidateOnSet = value
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property ValidationRule As String
        Get
            Return _obj.ValidationRule
        End Get
        Set(ByVal value As String)
            _obj.ValidationRule = value
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property ValidationText As String
        Get
            Return _obj.ValidationText
        End Get
        Set(ByVal value As String)
            _obj.ValidationText = value
        End Set
    End Property
    <DispId(0)>
    Public Property Value As Object
        Get
            ' Read once, so the null test and the returned value come from the same fetch.
            Dim val = _obj.Value
            If IsDBNull(val) Then
                ' Chooses the sentinel by the field's declared Type. Binary, character, date,
                ' time, memo and text types get DAONull.Text, whose type code is String; all other
                ' types get DAONull.Numeric, whose type code is Int32. For example, a null in a
                ' dbText field comes back as DAONull.Text, whose ToString is an empty string,
                ' while a null in a dbLong field comes back as DAONull.Numeric.
                Select Case CType(Type, DAOEnums.DataTypeEnum)
                    Case DAOEnums.DataTypeEnum.dbBinary, DAOEnums.DataTypeEnum.dbChar, DAOEnums.DataTypeEnum.dbDate, DAOEnums.DataTypeEnum.dbLongBinary, DAOEnums.DataTypeEnum.dbMemo, DAOEnums.DataTypeEnum.dbText, DAOEnums.DataTypeEnum.dbTime, DAOEnums.DataTypeEnum.dbTimeStamp, DAOEnums.DataTypeEnum.dbVarBinary
                        Return DAONull.Text
                    Case Else
                        Return DAONull.Numeric
                End Select
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Object)
            ' Compares by identity with the two shared instances, so any other value, including an
            ' empty string or zero, is written as given. For example, reading a null dbDate field
            ' yields DAONull.Text, and assigning that back stores DBNull.Value rather than an
            ' empty string.
            If Object.ReferenceEquals(value, DAONull.Text) OrElse Object.ReferenceEquals(value, DAONull.Numeric) Then
                value = DBNull.Value
            End If
            _obj.Value = value
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public ReadOnly Property VisibleValue As Object
        Get
            Return _obj.VisibleValue
        End Get
    End Property
End Class

<VB6Object("DAO.Fields")> _
Public Class DAOFields
    Inherits DAODynCollection(Of DAOField)

    Private ReadOnly _col As DAO.Fields

    Friend Sub New(ByVal col As DAO.Fields)
        _col = col
    End Sub

    Public Overrides Sub Append(ByVal obj As DAOField)
        ' GetObject hands the COM collection the underlying DAO.Field rather than the wrapper.
        _col.Append(obj.GetObject)
    End Sub

    Public Overrides ReadOnly Property Count As Short
        Get
            Return _col.Count
        End Get
    End Property

    Public Overrides Sub Delete(ByVal Name As String)
        _col.Delete(Name)
    End Sub

    Protected Overrides Function GetCollection() As System.Collections.IEnumerable
        Return _col
    End Function

    Protected Overrides Function GetItem(ByVal IndexOrName As Object) As Object
        ' Returns the raw COM element for a position or a name; NewObject does the wrapping.
        Return _col.Item(IndexOrName)
    End Function

    Protected Overrides Function NewObject(ByVal obj As Object) As DAOField
        ' Creates a fresh DAOField around the element each time, so wrappers are not reused
        ' between calls.
        Return New DAOField(DirectCast(obj, DAO.Field))
    End Function

    Public Overrides Sub Refresh()
        _col.Refresh()
    End Sub
End Class
