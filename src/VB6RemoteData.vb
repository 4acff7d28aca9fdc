' Wraps an RDO connection and resultset as a data control with four navigation buttons, and opens
' it lazily: the first read of Resultset calls CreateTheRecordset, which builds an engine,
' environment, connection and query from the stored properties and then fills the bound controls.
' Navigation from the buttons or the Resultset_ methods first writes pending bound-control edits
' back through UpdateRow (the buttons do so through the Validate event), then moves, reloads the
' controls and raises Reposition. Changing Connect, DataSourceName, SQL, Environment or Resultset
' closes everything through CloseTheRecordset, so the next access reopens with the new settings.
' Errors while opening or during button moves go to the Error event and, unless a handler cancels
' it, to a message box.
Option Strict Off

Imports System.ComponentModel
Imports VBLibrary.VB6Utils
Imports RDO
Imports VBLibrary.Conversion
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

<DefaultEvent("Validate"),
    ToolboxBitmap(GetType(DataSet)),
    ToolboxItem(True),
    VB6Object("MSRDC.MSRDC", DependsOnAssemblies:="RDO.dll", IgnoreMembers:="QueryType", TranslateProperties:="RecordSource=SQL,RecordsetType=ResultsetType")>
Partial Public Class VB6RemoteData
    Inherits VB6DataControlBase

    Public Shadows Event [Error] As VBLibrary.Events.VB6RemoteDataErrorEventHandler
    Public Shadows Event QueryCompleted As VBLibrary.Events.VB6EventHandler
    Public Shadows Event Reposition As VBLibrary.Events.VB6EventHandler
    Public Shadows Event Resize As VBLibrary.Events.VB6EventHandler
    Public Shadows Event Validate As VBLibrary.Events.VB6DataEventHandler

    Private _BOFAction As MSRDC.BOFActionConstants = MSRDC.BOFActionConstants.rdMoveFirst
    Private _CursorDriver As MSRDC.CursorDriverConstants = MSRDC.CursorDriverConstants.rdUseIfNeeded
    Private _EOFAction As MSRDC.EOFActionConstants = MSRDC.EOFActionConstants.rdMoveLast
    ''' <summary>
    ''' Copied into the engine's default error threshold each time CreateTheRecordset opens a
    ''' resultset.
    ''' </summary>
    Private _ErrorThreshold As Integer = -1
    Private _KeysetSize As Integer
    Private _LockType As MSRDC.LockTypeConstants = MSRDC.LockTypeConstants.rdConcurRowver
    Private _LoginTimeout As Integer = 15
    Private _LogMessages As String = ""
    ''' <summary>
    ''' Zero leaves the query's own limit in place, because CreateTheRecordset sets MaxRows only
    ''' when the value is positive.
    ''' </summary>
    Private _MaxRows As Integer
    Private _Options As Short
    Private _Prompt As MSRDC.PromptConstants = MSRDC.PromptConstants.rdDriverCompleteRequired
    Private _QueryTimeout As Integer = 30
    Private _ReadOnly As Boolean
    Private _ResultsetType As MSRDC.ResultsetTypeConstants = MSRDC.ResultsetTypeConstants.rdOpenKeyset
    ''' <summary>
    ''' Like MaxRows, this is applied to the query only when positive, so zero or a negative value
    ''' keeps the query default.
    ''' </summary>
    Private _RowsetSize As Integer = 100

    ''' <summary>
    ''' WithEvents lets FormClosing run the Validate check. CreateTheRecordset sets it, and it stays
    ''' Nothing when the parent form is not a VB6Form.
    ''' </summary>
    Private WithEvents MyParentForm As VB6Form

    ''' <summary>
    ''' Held here while no resultset is open, and written onto each new resultset right after it
    ''' opens.
    ''' </summary>
    Private _batchSize As Integer = 15
    Private _connect As String = ""
    Private _dataSourceName As String = ""
    Private _environment As rdoEnvironment
    Private _password As String = ""
    Private _resultset As rdoResultset
    Private _sql As String = ""
    ''' <summary>
    ''' UpdateCriteria and UpdateOperation are cached the same way as _batchSize and copied onto the
    ''' resultset after every open.
    ''' </summary>
    Private _updateCriteria As Short
    Private _updateOperation As Short
    Private _userName As String = ""
    Private _version As String = ""

    ''' <summary>
    ''' Uses the environment left by an earlier open. The Environment getter does not open one, so a
    ''' call before any Resultset access would have no environment to use.
    ''' </summary>
    Public Sub BeginTrans()
        Environment.BeginTrans()
    End Sub

    Private Sub Button_Click(sender As Object, e As EventArgs) Handles btnMoveFirst.Click, btnMoveLast.Click, btnMoveNext.Click, btnMovePrevious.Click
        If Resultset Is Nothing Then
            Return
        End If

        On Error GoTo ShowError

        ' An empty resultset (BOF and EOF both true) accepts only MoveNext, and only when
        ' EOFAction is rdAddNew, so that an empty set can still get its first row.
        If Resultset.BOF AndAlso Resultset.EOF AndAlso (sender IsNot btnMoveNext OrElse EOFAction <> MSRDC.EOFActionConstants.rdAddNew) Then
            Return
        End If

        If sender Is btnMoveFirst Then
            ' The numbers passed to Validate tell handlers which action is happening: 1 first, 2
            ' previous, 3 next, 4 last, 5 add new.
            If Not CheckValidateError(1) Then
                Return
            End If
            Resultset.MoveFirst()
        ElseIf sender Is btnMovePrevious Then
            If Not CheckValidateError(2) Then
                Return
            End If
            Resultset.MovePrevious()
            ' Stepping back past the first row leaves BOF true. With rdMoveFirst the cursor
            ' returns to row one, so the controls never show the BOF position.
            If Resultset.BOF AndAlso BOFAction = MSRDC.BOFActionConstants.rdMoveFirst Then
                Resultset.MoveFirst()
            End If
        ElseIf sender Is btnMoveNext Then
            If Not CheckValidateError(3) Then
                Return
            End If
            ' MoveNext is skipped on an empty set because there is no row to leave, and control
            ' falls through to the EOF handling that may add a row.
            If Not (Resultset.EOF AndAlso Resultset.BOF) Then
                Resultset.MoveNext()
            End If
            ' Example: on the last of three rows, MoveNext sets EOF. rdMoveLast puts the cursor
            ' back on row three, and rdAddNew first raises Validate with 5 and then starts a new
            ' row.
            If Resultset.EOF Then
                If EOFAction = MSRDC.EOFActionConstants.rdMoveLast Then
                    Resultset.MoveLast()
                ElseIf EOFAction = MSRDC.EOFActionConstants.rdAddNew Then
                    If Not CheckValidateError(5) Then
                        Return
                    End If
                    Resultset.AddNew()
                End If
            End If
        ElseIf sender Is btnMoveLast Then
            If Not CheckValidateError(4) Then
                Return
            End If
            Resultset.MoveLast()
        End If

        ' Controls are refilled before Reposition, so handlers see the new row's values.
        UpdateControls()
        VBLibrary.Events.VB6EventDispatcher.Raise(Me, "Reposition")

        ' Read after the move, so at the first row Previous is disabled. After an rdMoveLast
        ' bounce EOF is false again, so Next stays enabled.
        btnMovePrevious.Enabled = Not Resultset.BOF
        btnMoveNext.Enabled = Not Resultset.EOF
        Return

ShowError:
        ShowError()
    End Sub

    Public Sub Cancel()
        If Not Resultset Is Nothing Then Resultset.Cancel()
    End Sub

    Private Function CheckPendingChanges() As Boolean
        ' A control counts as pending only if it is bound to a field and flagged changed.
        ' UpdateBoundControl and UpdateRow clear that flag.
        For Each ctrl In BoundControls
            If ctrl.DataField.Length > 0 AndAlso ctrl.DataChanged Then
                Return True
            End If
        Next ctrl
        Return False
    End Function

    Private Function CheckValidateError(action As Integer) As Boolean

        ' Converting True to Short gives -1, so save starts as -1 when edits are pending and 0
        ' when none are. Any nonzero value left after the Validate raise causes a write.
        Dim save As Short = CType(If(CheckPendingChanges(), True, False), Short)

        VBLibrary.Events.VB6DataEventDispatcher.Raise(Me, "Validate", action, save)

        If save Then
            UpdateRow()
        End If

        ' The caller proceeds unless action is zero after the Validate raise. The button and
        ' FormClosing paths stop on False.
        Return If(CBool(action), True, False)

    End Function

    Protected Overrides Sub CloseTheRecordset()

        ' Resume Next lets every release step run even when an earlier one fails, for example when
        ' no resultset or environment was ever opened.
        On Error Resume Next

        If Not _resultset Is Nothing Then _resultset.Close()
        Marshal.ReleaseComObject(_resultset)
        _resultset = Nothing

        If Not Connection Is Nothing Then Connection.Close()
        ' The connection is read through Environment again here, so it must be released and
        ' removed before _environment is cleared further down.
        Marshal.ReleaseComObject(Connection)

        Environment.rdoConnections.Remove(Connection)

        If Not Environment Is Nothing Then Environment.Close()
        Marshal.ReleaseComObject(Environment)
        _environment = Nothing

        ' Runs on every close, including the close that CreateTheRecordset performs before
        ' reopening.
        OnDataSourceClose()

    End Sub

    Public Sub CommitTrans()
        Environment.CommitTrans()
    End Sub

    Protected Overrides Sub CreateTheRecordset()

        If DesignMode OrElse ObjectIsInitializing Then
            Return
        End If

        ' AndAlso binds tighter than OrElse, so this reads (no DSN and no Connect) or no SQL. A
        ' DSN with SQL proceeds, while a Connect string without SQL returns.
        If DataSourceName.Length = 0 AndAlso Connect.Length = 0 OrElse SQL.Length = 0 Then
            Return
        End If

        ' Cleared before any work, so a failed open is not retried as a pending refresh.
        RefreshPending = False

        MyParentForm = TryCast(ParentForm, VB6Form)

        ' An error here (a connection or SQL statement that the server refuses) goes to ShowError,
        ' the Error event, instead of running the later steps without a resultset.
        On Error GoTo ShowError

        ' Stale change flags are dropped so the rows of the new resultset are not treated as
        ' edited.
        For Each ctrl In BoundControls
            ctrl.DataChanged = False
        Next ctrl

        ' What an earlier open left (a resultset, or a connection whose query failed) is closed
        ' first, so a Refresh does not leave its server connection open.
        CloseTheRecordset()

        Dim engine = New rdoEngine
        engine.rdoDefaultCursorDriver = CType(CursorDriver, RDO.CursorDriverConstants)
        engine.rdoDefaultErrorThreshold = ErrorThreshold
        engine.rdoDefaultLoginTimeout = LoginTimeout

        _version = engine.rdoVersion
        ' Environment 0 is the engine's default environment. The user name and password are set on
        ' it only when non-empty.
        _environment = engine.rdoEnvironments(0)

        _environment.CursorDriver = CType(CursorDriver, RDO.CursorDriverConstants)
        _environment.LoginTimeout = LoginTimeout

        If UserName.Length > 0 Then _environment.UserName = UserName
        If Password.Length > 0 Then _environment.Password = Password

        ' ReadOnly, Prompt and Options go straight to OpenConnection. The query timeout is applied
        ' only when positive.
        Dim conn = _environment.OpenConnection(DataSourceName, Prompt, [ReadOnly], Connect, Options)
        If QueryTimeout > 0 Then conn.QueryTimeout = QueryTimeout
        conn.LogMessages = LogMessages

        ' The SQL text becomes a query on this connection, so KeysetSize, LockType, MaxRows and
        ' RowsetSize can be set before the resultset opens.
        Dim query = conn.CreateQuery("q1", SQL)
        query.KeysetSize = KeysetSize
        query.LockType = CType(LockType, RDO.LockTypeConstants)
        If MaxRows > 0 Then query.MaxRows = MaxRows
        If RowsetSize > 0 Then query.RowsetSize = RowsetSize

        _resultset = query.OpenResultset(ResultsetType, LockType, Options)
        ' Read back from the opened resultset, so LockType shows the lock type actually granted
        ' rather than the one requested.
        LockType = CType(_resultset.LockType, MSRDC.LockTypeConstants)
        ' QueryCompleted fires before BatchSize and the update settings are applied and before the
        ' bound controls are filled.
        VBLibrary.Events.VB6EventDispatcher.Raise(Me, "QueryCompleted")

        _resultset.BatchSize = _batchSize
        _resultset.UpdateCriteria = _updateCriteria
        _resultset.UpdateOperation = _updateOperation

        ' A non-empty set that opens positioned before its first row is moved onto row one, so the
        ' controls show data.
        If Resultset.BOF AndAlso Not Resultset.EOF Then Resultset.MoveFirst()

        UpdateControls()
        OnDataSourceOpen()

        Return

ShowError:
        ShowError()

    End Sub

    Private Sub MyParentForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyParentForm.FormClosing
        ' Validate is raised with 11 on closing, and a False result keeps the form open.
        If Not CheckValidateError(11) Then
            e.Cancel = True
        End If
    End Sub

    Protected Overrides Sub OnResize(eventargs As EventArgs)
        MyBase.OnResize(eventargs)
        VBLibrary.Events.VB6EventDispatcher.Raise(Me, "Resize")
    End Sub

    Public Shared Widening Operator CType(obj As VB6RemoteData) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6RemoteData)(obj)
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) As VB6RemoteData
        Return VB6Variant.ConvertToType(Of VB6RemoteData)(var)
    End Operator

    ''' <summary>
    ''' The move buttons are set from the field, not the property, so refreshing does not itself
    ''' open a resultset.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        EnableMoveButtons(_resultset)
    End Sub
    Private Sub EnableMoveButtons(rs As rdoResultset)
        ' Without rows all four buttons are off. Otherwise Next stays on at EOF when EOFAction is
        ' rdAddNew, because pressing it adds a row.
        If rs Is Nothing OrElse (rs.BOF AndAlso rs.EOF) Then
            btnMoveFirst.Enabled = False
            btnMovePrevious.Enabled = False
            btnMoveNext.Enabled = False
            btnMoveLast.Enabled = False
        Else
            btnMoveFirst.Enabled = True
            btnMovePrevious.Enabled = Not rs.BOF
            btnMoveNext.Enabled = Not rs.EOF OrElse EOFAction = MSRDC.EOFActionConstants.rdAddNew
            btnMoveLast.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' The current edits are saved first, then the new row's column values are loaded into the
    ''' controls.
    ''' </summary>
    Public Sub Resultset_AddNew()
        UpdateRow()
        Resultset.AddNew()
        UpdateControls(True)
    End Sub
    Public Sub Resultset_BatchUpdate(
            Optional singleRow As Object = Nothing,
            Optional force As Object = Nothing)

        UpdateRow()
        Resultset.BatchUpdate(singleRow, force)
        UpdateControls(True)
    End Sub

    Public Sub Resultset_CancelBatch(
            Optional singleRow As Object = Nothing)
        ' No UpdateRow here, and the reload clears each control's change flag, so unsaved control
        ' edits are discarded together with the batch.
        Resultset.CancelBatch(singleRow)
        UpdateControls(True)
    End Sub
    Public Sub Resultset_CancelUpdate()
        ' Like CancelBatch, this drops pending control edits instead of writing them.
        Resultset.CancelUpdate()
        UpdateControls(True)
    End Sub
    Public Function Resultset_MoreResults() As Boolean
        UpdateRow()
        ' Edits go to the current result set before the switch, and the controls then load from
        ' the next one.
        Resultset_MoreResults = Resultset.MoreResults()
        UpdateControls(True)
    End Function
    Public Sub Resultset_Move(
        rows As Integer, Optional startBookmark As Object = Nothing)
        UpdateRow()
        Resultset.Move(rows, startBookmark)
        UpdateControls(True)
    End Sub
    Public Sub Resultset_MoveFirst()
        UpdateRow()
        Resultset.MoveFirst()
        UpdateControls(True)
    End Sub
    Public Sub Resultset_MoveLast()
        UpdateRow()
        Resultset.MoveLast()
        UpdateControls(True)
    End Sub
    Public Sub Resultset_MoveNext()
        UpdateRow()
        Resultset.MoveNext()
        UpdateControls(True)
    End Sub
    Public Sub Resultset_MovePrevious()
        UpdateRow()
        Resultset.MovePrevious()
        UpdateControls(True)
    End Sub

    Public Sub Resultset_Requery(
        Optional options As Object = Nothing)
        UpdateRow()
        Resultset.Requery(options)
        UpdateControls(True)
    End Sub

    Public Sub Resultset_Resync()
        ' Resync reloads row values from the server without saving control edits first, so pending
        ' edits are replaced.
        Resultset.Resync()
        UpdateControls(True)
    End Sub

    Public Sub Resultset_Update()
        ' Writes pending control edits only. It does not raise Validate or move the cursor.
        UpdateRow()
    End Sub

    Public Sub RollbackTrans()
        Environment.RollbackTrans()
    End Sub

    Private Sub ShowError()
        ' Handlers can set CancelDisplay through the Error event to suppress the message box
        ' below.
        Dim CancelDisplay As Boolean = False
        With Err
            VBLibrary.Events.VB6RemoteDataErrorEventDispatcher.Raise(Me, "Error",
                Err.Number, .Description, Err.Number, Err.Source, Err.HelpFile, Err.HelpContext, CancelDisplay)
            If CancelDisplay = False Then
                VB6Methods.MsgBox6(Err.Description, MsgBoxStyle.Critical, "MSRDC ERROR")
            End If
        End With
    End Sub

    Protected Overrides Sub UpdateBoundControl(ctrl As IVB6BoundControl)
        ' Unbound controls are left untouched. Because the Resultset getter opens lazily, this
        ' check can itself trigger an open.
        If Resultset Is Nothing OrElse ctrl.DataField.Length = 0 Then
            Return
        End If

        Dim value As Object = Nothing

        ' At BOF or EOF, including a freshly added row, value stays Nothing, so bound controls
        ' show empty.
        If Not Resultset.BOF AndAlso Not Resultset.EOF AndAlso ctrl.DataField.Length > 0 Then
            value = Resultset.rdoColumns(ctrl.DataField).Value
        End If

        ctrl.BoundValue = value
        ' The flag is reset after loading so the value just read is not mistaken for a user edit.
        If ctrl.DataField.Length > 0 Then
            ctrl.DataChanged = False
        End If
    End Sub

    Public Sub UpdateControls()
        If Resultset Is Nothing Then
            Return
        End If

        ' A failure in one control, such as a field name missing from the columns, is swallowed so
        ' the remaining controls still update.
        For Each ctrl In BoundControls
            Try
                UpdateBoundControl(ctrl)
            Catch
            End Try
        Next
    End Sub

    Public Sub UpdateControls(raiseRepositionEvent As Boolean)
        ' Reposition fires before the controls reload here, the reverse of the button path, so
        ' handlers see the previous values.
        If raiseRepositionEvent Then VBLibrary.Events.VB6EventDispatcher.Raise(Me, "Reposition")
        UpdateControls()
    End Sub

    ''' <summary>
    ''' Left empty; values go back to the resultset in bulk through UpdateRow rather than per
    ''' control.
    ''' </summary>
    Protected Overrides Sub UpdateDataSource(
            ctrl As IVB6BoundControl)
    End Sub

    Public Sub UpdateRow()
        ' The method returns early when there is no current row to write. At EOF it continues only
        ' while a row is being edited, which is the case after AddNew.
        If Resultset Is Nothing OrElse Not Resultset.Updatable OrElse Resultset.BOF OrElse (Resultset.EOF AndAlso Resultset.EditMode = EditModeConstants.rdEditNone) Then
            Return
        End If

        ' Edit starts only when a control has pending changes, so moving without edits never puts
        ' a row into edit mode.
        If Resultset.EditMode = EditModeConstants.rdEditNone Then
            If Not CheckPendingChanges() Then
                Return
            End If
            Resultset.Edit()
        End If

        For Each ctrl In BoundControls
            If ctrl.DataField.Length = 0 OrElse Not ctrl.DataChanged Then
                Continue For
            End If
            Try
                Dim value As Object = ctrl.BoundValue
                ' A control's bound value may itself be an Exception object. Such a value is not
                ' written, and the control keeps its changed flag.
                If TypeOf value Is Exception Then Continue For

                ' Errors from a single column assignment are swallowed, and that control stays
                ' flagged as changed.
                Resultset.rdoColumns(ctrl.DataField).Value = value
                If ctrl.DataField.Length > 0 Then
                    ctrl.DataChanged = False
                End If
            Catch
            End Try
        Next ctrl

        ' Update runs only while the row is in edit or add mode, so a row whose Edit never started
        ' is not written.
        If Resultset.EditMode <> EditModeConstants.rdEditNone Then
            Resultset.Update()
        End If
    End Sub

    <Browsable(False),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        Obsolete("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção."),
        VB6Annotation(WarningID:=VB6WarningID.Appearance)>
    Public Overloads Property Appearance As MSRDC.AppearanceConstants
        Get
            ' The getter always reports the 3D bevel, and only that value is accepted by the
            ' setter without an error.
            Return MSRDC.AppearanceConstants.rd3DBevel
        End Get
        Set(value As MSRDC.AppearanceConstants)
            If value <> MSRDC.AppearanceConstants.rd3DBevel Then
                VB6Errors.UnsupportedMember("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.")
            End If
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BatchCollisionCount As Integer
        Get
            If Resultset Is Nothing Then
                ' The Resultset getter has already tried to open, so this error is raised only
                ' when no resultset could be produced.
                Err.Raise(&H80004005, Description:="Resultset not available.")
            End If
            Return Resultset.BatchCollisionCount
        End Get
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BatchCollisionRows As Object
        Get
            If Resultset Is Nothing Then
                Err.Raise(&H80004005, Description:="Resultset not available.")
            End If
            Return Resultset.BatchCollisionRows
        End Get
    End Property

    <Category("Data"),
    DefaultValue(15)>
    Public Property BatchSize As Integer
        Get
            ' Before an open this returns the cached value, which is applied to the resultset once
            ' it opens.
            If Resultset Is Nothing Then
                Return _batchSize
            End If
            Return Resultset.BatchSize
        End Get
        Set(value As Integer)
            If Not Resultset Is Nothing Then
                Resultset.BatchSize = value
            End If
            _batchSize = value
        End Set
    End Property

    <Category("Behavior"),
    DefaultValue(MSRDC.BOFActionConstants.rdMoveFirst)>
    Public Property BOFAction() As MSRDC.BOFActionConstants
        Get
            Return _BOFAction
        End Get
        Set(value As MSRDC.BOFActionConstants)
            _BOFAction = value
        End Set
    End Property

    <Category("Data"),
    DefaultValue("")>
    Public Property Connect() As String
        Get
            Return _connect
        End Get
        Set(value As String)
            ' FixNullString runs before the comparison, so a changed value closes the open
            ' connection and the next access reopens with it.
            value = Functions.FixNullString(value)
            If _connect <> value Then
                CloseTheRecordset()
            End If
            _connect = value
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Connection As rdoConnection
        Get
            ' The connection is the environment's first one, the one CreateTheRecordset opened.
            If Not Environment Is Nothing AndAlso Environment.rdoConnections.Count > 0 Then
                Return Environment.rdoConnections(0)
            End If
            Return Nothing
        End Get
    End Property

    <Category("Data"),
    DefaultValue(MSRDC.CursorDriverConstants.rdUseIfNeeded)>
    Public Property CursorDriver As MSRDC.CursorDriverConstants
        Get
            Return _CursorDriver
        End Get
        Set(value As MSRDC.CursorDriverConstants)
            _CursorDriver = value
        End Set
    End Property

    <Category("Data"),
    DefaultValue("")>
    Public Property DataSourceName() As String
        Get
            Return _dataSourceName
        End Get
        Set(value As String)
            value = Functions.FixNullString(value)
            If _dataSourceName <> value Then
                CloseTheRecordset()
            End If
            _dataSourceName = value
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property EditMode As Integer
        Get
            ' Off-row positions report rdEditNone even while the resultset is adding a row at EOF.
            If Resultset IsNot Nothing AndAlso Not Resultset.BOF AndAlso Not Resultset.EOF Then
                Return CType(Resultset.EditMode, Integer)
            End If
            Return CType(EditModeConstants.rdEditNone, Integer)
        End Get
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Environment As rdoEnvironment
        Get
            Return _environment
        End Get
        Set(value As rdoEnvironment)
            ' Assigning a different environment closes the current one and its resultset before
            ' the new one is stored.
            If Not _environment Is value Then
                CloseTheRecordset()
            End If
            _environment = value
        End Set
    End Property

    <Category("Behavior"),
    DefaultValue(MSRDC.EOFActionConstants.rdMoveLast)>
    Public Property EOFAction As MSRDC.EOFActionConstants
        Get
            Return _EOFAction
        End Get
        Set(value As MSRDC.EOFActionConstants)
            _EOFAction = value
        End Set
    End Property
    <Category("Behavior"),
    DefaultValue(-1)>
    Public Property ErrorThreshold As Integer
        Get
            Return _ErrorThreshold
        End Get
        Set(value As Integer)
            _ErrorThreshold = value
        End Set
    End Property
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontName() As String
        Get
            Return Font.Name
        End Get
        Set(value As String)
            ' A new Font is built only when the name differs, keeping the size and style.
            If value <> FontName Then
                Font = New Font(value, Font.Size, Font.Style)
            End If
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontSize() As Single
        Get
            Return Font.Size
        End Get
        Set(value As Single)
            If value <> FontSize Then
                Font = New Font(Font.Name, value, Font.Style)
            End If
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    <Category("Data"),
    DefaultValue(0)>
    Public Property KeysetSize() As Integer
        Get
            Return _KeysetSize
        End Get
        Set(value As Integer)
            _KeysetSize = value
        End Set
    End Property

    <Category("Data"),
    DefaultValue(MSRDC.LockTypeConstants.rdConcurRowver)>
    Public Property LockType() As MSRDC.LockTypeConstants
        Get
            Return _LockType
        End Get
        Set(ByVal value As MSRDC.LockTypeConstants)
            _LockType = value
        End Set
    End Property

    <Category("Behavior"),
    DefaultValue(15)>
    Public Property LoginTimeout As Integer
        Get
            Return _LoginTimeout
        End Get
        Set(value As Integer)
            _LoginTimeout = value
        End Set
    End Property

    <Category("Data"),
    DefaultValue("")>
    Public Property LogMessages As String
        Get
            Return _LogMessages
        End Get
        Set(value As String)
            _LogMessages = value
        End Set
    End Property

    <Category("Data"),
    DefaultValue(0)>
    Public Property MaxRows() As Integer
        Get
            Return _MaxRows
        End Get
        Set(value As Integer)
            _MaxRows = value
        End Set
    End Property

    <Category("Behavior"),
    DefaultValue(CType(0, Short))>
    Public Property Options As Short
        Get
            Return _Options
        End Get
        Set(value As Short)
            _Options = value
        End Set
    End Property

    <Category("Data"),
    DefaultValue("")>
    Public Property Password() As String
        Get
            Return _password
        End Get
        Set(value As String)
            ' Unlike Connect or SQL, a new password does not close the connection. It takes effect
            ' at the next open.
            _password = Functions.FixNullString(value)
        End Set
    End Property

    <Category("Behavior"),
    DefaultValue(MSRDC.PromptConstants.rdDriverCompleteRequired)>
    Public Property Prompt As MSRDC.PromptConstants
        Get
            Return _Prompt
        End Get
        Set(value As MSRDC.PromptConstants)
            _Prompt = value
        End Set
    End Property

    <Category("Behavior"),
    DefaultValue(30)>
    Public Property QueryTimeout As Integer
        Get
            Return _QueryTimeout
        End Get
        Set(value As Integer)
            _QueryTimeout = value
        End Set
    End Property

    <Category("Behavior"),
    DefaultValue(False)>
    Public Property [ReadOnly] As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(value As Boolean)
            _ReadOnly = value
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Resultset As rdoResultset
        Get
            ' The first read opens the connection and runs the query. If opening fails or the
            ' settings are incomplete, this returns Nothing.
            If _resultset Is Nothing Then
                CreateTheRecordset()
            End If
            Return _resultset
        End Get
        Set(value As rdoResultset)
            ' Assigning a resultset first closes the existing one along with its connection and
            ' environment. Reposition fires only for a non-Nothing value.
            If Not _resultset Is value Then
                CloseTheRecordset()
                _resultset = value
                If Not value Is Nothing Then
                    VBLibrary.Events.VB6EventDispatcher.Raise(Me, "Reposition")
                End If
                UpdateControls()
                EnableMoveButtons(value)
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Overloads Property Resultset_AbsolutePosition As Integer
        Get
            Return Resultset.AbsolutePosition
        End Get
        Set(value As Integer)
            ' Setting a position saves pending edits first, then reloads the controls and raises
            ' Reposition. Bookmark and PercentPosition follow the same order.
            UpdateRow()
            Resultset.AbsolutePosition = value
            UpdateControls(True)
        End Set
    End Property

    <Browsable(False)>
    Public Overloads Property Resultset_Bookmark As Object
        Get
            Return Resultset.Bookmark
        End Get
        Set(value As Object)
            UpdateRow()
            Resultset.Bookmark = value
            UpdateControls(True)
        End Set
    End Property

    <Browsable(False)>
    Public Overloads Property Resultset_PercentPosition As Single
        Get
            Return Resultset.PercentPosition
        End Get
        Set(value As Single)
            UpdateRow()
            Resultset.PercentPosition = value
            UpdateControls(True)
        End Set
    End Property

    <Category("Data"),
    DefaultValue(MSRDC.ResultsetTypeConstants.rdOpenKeyset)>
    Public Property ResultsetType() As MSRDC.ResultsetTypeConstants
        Get
            Return _ResultsetType
        End Get
        Set(ByVal value As MSRDC.ResultsetTypeConstants)
            _ResultsetType = value
        End Set
    End Property

    <Browsable(True),
    Category("Appearance"),
    DefaultValue(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
    Localizable(True)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    <Category("Data"),
    DefaultValue(100)>
    Public Property RowsetSize As Integer
        Get
            Return _RowsetSize
        End Get
        Set(value As Integer)
            _RowsetSize = value
        End Set
    End Property

    <Category("Data"),
    DefaultValue("")>
    Public Property SQL() As String
        Get
            Return _sql
        End Get
        Set(value As String)
            value = Functions.FixNullString(value)
            If _sql <> value Then
                CloseTheRecordset()
            End If
            _sql = value
        End Set
    End Property

    Protected Overrides Property UnderlyingRecordset As Object
        Get
            ' The base class reads this through the lazy getter, so its access can open the
            ' resultset.
            Return Resultset
        End Get
        Set(value As Object)
            Resultset = TryCast(value, rdoResultset)
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property UpdateCriteria() As Short
        Get
            ' Before an open the cached value is returned. After an open the resultset's own value
            ' is returned, which may differ.
            If Resultset Is Nothing Then
                Return _updateCriteria
            Else
                Return Resultset.UpdateCriteria
            End If
        End Get
        Set(ByVal value As Short)
            If Not Resultset Is Nothing Then
                Resultset.UpdateCriteria = value
            End If
            _updateCriteria = value
        End Set
    End Property

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property UpdateOperation() As Short
        Get
            If Resultset Is Nothing Then
                Return _updateOperation
            Else
                Return Resultset.UpdateOperation
            End If
        End Get
        Set(ByVal value As Short)
            If Not Resultset Is Nothing Then
                Resultset.UpdateOperation = value
            End If
            _updateOperation = value
        End Set
    End Property

    <Category("Data"),
    DefaultValue("")>
    Public Property UserName() As String
        Get
            Return _userName
        End Get
        Set(value As String)
            _userName = Functions.FixNullString(value)
        End Set
    End Property

    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Version() As String
        Get
            ' Empty until CreateTheRecordset copies the engine's version during an open.
            Return _version
        End Get
    End Property

End Class
