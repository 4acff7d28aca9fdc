' Implements a data control that binds form controls to a DAO recordset and lets the user move
' through it with four move buttons. The Recordset property opens the database and recordset
' lazily through CreateTheRecordset. Changing Connect, DatabaseName, RecordSource or Database
' closes them, so the next access reopens with the new settings. Before each move,
' CheckValidateError raises the Validate event and may call UpdateRecord to write edited
' bound-control values back to the row. UpdateControls then pushes the new row's field values out
' to the bound controls. Failures are reported through the Error event by CheckErrorEvent, which
' shows a message box unless a handler turns it off.
Imports VBLibrary.Events
Imports System.ComponentModel
Imports System.Text.RegularExpressions

<ToolboxItem(True), DefaultEvent("Validate"), ToolboxBitmap(GetType(BindingNavigator)), VB6Object("VB.Data", DefaultPropertyValues:="ForeColor=&H80000012")>
Public Class VB6Data
    Inherits VB6DataControlBase

    ''' <summary>
    ''' Returns True when at least one bound control that is tied to a field (non-empty DataField)
    ''' reports an edit. Controls without a DataField are ignored even if flagged as changed.
    ''' </summary>
    Private Function CheckPendingChanges() As Boolean
        For Each boundCtrl In BoundControls
            If boundCtrl.DataField.Length > 0 AndAlso boundCtrl.DataChanged Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Close and Release each sit in their own Try, so a failure in one still lets the rest run.
    ''' Both fields end up Nothing, and the Recordset getter will reopen on next use.
    ''' OnDataSourceClose is raised even when nothing was open.
    ''' </summary>
    Protected Overrides Sub CloseTheRecordset()
        If _recordset IsNot Nothing Then
            Try
                _recordset.Close()
            Catch
            End Try
            Try
                _recordset.Release()
            Catch
            End Try
            _recordset = Nothing
        End If
        If _database IsNot Nothing Then
            Try
                _database.Close()
            Catch
            End Try
            Try
                _database.Release()
            Catch
            End Try
            _database = Nothing
        End If
        Try
            OnDataSourceClose()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Silently does nothing in the designer, during initialization, or when there is no record
    ''' source. It also does nothing when there is no database name, unless Connect names an ODBC
    ''' source. Any exception while opening goes to CheckErrorEvent, and UpdateControls and
    ''' OnDataSourceOpen are then skipped.
    ''' </summary>
    Protected Overrides Sub CreateTheRecordset()
        If DesignMode Then Return
        If ObjectIsInitializing Then Return

        If String.IsNullOrEmpty(DatabaseName) AndAlso Not IsOdbcDatabase() Then Return

        If String.IsNullOrEmpty(RecordSource) Then Return

        ' A refresh requested earlier becomes a pending Reposition, which FirePendingReposition
        ' raises later.
        If RefreshPending Then
            RefreshPending = False
            _repositionPending = True
        End If

        ' Keeping the parent form in a WithEvents field hooks its FormClosing, so the current
        ' record is validated before the form closes.
        _parentForm = TryCast(ParentForm, VB6Form)

        Try
            ' New rows are about to be loaded, so edit flags left over from the previous recordset
            ' are cleared.
            For Each boundCtrl In BoundControls
                boundCtrl.DataChanged = False
            Next

            Dim openOptions As Integer = Options
            ' RecordsetType 0 opens a table and 2 opens a snapshot; any other value, including the
            ' default 1, opens a dynaset.
            Dim rsType As DAOEnums.RecordsetTypeEnum = DAOEnums.RecordsetTypeEnum.dbOpenDynaset
            If RecordsetType = 0 Then
                rsType = DAOEnums.RecordsetTypeEnum.dbOpenTable
            ElseIf RecordsetType = 2 Then
                rsType = DAOEnums.RecordsetTypeEnum.dbOpenSnapshot
            End If

            ' Bit 64 in Options forces a snapshot whatever RecordsetType says. For example,
            ' Options = 68 gives a snapshot, and the Options setter has also made the control
            ' read-only because of bit 4.
            If (openOptions And 64) = 64 Then rsType = DAOEnums.RecordsetTypeEnum.dbOpenSnapshot

            Dim engine As New DAODBEngine
            If UserName.Length > 0 Then engine.DefaultUser = UserName
            If Password.Length > 0 Then engine.DefaultPassword = Password
            ' An empty Connect and the values "Access" and "Access 2000;" open through the engine
            ' directly. Any other value goes through an ODBC workspace unless IgnoreConnect is set.
            Dim requiresConnectionString = Not (String.IsNullOrEmpty(Connect) OrElse Functions.IsAnyOf(Connect, "Access", "Access 2000;")) AndAlso Not IgnoreConnect

            If IsOdbcDatabase() OrElse requiresConnectionString Then
                'see this article for details: http://support.microsoft.com/kb/240895
                Dim workspace = engine.CreateWorkspace("", "", "", DAOEnums.WorkspaceTypeEnum.dbUseODBC)
                _database = workspace.OpenDatabase(DatabaseName, Nothing, [ReadOnly], Connect)
                ' Bit 64 is set here whether or not Options already had it (rsType is then
                ' already a snapshot).
                openOptions = openOptions Or 64 'needs to be set ourselves
            Else
                _database = engine.OpenDatabase(DatabaseName, Nothing, [ReadOnly], Nothing)
            End If

            ' Recordset opens here with the possibly widened openOptions and the chosen type.
            _recordset = _database.OpenRecordset(RecordSource, rsType, openOptions, Nothing)
            ' A non-empty recordset can report BOF on open; moving first puts it on the first row
            ' so the bound controls get data.
            If Recordset.BOF AndAlso Not Recordset.EOF Then Recordset.MoveFirst()

            RecordPointer = 0
            UpdateControls()

            OnDataSourceOpen()
        Catch ex As Exception
            CheckErrorEvent()
        End Try
    End Sub
    ''' <summary>
    ''' Action code 11 goes to Validate. If the handler sets the action to zero, the close is
    ''' cancelled.
    ''' </summary>
    Private Sub MyParentForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles _parentForm.FormClosing
        'validate record before allowing form to close
        If Not CheckValidateError(11) Then
            e.Cancel = True
        End If
    End Sub
    Protected Overrides Sub OnResize(eventargs As EventArgs)
        MyBase.OnResize(eventargs)
        ' Resize is raised by name through the dispatcher, so VB6-style handlers see it after the
        ' base layout runs.
        VB6EventDispatcher.Raise(Me, "Resize")
    End Sub
    ''' <summary>
    ''' Wraps the control in a VB6Variant so it can be passed where variant values are expected.
    ''' </summary>
    Public Shared Widening Operator CType(obj As VB6Data) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Data)(obj)
    End Operator
    ''' <summary>
    ''' Unwraps a VB6Variant back into a VB6Data through the shared conversion helper.
    ''' </summary>
    Public Shared Widening Operator CType(var As VB6Variant) As VB6Data
        Return VB6Variant.ConvertToType(Of VB6Data)(var)
    End Operator
    ''' <summary>
    ''' Must be called from inside a Catch, because it reads Err.Number and Err.Description from the
    ''' exception just caught. The flag starts at 1, and a handler that sets it to 0 suppresses the
    ''' message box.
    ''' </summary>
    Private Sub CheckErrorEvent()
        Dim shouldDisplayMessage As Short = 1
        VB6DataEventDispatcher.Raise(Me, "Error", CShort(Err.Number), shouldDisplayMessage)
        If shouldDisplayMessage = 1 Then
            VB6Methods.MsgBox6(Err.Description, MsgBoxStyle.Critical, "Microsoft Visual Basic")
        End If
    End Sub
    ''' <summary>
    ''' Callers pass an action code that is forwarded unchanged to the Validate handler. After the
    ''' event, both values are read back. A zero action makes this return False, and the caller
    ''' abandons its operation. A non-zero save flag calls UpdateRecord first.
    ''' </summary>
    Private Function CheckValidateError(action As Integer, Optional forceSave As Boolean = False) As Boolean
        'test for pending changes before forwarding action
        'to the validate event when forceSave flag is set
        Dim shouldSaveChanges As Short = CShort(If(CheckPendingChanges() OrElse forceSave, 1, 0))
        Dim actionValue As Short = CShort(action)
        'can the record be saved if it has been modified?
        VB6DataEventDispatcher.Raise(Me, "Validate", actionValue, shouldSaveChanges)
        action = actionValue
        If shouldSaveChanges <> 0 Then UpdateRecord()
        Return action <> 0
    End Function
    ''' <summary>
    ''' Writes changed bound values into the current row. Nothing is written when there is no
    ''' recordset, the control or database is read-only, or the cursor sits on BOF/EOF with no edit
    ''' or add in progress.
    ''' </summary>
    Public Sub UpdateRecord()
        If Recordset Is Nothing OrElse [ReadOnly] Then Return

        ' Database may be Nothing when a recordset was assigned directly, so the updatable check
        ' is skipped in that case.
        If Database IsNot Nothing AndAlso Not Database.Updatable Then Return
        'exit if there are no records to edit
        If (Recordset.BOF OrElse Recordset.EOF) AndAlso Recordset.EditMode = 0 Then Return

        'put the row in editmode if necessary
        If Recordset.EditMode = 0 Then
            'make sure there are changes before editing the record
            If Not CheckPendingChanges() Then Return
            Recordset.Edit()
        End If

        ' Only controls with a field and a pending change are written; each written control has
        ' its change flag cleared so it isn't written twice.
        For Each boundCtrl In BoundControls
            If boundCtrl.DataField.Length = 0 OrElse Not boundCtrl.DataChanged Then Continue For
            Try
                Dim boundValue = boundCtrl.BoundValue
                If TypeOf boundValue Is Exception Then
                    'the bound control couldn't display the data or refused the new value because of
                    'incompatible data format
                    Continue For
                End If
                ' Field names come from the bound control's DataField; an unknown name or a
                ' rejected value throws into the Catch below.
                Recordset.Fields(boundCtrl.DataField).Value = boundValue
                If boundCtrl.DataField.Length > 0 Then boundCtrl.DataChanged = False
            Catch
                ' A value the field refuses raises the Error event, and the row is not written without it.
                CheckErrorEvent()
                Exit Sub
            End Try
        Next

        ' EditMode is non-zero both after Edit above and after an earlier AddNew, so new rows are
        ' committed here as well.
        If Recordset.EditMode <> 0 Then Recordset.Update(1, False)
    End Sub
    ''' <summary>
    ''' Single handler for all four move buttons; the sender decides which move runs, and each move
    ''' is preceded by its own Validate action code.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As EventArgs) Handles btnMoveFirst.Click, btnMoveLast.Click, btnMoveNext.Click, btnMovePrevious.Click
        If Recordset Is Nothing Then Exit Sub 'data violation error

        Try
            ' With an empty recordset only Next with EOFAction set to add-new may go on, because
            ' that path can create the first row.
            If Recordset.BOF AndAlso Recordset.EOF AndAlso (sender IsNot btnMoveNext OrElse EOFAction <> VBRUN.DataEOFConstants.vbAddNew) Then Exit Sub
            If sender Is btnMoveFirst Then
                If Not CheckValidateError(1) Then Exit Sub

                Recordset.MoveFirst()
                RecordPointer = 0
            ElseIf sender Is btnMovePrevious Then
                If Not CheckValidateError(2) Then Exit Sub

                Recordset.MovePrevious()
                ' RecordPointer is kept in step with the cursor by hand; its setter clamps it to
                ' the range -1 through RecordCount.
                RecordPointer -= 1
                ' With BOFAction 0, stepping past the first row returns to it, so the controls
                ' never show the BOF position.
                If Recordset.BOF AndAlso BOFAction = 0 Then
                    Recordset.MoveFirst()
                    RecordPointer = 0
                End If
            ElseIf sender Is btnMoveNext Then
                If Not CheckValidateError(3) Then Exit Sub

                ' At EOF already, MoveNext is not called again, but the EOFAction handling below
                ' still runs.
                If Not Recordset.EOF Then
                    Recordset.MoveNext()
                    RecordPointer += 1
                End If
                If Recordset.EOF Then
                    If EOFAction = 0 Then
                        Recordset.MoveLast(0)
                        ' RecordCount is used after MoveLast so the pointer lands on the last
                        ' index; for example, with 10 rows it becomes 9.
                        RecordPointer = Recordset.RecordCount - 1
                    ElseIf EOFAction = VBRUN.DataEOFConstants.vbAddNew Then
                        ' Adding a row is a second, separate Validate step with its own action
                        ' code, after the one for the move.
                        If Not CheckValidateError(5) Then Exit Sub

                        Recordset.AddNew()
                    End If
                End If
            ElseIf sender Is btnMoveLast Then
                If Not CheckValidateError(4) Then Exit Sub

                Recordset.MoveLast(0)
                RecordPointer = Recordset.RecordCount - 1
            End If

            ' Controls, the Reposition event and button states are refreshed only after a move
            ' that reached this point; an early Exit Sub leaves them as they were.
            UpdateControls()

            VB6EventDispatcher.Raise(Me, "Reposition")

            btnMovePrevious.Enabled = Not Recordset.BOF
            ' During an add, Next stays enabled even at EOF.
            btnMoveNext.Enabled = Not Recordset.EOF OrElse Recordset.EditMode = 2 '<= adEditAdd
        Catch
            CheckErrorEvent()
        End Try
    End Sub
    ''' <summary>
    ''' Each bound control is updated in its own Try, so one control that can't take its value
    ''' doesn't stop the rest.
    ''' </summary>
    Public Sub UpdateControls()
        'update the display in the controls
        If Recordset Is Nothing Then Exit Sub

        For Each boundCtrl In BoundControls
            Try
                UpdateBoundControl(boundCtrl)
            Catch
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Used by the Recordset_* wrappers, which want Reposition raised after the display is
    ''' refreshed.
    ''' </summary>
    Public Sub UpdateControls(raiseRepositionEvent As Boolean)
        UpdateControls()
        If raiseRepositionEvent Then VB6EventDispatcher.Raise(Me, "Reposition")
    End Sub
    ''' <summary>
    ''' Starts an OLE drag with the control itself as the source and no data object.
    ''' </summary>
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub
    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub
    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub
    ''' <summary>
    ''' DragLeave supplies no DragEventArgs, so an empty one is built to pass the leave state on to
    ''' the OLE handlers.
    ''' </summary>
    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        Dim dragArgs As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(dragArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub
    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub
    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub
    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub
    'properties for the VB6 DataControl ========================================================================================
#Region "Group: VB6 DataControl"
    ''' <summary>
    ''' Validate runs with the save flag forced on, so edits to the current row are saved before the
    ''' new row is added.
    ''' </summary>
    Public Sub Recordset_AddNew()
        If Not CheckValidateError(5, True) Then Exit Sub

        Recordset.AddNew()
        UpdateControls(True)
    End Sub
    ''' <summary>
    ''' Cancelling discards the edit or add, so the controls are reloaded to show the row's stored
    ''' values again; no Validate or Reposition is raised.
    ''' </summary>
    Public Sub Recordset_CancelUpdate(Optional updateType As Integer = 1)
        Recordset.CancelUpdate(updateType)
        UpdateControls()
    End Sub
    ''' <summary>
    ''' The Find wrappers all pass the same action code to Validate, save pending edits first, and
    ''' raise Reposition after moving; RecordPointer is not changed because the row found is not
    ''' known by index.
    ''' </summary>
    Public Sub Recordset_FindFirst(criteria As String)
        If Not CheckValidateError(8, True) Then Exit Sub

        Recordset.FindFirst(criteria)
        UpdateControls(True)
    End Sub
    Public Sub Recordset_FindLast(criteria As String)
        If Not CheckValidateError(8, True) Then Exit Sub

        Recordset.FindLast(criteria)
        UpdateControls(True)
    End Sub
    Public Sub Recordset_FindNext(criteria As String)
        If Not CheckValidateError(8, True) Then Exit Sub

        Recordset.FindNext(criteria)
        UpdateControls(True)
    End Sub
    Public Sub Recordset_FindPrevious(criteria As String)
        If Not CheckValidateError(8, True) Then Exit Sub

        Recordset.FindPrevious(criteria)
        UpdateControls(True)
    End Sub
    ''' <summary>
    ''' The pointer is moved by the row offset only when no start bookmark is given; counting from a
    ''' bookmark makes the new index unknown. For example, Move(3) from pointer 2 gives 5, clamped
    ''' to RecordCount.
    ''' </summary>
    Public Sub Recordset_Move(rows As Integer, Optional startBookmark As Object = Nothing)
        If Not CheckValidateError(15, True) Then Exit Sub

        Recordset.Move(rows, startBookmark)

        If startBookmark Is Nothing Then RecordPointer += rows

        UpdateControls(True)
    End Sub
    ''' <summary>
    ''' Each Move wrapper validates with a forced save, moves the cursor, updates RecordPointer, and
    ''' raises Reposition after refreshing controls.
    ''' </summary>
    Public Sub Recordset_MoveFirst()
        If Not CheckValidateError(1, True) Then Exit Sub

        Recordset.MoveFirst()
        RecordPointer = 0
        UpdateControls(True)
    End Sub
    Public Sub Recordset_MoveLast()
        If Not CheckValidateError(4, True) Then Exit Sub

        Recordset.MoveLast(0)
        RecordPointer = Recordset.RecordCount - 1
        UpdateControls(True)
    End Sub
    Public Sub Recordset_MoveNext()
        If Not CheckValidateError(3, True) Then Exit Sub

        Recordset.MoveNext()
        RecordPointer += 1
        UpdateControls(True)
    End Sub
    Public Sub Recordset_MovePrevious()
        If Not CheckValidateError(2, True) Then Exit Sub

        Recordset.MovePrevious()
        RecordPointer -= 1
        UpdateControls(True)
    End Sub
    ''' <summary>
    ''' Pending edits are written without raising Validate before switching to the next result set.
    ''' </summary>
    Public Function Recordset_NextRecordset() As Boolean
        UpdateRecord()
        Dim result = Recordset.NextRecordset()
        UpdateControls(True)
        Return result
    End Function
    ''' <summary>
    ''' When no query def is given, Missing.Value is passed so the COM call treats the argument as
    ''' omitted; the pointer restarts at 0 because a requery returns to the first row.
    ''' </summary>
    Public Sub Recordset_Requery(Optional nextQueryDef As Object = Nothing)
        If Not CheckValidateError(19, True) Then Exit Sub

        If nextQueryDef Is Nothing Then
            Recordset.Requery(Reflection.Missing.Value)
        Else
            Recordset.Requery(nextQueryDef)
        End If
        RecordPointer = 0
        UpdateControls(True)
    End Sub
    ''' <summary>
    ''' Pending edits are saved without raising Validate; every key, supplied or not, goes through
    ''' FixMissing before reaching Seek.
    ''' </summary>
    Public Sub Recordset_Seek(comparison As String, key1 As Object, Optional key2 As Object = Nothing, Optional key3 As Object = Nothing, Optional key4 As Object = Nothing, Optional key5 As Object = Nothing, Optional key6 As Object = Nothing, Optional key7 As Object = Nothing, Optional key8 As Object = Nothing, Optional key9 As Object = Nothing, Optional key10 As Object = Nothing, Optional key11 As Object = Nothing, Optional key12 As Object = Nothing, Optional key13 As Object = Nothing)
        UpdateRecord()

        Recordset.Seek(comparison, Functions.FixMissing(key1), Functions.FixMissing(key2), Functions.FixMissing(key3), Functions.FixMissing(key4), Functions.FixMissing(key5),
                       Functions.FixMissing(key6), Functions.FixMissing(key7), Functions.FixMissing(key8), Functions.FixMissing(key9), Functions.FixMissing(key10), Functions.FixMissing(key11),
                       Functions.FixMissing(key12), Functions.FixMissing(key13))

        UpdateControls(True)
    End Sub
    ''' <summary>
    ''' Saving is the whole job here: the forced save flag makes CheckValidateError call
    ''' UpdateRecord unless the Validate handler clears it.
    ''' </summary>
    Public Sub Recordset_Update()
        If Not CheckValidateError(6, True) Then Exit Sub

        UpdateControls(True)
    End Sub
    ''' <summary>
    ''' The flag is cleared before Reposition is raised here, so FirePendingReposition won't raise a
    ''' second one for the same refresh.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        EnableMoveButtons(Recordset)
        If Recordset IsNot Nothing Then
            _repositionPending = False
            VB6EventDispatcher.Raise(Me, "Reposition")
        End If
    End Sub
#End Region
#Region "Group: Default Value"
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.Appearance)>
    <Obsolete("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.")>
    Public Property Appearance As VB6AppearanceConstants
        Get
            ' Always reports ThreeD; setting any other value goes to UnsupportedMember.
            Return VB6AppearanceConstants.ThreeD
        End Get
        Set
            If value <> VB6AppearanceConstants.ThreeD Then VB6Errors.UnsupportedMember(Me, "A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.")
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontBold As Boolean
        Get
            ' The Font* properties read from the control's current Font. Name and size setters
            ' build a new Font only when the value actually differs, keeping the other two
            ' attributes.
            Return Font.Bold
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontItalic As Boolean
        Get
            Return Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontName As String
        Get
            Return Font.Name
        End Get
        Set(value As String)
            If value <> FontName Then Font = New Font(value, Font.Size, Font.Style)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontSize As Single
        Get
            Return Font.Size
        End Get
        Set(value As Single)
            If value <> FontSize Then Font = New Font(Font.Name, value, Font.Style)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontStrikethru As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontUnderline As Boolean
        Get
            Return Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property
    <Browsable(True), Category("Appearance"), DefaultValue(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Localizable(True)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property
#End Region
#Region "Group: Data"
    ''' <summary>
    ''' Controls what Button_Click does past the first row: value 0 returns to the first row.
    ''' </summary>
    Private _BOFAction As VBRUN.DataBOFconstants = VBRUN.DataBOFconstants.vbMoveFirst
    Private WithEvents _parentForm As VB6Form
    <Category("Data")> <DefaultValue(VBRUN.DataBOFconstants.vbMoveFirst)>
    Public Property BOFAction As VBRUN.DataBOFconstants
        Get
            Return _BOFAction
        End Get
        Set(value As VBRUN.DataBOFconstants)
            _BOFAction = value
        End Set
    End Property
    Private _connect As String = ""
    <Category("Data")> <DefaultValue("")>
    Public Property Connect As String
        Get
            Return _connect
        End Get
        Set(value As String)
            ' Changing the connect string drops the open database and recordset, so they are
            ' reopened with the new value on next use.
            If _connect <> value Then CloseTheRecordset()
            _connect = value
        End Set
    End Property
    Private _database As DAODatabase
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Database As DAODatabase
        Get
            Return _database
        End Get
        Set(ByVal value As DAODatabase)
            ' Assigning a different database closes the current recordset too, since it belongs to
            ' the old database.
            If _database IsNot value Then CloseTheRecordset()
            _database = value
        End Set
    End Property
    Private _databaseName As String = ""
    <Category("Data")> <DefaultValue("")>
    Public Property DatabaseName As String
        Get
            Return _databaseName
        End Get
        Set(ByVal value As String)
            If _databaseName <> value Then CloseTheRecordset()
            _databaseName = value
        End Set
    End Property
    Private _DefaultCursorType As VBRUN.DefaultCursorTypeConstants = VBRUN.DefaultCursorTypeConstants.vbUseDefaultCursor
    <Category("Data")> <DefaultValue(VBRUN.DefaultCursorTypeConstants.vbUseDefaultCursor)>
    Public Property DefaultCursorType As VBRUN.DefaultCursorTypeConstants
        Get
            Return _DefaultCursorType
        End Get
        Set(ByVal value As VBRUN.DefaultCursorTypeConstants)
            _DefaultCursorType = value
        End Set
    End Property
    Private _DefaultType As Short = 2
    <Category("Data")> <DefaultValue(2S)>
    Public Property DefaultType As Short
        Get
            Return _DefaultType
        End Get
        Set(ByVal value As Short)
            _DefaultType = value
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property EditMode As Integer
        Get
            ' The getter may try to open the recordset; 0 is returned when none could be opened.
            If Recordset IsNot Nothing Then Return Recordset.EditMode Else Return 0
        End Get
    End Property
    ''' <summary>
    ''' Controls what Button_Click does past the last row: value 0 returns to the last row, and
    ''' add-new starts a new record.
    ''' </summary>
    Private _EOFAction As VBRUN.DataEOFConstants = VBRUN.DataEOFConstants.vbMoveLast
    <Category("Data")> <DefaultValue(VBRUN.DataEOFConstants.vbMoveLast)>
    Public Property EOFAction As VBRUN.DataEOFConstants
        Get
            Return _EOFAction
        End Get
        Set(ByVal value As VBRUN.DataEOFConstants)
            _EOFAction = value
        End Set
    End Property
    Private _Exclusive As Boolean
    <Category("Data")> <DefaultValue(False)>
    Public Property Exclusive As Boolean 'ODBCDirect only
        Get
            Return _Exclusive
        End Get
        Set(ByVal Value As Boolean)
            _Exclusive = Value
        End Set
    End Property
    Private _IgnoreConnect As Boolean
    <Category("Data")> <DefaultValue(False)>
    Public Property IgnoreConnect As Boolean
        Get
            Return _IgnoreConnect
        End Get
        Set(value As Boolean)
            _IgnoreConnect = value
        End Set
    End Property
    Private _options As Short
    <Category("Data")> <DefaultValue(0S)>
    Public Property Options As Short
        Get
            Return _options
        End Get
        Set(ByVal value As Short)
            _options = value
            ' Bit 4 of Options also sets ReadOnly, so writing Options overrides an earlier
            ' ReadOnly setting; for example, Options = 4 makes the control read-only and Options =
            ' 0 clears it.
            [ReadOnly] = (value And 4S) = 4S
        End Set
    End Property
    Private _Password As String = ""
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Password As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property
    Private _ReadOnly As Boolean
    <Category("Data")> <DefaultValue(False)>
    Public Property [ReadOnly] As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            _ReadOnly = Value
        End Set
    End Property
    Private _recordPointer As Integer
    Public Property RecordPointer As Integer
        Get
            Return _recordPointer
        End Get
        Set(ByVal value As Integer)
            ' Returns before clamping when the value is unchanged. Otherwise the value is limited
            ' to -1 through RecordCount; with 5 rows, setting 7 stores 5 and setting -3 stores -1.
            If _recordPointer = value Then Exit Property

            _recordPointer = value
            ' Reading Recordset here can open it lazily if it is not yet open.
            Dim rowCount = Recordset.RecordCount

            If _recordPointer < -1 Then
                _recordPointer = -1
            ElseIf _recordPointer > rowCount Then
                _recordPointer = rowCount
            End If
        End Set
    End Property
    Private _recordset As DAORecordset
    ''' <summary>
    ''' An empty recordset (BOF and EOF both true) or no recordset disables all four buttons.
    ''' Otherwise Previous follows BOF, and Next follows EOF unless EOFAction allows adding.
    ''' </summary>
    Private Sub EnableMoveButtons(rs As DAORecordset)
        If rs Is Nothing OrElse rs.BOF AndAlso rs.EOF Then
            btnMoveFirst.Enabled = False
            btnMovePrevious.Enabled = False
            btnMoveNext.Enabled = False
            btnMoveLast.Enabled = False
        Else
            btnMoveFirst.Enabled = True
            btnMovePrevious.Enabled = Not rs.BOF
            btnMoveNext.Enabled = Not rs.EOF OrElse EOFAction = VBRUN.DataEOFConstants.vbAddNew
            btnMoveLast.Enabled = True
        End If
    End Sub
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Recordset As DAORecordset
        Get
            ' Lazy open: the first read after a close or a settings change calls
            ' CreateTheRecordset. The result can still be Nothing if opening was skipped or
            ' failed.
            If _recordset Is Nothing Then CreateTheRecordset()
            Return _recordset
        End Get
        Set(ByVal value As DAORecordset)
            If _recordset Is value Then Exit Property

            ' CloseTheRecordset also closes and clears the database, so assigning a recordset
            ' directly leaves Database as Nothing.
            CloseTheRecordset()
            _recordset = value
            If value IsNot Nothing Then VB6EventDispatcher.Raise(Me, "Reposition")
            UpdateControls()
            EnableMoveButtons(value)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Recordset_AbsolutePosition As Integer
        Get
            Return Recordset.AbsolutePosition
        End Get
        Set(value As Integer)
            ' Moving by absolute or percent position and by bookmark each validate first with
            ' their own action codes, so a handler can veto the jump.
            If Not CheckValidateError(29, True) Then Exit Property

            Recordset.AbsolutePosition = value
            UpdateControls(True)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Recordset_Bookmark As Byte()
        Get
            Return Recordset.Bookmark
        End Get
        Set(value As Byte())
            If Not CheckValidateError(9, True) Then Exit Property

            Recordset.Bookmark = value
            UpdateControls(True)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Recordset_Filter As String
        Get
            Return Recordset.Filter
        End Get
        Set(value As String)
            ' Filter and Sort save pending edits without Validate and refresh the controls, but
            ' raise no Reposition event.
            UpdateRecord()
            Recordset.Filter = value
            UpdateControls()
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Recordset_PercentPosition As Single
        Get
            Return Recordset.PercentPosition
        End Get
        Set(value As Single)
            If Not CheckValidateError(28, True) Then Exit Property

            Recordset.PercentPosition = value
            UpdateControls(True)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Recordset_Sort As String
        Get
            Return Recordset.Sort
        End Get
        Set(value As String)
            UpdateRecord()
            Recordset.Sort = value
            UpdateControls()
        End Set
    End Property
    Private _RecordsetType As Short = 1
    <Category("Data")> <DefaultValue(1S)>
    Public Property RecordsetType As Short
        Get
            Return _RecordsetType
        End Get
        Set(ByVal value As Short)
            _RecordsetType = value
        End Set
    End Property
    Private _recordSource As String = ""
    <Category("Data")> <DefaultValue("")>
    Public Property RecordSource As String
        Get
            Return _recordSource
        End Get
        Set(ByVal value As String)
            ' A new record source drops the open recordset and database so the next access queries
            ' the new source.
            If _recordSource <> value Then CloseTheRecordset()
            _recordSource = value
        End Set
    End Property
    ''' <summary>
    ''' Lets the base class work with the recordset as a plain object; values that are not DAO
    ''' recordsets are stored as Nothing.
    ''' </summary>
    Protected Overrides Property UnderlyingRecordset As Object
        Get
            Return Recordset
        End Get
        Set(value As Object)
            Recordset = TryCast(value, DAORecordset)
        End Set
    End Property
    Private _UserName As String = ""
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property UserName As String
        Get
            Return _UserName
        End Get
        Set(ByVal Value As String)
            _UserName = Value
        End Set
    End Property
    Private _repositionPending As Boolean
    ''' <summary>
    ''' Raises the Reposition deferred by CreateTheRecordset only once, then clears the flag.
    ''' </summary>
    Friend Overrides Sub FirePendingReposition()
        If Not _repositionPending Then Return
        _repositionPending = False
        VB6EventDispatcher.Raise(Me, "Reposition")
    End Sub
    ''' <summary>
    ''' Matches "ODBC;" in any letter case at a word boundary, so "odbc;DSN=Sales" matches but
    ''' "MYODBC;" does not.
    ''' </summary>
    Private Function IsOdbcDatabase() As Boolean
        Return Regex.IsMatch(Connect, "\bODBC;", RegexOptions.IgnoreCase)
    End Function
    ''' <summary>
    ''' At BOF or EOF the control receives Nothing and is shown blank. The change flag is reset
    ''' afterwards so loading a value is not mistaken for a user edit.
    ''' </summary>
    Protected Overrides Sub UpdateBoundControl(ctrl As IVB6BoundControl)
        If Recordset Is Nothing OrElse ctrl.DataField.Length = 0 Then Return

        Dim value As Object = Nothing

        'fields with file format can be accessed when the record in edit, which
        'could result in an error
        If Not Recordset.BOF AndAlso Not Recordset.EOF AndAlso ctrl.DataField.Length > 0 Then
            value = Recordset.Fields(ctrl.DataField).Value
        End If

        ctrl.BoundValue = value
        If ctrl.DataField.Length > 0 Then ctrl.DataChanged = False
    End Sub
    Protected Overrides Sub UpdateDataSource(ctrl As IVB6BoundControl)
    End Sub
#End Region
#Region "Group: Database"
    Private _mouseIcon As Icon
    <Browsable(False), DefaultValue(GetType(Icon), Nothing)> <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property MouseIcon As Global.System.Drawing.Icon
        Get
            Return _mouseIcon
        End Get
        Set(value As Global.System.Drawing.Icon)
            ' The cursor is applied with the stored pointer before the new icon is saved;
            ' MousePointer does the same with the stored icon.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property
    Private _mousePointer As VBRUN.MousePointerConstants
    <Browsable(False), DefaultValue(VBRUN.MousePointerConstants.vbDefault)>
    Public Property MousePointer As Global.VBLibrary.VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(value As Global.VBLibrary.VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property
    Private _oleDropMode As VBRUN.OLEDropConstants
    <Category("Behavior"), DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), Localizable(True)>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' Dropping is enabled on the control for any drop mode other than none.
            AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
#End Region
#Region "Group: General"
    Public Event Reposition As VB6EventHandler
    Public Shadows Event Resize As VB6EventHandler
    Public Event [Error] As VB6DataEventHandler
    Public Shadows Event Validate As VB6DataEventHandler
#End Region
End Class
