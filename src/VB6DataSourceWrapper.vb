' Adapts an ADODB Recordset to IVB6DataSource and keeps a list of bound controls in step with
' record movement. Before a move, each control's value is written to the recordset and its
' DataChanged flag is cleared; after the move, each control is refreshed from the new row. The
' recordset's requery and close notifications are raised as DataSourceOpen and DataSourceClose. A
' shared dictionary maps each recordset to a weak reference to its wrapper, so Create reuses a
' live wrapper; when a new wrapper takes over a data source, the controls bound to the old wrapper
' are rebound to it.
Imports VB = Microsoft.VisualBasic

Friend Class VB6DataSourceWrapper
    Implements IVB6DataSource

    ''' <summary>
    ''' Weak references let wrappers be collected. Their dead entries stay in the dictionary until
    ''' PurgeDictionary runs, which happens once the count exceeds 50.
    ''' </summary>
    Private Shared ReadOnly s_Wrappers As New Dictionary(Of ADODB.Recordset, WeakReference)

    ''' <summary>
    ''' Because the field is WithEvents, the Handles clauses below follow whichever recordset is
    ''' assigned, including one set through UnderlyingRecordset.
    ''' </summary>
    Private WithEvents _recordset As [ADODB].Recordset
    Private ReadOnly _boundControls As New List(Of IVB6BoundControl)
    ''' <summary>
    ''' GetWrapperByDataSource compares this by reference to find a wrapper that already serves the
    ''' same source object.
    ''' </summary>
    Private ReadOnly _dataSource As Object

    Public Sub New(ByVal recordset As ADODB.Recordset, ByVal dataSource As Object)
        MyBase.New()

        Me._recordset = recordset
        Me._dataSource = dataSource
    End Sub

    Public Shared Function Create(ByVal recordset As ADODB.Recordset, Optional ByVal dataSource As Object = Nothing) As VB6DataSourceWrapper
        ' Purging runs before the lookup and only above 50 entries; at 51 entries, for example,
        ' the dead ones are removed first.
        If ((s_Wrappers.Count > 50)) Then
            PurgeDictionary()
        End If

        Dim result As VB6DataSourceWrapper = Nothing
        Dim resultRef As WeakReference = Nothing

        If s_Wrappers.TryGetValue(recordset, resultRef) Then
            ' Target is Nothing once the wrapper has been collected, which sends control to the
            ' creation branch below.
            result = TryCast(resultRef.Target, VB6DataSourceWrapper)
        End If

        If (result Is Nothing) Then
            ' This must run before the new wrapper is stored, so that the search cannot match the
            ' new wrapper, which has the same data source.
            Dim oldWrapper As VB6DataSourceWrapper = GetWrapperByDataSource(dataSource)

            result = New VB6DataSourceWrapper(recordset, dataSource)

            ' Indexer assignment overwrites a dead entry for the same recordset instead of failing
            ' on a duplicate key.
            s_Wrappers(recordset) = New WeakReference(result)

            If (oldWrapper Is Nothing) Then
                Return result
            Else
                'We're about to overwrite the old wrapper.  Copy any old bound controls to the new wrapper.
                ' Rebinding removes each control from oldWrapper.BoundControls, so a copy is walked.
                For Each ctl As IVB6BoundControl In oldWrapper.BoundControls.ToArray()
                    ctl.DataSource = dataSource
                Next
            End If
        End If

        Return result
    End Function

    Private Shared Function GetWrapperByDataSource(ByVal dataSource As Object) As VB6DataSourceWrapper
        ' With no data source there is nothing to hand over, so Create skips the rebinding step.
        If dataSource Is Nothing Then
            Return Nothing
        End If

        'WORKAROUND: We don't normally want a data control to rebind to
        'an object with the same DataSource.  So when a DataControl is given
        'a new Recordset, it tries to destroy the associated wrapper object.
        '
        'We enforce this here by removing the wrapper corresponding to the data source.
        Dim wrapperRemoveKey As ADODB.Recordset = Nothing
        Dim oldWrapper As VB6DataSourceWrapper = Nothing
        For Each kvp As KeyValuePair(Of [ADODB].Recordset, WeakReference) In s_Wrappers
            Dim wrapper As VB6DataSourceWrapper = TryCast(kvp.Value.Target, VB6DataSourceWrapper)
            ' Matching is by reference, so equal but distinct source objects do not match. The
            ' first live match ends the search, and its entry is removed so that only the new
            ' wrapper stays keyed to that source.
            If ((wrapper IsNot Nothing) AndAlso (wrapper._dataSource Is dataSource)) Then
                oldWrapper = wrapper
                wrapperRemoveKey = kvp.Key
                Exit For
            End If
        Next

        If wrapperRemoveKey IsNot Nothing Then
            s_Wrappers.Remove(wrapperRemoveKey)
            Return oldWrapper
        End If

        Return Nothing
    End Function

    Public Event DataSourceClose As EventHandler Implements IVB6DataSource.DataSourceClose
    Public Event DataSourceOpen As EventHandler Implements IVB6DataSource.DataSourceOpen

    Protected Overridable Sub OnDataSourceClose()
        RaiseEvent DataSourceClose(Me, EventArgs.Empty)
    End Sub

    Protected Overridable Sub OnDataSourceOpen()
        RaiseEvent DataSourceOpen(Me, EventArgs.Empty)
    End Sub

    Private Shared Sub PurgeDictionary()
        Dim deadPairs As New List(Of ADODB.Recordset)

        For Each kvp As KeyValuePair(Of [ADODB].Recordset, WeakReference) In s_Wrappers
            ' This is also true when Target is Nothing, which is the collected case.
            If Not (TypeOf kvp.Value.Target Is VB6DataSourceWrapper) Then
                deadPairs.Add(kvp.Key)
            End If
        Next

        ' Removal happens in a second loop because the dictionary cannot be changed while the
        ' first loop enumerates it.
        For Each pair As [ADODB].Recordset In deadPairs
            s_Wrappers.Remove(pair)
        Next
    End Sub

    Private Sub Recordset_MoveComplete(ByVal adReason As ADODB.EventReasonEnum, ByVal pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset) Handles _recordset.MoveComplete
        ' A control that fails to refresh sets adStatus to adStatusErrorsOccurred, but the
        ' remaining controls are still updated.
        UpdateBoundControls(adStatus)
    End Sub

    Private Sub Recordset_RecordsetChangeComplete(ByVal adReason As ADODB.EventReasonEnum, ByVal pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset) Handles _recordset.RecordsetChangeComplete
        ' Only requery and close raise events; every other change reason is ignored.
        If adReason = ADODB.EventReasonEnum.adRsnRequery Then
            OnDataSourceOpen()
        ElseIf adReason = ADODB.EventReasonEnum.adRsnClose Then
            OnDataSourceClose()
        End If
    End Sub

    Private Sub Recordset_WillMove(ByVal adReason As ADODB.EventReasonEnum, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset) Handles _recordset.WillMove
        ' This runs before the move, so edits in the controls are saved to the row that is about
        ' to be left.
        UpdateRecordsetFields(adStatus)
    End Sub

    Private Sub IVB6DataSource_UpdateBoundControl(ByVal ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateBoundControl
        VB6Utils.UpdateBoundControl(Recordset, ctrl)
    End Sub

    Private Sub UpdateBoundControls(ByRef adStatus As [ADODB].EventStatusEnum)
        For Each ctrl As IVB6BoundControl In Me.BoundControls
            Try
                VB6Utils.UpdateBoundControl(Recordset, ctrl)
            Catch
                adStatus = ADODB.EventStatusEnum.adStatusErrorsOccurred
            End Try
        Next
    End Sub

    Private Sub IVB6DataSource_UpdateDataSource(ByVal ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateDataSource
        ' Passes the full control list, whereas UpdateRecordsetFields passes Nothing.
        VB6Utils.UpdateDataSource(Recordset, ctrl, Me.BoundControls)
    End Sub

    Private Sub UpdateRecordsetFields(ByRef adStatus As [ADODB].EventStatusEnum)
        For Each ctrl As IVB6BoundControl In Me.BoundControls
            '// While moving within the same set, update the data source only.
            VB6Utils.UpdateDataSource(Recordset, ctrl, Nothing)
            ' If UpdateDataSource throws, the loop stops there, and the later controls keep their
            ' flags and are not written.
            ctrl.DataChanged = False
        Next
    End Sub

    ''' <summary>
    ''' This returns the live field, so adding or removing controls through it changes this
    ''' wrapper's set directly.
    ''' </summary>
    Protected ReadOnly Property BoundControls() As List(Of IVB6BoundControl) Implements IVB6DataSource.BoundControls
        Get
            Return _boundControls
        End Get
    End Property

    Public ReadOnly Property Recordset() As ADODB.Recordset
        Get
            Return _recordset
        End Get
    End Property

    Private Property IVB6DataSource_UnderlyingRecordset() As Object Implements IVB6DataSource.UnderlyingRecordset
        Get
            Return Recordset
        End Get
        Set(ByVal Value As Object)
            ' A value that is not a Recordset stores Nothing and detaches the handlers, and the
            ' dictionary keeps its original key for this wrapper.
            _recordset = TryCast(Value, [ADODB].Recordset)
        End Set
    End Property
End Class
