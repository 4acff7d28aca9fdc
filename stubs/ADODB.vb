' Stands in for ADO's Recordset (ADODB) as VB6DataSourceWrapper and VB6Utils use it: a recordset
' that keeps its fields and rows in memory (a DataTable), moves over them and raises WillMove,
' MoveComplete and RecordsetChangeComplete as it goes.
Imports System.Collections.Generic
Imports System.Data

Namespace ADODB

    Public Enum EventReasonEnum
        adRsnRequery = 7
        adRsnClose = 9
        adRsnMove = 10
        adRsnMoveFirst = 12
        adRsnMoveNext = 13
        adRsnMovePrevious = 14
        adRsnMoveLast = 15
    End Enum

    Public Enum EventStatusEnum
        adStatusOK = 1
        adStatusErrorsOccurred = 2
        adStatusCancel = 4
    End Enum

    ''' <summary>The error an event reports; this recordset raises its events without one.</summary>
    Public Interface [Error]
    End Interface

    Public Class Recordset
        Public Event WillMove(adReason As EventReasonEnum, ByRef adStatus As EventStatusEnum, pRecordset As Recordset)
        Public Event MoveComplete(adReason As EventReasonEnum, pError As [Error], ByRef adStatus As EventStatusEnum, pRecordset As Recordset)
        Public Event RecordsetChangeComplete(adReason As EventReasonEnum, pError As [Error], ByRef adStatus As EventStatusEnum, pRecordset As Recordset)

        Friend ReadOnly Table As New DataTable
        Private _pos As Integer
        Private _new As DataRow

        Public Sub New()
            Fields = New Fields(Me)
        End Sub

        Public ReadOnly Property Fields As Fields

        ''' <summary>0 closed, 1 open.</summary>
        Public Property State As Integer

        Public ReadOnly Property BOF As Boolean
            Get
                Return _pos < 0 OrElse Table.Rows.Count = 0
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return _pos >= Table.Rows.Count OrElse Table.Rows.Count = 0
            End Get
        End Property

        Friend ReadOnly Property Row As DataRow
            Get
                If _new IsNot Nothing Then Return _new
                If BOF OrElse EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
                Return Table.Rows(_pos)
            End Get
        End Property

        Public Sub Open()
            State = 1
            _pos = 0
        End Sub

        Public Sub Close()
            State = 0
            Changed(EventReasonEnum.adRsnClose)
        End Sub

        Public Sub Requery()
            _new = Nothing
            _pos = 0
            Changed(EventReasonEnum.adRsnRequery)
        End Sub

        ''' <summary>The new record becomes current once Update stores it.</summary>
        Public Sub AddNew()
            _new = Table.NewRow
        End Sub

        Public Sub Update()
            If _new Is Nothing Then Return
            Table.Rows.Add(_new)
            _new = Nothing
            _pos = Table.Rows.Count - 1
        End Sub

        Public Sub MoveFirst()
            Move(EventReasonEnum.adRsnMoveFirst, 0)
        End Sub

        Public Sub MoveLast()
            Move(EventReasonEnum.adRsnMoveLast, Table.Rows.Count - 1)
        End Sub

        Public Sub MoveNext()
            Move(EventReasonEnum.adRsnMoveNext, _pos + 1)
        End Sub

        Public Sub MovePrevious()
            Move(EventReasonEnum.adRsnMovePrevious, _pos - 1)
        End Sub

        ''' <summary>A WillMove handler may cancel; leaving a new record stores it first.</summary>
        Private Sub Move(reason As EventReasonEnum, p As Integer)
            Dim status = EventStatusEnum.adStatusOK
            RaiseEvent WillMove(reason, status, Me)
            If status = EventStatusEnum.adStatusCancel Then Return
            Update()
            ' Moves past either end are clamped to just before the first row or just after the
            ' last, with no error, whereas ADO raises an error for MoveNext at EOF or MovePrevious
            ' at BOF.
            _pos = Math.Max(-1, Math.Min(p, Table.Rows.Count))
            status = EventStatusEnum.adStatusOK
            RaiseEvent MoveComplete(reason, Nothing, status, Me)
        End Sub

        Private Sub Changed(reason As EventReasonEnum)
            Dim status = EventStatusEnum.adStatusOK
            RaiseEvent RecordsetChangeComplete(reason, Nothing, status, Me)
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly _rs As Recordset
        Private ReadOnly _list As New List(Of Field)

        Friend Sub New(rs As Recordset)
            _rs = rs
        End Sub

        Default Public ReadOnly Property Item(index As Object) As Field
            Get
                If TypeOf index Is String Then Return _list(_rs.Table.Columns.IndexOf(CStr(index)))
                Return _list(CInt(index))
            End Get
        End Property

        ''' <summary>Adds a column; type is an ADO data type number, kept for Field.Type.</summary>
        Public Sub Append(name As String, type As Integer)
            ' Every column is created as Object whatever the type number, so values are stored as
            ' given and never converted or checked, unlike ADO, whose fields hold their declared
            ' data type.
            _rs.Table.Columns.Add(name, GetType(Object))
            _list.Add(New Field(_rs, name, type))
        End Sub
    End Class

    Public Class Field
        Private ReadOnly _rs As Recordset

        Friend Sub New(rs As Recordset, name As String, type As Integer)
            _rs = rs
            Me.Name = name
            Me.Type = type
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Type As Integer
        Public Property DataFormat As Object

        ''' <summary>The current record's value; DBNull when null.</summary>
        Public Property Value As Object
            Get
                Return _rs.Row(Name)
            End Get
            Set(value As Object)
                _rs.Row(Name) = If(value, DBNull.Value)
            End Set
        End Property
    End Class

End Namespace
