' Emulates the MSFlexGrid control on top of a nested DataGridView subclass that fills the control.
' The outer class keeps the flex cursor (Row, Col) and the selection anchor (RowSel, ColSel) in
' its own fields. It maps flex properties onto DataGridView cells, columns and rows, converting
' sizes between pixels and twips. The inner grid calls back into the outer class: its cell
' enter/leave, current-cell, click and mouse-move overrides raise flex events and update the
' cursor. Its formatting and painting overrides imitate merged cells by blanking repeated values
' and dropping borders. Fixed rows and columns are frozen and tinted with the header colors, and
' when set during designer initialization they are applied once at EndInit.
Imports Microsoft.VisualBasic.Compatibility

<System.ComponentModel.DefaultEvent("Click")> _
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.DataGridView))> _
<System.ComponentModel.ToolboxItem(True)> _
<VB6Object("MSFlexGridLib.MSFlexGrid", DefaultMember:="Text")> _
Partial Public Class VB6MSFlexGrid
    Inherits VB6Control
    Implements System.ComponentModel.ISupportInitialize

    ''' <summary>
    ''' Inner grid that holds a back reference to the owning flex control, so grid notifications can
    ''' be turned into flex events and the merge settings can be read while formatting and painting.
    ''' </summary>
    Private Class CustomDataGridView
        Inherits System.Windows.Forms.DataGridView

        ''' <summary>
        ''' The owning control; the overrides below read its MergeCells, FixedRows, FixedCols and
        ''' row-first cell indexer, and update its cursor and mouse fields.
        ''' </summary>
        Private ReadOnly _obj As VB6MSFlexGrid
        Public Sub New(ByVal obj As VB6MSFlexGrid)
            _obj = obj
        End Sub
        ''' <summary>
        ''' Two cells count as equal for merging only when their values pass NotNUllEquals, so null
        ''' or empty cells never merge.
        ''' </summary>
        Private Shared Function EqualsCell(ByVal a As DataGridViewCell, ByVal b As DataGridViewCell) As Boolean
            Return NotNUllEquals(a.Value, b.Value)
        End Function
        ''' <summary>
        ''' Images are compared by their PNG encodings rendered as Base64 text, so two distinct
        ''' Image objects with the same encoded content compare equal where reference equality would
        ''' not.
        ''' </summary>
        Private Shared Function EqualsImage(ByVal a As Image, ByVal b As Image) As Boolean
            Dim ms As New IO.MemoryStream()
            Dim strA As String
            Dim strB As String
            a.Save(ms, Imaging.ImageFormat.Png)
            strA = Convert.ToBase64String(ms.ToArray())
            ms.Position = 0
            b.Save(ms, Imaging.ImageFormat.Png)
            strB = Convert.ToBase64String(ms.ToArray())
            Return String.Equals(strA, strB, StringComparison.Ordinal)
        End Function
        ''' <summary>
        ''' True when the cell repeats the value of its left neighbour in the same row, which
        ''' suppresses its text and left border. Column 0 has no left neighbour, and the
        ''' flexMergeRestrictColumns setting turns this horizontal check off entirely.
        ''' </summary>
        Private Function EqualsLeftCell(ByVal columnIndex As Integer, ByVal rowIndex As Integer) As Boolean
            Return (_obj.MergeCells <> MSFlexGridLib.MergeCellsSettings.flexMergeRestrictColumns) AndAlso (columnIndex > 0) AndAlso EqualsCell(Me(columnIndex, rowIndex), Me(columnIndex - 1, rowIndex))
        End Function
        ''' <summary>
        ''' Vertical counterpart of EqualsLeftCell: it compares with the cell above, never for row
        ''' 0, and is disabled under flexMergeRestrictRows.
        ''' </summary>
        Private Function EqualsTopCell(ByVal columnIndex As Integer, ByVal rowIndex As Integer) As Boolean
            Return (_obj.MergeCells <> MSFlexGridLib.MergeCellsSettings.flexMergeRestrictRows) AndAlso (rowIndex > 0) AndAlso EqualsCell(Me(columnIndex, rowIndex), Me(columnIndex, rowIndex - 1))
        End Function
        ''' <summary>
        ''' Returns False when either side is null, and for two strings also when either is empty,
        ''' so blank cells never merge even with each other: "A" and "A" match, "" and "" do not. A
        ''' pair of images goes through EqualsImage, and any other pair falls back to Object.Equals.
        ''' </summary>
        Private Shared Function NotNUllEquals(ByVal a As Object, ByVal b As Object) As Boolean
            Dim stringA As String
            Dim stringB As String
            Dim imageA As Image
            Dim imageB As Image
            If ((a Is Nothing) OrElse (b Is Nothing)) Then
                Return False
            End If
            stringA = TryCast(a, String)
            stringB = TryCast(b, String)
            If ((stringA IsNot Nothing) AndAlso (stringB IsNot Nothing)) Then
                Return (Not String.IsNullOrEmpty(stringA)) AndAlso (Not String.IsNullOrEmpty(stringB)) AndAlso (stringA = stringB)
            End If
            imageA = TryCast(a, Image)
            imageB = TryCast(b, Image)
            If ((imageA IsNot Nothing) AndAlso (imageB IsNot Nothing)) Then
                Return EqualsImage(imageA, imageB)
            End If
            Return a.Equals(b)
        End Function

        ''' <summary>
        ''' Raises the flex EnterCell event after the grid's own CellEnter handling has run.
        ''' </summary>
        Protected Overrides Sub OnCellEnter(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
            MyBase.OnCellEnter(e)
            _obj.OnEnterCell()
        End Sub
        ''' <summary>
        ''' Mirror of OnCellEnter for the flex LeaveCell event.
        ''' </summary>
        Protected Overrides Sub OnCellLeave(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
            MyBase.OnCellLeave(e)
            _obj.OnLeaveCell()
        End Sub
        ''' <summary>
        ''' Merged cells are drawn as runs by blanking every cell that repeats its upper or left
        ''' neighbour. For a column holding A, A, B, the second A shows empty text and only the
        ''' first carries the value. Stored values are compared, not formatted text, so blanking one
        ''' cell does not change the result for the cell after it.
        ''' </summary>
        Protected Overrides Sub OnCellFormatting(ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
            If (_obj.MergeCells <> MSFlexGridLib.MergeCellsSettings.flexMergeNever) Then
                If EqualsTopCell(e.ColumnIndex, e.RowIndex) OrElse EqualsLeftCell(e.ColumnIndex, e.RowIndex) Then
                    ' The replacement matches the type the cell displays, so non-text cells such
                    ' as image cells get Nothing rather than a string.
                    If e.DesiredType Is GetType(String) Then
                        e.Value = String.Empty
                    Else
                        e.Value = Nothing
                    End If
                    e.FormattingApplied = True
                End If
            End If
            MyBase.OnCellFormatting(e)
        End Sub
        ''' <summary>
        ''' Clicking a fixed cell acts like clicking a header. A click in a fixed row selects the
        ''' non-fixed cells of that column, and a click in a fixed column selects those of that row.
        ''' The owner's indexer takes (row, column), the reverse of DataGridView's own indexer.
        ''' </summary>
        Protected Overrides Sub OnCellMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
            'select cells in other fixed rows
            If (e.RowIndex < _obj.FixedRows) Then
                Me.ClearSelection()
                ' The cursor moves to the first non-fixed row, and Math.Max keeps it out of the
                ' fixed columns when a fixed corner cell was clicked.
                Me.CurrentCell = _obj(_obj.FixedRows, Math.Max(_obj.FixedCols, e.ColumnIndex))
                ' Selection is built only after CurrentCell is set. The resulting
                ' OnCurrentCellChanged assigns Row and Col, and their setters clear the grid's
                ' selection.
                For i As Integer = _obj.FixedRows To _obj.Rows - 1
                    _obj(i, e.ColumnIndex).Selected = True
                Next
            ElseIf (e.ColumnIndex < _obj.FixedCols) Then
                'select cells in other fixed columns
                Me.ClearSelection()
                ' Same as the fixed-row branch with rows and columns swapped; a click in a fixed
                ' corner cell never reaches here because the first branch takes it.
                Me.CurrentCell = _obj(Math.Max(_obj.FixedRows, e.RowIndex), _obj.FixedCols)
                For i As Integer = _obj.FixedCols To _obj.Cols - 1
                    _obj(e.RowIndex, i).Selected = True
                Next
            End If
            ' The owner is told about the click only after the grid has processed it and after any
            ' selection change above.
            MyBase.OnCellMouseClick(e)
            _obj.OnMouseClick(e)
        End Sub
        ''' <summary>
        ''' With merging on, each cell drops its bottom and right borders and draws a top or left
        ''' border only where its value differs from that neighbour. Every border line is therefore
        ''' drawn once, by the cell below or to the right, and vanishes inside a run of equal
        ''' values. For A over A, the lower A gets no top border and the two read as one block.
        ''' Sides that differ fall back to the grid's configured AdvancedCellBorderStyle.
        ''' </summary>
        Protected Overrides Sub OnCellPainting(ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
            If (_obj.MergeCells <> MSFlexGridLib.MergeCellsSettings.flexMergeNever) Then
                e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
                e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
                If EqualsTopCell(e.ColumnIndex, e.RowIndex) Then
                    e.AdvancedBorderStyle.Top = DataGridViewAdvancedCellBorderStyle.None
                Else
                    e.AdvancedBorderStyle.Top = AdvancedCellBorderStyle.Top
                End If
                If EqualsLeftCell(e.ColumnIndex, e.RowIndex) Then
                    e.AdvancedBorderStyle.Left = DataGridViewAdvancedCellBorderStyle.None
                Else
                    e.AdvancedBorderStyle.Left = AdvancedCellBorderStyle.Left
                End If
            End If
            MyBase.OnCellPainting(e)
        End Sub
        ''' <summary>
        ''' Fixed cells may never stay selected, whether by click, keyboard or SelectCells. Any cell
        ''' in a fixed row or column that becomes selected is deselected before the base event runs,
        ''' which keeps fixed rows and columns looking like headers.
        ''' </summary>
        Protected Overrides Sub OnCellStateChanged(ByVal e As System.Windows.Forms.DataGridViewCellStateChangedEventArgs)
            If ((e.StateChanged = Windows.Forms.DataGridViewElementStates.Selected) AndAlso (e.Cell IsNot Nothing)) Then
                With e.Cell
                    If (.ColumnIndex < _obj.FixedCols) OrElse (.RowIndex < _obj.FixedRows) Then
                        .Selected = False
                    End If
                End With
            End If
            MyBase.OnCellStateChanged(e)
        End Sub
        ''' <summary>
        ''' Keeps the owner's Row and Col in step with the grid's cursor; those setters also
        ''' collapse RowSel and ColSel onto the same cell and clear the grid's selection. A null
        ''' current cell leaves Row and Col unchanged, but RowColChange is still raised.
        ''' </summary>
        Protected Overrides Sub OnCurrentCellChanged(ByVal e As System.EventArgs)
            Dim cell As DataGridViewCell = Me.CurrentCell
            If (cell IsNot Nothing) Then
                _obj.Row = cell.RowIndex
                _obj.Col = cell.ColumnIndex
            End If
            MyBase.OnCurrentCellChanged(e)
            _obj.OnRowColChange()
        End Sub
        ''' <summary>
        ''' Forwards a double click anywhere on the grid to the owner after the grid's own handling.
        ''' </summary>
        Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            _obj.OnMouseDoubleClick(e)
        End Sub
        ''' <summary>
        ''' Writes straight into the backing fields of the owner's read-only MouseRow and MouseCol
        ''' auto-properties on every move. HitTest reports -1 for an index when the pointer is not
        ''' over a row or column, for example over empty background.
        ''' </summary>
        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim hit As HitTestInfo = HitTest(e.X, e.Y)
            _obj._MouseRow = hit.RowIndex
            _obj._MouseCol = hit.ColumnIndex
            MyBase.OnMouseMove(e)
        End Sub

    End Class

    ''' <summary>
    ''' True between BeginInit and EndInit. While it is set, FixedRows and FixedCols only store
    ''' their values, without range checks or styling, in case they are assigned before Rows and
    ''' Cols.
    ''' </summary>
    Private _intializing As Boolean

    ''' <summary>
    ''' Column and row indexes flagged through MergeCol and MergeRow; as sets, flagging an index
    ''' twice or unflagging one that was never flagged changes nothing.
    ''' </summary>
    Private _mergeCols As New HashSet(Of Integer)
    Private _mergeRows As New HashSet(Of Integer)

    ''' <summary>
    ''' The inner grid is created and docked as the only child here, but its layout defaults are set
    ''' in BeginInit.
    ''' </summary>
    Public Sub New()
        _dataGridView = New CustomDataGridView(Me)
        Me.Controls.Add(_dataGridView)
    End Sub
    ''' <summary>
    ''' Splits the item on tab characters, one value per column, so "a" &amp; vbTab &amp; "b" fills
    ''' the first two cells of the new row. The default index of -1 appends the row at the end; any
    ''' other index inserts it before the row currently at that position.
    ''' </summary>
    Public Sub AddItem(ByVal item As String, Optional ByVal index As Integer = -1)
        Dim values As String() = item.Split(vbTab)
        If (index = -1) Then
            _dataGridView.Rows.Add(values)
        Else
            _dataGridView.Rows.Insert(index, values)
        End If
    End Sub

    ''' <summary>
    ''' Starts designer initialization by suspending the inner grid's own initialization and raising
    ''' _intializing. It then sets flex-like defaults: a 2 by 2 grid with 17-pixel rows, no header
    ''' row or column, no user-added rows, no resizing and editing only from code. Property
    ''' assignments made after this call override these defaults before EndInit applies the fixed
    ''' styling.
    ''' </summary>
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        Dim dv = _dataGridView
        DirectCast(dv, System.ComponentModel.ISupportInitialize).BeginInit()
        _intializing = True

        dv.RowTemplate.Height = 17
        dv.AllowUserToAddRows = False
        dv.AllowUserToResizeColumns = False
        dv.AllowUserToResizeRows = False
        dv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        dv.Dock = DockStyle.Fill
        dv.EditMode = DataGridViewEditMode.EditProgrammatically
        dv.RowHeadersVisible = False
        dv.ColumnHeadersVisible = False
        dv.ColumnCount = 2
        dv.RowCount = 2
    End Sub
    ''' <summary>
    ''' Empties every cell, fixed cells included, by writing an empty string; the row and column
    ''' counts, sizes and styles are left as they are.
    ''' </summary>
    Public Sub Clear()
        For i As Integer = 0 To Rows - 1
            For j As Integer = 0 To Cols - 1
                Me(i, j).Value = String.Empty
            Next
        Next
    End Sub

    ''' <summary>
    ''' Applies the fixed styling that the FixedCols and FixedRows setters skipped during
    ''' initialization, using the final counts. It then clears _intializing so that later changes
    ''' take effect at once. The inner grid's EndInit comes last, after every fixed column and row
    ''' has been styled.
    ''' </summary>
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        For i As Integer = 0 To FixedCols - 1
            SetColFixed(_dataGridView.Columns(i), True)
        Next
        For i As Integer = 0 To FixedRows - 1
            SetRowFixed(_dataGridView.Rows(i), True)
        Next

        _intializing = False
        DirectCast(_dataGridView, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub
    ''' <summary>
    ''' Effective font of the current cell, falling back to the grid's default cell font when the
    ''' cell has no font of its own; the CellFont getters read their flags from it.
    ''' </summary>
    Private Function GetCurrentCellFont() As Font
        Dim cellFont As Font = CurrentCell.Style.Font
        If (cellFont Is Nothing) Then
            cellFont = _dataGridView.DefaultCellStyle.Font
        End If
        Return cellFont
    End Function
    ''' <summary>
    ''' Compares two rows by the columns Col to ColSel, left to right, as a flexSort setting says;
    ''' flexSortCustom asks the Compare event. The descending settings (even numbers) turn the
    ''' result round.
    ''' </summary>
    Private Function CompareRows(ByVal row1 As Integer, ByVal row2 As Integer, ByVal setting As MSFlexGridLib.SortSettings) As Integer
        ' A Short to match the ByRef Cmp argument of the Compare event, which writes the custom
        ' result into it.
        Dim result As Short
        ' The custom result is returned exactly as the handler left it, so the even-number
        ' descending rule at the end does not apply to it. A handler that does not touch Cmp
        ' yields 0, meaning the rows are equal.
        If setting = MSFlexGridLib.SortSettings.flexSortCustom Then
            RaiseEvent Compare(row1, row2, result)
            Return result
        End If
        ' Columns are compared in turn from the lower to the higher of Col and ColSel, and the
        ' first non-zero result decides; rows that are equal in every such column compare as 0.
        For c As Integer = Math.Min(Col, ColSel) To Math.Max(Col, ColSel)
            Dim a As String = CStr(Me(row1, c).Value), b As String = CStr(Me(row2, c).Value)
            Select Case setting
                Case MSFlexGridLib.SortSettings.flexSortGenericAscending, MSFlexGridLib.SortSettings.flexSortGenericDescending
                    ' Generic sorting compares numerically when both texts are numeric, and
                    ' otherwise as case-insensitive text. "10" against "9" gives 1 because 10 > 9,
                    ' whereas the string settings put "10" first because '1' precedes '9'.
                    ' Math.Sign reduces String.Compare's result to -1, 0 or 1 before it goes into
                    ' the Short.
                    result = If(IsNumeric(a) AndAlso IsNumeric(b), CDbl(a).CompareTo(CDbl(b)), Math.Sign(String.Compare(a, b, StringComparison.OrdinalIgnoreCase)))
                Case MSFlexGridLib.SortSettings.flexSortNumericAscending, MSFlexGridLib.SortSettings.flexSortNumericDescending
                    ' Val reads the leading number of each text and gives 0 when there is none, so
                    ' "abc" sorts as 0 and "12kg" as 12.
                    result = Val(a).CompareTo(Val(b))
                Case MSFlexGridLib.SortSettings.flexSortStringNoCaseAscending, MSFlexGridLib.SortSettings.flexSortStringNoCaseDescending
                    result = Math.Sign(String.Compare(a, b, StringComparison.OrdinalIgnoreCase))
                Case MSFlexGridLib.SortSettings.flexSortStringAscending, MSFlexGridLib.SortSettings.flexSortStringDescending
                    ' Case-sensitive comparison by character code, so "B" sorts before "a".
                    result = Math.Sign(String.CompareOrdinal(a, b))
            End Select
            If result <> 0 Then Exit For
        Next
        ' For example, a row holding 10 against one holding 9 gives 1 under generic ascending and
        ' -1 under generic descending, which moves the 10 row first.
        Return If(setting Mod 2 = 0, -result, result)
    End Function
    ''' <summary>
    ''' These raisers exist because an event can only be raised from its declaring class, so the
    ''' inner grid calls them to fire EnterCell, LeaveCell and RowColChange.
    ''' </summary>
    Private Sub OnEnterCell()
        RaiseEvent EnterCell()
    End Sub
    Private Sub OnLeaveCell()
        RaiseEvent LeaveCell()
    End Sub
    Private Sub OnRowColChange()
        RaiseEvent RowColChange()
    End Sub
    ''' <summary>
    ''' Removes the row at the given index from the grid's row collection; the rows after it move up
    ''' by one.
    ''' </summary>
    Public Sub RemoveItem(ByVal index As Integer)
        _dataGridView.Rows.RemoveAt(index)
    End Sub
    ''' <summary>
    ''' Selects the rectangle spanned by the cursor and the anchor in either direction. With Row 4,
    ''' Col 3, RowSel 2 and ColSel 1, rows 2 to 4 and columns 1 to 3 are selected. Earlier selection
    ''' is cleared first, and any fixed cells in the range deselect themselves through the inner
    ''' grid's OnCellStateChanged.
    ''' </summary>
    Private Sub SelectCells()
        _dataGridView.ClearSelection()
        For i As Integer = Math.Min(Row, RowSel) To Math.Max(Row, RowSel)
            For j As Integer = Math.Min(Col, ColSel) To Math.Max(Col, ColSel)
                Me(i, j).Selected = True
            Next
        Next
    End Sub
    ''' <summary>
    ''' Turns one FontStyle flag on or off for the current cell by giving its style a new Font
    ''' derived from the effective font; clearing Bold on a Bold|Italic font leaves Italic. When the
    ''' flag is already in the requested state, no new Font is created.
    ''' </summary>
    Private Sub SetCurrentCellFontStyle(ByVal mask As FontStyle, ByVal value As Boolean)
        Dim style As DataGridViewCellStyle = CurrentCell.Style
        Dim cellFont As Font = style.Font
        If (cellFont Is Nothing) Then cellFont = _dataGridView.DefaultCellStyle.Font
        Dim fStyle As FontStyle = cellFont.Style
        If value AndAlso ((fStyle And mask) = 0) Then
            style.Font = New Font(cellFont, fStyle Or mask)
        ElseIf (Not value) AndAlso ((fStyle And mask) <> 0) Then
            style.Font = New Font(cellFont, fStyle And Not mask)
        End If
    End Sub

    ''' <summary>
    ''' A fixed column takes the row headers' back color and is frozen so it stays in view during
    ''' horizontal scrolling. Unfixing restores the default cell back color and unfreezes it. The
    ''' callers apply this only to leading columns, so the frozen columns form one block at the
    ''' left.
    ''' </summary>
    Private Sub SetColFixed(ByVal column As DataGridViewColumn, ByVal value As Boolean)
        Dim style As DataGridViewCellStyle
        style = If(value, _dataGridView.RowHeadersDefaultCellStyle, _dataGridView.DefaultCellStyle)
        column.DefaultCellStyle.BackColor = style.BackColor
        column.Frozen = value
    End Sub
    ''' <summary>
    ''' Row counterpart of SetColFixed: a fixed row takes the column headers' back color and is
    ''' frozen against vertical scrolling.
    ''' </summary>
    Private Sub SetRowFixed(ByVal gridRow As DataGridViewRow, ByVal value As Boolean)
        Dim style As DataGridViewCellStyle
        style = If(value, _dataGridView.ColumnHeadersDefaultCellStyle, _dataGridView.DefaultCellStyle)
        gridRow.DefaultCellStyle.BackColor = style.BackColor
        gridRow.Frozen = value
    End Sub

    ''' <summary>
    ''' Wraps the control in a VB6Variant; the operator below unwraps one again, both through
    ''' VB6Variant's own conversion helpers.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6MSFlexGrid) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MSFlexGrid
        Return VB6Variant.ConvertToType(Of VB6MSFlexGrid)(var)
    End Operator

#Region "Events"
    ''' <summary>
    ''' Raised by CompareRows for each pair of row indexes when sorting with flexSortCustom; the
    ''' handler sets Cmp negative, zero or positive to order Row1 before, level with or after Row2.
    ''' </summary>
    Public Event Compare(ByVal Row1 As Integer, ByVal Row2 As Integer, ByRef Cmp As Short)
    Public Event EnterCell()
    Public Event LeaveCell()
    Public Event RowColChange()
    ''' <summary>
    ''' Shadows hides the inherited Scroll event of the same name.
    ''' </summary>
    Public Shadows Event Scroll()
    Public Event SelChange()
#End Region

#Region "Properties"

#Region "Appearance"
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property AllowBigSelection() As Boolean

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.AllowUserResizeSettings.flexResizeNone)> _
    Public Property AllowUserResizing() As MSFlexGridLib.AllowUserResizeSettings

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.AppearanceSettings.flex3D)> _
    Public Property Appearance() As MSFlexGridLib.AppearanceSettings

    <System.ComponentModel.Category("Appearance")> _
    Public Property BackColorBkg() As System.Drawing.Color

    <System.ComponentModel.Category("Appearance")> _
    Public Property BackColorFixed() As System.Drawing.Color

    <System.ComponentModel.Category("Appearance")> _
    Public Property BackColorSel() As System.Drawing.Color

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.BorderStyleSettings.flexBorderSingle)> _
    Public Shadows Property BorderStyle() As MSFlexGridLib.BorderStyleSettings

    ''' <summary>
    ''' Row-first indexer over the inner grid, whose own indexer takes the column first.
    ''' CurrentCell, SelectCells and the click handling all call it with (row, column). The setter
    ''' replaces the cell object itself, which is how CellPicture swaps in an image cell.
    ''' </summary>
    Default Friend Property Cell(ByVal rowIndex As Integer, ByVal columnIndex As Integer) As DataGridViewCell
        Get
            Return _dataGridView(columnIndex, rowIndex)
        End Get
        Set(ByVal value As DataGridViewCell)
            _dataGridView(columnIndex, rowIndex) = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellAlignment() As MSFlexGridLib.AlignmentSettings
        Get
            ' Alignment is read from and written to the current cell's own style through the
            ' FlexAlignment helpers, so it affects that one cell only.
            Return DataGridViewExtensions.FlexAlignment(CurrentCell.Style)
        End Get
        Set(ByVal value As MSFlexGridLib.AlignmentSettings)
            DataGridViewExtensions.FlexAlignment(CurrentCell.Style, value)
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellBackColor() As System.Drawing.Color
        Get
            Return CurrentCell.Style.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            CurrentCell.Style.BackColor = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellFontBold() As Boolean

        Get
            Return GetCurrentCellFont().Bold
        End Get
        Set(ByVal value As Boolean)
            SetCurrentCellFontStyle(FontStyle.Bold, value)
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellFontItalic() As Boolean
        Get
            Return GetCurrentCellFont().Italic
        End Get
        Set(ByVal value As Boolean)
            SetCurrentCellFontStyle(System.Drawing.FontStyle.Italic, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellFontName() As String

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellFontSize() As Single

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellFontStrikeThrough() As Boolean
        Get
            Return GetCurrentCellFont().Strikeout
        End Get
        Set(ByVal value As Boolean)
            SetCurrentCellFontStyle(FontStyle.Strikeout, value)
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellFontUnderline() As Boolean
        Get
            Return GetCurrentCellFont().Underline
        End Get
        Set(ByVal value As Boolean)
            SetCurrentCellFontStyle(FontStyle.Underline, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellFontWidth() As Single

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellForeColor() As System.Drawing.Color
        Get
            Return CurrentCell.Style.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            CurrentCell.Style.ForeColor = value
        End Set
    End Property

    Public ReadOnly Property CellHeight() As Integer
        Get
            ' Height of the visible part of the current cell in twips; GetCellDisplayRectangle
            ' returns an empty rectangle, and so 0, for a cell scrolled out of view.
            Return VB6Utils.PixelToTwipsY(_dataGridView.GetCellDisplayRectangle(Col, Row, True).Height)
        End Get
    End Property
    Public ReadOnly Property CellLeft() As Integer
        Get
            ' Like CellHeight, measured on the visible part of the current cell and converted to
            ' twips; CellTop and CellWidth below work the same way.
            Return VB6Utils.PixelToTwipsX(_dataGridView.GetCellDisplayRectangle(Col, Row, True).Left)
        End Get
    End Property
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellPicture() As Image
        Get
            Dim imageCell As DataGridViewImageCell
            ' Only an image cell yields a picture; a text cell reads as Nothing.
            imageCell = TryCast(CurrentCell, DataGridViewImageCell)
            If (imageCell IsNot Nothing) Then
                Return CType(imageCell.Value, Image)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Image)
            Dim imageCell As DataGridViewImageCell
            imageCell = TryCast(CurrentCell, DataGridViewImageCell)
            ' A cell that is not an image cell is first replaced by a new image cell at the cursor
            ' through CurrentCell's setter. Its NullValue is cleared so that an image cell holding
            ' no picture draws nothing instead of DataGridView's placeholder image.
            If (imageCell Is Nothing) Then
                imageCell = New DataGridViewImageCell()
                imageCell.Style.NullValue = Nothing
                Me.CurrentCell = imageCell
            End If
            imageCell.Value = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellPictureAlignment() As MSFlexGridLib.AlignmentSettings
        Get
            ' Pictures and text share the single alignment stored in the current cell's style.
            Return CellAlignment
        End Get
        Set(ByVal value As MSFlexGridLib.AlignmentSettings)
            CellAlignment = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property CellTextStyle() As MSFlexGridLib.TextStyleSettings

    Public ReadOnly Property CellTop() As Integer
        Get
            Return VB6Utils.PixelToTwipsY(_dataGridView.GetCellDisplayRectangle(Col, Row, True).Top)
        End Get
    End Property
    Public ReadOnly Property CellWidth() As Integer
        Get
            Return VB6Utils.PixelToTwipsX(_dataGridView.GetCellDisplayRectangle(Col, Row, True).Width)
        End Get
    End Property
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Clip() As String


    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Col() As Integer
        Get
            Return _col
        End Get
        Set(ByVal value As Integer)
            ' Moving the cursor resets the selection anchor to the same column and clears the
            ' grid's selection. To select a range, set Col before ColSel.
            _col = value
            _colSel = value
            _dataGridView.ClearSelection()
        End Set
    End Property
    Public Property ColAlignment(ByVal index As Integer) As MSFlexGridLib.AlignmentSettings
        Get
            ' Per-column alignment lives in the column's default cell style, so an alignment set
            ' on a single cell through CellAlignment still takes precedence there.
            Return DataGridViewExtensions.FlexAlignment(_dataGridView.Columns(index).DefaultCellStyle)
        End Get
        Set(ByVal value As MSFlexGridLib.AlignmentSettings)
            DataGridViewExtensions.FlexAlignment(_dataGridView.Columns(index).DefaultCellStyle, value)
        End Set
    End Property

    Public Property ColData(ByVal index As Integer) As Integer
        Get
            ' An arbitrary integer per column kept in the column's Tag; CInt turns a Tag that was
            ' never set (Nothing) into 0.
            Return CInt(_dataGridView.Columns(index).Tag)
        End Get
        Set(ByVal value As Integer)
            _dataGridView.Columns(index).Tag = value
        End Set
    End Property
    Public ReadOnly Property ColIsVisible(ByVal index As Integer) As Boolean
        Get
            Return _dataGridView.Columns(index).Visible
        End Get
    End Property
    ''' <summary>
    ''' The widths of the columns to the left, less the scrolled-off part for a non-fixed column.
    ''' </summary>
    Public ReadOnly Property ColPos(ByVal index As Integer) As Integer
        Get
            ' The sum accumulates in ColPos itself, the property's implicit return value, which
            ' starts at 0. Column widths of 1000 and 1500 twips give ColPos(2) = 2500 when nothing
            ' is scrolled. Hidden columns add 0 because ColWidth reports 0 for them.
            For i As Integer = 0 To index - 1
                ColPos += ColWidth(i)
            Next
            ' HorizontalScrollingOffset is in pixels and is converted to twips before it is
            ' subtracted.
            If index >= FixedCols Then ColPos -= VB6Utils.PixelToTwipsX(_dataGridView.HorizontalScrollingOffset)
        End Get
    End Property
    Public WriteOnly Property ColPosition(ByVal index As Integer) As Integer
        Set(ByVal value As Integer)

        End Set
    End Property
    <System.ComponentModel.Category("Misc")> _
    <System.ComponentModel.DefaultValue(2)> _
    Public Property Cols() As Integer
        Get
            ' The column count is the grid's own; lowering it drops the rightmost columns.
            Return _dataGridView.ColumnCount
        End Get
        Set(ByVal value As Integer)
            ' New columns sort automatically, which a column-select grid refuses: the mode is
            ' lifted while they are added and set again once they are not sortable.
            Dim mode As DataGridViewSelectionMode = _dataGridView.SelectionMode
            If mode = DataGridViewSelectionMode.FullColumnSelect Then _dataGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
            _dataGridView.ColumnCount = value
            If mode = DataGridViewSelectionMode.FullColumnSelect Then
                For Each column As DataGridViewColumn In _dataGridView.Columns
                    column.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                _dataGridView.SelectionMode = mode
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ColSel() As Integer
        Get
            Return _colSel
        End Get
        Set(ByVal value As Integer)
            ' Only an actual change reselects, and SelectCells rebuilds the whole range from the
            ' current Row and Col.
            If (_colSel <> value) Then
                _colSel = value
                SelectCells()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Widths are in twips. Setting 0 or less hides the column instead of sizing it, and a hidden
    ''' column reads back as 0, so ColWidth(i) = 0 round-trips. Any positive width shows the column
    ''' again.
    ''' </summary>
    Public Property ColWidth(ByVal index As Integer) As Integer
        Get
            Dim column As DataGridViewColumn = _dataGridView.Columns(index)
            If column.Visible Then
                Return VB6Utils.PixelToTwipsX(column.Width)
            End If
            Return 0
        End Get
        Set(ByVal value As Integer)
            Dim column As DataGridViewColumn = _dataGridView.Columns(index)
            column.Visible = value > 0
            If (column.Visible) Then
                column.Width = VB6Utils.TwipsToPixelX(value)
            End If
        End Set
    End Property

    Private Property CurrentCell() As DataGridViewCell
        Get
            ' The cell at the flex cursor, reached through the row-first Cell indexer; all the
            ' CellXxx properties act on it.
            Return Cell(Row, Col)
        End Get
        Set(ByVal value As DataGridViewCell)
            Cell(Row, Col) = value
        End Set
    End Property
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property DataGridView() As System.Windows.Forms.DataGridView
        Get
            Return _dataGridView
        End Get
    End Property
    <System.ComponentModel.Category("Misc")> _
    <System.ComponentModel.DefaultValue(GetType(Object), Nothing)> _
    Public Property DataSource() As Object
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.FillStyleSettings.flexFillSingle)> _
    Public Property FillStyle() As MSFlexGridLib.FillStyleSettings
    ''' <summary>
    ''' Reads the alignment from row 0 of the column but writes it to every fixed row of that
    ''' column, so with FixedRows at 0 the setter changes nothing.
    ''' </summary>
    Public Property FixedAlignment(ByVal index As Integer) As MSFlexGridLib.AlignmentSettings
        Get
            Return DataGridViewExtensions.FlexAlignment(Cell(0, index).Style)
        End Get
        Set(ByVal value As MSFlexGridLib.AlignmentSettings)
            For i As Integer = 0 To FixedRows - 1
                DataGridViewExtensions.FlexAlignment(Cell(i, index).Style, value)
            Next
        End Set
    End Property
    ''' <summary>
    ''' Starts at one fixed column, matching the DefaultValue attribute; EndInit styles that many
    ''' leading columns.
    ''' </summary>
    Private _fixedCols As Integer = 1
    <System.ComponentModel.Category("Misc")> _
    <System.ComponentModel.DefaultValue(1)> _
    Public Property FixedCols() As Integer
        Get
            Return _fixedCols
        End Get
        Set(ByVal value As Integer)
            ' Outside initialization the new count must stay below Cols, so at least one non-fixed
            ' column remains: with Cols 2, setting FixedCols to 2 throws. Going from 3 to 1, the
            ' first loop unfixes columns 2 and 1. Going from 1 to 3, the second loop fixes columns
            ' 1 and 2. At most one of the two loops has work to do.
            If (Not _intializing) Then
                If (value >= Cols) Then Throw New ArgumentOutOfRangeException()
                For i As Integer = _fixedCols - 1 To value Step -1
                    SetColFixed(_dataGridView.Columns(i), False)
                Next
                For i As Integer = _fixedCols To value - 1
                    SetColFixed(_dataGridView.Columns(i), True)
                Next
            End If
            _fixedCols = value
        End Set
    End Property

    Private _fixedRows As Integer = 1
    <System.ComponentModel.Category("Misc")> _
    <System.ComponentModel.DefaultValue(1)> _
    Public Property FixedRows() As Integer
        Get
            Return _fixedRows
        End Get
        Set(ByVal value As Integer)
            ' Same scheme as FixedCols, checked against Rows: FixedRows 2 needs at least 3 rows.
            If (Not _intializing) Then
                If (value >= Rows) Then Throw New ArgumentOutOfRangeException()
                For i As Integer = _fixedRows - 1 To value Step -1
                    SetRowFixed(_dataGridView.Rows(i), False)
                Next
                For i As Integer = _fixedRows To value - 1
                    SetRowFixed(_dataGridView.Rows(i), True)
                Next
            End If
            _fixedRows = value
        End Set
    End Property

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.FocusRectSettings.flexFocusLight)> _
    Public Property FocusRect() As MSFlexGridLib.FocusRectSettings

    <System.ComponentModel.Category("Appearance")> _
    Public Property ForeColorFixed() As System.Drawing.Color

    <System.ComponentModel.Category("Appearance")> _
    Public Property ForeColorSel() As System.Drawing.Color

    <System.ComponentModel.Category("Misc")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Property FormatString() As String

    <System.ComponentModel.Category("Appearance")> _
    Public Property GridColor() As System.Drawing.Color

    <System.ComponentModel.Category("Appearance")> _
    Public Property GridColorFixed() As System.Drawing.Color

    <System.ComponentModel.Category("Appearance")> _
    Public Property GridLines() As MSFlexGridLib.GridLineSettings

    <System.ComponentModel.Category("Appearance")> _
    Public Property GridLinesFixed() As MSFlexGridLib.GridLineSettings

    Private _GridLineWidth As Short
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(1)> _
    Public Property GridLineWidth() As Short
        Get
            Return _GridLineWidth
        End Get
        Set(ByVal value As Short)
            _GridLineWidth = value
        End Set
    End Property

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.HighLightSettings.flexHighlightAlways)> _
    Public Property HighLight() As MSFlexGridLib.HighLightSettings

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property LeftCol() As Integer

    ''' <summary>
    ''' Read by the inner grid on every cell format and paint. flexMergeNever turns merging off, and
    ''' each restrict setting disables one direction of the value comparison.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.MergeCellsSettings.flexMergeNever)> _
    Public Property MergeCells() As MSFlexGridLib.MergeCellsSettings
    ''' <summary>
    ''' Flags or unflags a column index in _mergeCols and reports whether it is flagged.
    ''' </summary>
    Public Property MergeCol(ByVal index As Integer) As Boolean
        Get
            Return _mergeCols.Contains(index)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                _mergeCols.Add(index)
            Else
                _mergeCols.Remove(index)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Row counterpart of MergeCol, kept in _mergeRows.
    ''' </summary>
    Public Property MergeRow(ByVal index As Integer) As Boolean
        Get
            Return _mergeRows.Contains(index)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                _mergeRows.Add(index)
            Else
                _mergeRows.Remove(index)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both this and MouseRow are read-only auto-properties whose backing fields the inner grid
    ''' updates on every mouse move; they hold -1 when the pointer is not over a column or row.
    ''' </summary>
    Public ReadOnly Property MouseCol() As Integer

    Public ReadOnly Property MouseRow() As Integer

    Public ReadOnly Property Picture() As Image

    <System.ComponentModel.Category("Misc")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.PictureTypeSettings.flexPictureColor)> _
    Public Property PictureType() As MSFlexGridLib.PictureTypeSettings

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property Redraw() As Boolean

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal value As Integer)
            ' As with Col, moving the cursor collapses RowSel onto it and clears the selection, so
            ' set Row before RowSel.
            _row = value
            _rowSel = value
            _dataGridView.ClearSelection()
        End Set
    End Property
    Public Property RowData(ByVal index As Integer) As Integer
        Get
            ' An integer kept in the row's Tag; a Tag that was never set reads as 0.
            Return CInt(_dataGridView.Rows(index).Tag)
        End Get
        Set(ByVal value As Integer)
            _dataGridView.Rows(index).Tag = value
        End Set
    End Property

    ''' <summary>
    ''' Same hide-on-zero rule as ColWidth, in twips: RowHeight(i) = 0 hides row i, and a hidden row
    ''' reads back as 0.
    ''' </summary>
    Public Property RowHeight(ByVal index As Integer) As Integer
        Get
            Dim gridRow As DataGridViewRow = _dataGridView.Rows(index)
            If gridRow.Visible Then
                Return VB6Utils.PixelToTwipsY(gridRow.Height)
            End If
            Return 0
        End Get
        Set(ByVal value As Integer)
            Dim gridRow As DataGridViewRow = _dataGridView.Rows(index)
            gridRow.Visible = value > 0
            If (gridRow.Visible) Then
                gridRow.Height = VB6Utils.TwipsToPixelY(value)
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property RowHeightMin() As Integer

    Public ReadOnly Property RowIsVisible(ByVal index As Integer) As Boolean
        Get
            Return _dataGridView.Rows(index).Visible
        End Get
    End Property

    Public ReadOnly Property RowPos(ByVal index As Integer) As Integer
        Get
            ' Summed into the implicit return value like ColPos; with rows 240 twips tall and no
            ' scrolling, RowPos(3) = 720.
            For i As Integer = 0 To index - 1
                RowPos += RowHeight(i)
            Next
            ' Fixed rows are frozen, so only later rows are shifted by the vertical scroll offset,
            ' converted from pixels.
            If index >= FixedRows Then RowPos -= VB6Utils.PixelToTwipsY(_dataGridView.VerticalScrollingOffset)
        End Get
    End Property

    Public WriteOnly Property RowPosition(ByVal index As Integer) As Integer
        Set(ByVal value As Integer)

        End Set
    End Property
    <System.ComponentModel.Category("Misc")> _
 <System.ComponentModel.DefaultValue(2)> _
    Public Property Rows() As Integer
        Get
            ' The row count lives in the grid; raising it appends empty rows at the end.
            Return _dataGridView.RowCount
        End Get
        Set(ByVal value As Integer)
            _dataGridView.RowCount = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property RowSel() As Integer
        Get
            Return _rowSel
        End Get
        Set(ByVal value As Integer)
            If (_rowSel <> value) Then
                _rowSel = value
                SelectCells()
            End If
        End Set
    End Property
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.ScrollBarsSettings.flexScrollBarBoth)> _
    Public Property ScrollBars() As MSFlexGridLib.ScrollBarsSettings
        Get
            ' Both enumerations are converted by their underlying numbers, so each flex setting
            ' maps to the ScrollBars member with the same value.
            Return CType(_dataGridView.ScrollBars, MSFlexGridLib.ScrollBarsSettings)
        End Get
        Set(ByVal value As MSFlexGridLib.ScrollBarsSettings)
            _dataGridView.ScrollBars = CType(value, System.Windows.Forms.ScrollBars)
        End Set
    End Property

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property ScrollTrack() As Boolean

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.SelectionModeSettings.flexSelectionFree)> _
    Public Property SelectionMode() As MSFlexGridLib.SelectionModeSettings
        Get
            ' Grid modes with no flex equivalent, such as the header-select modes, read back as
            ' flexSelectionFree.
            Select Case _dataGridView.SelectionMode
                Case DataGridViewSelectionMode.CellSelect
                    Return MSFlexGridLib.SelectionModeSettings.flexSelectionFree
                Case DataGridViewSelectionMode.FullRowSelect
                    Return MSFlexGridLib.SelectionModeSettings.flexSelectionByRow
                Case DataGridViewSelectionMode.FullColumnSelect
                    Return MSFlexGridLib.SelectionModeSettings.flexSelectionByColumn
                Case Else
                    Return MSFlexGridLib.SelectionModeSettings.flexSelectionFree
            End Select
        End Get
        Set(ByVal value As MSFlexGridLib.SelectionModeSettings)
            Select Case value
                Case MSFlexGridLib.SelectionModeSettings.flexSelectionFree
                    _dataGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                Case MSFlexGridLib.SelectionModeSettings.flexSelectionByRow
                    _dataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                Case MSFlexGridLib.SelectionModeSettings.flexSelectionByColumn
                    ' DataGridView refuses FullColumnSelect while any column is sortable, so every
                    ' column is made non-sortable first. Values not listed here leave the mode
                    ' unchanged.
                    For Each column As DataGridViewColumn In _dataGridView.Columns
                        column.SortMode = DataGridViewColumnSortMode.NotSortable
                    Next
                    _dataGridView.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
            End Select
        End Set
    End Property


    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public WriteOnly Property Sort() As Short
        Set(ByVal value As Short)
            ' The order is worked out before any row moves, so Compare sees the rows in place.
            Dim sorted As DataGridViewRow() = Enumerable.Range(FixedRows, Rows - FixedRows).OrderBy(Function(r) r, Comparer(Of Integer).Create(Function(r1, r2) CompareRows(r1, r2, CType(value, MSFlexGridLib.SortSettings)))).Select(Function(r) _dataGridView.Rows(r)).ToArray()
            ' Only the non-fixed rows were ordered, and OrderBy keeps rows that compare equal in
            ' their original order. Removing them and adding the array back appends them after the
            ' fixed rows in the new order. The array holds the row objects themselves, so each
            ' row's values, styles and Tag move with it.
            For Each gridRow As DataGridViewRow In sorted
                _dataGridView.Rows.Remove(gridRow)
            Next
            _dataGridView.Rows.AddRange(sorted)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Text() As String
        Get
            ' Text is TextMatrix at the cursor.
            Return Me.TextMatrix(Row, Col)
        End Get
        Set(ByVal value As String)
            Me.TextMatrix(Row, Col) = value
        End Set
    End Property

    Public Property TextArray(ByVal index As Integer) As String
        Get
            ' Cells are numbered row by row: with Cols 3, index 7 is row 2, column 1.
            Return TextMatrix(index \ Cols, index Mod Cols)
        End Get
        Set(ByVal value As String)
            TextMatrix(index \ Cols, index Mod Cols) = value
        End Set
    End Property

    Public Property TextMatrix(ByVal Row As Integer, ByVal Col As Integer) As String
        Get
            ' The arguments swap here because TextMatrix takes (Row, Col) while the grid's indexer
            ' takes (column, row). A cell that was never set reads back as Nothing.
            Return CType(_dataGridView(Col, Row).Value(), String)
        End Get
        Set(ByVal value As String)
            _dataGridView(Col, Row).Value = value
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.TextStyleSettings.flexTextFlat)> _
    Public Property TextStyle() As MSFlexGridLib.TextStyleSettings

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(MSFlexGridLib.TextStyleSettings.flexTextFlat)> _
    Public Property TextStyleFixed() As MSFlexGridLib.TextStyleSettings

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property TopRow() As Integer

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property WordWrap() As Boolean

#End Region


#End Region

    Private _oleDragMode As VBRUN.OLEDragConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    ''' <summary>
    ''' Cursor and selection anchor. The Row and Col setters move both a position and its anchor,
    ''' while RowSel and ColSel move only the anchor and reselect the block between the two.
    ''' </summary>
    Private _col As Integer
    Private _colSel As Integer
    Private _row As Integer
    Private _rowSel As Integer
End Class
