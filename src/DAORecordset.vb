' Wraps one DAO.Recordset COM object and exposes its navigation, editing, search and metadata
' members, most of which forward straight to that object. Methods that yield new COM objects
' (Clone, CopyQueryDef, OpenRecordset, Connection) put each result in a fresh wrapper, while
' Fields and Indexes are wrapped once and cached. Optional Object arguments pass through
' FixMissing before reaching the COM call. Close and Release both end use of the COM object;
' beyond it, the wrapper keeps only the closed flag and the two cached collections.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<DebuggerDisplay("Name={Name}")> _
<DefaultProperty("Item")> _
<VB6Object("DAO.Recordset")> _
Public Class DAORecordset
    Inherits DAOObject

    ''' <summary>
    ''' The wrapped COM object, set once in the constructor; every member reaches the database
    ''' through it.
    ''' </summary>
    Private ReadOnly _obj As DAO.Recordset
    ''' <summary>
    ''' Set by Close so the COM Close runs at most once per wrapper; Release neither reads nor sets
    ''' it.
    ''' </summary>
    Private _closed As Boolean
    ''' <summary>
    ''' Lazily built wrappers, created on the first read of Fields or Indexes and then returned for
    ''' every later read.
    ''' </summary>
    Private _fields As DAOFields
    Private _indexes As DAOIndexes

    ''' <summary>
    ''' The argument is stored as given with no null check, so a Nothing here surfaces as a
    ''' NullReferenceException on the first member call.
    ''' </summary>
    Friend Sub New(obj As DAO.Recordset)
        _obj = obj
    End Sub

    Public Sub AddNew()
        _obj.AddNew()
    End Sub

    Public Sub Cancel()
        _obj.Cancel()
    End Sub

    Public Sub CancelUpdate(Optional updateType As Integer = 1)
        _obj.CancelUpdate(updateType)
    End Sub

    ''' <summary>
    ''' The clone gets its own wrapper with its own closed flag and empty caches, so closing one
    ''' wrapper does not mark the other closed.
    ''' </summary>
    Public Function [Clone]() As DAORecordset
        Dim cloneObj As DAO.Recordset = _obj.Clone()
        Return New DAORecordset(cloneObj)
    End Function

    Public Sub [Close]()
        ' Checking the flag first makes repeated Close calls no-ops instead of reaching the COM
        ' object again.
        If Not _closed Then
            _closed = True
            _obj.Close()
        End If
    End Sub

    Public Function CopyQueryDef() As DAOQueryDef
        Dim qd As DAO.QueryDef = _obj.CopyQueryDef()
        Return New DAOQueryDef(qd)
    End Function

    Public Sub Delete()
        _obj.Delete()
    End Sub

    Public Sub Edit()
        _obj.Edit()
    End Sub

    ''' <summary>
    ''' Both optionals go through FixMissing, so leaving them out sends whatever FixMissing returns
    ''' for Nothing to the COM call.
    ''' </summary>
    Public Sub FillCache(Optional rows As Object = Nothing, Optional startBookmark As Object = Nothing)
        _obj.FillCache(FixMissing(rows), FixMissing(startBookmark))
    End Sub

    Public Sub FindFirst(criteria As String)
        _obj.FindFirst(criteria)
    End Sub

    Public Sub FindLast(criteria As String)
        _obj.FindLast(criteria)
    End Sub

    Public Sub FindNext(criteria As String)
        _obj.FindNext(criteria)
    End Sub

    Public Sub FindPrevious(criteria As String)
        _obj.FindPrevious(criteria)
    End Sub

    ''' <summary>
    ''' Hands the raw COM object to other wrappers in the assembly; the Connection setter uses the
    ''' same member on a DAOConnection to unwrap it.
    ''' </summary>
    Protected Friend Overrides Function GetObject() As Object
        Return _obj
    End Function

    ''' <summary>
    ''' The COM result is returned as Object without conversion, so callers get whatever the COM
    ''' GetRows yields.
    ''' </summary>
    Public Function GetRows(Optional numRows As Object = Nothing) As Object
        Return _obj.GetRows(FixMissing(numRows))
    End Function

    ''' <summary>
    ''' rows is passed unchanged, while startBookmark goes through FixMissing like the other
    ''' optional arguments.
    ''' </summary>
    Public Sub Move(rows As Integer, Optional startBookmark As Object = Nothing)
        _obj.Move(rows, FixMissing(startBookmark))
    End Sub

    Public Sub MoveFirst()
        _obj.MoveFirst()
    End Sub

    Public Sub MoveLast(Optional options As Integer = 0)
        _obj.MoveLast(options)
    End Sub

    Public Sub MoveNext()
        _obj.MoveNext()
    End Sub

    Public Sub MovePrevious()
        _obj.MovePrevious()
    End Sub

    Public Function NextRecordset() As Boolean
        Return _obj.NextRecordset()
    End Function

    ''' <summary>
    ''' The new recordset gets its own wrapper, so closing or releasing this wrapper does not touch
    ''' it.
    ''' </summary>
    Public Function OpenRecordset(Optional type As Object = Nothing, Optional options As Object = Nothing) As DAORecordset
        Dim rs As DAO.Recordset = _obj.OpenRecordset(FixMissing(type), FixMissing(options))
        Return New DAORecordset(rs)
    End Function

    ''' <summary>
    ''' Marshal.ReleaseComObject decrements the runtime callable wrapper's reference count; once
    ''' that reaches zero, any further call through _obj throws InvalidComObjectException. The
    ''' closed flag is not updated here.
    ''' </summary>
    Friend Sub Release()
        System.Runtime.InteropServices.Marshal.ReleaseComObject(_obj)
    End Sub

    Public Sub Requery(Optional newQueryDef As Object = Nothing)
        _obj.Requery(FixMissing(newQueryDef))
    End Sub

    ''' <summary>
    ''' key1 is required and key2 through key13 are optional; all thirteen go through FixMissing in
    ''' order, so the COM Seek receives fourteen arguments counting comparison.
    ''' </summary>
    Public Sub Seek(comparison As String, key1 As Object, Optional key2 As Object = Nothing, Optional key3 As Object = Nothing, Optional key4 As Object = Nothing, Optional key5 As Object = Nothing, Optional key6 As Object = Nothing, Optional key7 As Object = Nothing, Optional key8 As Object = Nothing, Optional key9 As Object = Nothing, Optional key10 As Object = Nothing, Optional key11 As Object = Nothing, Optional key12 As Object = Nothing, Optional key13 As Object = Nothing)
        _obj.Seek(comparison, FixMissing(key1), FixMissing(key2), FixMissing(key3), FixMissing(key4), FixMissing(key5), FixMissing(key6), FixMissing(key7), FixMissing(key8), FixMissing(key9), FixMissing(key10), FixMissing(key11), FixMissing(key12), FixMissing(key13))
    End Sub

    Public Sub Update(Optional updateType As Integer = 1, Optional force As Boolean = False)
        _obj.Update(updateType, force)
    End Sub

    Public Property AbsolutePosition As Integer
        Get
            Return _obj.AbsolutePosition
        End Get
        Set
            _obj.AbsolutePosition = Value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property BatchCollisionCount As Integer
        Get
            Return _obj.BatchCollisionCount
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property BatchCollisions As Object
        Get
            Return _obj.BatchCollisions
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public Property BatchSize As Integer
        Get
            Return _obj.BatchSize
        End Get
        Set
            _obj.BatchSize = Value
        End Set
    End Property

    Public ReadOnly Property BOF As Boolean
        Get
            Return _obj.BOF
        End Get
    End Property

    ''' <summary>
    ''' The setter uses an explicit value parameter of the same byte array type, so a value read
    ''' from this property can be assigned back to return to that record.
    ''' </summary>
    Public Property Bookmark As Byte()
        Get
            Return _obj.Bookmark
        End Get
        Set(value As Byte())
            _obj.Bookmark = value
        End Set
    End Property

    Public ReadOnly Property Bookmarkable As Boolean
        Get
            Return _obj.Bookmarkable
        End Get
    End Property

    Public Property CacheSize As Integer
        Get
            Return _obj.CacheSize
        End Get
        Set
            _obj.CacheSize = Value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property CacheStart As Byte()
        Get
            Return _obj.CacheStart
        End Get
    End Property

    Public Property Connection As DAOConnection
        Get
            ' Each read builds a new DAOConnection around the current COM connection, so two reads
            ' give different wrapper instances.
            Return New DAOConnection(_obj.Connection)
        End Get
        Set(value As DAOConnection)
            ' DirectCast throws InvalidCastException if the wrapped object is not a
            ' DAO.Connection, and a Nothing value fails on the GetObject call.
            _obj.Connection = DirectCast(value.GetObject(), DAO.Connection)
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property DateCreated As Object
        Get
            Return _obj.DateCreated
        End Get
    End Property

    Public ReadOnly Property EditMode As Short
        Get
            Return _obj.EditMode
        End Get
    End Property

    Public ReadOnly Property EOF As Boolean
        Get
            Return _obj.EOF
        End Get
    End Property

    Public ReadOnly Property Fields As DAOFields
        Get
            ' Built on the first read and reused, so all callers share one DAOFields for this
            ' recordset.
            If _fields Is Nothing Then
                _fields = New DAOFields(_obj.Fields)
            End If
            Return _fields
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public Property Filter As String
        Get
            Return _obj.Filter
        End Get
        Set
            _obj.Filter = Value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public Property Index As String
        Get
            Return _obj.Index
        End Get
        Set
            _obj.Index = Value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property Indexes As DAOIndexes
        Get
            ' The same lazy caching as Fields: one DAOIndexes per recordset wrapper.
            If _indexes Is Nothing Then
                _indexes = New DAOIndexes(_obj.Indexes)
            End If
            Return _indexes
        End Get
    End Property

    ''' <summary>
    ''' DispId 0 marks this as the COM default member, matching the class's DefaultProperty
    ''' attribute, so rs(x) reads a field.
    ''' </summary>
    <DispId(0)> _
    Default Public ReadOnly Property Item(indexOrName As Object) As DAOField
        Get
            ' Routes through Fields, so the first indexed read also creates the cached field
            ' collection; indexOrName is passed on unchanged, whether it is a position or a name.
            Return Fields(indexOrName)
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property LastModified As Byte()
        Get
            Return _obj.LastModified
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property LastUpdated As Object
        Get
            Return _obj.LastUpdated
        End Get
    End Property

    Public Property LockEdits As Boolean
        Get
            Return _obj.LockEdits
        End Get
        Set
            _obj.LockEdits = Value
        End Set
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _obj.Name
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property NoMatch As Boolean
        Get
            Return _obj.NoMatch
        End Get
    End Property

    Public Property PercentPosition As Single
        Get
            Return _obj.PercentPosition
        End Get
        Set
            _obj.PercentPosition = Value
        End Set
    End Property

    Public ReadOnly Property RecordCount As Integer
        Get
            Return _obj.RecordCount
        End Get
    End Property

    Public ReadOnly Property RecordStatus As Short
        Get
            Return _obj.RecordStatus
        End Get
    End Property

    Public ReadOnly Property Restartable As Boolean
        Get
            Return _obj.Restartable
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public Property Sort As String
        Get
            Return _obj.Sort
        End Get
        Set
            _obj.Sort = Value
        End Set
    End Property

    Public ReadOnly Property StillExecuting As Boolean
        Get
            Return _obj.StillExecuting
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property Transactions As Boolean
        Get
            Return _obj.Transactions
        End Get
    End Property

    Public ReadOnly Property Type As Short
        Get
            Return _obj.Type
        End Get
    End Property

    Public ReadOnly Property Updatable As Boolean
        Get
            Return _obj.Updatable
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public Property UpdateOptions As Integer
        Get
            Return _obj.UpdateOptions
        End Get
        Set
            _obj.UpdateOptions = Value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property ValidationRule As String
        Get
            Return _obj.ValidationRule
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property ValidationText As String
        Get
            Return _obj.ValidationText
        End Get
    End Property

End Class
