' Wraps a Windows Forms ListView behind the property, method and event surface of the MSComctlLib
' ListView, translating enumerations, twip coordinates and one-based indexes into their WinForms
' equivalents. The inner control is created in EndInit, or assigned through the ListView property,
' which also builds fresh ListItems and ColumnHeaders wrappers. Most properties read or write that
' inner control directly, so they need it to exist first. WinForms events arriving through the
' WithEvents field are turned into the VB6-style events by dispatcher classes, with cancel flags
' round-tripped as Short values. Sorting state lives in three fields and reaches the inner control
' as a ListViewSorter through SetSortingOrder whenever one of them changes after initialization.
Imports System.Drawing.Imaging
Imports VBLibrary.Events

''' <summary>
''' Designer attributes: the toolbox image comes from the WinForms ListView, and BeforeLabelEdit is
''' the event the designer opens by default.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.ListView))> _
<System.ComponentModel.ToolboxItem(True)> _
<System.ComponentModel.DefaultEvent("BeforeLabelEdit")> _
<VB6Object("MSComctlLib.ListView", AlternateName:="MSComctlLib.ListViewCtrl.2", IgnoreMembers:="(?!(HelpContextID|Icons|MousePointer|MouseIcon|SmallIcons|Sorted|SortOrder|SortKey|OLEDragMode|OLEDropMode|WhatsThisHelpID)).+")> _
Public Class VB6ListView
    Inherits VB6ControlWrapper
    Implements IVB6CopyProperties, IVB6DragDropSource

#Region "Public Events"

    ''' <summary>
    ''' Raised from the inner control's AfterLabelEdit with the edited text and a Short cancel flag
    ''' that handlers can set nonzero to reject the edit.
    ''' </summary>
    Public Event AfterLabelEdit As VB6AfterLabelEditEventHandler
    ''' <summary>
    ''' Raised from the inner control's BeforeLabelEdit; a nonzero cancel value written by a handler
    ''' stops the edit from starting.
    ''' </summary>
    Public Event BeforeLabelEdit As VB6ByrefShortEventHandler

    ' ColumnClick(ColumnHeader As ColumnHeader)
    Public Event ColumnClick As VB6ColumnHeaderEventHandler

    ' Conforme Microsoft Knowledge Base, as versões Win32 trazem de quebra um bug
    ' que faz com que o mesmo ItemCheck seja disparado duas vezes. É bug do MSCOMCTL.OCX
    ' e não da aplicação. Como nossa implementação nunca poderá ser um bug da aplicação,
    ' nunca iremos replicar este bug na nossa implementação e dispararemos apenas um único
    ' evento ItemCheck (para o item que foi efetivamente clicado).
    ' ItemCheck(Item As ListItem)
    Public Event ItemCheck As VB6ListItemEventHandler

    ''' <summary>
    ''' Raised only for a click that lands on an item; clicks on empty space raise nothing.
    ''' </summary>
    Public Event ItemClick As VB6ListItemEventHandler   ' ItemClick(Item As ListItem)

    ''' <summary>
    ''' OLE drag-and-drop events; the DragEnter, DragOver, DragLeave and DragDrop handlers further
    ''' down route the inner control's drag notifications through VB6Utils dispatch helpers.
    ''' </summary>
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

#End Region

#Region "Private Classes"

    ' This class implements the ListView Sort logic.
    Private Class ListViewSorter
        Implements IComparer

        ''' <summary>
        ''' Zero means compare the item Text; any other value is an index into each item's SubItems,
        ''' where index 0 is the item's own text, so a key of 2 compares the third column.
        ''' </summary>
        Private ReadOnly _sortKey As Int16
        ''' <summary>
        ''' Applied after comparing: descending simply negates the ascending result.
        ''' </summary>
        Private ReadOnly _sortOrder As MSComctlLib.ListSortOrderConstants

        ''' <summary>
        ''' Both values are fixed for the sorter's lifetime; SetSortingOrder builds a new instance
        ''' whenever Sorted, SortKey or SortOrder changes.
        ''' </summary>
        Public Sub New(ByVal sortOrder As MSComctlLib.ListSortOrderConstants, ByVal sortKey As Int16)
            _sortOrder = sortOrder
            _sortKey = sortKey
        End Sub

        ''' <summary>
        ''' Case-insensitive text comparison of two ListViewItems. For a column key, an item lacking
        ''' that sub-item sorts ahead of one that has it: with key 2, x holding two SubItems entries
        ''' and y holding three gives ixValid False and iyValid True, so the result is -1 and x
        ''' comes first in ascending order and last in descending. Two items that both lack the
        ''' column compare equal. In descending order "apple" against "Banana" first yields a
        ''' negative value, which is then negated to a positive one.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim Retval As Integer
            Dim ix As ListViewItem = CType(x, ListViewItem)
            Dim iy As ListViewItem = CType(y, ListViewItem)

            If _sortKey = 0 Then
                ' Compara pela propriedade Text do ListItem
                Retval = String.Compare(ix.Text, iy.Text, True)
            Else
                ' Sort pelo valor de uma coluna (i.e ix.SubItem(m_sortKey))
                Dim ixValid As Boolean = _sortKey <= ix.SubItems.Count - 1
                Dim iyValid As Boolean = _sortKey <= iy.SubItems.Count - 1

                If ixValid AndAlso iyValid Then
                    Retval = String.Compare(ix.SubItems(_sortKey).Text, iy.SubItems(_sortKey).Text, True)
                ElseIf iyValid Then
                    Retval = -1
                ElseIf ixValid Then
                    Retval = 1
                Else
                    Retval = 0
                End If
            End If

            If _sortOrder = MSComctlLib.ListSortOrderConstants.lvwDescending Then
                Retval = -Retval
            End If

            Return Retval
        End Function

    End Class

#End Region

#Region "Private Field Variables"

    ''' <summary>
    ''' Declared WithEvents, so the Handles clauses below attach to whichever ListView is assigned
    ''' through the ListView property.
    ''' </summary>
    Private WithEvents _listView As System.Windows.Forms.ListView
    ''' <summary>
    ''' Set by ItemCheck and consumed by the following ItemChecked, so that one check toggle raises
    ''' exactly one ItemCheck event.
    ''' </summary>
    Private _clickedItem As ListViewItem
    ''' <summary>
    ''' Only stored and returned by ColumnHeaderIconsEnabled; nothing else in this class reads it.
    ''' </summary>
    Private _columnHeaderIconsEnabled As Boolean
    Private _columnHeaders As VB6ColumnHeaders
    ''' <summary>
    ''' The item currently painted in the highlight color by DropHighlight.
    ''' </summary>
    Private _dropHighlight As VB6ListItem
    ''' <summary>
    ''' Both image lists are kept here even when they cannot yet be applied to the inner control,
    ''' during initialization or before it exists.
    ''' </summary>
    Private _icons As VB6ImageList
    Private _listItems As VB6ListItems
    Private _oleDragMode As VBRUN.OLEDragConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _smallIcons As VB6ImageList
    ''' <summary>
    ''' Sorting state; only SetSortingOrder turns these into a comparer on the inner control, and it
    ''' resets _sortKey to 0 when the key is not below the column count.
    ''' </summary>
    Private _sorted As Boolean
    Private _sortKey As Int16
    Private _sortOrder As MSComctlLib.ListSortOrderConstants
    ''' <summary>
    ''' True while LabelEdit was switched on only by StartLabelEdit, telling the AfterLabelEdit
    ''' handler to switch it off again.
    ''' </summary>
    Private _restoreLabelEdit As Boolean
    ''' <summary>
    ''' Back color the DropHighlight item had before it was highlighted, put back when the highlight
    ''' moves or is cleared.
    ''' </summary>
    Private _saveDropHighlightBackColor As Color

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Leaves the inner control unset; EndInit creates one if none has been assigned by then.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Registered through SetOLEDragMode in EndInit and in the OLEDragMode setter, so it receives
    ''' mouse moves whenever that helper attaches it.
    ''' </summary>
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    ''' <summary>
    ''' Builds this wrapper as a copy of another VB6ListView. A fresh inner ListView with the
    ''' source's size and position is placed in the source's parent, initialization is closed, and
    ''' then the general properties, image lists, columns, items and sub-items are copied. An
    ''' argument that is not a VB6ListView makes DirectCast throw; Nothing is skipped by the check
    ''' below.
    ''' </summary>
    Private Sub IVB6CopyProperties_CopyFrom(ByVal control As Object) Implements IVB6CopyProperties.CopyFrom
        Dim fromControl As VB6ListView = DirectCast(control, VB6ListView)

        If fromControl IsNot Nothing Then
            'Steps:
            '1. Create/Setup ListView control;
            '2. Add the control to the Parent.Controls collection;
            '3. EndInit()
            '4. CopyProperties(fromControl, Me);
            '5. Copy properties for which has specific population code;
            '6. CopyProperties for each column/listitem;
            '7. CopyProperties(fromColumnHeaders, columnHeaders)
            '8. CopyProperties(fromListItems, listItems)
            ListView = New Windows.Forms.ListView()
            ' Geometry is copied from the source's inner control here, which is why Left, Top,
            ' Width and Height are excluded from the general CopyProperties call.
            ListView.Size = fromControl.ListView.Size
            ListView.Location = fromControl.ListView.Location
            ' The new control is added to the source's parent container, so both copies end up on
            ' the same container.
            fromControl.Parent.Controls.Add(ListView)

            ' End Initialization
            MyBase.EndInit()

            'CopyProperties
            VB6Utils.CopyProperties(fromControl, Me, "Left", "Top", "Width", "Height")

            ' Assigned after EndInit; the Icons and SmallIcons setters only push their lists into
            ' the inner control when ObjectIsInitializing is false.
            Me.Icons = fromControl.Icons
            Me.SmallIcons = fromControl.SmallIcons

            ' CopyFrom ListItems/ColumnHeaders
            For Each fromHeader As VB6ColumnHeader In fromControl.ColumnHeaders
                ' Each header is created with the source text, then everything except Text is
                ' copied; Icon and the inner column width are also set explicitly.
                Dim header As VB6ColumnHeader = Me.ColumnHeaders.Add(-1, Nothing, fromHeader.Text, -1.0F, 0, 0)
                VB6Utils.CopyProperties(fromHeader, header, "Text")
                header.Icon = fromHeader.Icon
                header.Object.Width = fromHeader.Object.Width
            Next

            For Each fromItem As VB6ListItem In fromControl.ListItems
                ' Items go through ListItems.Add so the VB6ListItems wrapper tracks them;
                ' sub-items are added the same way so each column keeps its text and copied
                ' properties.
                Dim newItem As VB6ListItem = Me.ListItems.Add(-1, Nothing, fromItem.Text, 0, 0)
                VB6Utils.CopyProperties(fromItem, newItem, "Text")

                For Each fromSubItem As VB6ListSubItem In fromItem.ListSubItems
                    Dim newSubItem As VB6ListSubItem = newItem.ListSubItems.Add(-1, Nothing, fromSubItem.Text, Nothing, Nothing)
                    VB6Utils.CopyProperties(fromSubItem, newSubItem, "Text")
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' The work runs only while the wrapper is still initializing; a call after initialization has
    ''' finished does nothing.
    ''' </summary>
    Public Overrides Sub EndInit()
        If ObjectIsInitializing() Then
            ' A WinForms ListView with Items in Details View has its
            ' ColumnHeaders property populated with a ColumnHeader for 
            ' each column in the control. However, this is not true for
            ' VB6 controls. We need to populate the internal collection of
            ' ColumnHeader objects ourselves.
            If ListView Is Nothing Then
                ' Created here only if designer code or CopyFrom did not assign one; the ListView
                ' setter also creates the ListItems and ColumnHeaders wrappers used right after.
                ListView = New System.Windows.Forms.ListView()
                ' The name combines the wrapper's Name and Index, e.g. Name "List1" and Index 7
                ' give "List1_007_Control".
                ListView.Name = String.Format("{0}_{1:000}_Control", Name, Index)
                Parent.Controls.Add(ListView)
                ListView.ShowItemToolTips = True
            End If

            ' Wraps columns already on the inner control, for example those added by designer
            ' code, and is skipped when headers exist so that no column is wrapped twice.
            If ColumnHeaders.Count = 0 Then
                For Each header As ColumnHeader In ListView.Columns
                    ColumnHeaders.Add(header)
                Next
            End If

            MyBase.EndInit()

            ' Applies the stored OLEDragMode, passing manual mode as the prior value, once the
            ' inner control exists.
            VB6Utils.SetOLEDragMode(Me, OLEDragMode, VBRUN.OLEDragConstants.vbOLEDragManual, AddressOf Control_MouseMove)

            ' Placed after the base EndInit; SetSortingOrder returns immediately while
            ' ObjectIsInitializing is true, so sort settings stored during initialization reach
            ' the inner control only from a call made after that.
            SetSortingOrder()
        End If
    End Sub

    ''' <summary>
    ''' Searches from a one-based start position for the first item whose text, sub-item text or
    ''' String tag equals text, ignoring case. Where and match default to lvwText and lvwWhole, and
    ''' start defaults to 1. Option values that cannot be cast to the enums go to
    ''' InvalidPropertyValue. A non-numeric start goes to TypeMismatch, and a start outside
    ''' 1..Items.Count goes to InvalidPropertyValue; with zero items every supplied start is outside
    ''' that range. When nothing matches, Nothing is passed to FindVB6Item.
    ''' </summary>
    Public Function FindItem(ByVal text As String, Optional ByVal whereOpt As Object = Nothing, Optional ByVal indexOrKey As Object = Nothing, Optional ByVal matchOpt As Object = Nothing) As VB6ListItem
        Dim where As MSComctlLib.ListFindItemWhereConstants = MSComctlLib.ListFindItemWhereConstants.lvwText
        Dim match As MSComctlLib.ListFindItemHowConstants = MSComctlLib.ListFindItemHowConstants.lvwWhole
        Dim startIndex As Integer = 1

        Try
            If whereOpt IsNot Nothing Then
                where = CType(whereOpt, MSComctlLib.ListFindItemWhereConstants)
            End If

            If matchOpt IsNot Nothing Then
                match = CType(matchOpt, MSComctlLib.ListFindItemHowConstants)
            End If
        Catch
            VB6Errors.InvalidPropertyValue(Nothing)
        End Try

        If indexOrKey IsNot Nothing Then
            If Not IsNumeric(indexOrKey) Then
                VB6Errors.TypeMismatch(Nothing)
            End If

            startIndex = CInt(indexOrKey)

            If startIndex < 1 OrElse startIndex > ListView.Items.Count Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
        End If

        ' Reached only after validation, so invalid arguments are reported even on an empty list;
        ' a valid call on an empty list returns Nothing.
        If ListItems.Count = 0 Then Return Nothing

        Dim partialSearch As Boolean = (match = MSComctlLib.ListFindItemHowConstants.lvwPartial)
        Dim item As ListViewItem = Nothing

        ' Lowercased once here; each candidate is lowercased before comparing, which makes the tag
        ' and sub-item searches case-insensitive.
        text = Functions.FixNullString(text).ToLower()
        ' Converts to the zero-based index WinForms uses: a start of 3 searches from Items(2).
        startIndex -= 1

        ' lvwText uses FindItemWithText, with partialSearch selecting prefix matching; the
        ' sub-item and tag branches compare whole strings only, so lvwPartial has no effect on
        ' them.
        Select Case where
            Case MSComctlLib.ListFindItemWhereConstants.lvwText
                ' 1 - Pesquisar no texto
                item = ListView.FindItemWithText(text, False, startIndex, partialSearch)
            Case MSComctlLib.ListFindItemWhereConstants.lvwSubItem
                ' 2 - Pesquisar nos subitens (ignore if partial search)
                For i As Integer = startIndex To ListView.Items.Count - 1
                    Dim li As ListViewItem = ListView.Items(i)

                    ' Starts at 1 because SubItems(0) is the item's own text, which the lvwText
                    ' branch covers.
                    For j As Integer = 1 To li.SubItems.Count - 1
                        If li.SubItems(j).Text.ToLower() = text Then
                            item = li
                            Exit For
                        End If
                    Next

                    ' Leaves the outer loop too once the inner loop found a match, so the earliest
                    ' matching item wins.
                    If item IsNot Nothing Then Exit For
                Next
            Case MSComctlLib.ListFindItemWhereConstants.lvwTag
                ' 3 - Pesquisar no tag
                For i As Integer = startIndex To ListView.Items.Count - 1
                    Dim li As ListViewItem = ListView.Items(i)
                    ' Tags that are not strings give Nothing here and are skipped rather than
                    ' converted.
                    Dim itemTag As String = TryCast(li.Tag, String)

                    If itemTag IsNot Nothing AndAlso itemTag.ToLower() = text Then
                        item = li
                        Exit For
                    End If
                Next
        End Select

        Return ListItems.FindVB6Item(item)
    End Function

    ''' <summary>
    ''' In List and Details views the result is the inner control's TopItem; in the icon views it
    ''' falls back to the first item (ListItems is one-based), or Nothing for an empty list.
    ''' </summary>
    Public Function GetFirstVisible() As VB6ListItem
        If (ListView.View = System.Windows.Forms.View.List) OrElse _
           (ListView.View = System.Windows.Forms.View.Details) Then
            Return ListItems.FindVB6Item( _
              ListView.TopItem)
        Else
            If ListItems.Count > 0 Then
                Return ListItems(1)
            Else
                Return Nothing
            End If
        End If
    End Function

    Public Function HitTest(ByVal x As Single, ByVal y As Single) As VB6ListItem
        ' Coordinates arrive in twips and are converted to pixels before hit testing; a point over
        ' no item passes Nothing to FindVB6Item.
        Dim p As Point = VB6Utils.TwipsToPixelPoint(x, y)
        Dim item As System.Windows.Forms.ListViewItem = ListView.GetItemAt(p.X, p.Y)

        Return ListItems.FindVB6Item(item)
    End Function

    ''' <summary>
    ''' The drop is passed straight to the OLEDragDrop dispatcher with the WinForms arguments.
    ''' </summary>
    Protected Overridable Sub InnerControl_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles InnerControl.DragDrop
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    ''' <summary>
    ''' Enter, over and leave all go through DispatchOLEDragOverEvent and differ only in the
    ''' DragOverConstants value.
    ''' </summary>
    Protected Overridable Sub InnerControl_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles InnerControl.DragEnter
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overridable Sub InnerControl_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerControl.DragLeave
        ' DragLeave carries no DragEventArgs, so VB6Utils creates one to hand the leave
        ' notification to the same dispatcher as enter and over.
        Dim dragArgs As DragEventArgs = VB6Utils.CreateDragEventArgs()
        VB6Utils.DispatchOLEDragOverEvent(Me, dragArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overridable Sub InnerControl_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles InnerControl.DragOver
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' Does nothing; the effects value passed by reference is left unchanged.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        ' Always allows copy and move, overwriting whatever effects value was passed in.
        effects = CInt(DragDropEffects.Copy Or DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Offers the selected item's text with format code 1 and allows copy or move; with no selected
    ''' item, neither data nor effects is touched.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        If Me.SelectedItem IsNot Nothing Then
            data.SetData(Me.SelectedItem.Text, 1)
            effects = CInt(DragDropEffects.Copy Or DragDropEffects.Move)
        End If
    End Sub

    Public Sub OLEDrag() Implements IVB6DragDropSource.OLEDrag
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' On a containing form with WhatsThisHelp set, shows help from the application's help file
    ''' using this control's HelpContextID and WhatsThisHelpID. All other cases, including a wrapper
    ''' not inside a VB6Form, fall through to the base handling.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        Dim form As VB6Form = VB6Utils.GetFormContainer(Me)

        If (form IsNot Nothing) AndAlso form.WhatsThisHelp Then
            VB6Utils.ShowHelp(Me.Handle, VB6Methods.App6.HelpFile, HelpContextID, WhatsThisHelpID, form.WhatsThisHelp)
        Else
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region "Public Operators"

    ''' <summary>
    ''' Lets the wrapper be passed where a VB6Variant is expected and converted back, through the
    ''' generic helpers in VB6Variant.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal obj As VB6ListView) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ListView)(obj)
    End Operator

    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListView
        Return VB6Variant.ConvertToType(Of VB6ListView)(var)
    End Operator

#End Region

#Region "Friend Methods"

    ''' <summary>
    ''' Turns Sorted, SortKey and SortOrder into the inner control's comparer. A stored key that is
    ''' not below the column count is reset to 0 first, so with 3 headers a key of 5 (accepted
    ''' during initialization) becomes 0 and sorting falls back to item text. When not sorted, both
    ''' Sorting and the comparer are cleared; when sorted, a new ListViewSorter is installed.
    ''' </summary>
    Friend Sub SetSortingOrder()
        ' Does nothing during initialization, when the inner control may not exist yet; EndInit
        ' calls it again afterwards.
        If ObjectIsInitializing() Then
            Return
        End If

        ' Reads through the SortKey property but writes the field, which bypasses the setter's
        ' validation and its call back into this method.
        If SortKey >= ColumnHeaders.Count Then
            _sortKey = 0
        End If

        If Not Sorted Then
            ListView.Sorting = System.Windows.Forms.SortOrder.None
            ListView.ListViewItemSorter = Nothing
        Else
            ListView.ListViewItemSorter = New ListViewSorter(SortOrder, SortKey)
        End If
    End Sub

    ''' <summary>
    ''' Begins editing the first selected item, but only if the inner control has focus and
    ''' something is selected; otherwise nothing happens. If label editing was off, it is switched
    ''' on for this edit, and _restoreLabelEdit makes the AfterLabelEdit handler switch it off
    ''' again.
    ''' </summary>
    Public Sub StartLabelEdit()
        ' Irá inicializar a edição do item selecionado. Diferente de WinForms não é necessário habilitar a propriedade
        ' LabelEdit do ListView. Contudo, para permitir usar WinForms labels, precisamos habilitar esta propriedade
        ' manualmente e voltar ela para false no AfterEdit.
        If ListView.Focused Then
            If ListView.SelectedItems.Count > 0 Then
                If Not ListView.LabelEdit Then
                    _restoreLabelEdit = True
                    ListView.LabelEdit = True
                End If

                ListView.SelectedItems.Item(0).BeginEdit()
            End If
        End If
    End Sub

#End Region

#Region "Private Event Handlers"

    ''' <summary>
    ''' Ignored once the wrapper is disposed. Restores LabelEdit first, then raises AfterLabelEdit
    ''' with the WinForms cancel flag as a Short (True becomes -1) and the edited text; any nonzero
    ''' value left by handlers cancels the edit.
    ''' </summary>
    Private Sub VB6ListView_AfterLabelEdit(sender As Object, e As System.Windows.Forms.LabelEditEventArgs) Handles _listView.AfterLabelEdit
        If IsDisposed Then
            Return
        End If

        ' Restore LabelEdit to false ( a previous call to StartLabelEdit
        ' enabled LabelEdit to allow programmatically edit the label).
        If _restoreLabelEdit Then
            ListView.LabelEdit = False
            _restoreLabelEdit = False
        End If

        Dim cancelEdit As Short = CShort(e.CancelEdit)
        VB6AfterLabelEditEventDispatcher.Raise(Me, "AfterLabelEdit", cancelEdit, e.Label)
        e.CancelEdit = cancelEdit <> 0
    End Sub

    ''' <summary>
    ''' Same round trip for BeforeLabelEdit: False enters as 0, and a handler setting the value to
    ''' any nonzero number cancels the edit before it starts.
    ''' </summary>
    Private Sub VB6ListView_BeforeLabelEdit(sender As Object, e As System.Windows.Forms.LabelEditEventArgs) Handles _listView.BeforeLabelEdit
        Dim cancelEdit As Short = CShort(e.CancelEdit)
        VB6ByrefShortEventDispatcher.Raise(Me, "BeforeLabelEdit", cancelEdit)
        e.CancelEdit = cancelEdit <> 0
    End Sub

    ''' <summary>
    ''' Click carries no position, so the current cursor position is converted to client coordinates
    ''' and hit tested; ItemClick is raised only when an item is under the cursor.
    ''' </summary>
    Private Sub VB6ListView_Click(sender As Object, e As System.EventArgs) Handles _listView.Click
        If IsDisposed Then
            Return
        End If

        ' ItemClick(Item as ListItem)
        Dim clientPoint As Point = ListView.PointToClient(Control.MousePosition)
        Dim hitTestInfo As ListViewHitTestInfo = ListView.HitTest(clientPoint)
        Dim item As ListViewItem = hitTestInfo.Item

        If item IsNot Nothing Then
            Dim listItem As VB6ListItem = ListItems.FindVB6Item(item)
            VB6ListItemEventDispatcher.Raise(Me, "ItemClick", listItem)
        End If
    End Sub

    ''' <summary>
    ''' e.Column indexes the inner control's Columns; the matching wrapper is looked up so that
    ''' handlers receive a VB6ColumnHeader.
    ''' </summary>
    Private Sub VB6ListView_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles _listView.ColumnClick
        If IsDisposed Then
            Return
        End If

        Dim column As ColumnHeader = ListView.Columns.Item(e.Column)
        Dim header As VB6ColumnHeader = ColumnHeaders.FindVB6Item(column)

        VB6ColumnHeaderEventDispatcher.Raise(Me, "ColumnClick", header)
    End Sub

    ''' <summary>
    ''' Only remembers which item is changing; the event itself is raised later from ItemChecked,
    ''' once the new state is in place.
    ''' </summary>
    Private Sub VB6ListView_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles _listView.ItemCheck
        ' Lembre que o Windows Forms não replica o bug do Win32 ListView que dispara o ItemCheck duas vezes
        ' (toda a vez que é checado/desmarcado, dispara para o mesmo item os eventos ItemChecked e ItemCheck).
        If IsDisposed Then
            Return
        End If

        _clickedItem = ListView.Items(e.Index)
    End Sub

    ''' <summary>
    ''' Raises ItemCheck only when this item is the one ItemCheck just recorded, then clears the
    ''' record either way; ItemChecked notifications without a matching ItemCheck before them raise
    ''' nothing.
    ''' </summary>
    Private Sub VB6ListView_ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles _listView.ItemChecked
        If IsDisposed Then
            Return
        End If

        Dim clickedItem As ListViewItem = _clickedItem
        ' Cleared before comparing, so a stale item cannot match a later, unrelated ItemChecked.
        _clickedItem = Nothing

        If clickedItem Is e.Item Then
            ' ItemCheck(Item As ListItem)
            VB6ListItemEventDispatcher.Raise(Me, "ItemCheck", ListItems.FindVB6Item(e.Item))
        End If
    End Sub

#End Region

#Region "Public Properties"

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property AllowColumnReorder() As Boolean
        Get
            Return ListView.AllowColumnReorder
        End Get

        Set(ByVal value As Boolean)
            ListView.AllowColumnReorder = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.Appearance)> _
    Public Property Appearance() As MSComctlLib.AppearanceConstants
        Get
            ' Always reports cc3D; the setter accepts and discards any value.
            Return MSComctlLib.AppearanceConstants.cc3D
        End Get

        Set(ByVal value As MSComctlLib.AppearanceConstants)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Arrange() As MSComctlLib.ListArrangeConstants
        Get
            ' Maps WinForms alignment to the arrange constants; SnapToGrid has no counterpart and
            ' reads as lvwAutoLeft, while Default or any other value reads as lvwNone.
            Select Case ListView.Alignment
                Case Windows.Forms.ListViewAlignment.Left
                    Return MSComctlLib.ListArrangeConstants.lvwAutoLeft
                Case Windows.Forms.ListViewAlignment.Top
                    Return MSComctlLib.ListArrangeConstants.lvwAutoTop
                Case Windows.Forms.ListViewAlignment.SnapToGrid
                    ' not implemented
                    Return MSComctlLib.ListArrangeConstants.lvwAutoLeft
                Case Else
                    Return MSComctlLib.ListArrangeConstants.lvwNone
            End Select
        End Get

        Set(ByVal value As MSComctlLib.ListArrangeConstants)
            ' Only lvwNone, lvwAutoLeft and lvwAutoTop change Alignment; anything else goes to
            ' InvalidPropertyValue and leaves Alignment as it was.
            Select Case value
                Case MSComctlLib.ListArrangeConstants.lvwNone
                    ListView.Alignment = Windows.Forms.ListViewAlignment.Default
                Case MSComctlLib.ListArrangeConstants.lvwAutoLeft
                    ListView.Alignment = Windows.Forms.ListViewAlignment.Left
                Case MSComctlLib.ListArrangeConstants.lvwAutoTop
                    ListView.Alignment = Windows.Forms.ListViewAlignment.Top
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property BorderStyle() As Integer
        Get
            ' Any border other than None reads as 1, so FixedSingle also reports 1 even though the
            ' setter only produces Fixed3D.
            Return If(ListView.BorderStyle = Windows.Forms.BorderStyle.None, 0, 1)
        End Get

        Set(ByVal value As Integer)
            Select Case value
                Case 0
                    ListView.BorderStyle = Windows.Forms.BorderStyle.None
                Case 1
                    ListView.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Checkboxes() As Boolean
        Get
            Return ListView.CheckBoxes
        End Get

        Set(ByVal value As Boolean)
            ListView.CheckBoxes = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade ColumnHeaderIcons não é suportada e sempre retorna o valor da propriedade SmallImageList. Atribuir um valor dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.ListView_ColumnHeaderIcons)> _
    Public Property ColumnHeaderIcons() As VB6ImageList
        Get
            ' Returns the small icon list rather than a separate header list; any assignment goes
            ' to UnsupportedMember.
            Return _smallIcons
        End Get

        Set(ByVal value As VB6ImageList)
            ' Incapaz de implementar esta propriedade
            VB6Errors.UnsupportedMember("A propriedade ColumnHeaderIcons não é suportada e sempre retorna o valor da propriedade SmallImageList. Atribuir um valor dispara uma exceção.")
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Behavior")> _
    Public Property ColumnHeaderIconsEnabled() As Boolean
        Get
            Return _columnHeaderIconsEnabled
        End Get

        Set(ByVal value As Boolean)
            _columnHeaderIconsEnabled = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ColumnHeaders() As VB6ColumnHeaders
        Get
            ' Replaced by a new collection each time the ListView property is assigned.
            Return _columnHeaders
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DropHighlight() As VB6ListItem
        Get
            Return _dropHighlight
        End Get

        Set(ByVal value As VB6ListItem)
            ' Moving the highlight restores the old item's back color only if it still shows the
            ' highlight color, so a color set by other code in the meantime is kept. Example: item
            ' A starts white and is highlighted; setting DropHighlight to B makes A white again,
            ' saves B's color and highlights B; setting Nothing afterwards only restores B.
            If Not Object.ReferenceEquals(_dropHighlight, value) Then
                If _dropHighlight IsNot Nothing AndAlso _
                   _dropHighlight.Object.BackColor = System.Drawing.SystemColors.Highlight Then
                    _dropHighlight.Object.BackColor = _saveDropHighlightBackColor
                End If

                If value IsNot Nothing Then
                    _saveDropHighlightBackColor = value.Object.BackColor
                    value.Object.BackColor = System.Drawing.SystemColors.Highlight
                End If

                _dropHighlight = value
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade FlatScrollBar não é suportada e sempre retorna False. Atribuir um valor diferente dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.ListView_FlatScrollBar)> _
    Public Property FlatScrollBar() As Boolean
        Get
            ' Always False; assigning True goes to UnsupportedMember, while False is accepted
            ' silently.
            Return False
        End Get

        Set(ByVal value As Boolean)
            If value Then
                VB6Errors.UnsupportedMember("A propriedade FlatScrollBar não é suportada e sempre retorna False. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FullRowSelect() As Boolean
        Get
            Return ListView.FullRowSelect
        End Get

        Set(ByVal value As Boolean)
            ListView.FullRowSelect = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property GridLines() As Boolean
        Get
            Return ListView.GridLines
        End Get

        Set(ByVal value As Boolean)
            ListView.GridLines = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property HideColumnHeaders() As Boolean
        Get
            ' Any header style other than None reads as visible; showing headers always selects
            ' Clickable, so a Nonclickable style is not restored by this property.
            Return ListView.HeaderStyle = Windows.Forms.ColumnHeaderStyle.None
        End Get

        Set(ByVal value As Boolean)
            ListView.HeaderStyle = If(value, Windows.Forms.ColumnHeaderStyle.None, Windows.Forms.ColumnHeaderStyle.Clickable)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property HideSelection() As Boolean
        Get
            Return ListView.HideSelection
        End Get

        Set(ByVal value As Boolean)
            ListView.HideSelection = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property HotTracking() As Boolean
        Get
            Return ListView.HotTracking
        End Get

        Set(ByVal value As Boolean)
            ListView.HotTracking = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property HoverSelection() As Boolean
        Get
            Return ListView.HoverSelection
        End Get

        Set(ByVal value As Boolean)
            ListView.HoverSelection = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DefaultValue(GetType(VB6ImageList), Nothing)> _
    Public Property Icons() As VB6ImageList
        Get
            Return _icons
        End Get

        Set(ByVal value As VB6ImageList)
            ' Stored unconditionally; it is pushed into LargeImageList only when initialization
            ' has finished and the inner control exists.
            _icons = value

            If Not ObjectIsInitializing() Then
                If Not ListView Is Nothing Then
                    If Not value Is Nothing Then
                        ListView.LargeImageList = value.ImageList
                    Else
                        ListView.LargeImageList = Nothing
                    End If
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property LabelEdit() As MSComctlLib.ListLabelEditConstants
        Get
            ' True reads as lvwAutomatic and False as lvwManual; the setter rejects values other
            ' than those two.
            If Not ListView.LabelEdit Then
                Return MSComctlLib.ListLabelEditConstants.lvwManual
            Else
                Return MSComctlLib.ListLabelEditConstants.lvwAutomatic
            End If
        End Get

        Set(ByVal value As MSComctlLib.ListLabelEditConstants)
            Select Case value
                Case MSComctlLib.ListLabelEditConstants.lvwAutomatic
                    ListView.LabelEdit = True
                Case MSComctlLib.ListLabelEditConstants.lvwManual
                    ListView.LabelEdit = False
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property LabelWrap() As Boolean
        Get
            Return ListView.LabelWrap
        End Get

        Set(ByVal value As Boolean)
            ListView.LabelWrap = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ListItems() As VB6ListItems
        Get
            Return _listItems
        End Get
    End Property

    ''' <summary>
    ''' Assigning makes the value the wrapper's InnerControl and rebinds the WithEvents handlers. It
    ''' also swaps the previous ListItems and ColumnHeaders wrappers for new ones; references
    ''' obtained earlier keep pointing at the old collections.
    ''' </summary>
    Public Property ListView() As System.Windows.Forms.ListView
        Get
            Return _listView
        End Get

        Set(ByVal value As System.Windows.Forms.ListView)
            Me.InnerControl = value
            _listView = value
            _listItems = New VB6ListItems(Me)
            _columnHeaders = New VB6ColumnHeaders(Me)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property MultiSelect() As Boolean
        Get
            Return ListView.MultiSelect
        End Get

        Set(ByVal value As Boolean)
            ListView.MultiSelect = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As System.Windows.Forms.ListView
        Get
            ' Returns the same object as the ListView property.
            Return ListView
        End Get
    End Property

    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Localizable(True)> _
    Public Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            Return _oleDragMode
        End Get

        Set(ByVal value As VBRUN.OLEDragConstants)
            ' The field is passed to VB6Utils.SetOLEDragMode together with the new value and the
            ' mouse-move handler, and is not assigned directly here.
            VB6Utils.SetOLEDragMode(Me, value, _oleDragMode, AddressOf Control_MouseMove)
        End Set
    End Property

    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get

        Set(ByVal value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' Any mode other than vbOLEDropNone turns on AllowDrop for the wrapper.
            Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.ListView_Picture)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Property Picture() As System.Drawing.Image
        Get
            ' Backed by the inner control's background image; placement beyond tiling is not kept
            ' (see PictureAlignment).
            Return ListView.BackgroundImage
        End Get

        Set(ByVal value As System.Drawing.Image)
            ListView.BackgroundImage = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property PictureAlignment() As MSComctlLib.ListPictureAlignmentConstants
        Get
            ' Only tiling is stored, so any non-tiled setting reads back as lvwTopLeft: setting
            ' lvwCenter and then reading gives lvwTopLeft.
            Dim result As MSComctlLib.ListPictureAlignmentConstants

            If ListView.BackgroundImageTiled Then
                result = MSComctlLib.ListPictureAlignmentConstants.lvwTile
            Else
                result = MSComctlLib.ListPictureAlignmentConstants.lvwTopLeft
            End If

            Return result
        End Get

        Set(ByVal value As MSComctlLib.ListPictureAlignmentConstants)
            Select Case value
                Case MSComctlLib.ListPictureAlignmentConstants.lvwTopLeft, _
                     MSComctlLib.ListPictureAlignmentConstants.lvwTopRight, _
                     MSComctlLib.ListPictureAlignmentConstants.lvwBottomLeft, _
                     MSComctlLib.ListPictureAlignmentConstants.lvwBottomRight, _
                     MSComctlLib.ListPictureAlignmentConstants.lvwCenter
                    ListView.BackgroundImageTiled = False
                Case MSComctlLib.ListPictureAlignmentConstants.lvwTile
                    ListView.BackgroundImageTiled = True
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedItem() As VB6ListItem
        Get
            ' The focused item takes precedence over the selection; with none focused, the first
            ' selected item is used, and with neither the result is Nothing.
            If ListView.FocusedItem IsNot Nothing Then
                Return ListItems.FindVB6Item(ListView.FocusedItem)
            ElseIf ListView.SelectedItems.Count > 0 Then
                Return ListItems.FindVB6Item( _
                  ListView.SelectedItems.Item(0))
            Else
                Return Nothing
            End If
        End Get

        Set(ByVal value As VB6ListItem)
            ' Nothing clears the selection and also unfocuses the focused item, since the getter
            ' would otherwise still return it.
            If value Is Nothing Then
                ' Clear all selected items
                ListView.SelectedItems.Clear()

                ' Clearing the selection does not clear the FocusedItem
                If ListView.FocusedItem IsNot Nothing Then
                    ListView.FocusedItem.Focused = False
                End If
            Else
                ' Select the item and check if the operation was valid
                value.Selected = True

                ' This condition will be true if the ListView is in the process
                ' of being initialized.
                If SelectedItem Is Nothing Then
                    ' Re-reading through the getter checks that the selection took effect; if
                    ' neither a focused nor a selected item appears, an ArgumentException is
                    ' thrown.
                    Throw New ArgumentException("Can't set SelectedItem property at this time")
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DefaultValue(GetType(VB6ImageList), Nothing)> _
    Public Property SmallIcons() As VB6ImageList
        Get
            Return _smallIcons
        End Get

        Set(ByVal value As VB6ImageList)
            ' Stored unconditionally; it is pushed into SmallImageList only when initialization
            ' has finished and the inner control exists.
            _smallIcons = value

            If Not ObjectIsInitializing() Then
                If Not ListView Is Nothing Then
                    If Not value Is Nothing Then
                        ListView.SmallImageList = value.ImageList
                    Else
                        ListView.SmallImageList = Nothing
                    End If
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Localizable(True)> _
    Public Property Sorted() As Boolean
        Get
            Return _sorted
        End Get

        Set(ByVal value As Boolean)
            ' Every assignment re-applies sorting, even when the value is unchanged.
            _sorted = value
            SetSortingOrder()
        End Set
    End Property

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(0S)> _
    <System.ComponentModel.Localizable(True)> _
    Public Property SortKey() As Int16
        Get
            Return _sortKey
        End Get

        Set(ByVal value As Int16)
            ' Outside initialization the key must be 0 or below the column count: with 3 headers,
            ' 0 to 2 pass, while 3 or -1 are reported as invalid. During initialization any value
            ' is stored, and SetSortingOrder later resets an out-of-range key to 0.
            If Not ObjectIsInitializing() AndAlso Not ((value >= 0) AndAlso (value = 0 OrElse value < ColumnHeaders.Count)) Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            _sortKey = value

            SetSortingOrder()
        End Set
    End Property

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Localizable(True)> _
    Public Property SortOrder() As MSComctlLib.ListSortOrderConstants
        Get
            Return _sortOrder
        End Get

        Set(ByVal value As MSComctlLib.ListSortOrderConstants)
            ' Only the ascending and descending constants are stored and applied; any other value
            ' leaves the order unchanged and goes to InvalidPropertyValue.
            Select Case value
                Case MSComctlLib.ListSortOrderConstants.lvwAscending, _
                    MSComctlLib.ListSortOrderConstants.lvwDescending
                    _sortOrder = value
                    SetSortingOrder()
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade TextBackground não é suportada e sempre retorna 1-Opaque. Atribuir um valor diferente dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.ListView_TextBackground)> _
    Public Property TextBackground() As MSComctlLib.ListTextBackgroundConstants
        Get
            ' Always reports opaque; only lvwTransparent goes to UnsupportedMember, and other
            ' values are ignored.
            Return MSComctlLib.ListTextBackgroundConstants.lvwOpaque
        End Get

        Set(ByVal value As MSComctlLib.ListTextBackgroundConstants)
            ' forces the developer to abandon the application
            ' or (handle an exception and continue).
            If value = MSComctlLib.ListTextBackgroundConstants.lvwTransparent Then
                VB6Errors.UnsupportedMember("A propriedade TextBackground não é suportada e sempre retorna 1-Opaque. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property View() As MSComctlLib.ListViewConstants
        Get
            ' Views without a counterpart here, such as Tile, read as lvwIcon.
            Select Case ListView.View
                Case System.Windows.Forms.View.LargeIcon
                    Return MSComctlLib.ListViewConstants.lvwIcon
                Case System.Windows.Forms.View.Details
                    Return MSComctlLib.ListViewConstants.lvwReport
                Case System.Windows.Forms.View.SmallIcon
                    Return MSComctlLib.ListViewConstants.lvwSmallIcon
                Case System.Windows.Forms.View.List
                    Return MSComctlLib.ListViewConstants.lvwList
                Case Else
                    Return MSComctlLib.ListViewConstants.lvwIcon
            End Select
        End Get

        Set(ByVal value As MSComctlLib.ListViewConstants)
            ' Each of the four constants maps to one WinForms view; any other value leaves View
            ' unchanged and goes to InvalidPropertyValue.
            Select Case value
                Case MSComctlLib.ListViewConstants.lvwIcon
                    ListView.View = System.Windows.Forms.View.LargeIcon
                Case MSComctlLib.ListViewConstants.lvwSmallIcon
                    ListView.View = System.Windows.Forms.View.SmallIcon
                Case MSComctlLib.ListViewConstants.lvwList
                    ListView.View = System.Windows.Forms.View.List
                Case MSComctlLib.ListViewConstants.lvwReport
                    ListView.View = System.Windows.Forms.View.Details
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

#End Region

End Class
