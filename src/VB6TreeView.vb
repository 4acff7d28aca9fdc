' Wraps the Windows Forms TreeView so that code written for the classic MSComctlLib tree control
' can use its properties, methods and events. Most On* overrides call the base handler first and
' then raise the matching classic event through dispatcher helpers or VB6Utils. Where handlers may
' cancel, the base cancel flag is turned into a Short and read back. Nodes live in a VB6Nodes
' wrapper built in the constructor, and FindVB6Item maps each base TreeNode from event args back
' to its VB6Node. SetNodeImage reapplies images after every select, expand and collapse, and
' ProcessSingleSel runs after every select. Mouse pointer, drop highlight and drag modes keep
' saved state in private fields that later calls restore.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports VBLibrary.Events
Imports VBLibrary.VBRUN

<DefaultEvent("BeforeLabelEdit"), ToolboxBitmap(GetType(TreeView)), ToolboxItem(True),
 VB6Object("MSComctlLib.TreeView", AlternateName:="MSComctlLib.TreeCtrl.2", DefaultPropertyValues:="Indentation=566.9291,LabelEdit=0,LineStyle=0,Style=0", IgnoreMembers:="Negotiate")> _
Public Class VB6TreeView
    Inherits TreeView
    Implements IVB6Control, IVB6CopyProperties, IVB6DragDropSource, IClassicDragDrop

    ''' <summary>
    ''' Most of these events are raised by passing their name as a string (such as "NodeClick" or
    ''' "KeyDown") to a dispatcher or VB6Utils helper, so rename those strings together with the
    ''' event.
    ''' </summary>
    Event AfterLabelEdit As VB6AfterLabelEditEventHandler
    Event BeforeLabelEdit As VB6ByrefShortEventHandler
    Event Click As VB6EventHandler
    Event Collapse As VB6TreeNodeEventHandler
    Event DblClick As VB6EventHandler
    ''' <summary>
    ''' Besides being raised for callers, this event is handled inside the class by
    ''' Control_DragDrop, which puts the mouse cursor back after a classic drop.
    ''' </summary>
    Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Event Expand As VB6TreeNodeEventHandler
    Event GotFocus As VB6EventHandler
    Event KeyDown As VB6KeyEventHandler
    Event KeyPress As VB6KeyPressEventHandler
    Event KeyUp As VB6KeyEventHandler
    Event LostFocus As VB6EventHandler
    Event MouseDown As VB6MouseEventHandler
    Event MouseMove As VB6MouseEventHandler
    Event MouseUp As VB6MouseEventHandler
    Event NodeCheck As VB6TreeNodeEventHandler
    Event NodeClick As VB6TreeNodeEventHandler
    Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Event OLEDragDrop As VB6OLEDragDropEventHandler
    Event OLEDragOver As VB6OLEDragOverEventHandler
    Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Event OLESetData As VB6OLESetDataEventHandler
    Event OLEStartDrag As VB6OLEStartDragEventHandler
    Event Validate As VB6CancelEventHandler

    Private _DragIcon As Bitmap
    Private _HelpContextID, _WhatsThisHelpID As Integer
    Private _SingleSel As Boolean
    ''' <summary>
    ''' Friend switch read by OnAfterCheck: while it is True, checkbox changes raise no NodeCheck
    ''' event, so code in the assembly can set Checked silently.
    ''' </summary>
    Friend DisableNodeCheckEvent As Boolean

#Region "Non-Usual VB6 stuff"

    ''' <summary>
    ''' Cursor set through the Cursor property; Nothing makes the getter fall back to the parent
    ''' control's cursor.
    ''' </summary>
    Dim _cursor As Cursor
    Dim _dragMode As DragModeConstants
    ''' <summary>
    ''' The node currently painted as drop target; _saveDropHighlightBackColor holds its color from
    ''' before it was highlighted.
    ''' </summary>
    Dim _dropHighlight As VB6Node
    ''' <summary>
    ''' Reentrancy guard for ProcessSingleSel; it is set while that method collapses or expands
    ''' nodes, so any AfterSelect raised meanwhile does not toggle again.
    ''' </summary>
    Dim _ignoreProcessSingleSelMethod As Boolean
    Dim _imageList As VB6ImageList
    Dim _mouseIcon As Icon
    Dim _mousePointer As MSComctlLib.MousePointerConstants
    Private ReadOnly _nodes As VB6Nodes
    ''' <summary>
    ''' Selection before the latest mouse click inside a node's extended bounds; ProcessSingleSel
    ''' may collapse it. Keyboard selection does not update it.
    ''' </summary>
    Dim _oldSelectedNode As TreeNode
    Dim _oleDragMode As OLEDragConstants
    Dim _oleDropMode As OLEDropConstants
    Dim _saveDropHighlightBackColor As Color
    ''' <summary>
    ''' Held as Object and cast back to Icon in RestoreMouseCursor, which also resets it to Nothing.
    ''' </summary>
    Dim _saveMouseIcon As Object
    Dim _saveMousePointer As MSComctlLib.MousePointerConstants
    ''' <summary>
    ''' Picture bit of Style; SetImageList hands the image list to the base control only while it is
    ''' True.
    ''' </summary>
    Dim _showImages As Boolean

#End Region ' Non-Usual VB6 stuff

#Region "Constructor"

    Sub New()

        MyBase.New()
        ' The node wrapper is created once and receives this control; Nodes returns this instance
        ' for the control's lifetime.
        _nodes = New VB6Nodes(Me)
        ' Images start enabled, so a new control reports the picture bit in Style.
        _showImages = True

    End Sub

#End Region ' Constructor

#Region "Events"

    Private Sub Control_DragDrop(ByRef source As Control, ByRef x As Single, ByRef y As Single) _
        Handles Me.DragDrop
        RestoreMouseCursor()
    End Sub

    Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
        ' Passed by address to VB6Utils.SetOLEDragMode from the OLEDragMode setter, which receives
        ' it as its mouse-move handler.
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' Passed by address to VB6Utils.SetDragMode from the DragMode setter; the helper is given
        ' Nothing as its third argument.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region ' Events

#Region "Methods"

    Public Sub CopyFrom(control As Object) Implements IVB6CopyProperties.CopyFrom

        ' Anything that is not a VB6TreeView, including Nothing, leaves this control unchanged.
        Dim tv As VB6TreeView = TryCast(control, VB6TreeView)

        If tv IsNot Nothing Then

            ' General properties are copied through VB6Utils with an empty name array; ImageList
            ' and the nodes are then copied explicitly.
            VB6Utils.CopyProperties(tv, Me, New String() {})

            ImageList = tv.ImageList

            ' Maps each source node to its copy, so a child can find its parent's copy. This
            ' requires tv.Nodes to list every parent before its children; otherwise the lookup
            ' below throws KeyNotFoundException.
            Dim nodesDict As New Dictionary(Of VB6Node, VB6Node)

            For Each originalNode As VB6Node In tv.Nodes

                Dim newNode As VB6Node

                ' add new node
                ' --------------------------------------------------------------------

                If originalNode.Parent Is Nothing Then
                    ' Roots pass Nothing as the relative with relationship argument 2; children
                    ' pass the copied parent with argument 4. Key, text, image and selected image
                    ' are carried over unchanged.
                    newNode = Nodes.Add(Nothing, 2, originalNode.Key,
                            originalNode.Text, originalNode.Image, originalNode.SelectedImage)
                Else
                    newNode = Nodes.Add(nodesDict(originalNode.Parent), 4,
                        originalNode.Key, originalNode.Text, originalNode.Image, originalNode.SelectedImage)
                End If

                ' Synchronize values
                ' --------------------------------------------------------------------

                newNode.ExpandedImage = originalNode.ExpandedImage
                newNode.BackColor = originalNode.BackColor
                newNode.ForeColor = originalNode.ForeColor
                newNode.Bold = originalNode.Bold
                newNode.Checked = originalNode.Checked
                ' Every copy is set expanded, whatever the source node's state.
                newNode.Expanded = True
                newNode.Tag = originalNode.Tag

                ' --------------------------------------------------------------------

                nodesDict.Add(originalNode, newNode)

            Next

        End If

    End Sub

    Public Sub Drag(Optional action As DragConstants = DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        ' Uses vbBeginDrag when the argument is omitted; the chosen action goes to
        ' VB6Utils.StartDragDrop.
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Function GetVisibleCount() As Integer
        Return VisibleCount
    End Function

    Public Function HitTest(x As Single, y As Single) As VB6Node

        ' The caller's coordinates pass through VB6Utils.TwipsToPixelPoint before the pixel hit
        ' test. Where no node lies under the point, GetNodeAt's Nothing is handed to FindVB6Item.
        Dim p As Point = VB6Utils.TwipsToPixelPoint(x, y)
        Return Nodes.FindVB6Item(GetNodeAt(p.X, p.Y))

    End Function

    ''' <summary>
    ''' Walks up the Parent chain from currentNode. A root returns False, and a node never counts as
    ''' its own ancestor. Example: for A &gt; B &gt; C, IsAncestor(C, A) is True and IsAncestor(A,
    ''' C) is False.
    ''' </summary>
    Private Function IsAncestor(currentNode As TreeNode, ancestorNode As TreeNode) As Boolean

        While currentNode.Parent IsNot Nothing
            If currentNode.Parent Is ancestorNode Then Return True
            currentNode = currentNode.Parent
        End While

        Return False

    End Function

    ' Interface members 
    ' ------------------------------------------------------------------------

    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        ' Always reports the fixed value 7, whatever effects the drag arrived with.
        effects = 7
    End Sub

    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        ' With no selection, data and effects stay untouched. Otherwise the selected node's text
        ' is offered with format argument 1.
        If SelectedNode IsNot Nothing Then
            data.SetData(SelectedNode.Text, 1)
            effects = 7
        End If
    End Sub

    Public Sub Move(left As Single, Optional top As Single = Single.MinValue,
                    Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue) Implements IVB6Control.Move
        ' Omitted top, width or height reach VB6Utils.Move as Single.MinValue.
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag() Implements IVB6DragDropSource.OLEDrag
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Protected Overrides Sub OnAfterCheck(e As TreeViewEventArgs)
        MyBase.OnAfterCheck(e)
        If Not DisableNodeCheckEvent Then
            ' The base TreeNode is turned into its VB6Node wrapper before NodeCheck is raised.
            VB6TreeNodeEventDispatcher.Raise(Me, "NodeCheck", Nodes.FindVB6Item(e.Node))
        End If
    End Sub

    Protected Overrides Sub OnAfterExpand(e As TreeViewEventArgs)
        MyBase.OnAfterExpand(e)

        Dim vb6node As VB6Node = Nodes.FindVB6Item(e.Node)
        ' Expand is raised before SetNodeImage, so handlers still see the previous image. The
        ' image then switches to ExpandedImage, because IsExpanded is already true.
        VB6TreeNodeEventDispatcher.Raise(Me, "Expand", vb6node)
        SetNodeImage(vb6node)

    End Sub

    Protected Overrides Sub OnAfterLabelEdit(e As NodeLabelEditEventArgs)

        MyBase.OnAfterLabelEdit(e)

        ' Label is Nothing when the user leaves the text unchanged or cancels, so AfterLabelEdit
        ' is raised only for a real new label.
        If e.Label IsNot Nothing Then
            ' CShort(True) is -1 and CShort(False) is 0. A handler sets any nonzero value to
            ' reject the new text, and the result is written back to CancelEdit.
            Dim cancellable As Short = CShort(e.CancelEdit)
            VB6AfterLabelEditEventDispatcher.Raise(Me, "AfterLabelEdit", cancellable, e.Label)
            e.CancelEdit = (cancellable <> 0)
        End If

    End Sub

    Protected Overrides Sub OnAfterSelect(e As TreeViewEventArgs)

        MyBase.OnAfterSelect(e)

        Dim vb6node As VB6Node = Nodes.FindVB6Item(e.Node)
        ' The image is refreshed first, so a SelectedImage swap shows before single-sel toggling
        ' and NodeClick.
        SetNodeImage(vb6node)

        ProcessSingleSel(e.Node)

        ' Programmatic selection, such as the one OnNodeMouseClick makes, does not pass this test.
        ' _byKey also admits selections caused while base key handling runs, even when the base
        ' reports another action.
        If e.Action = TreeViewAction.ByKeyboard OrElse _byKey Then
            VB6TreeNodeEventDispatcher.Raise(Me, "NodeClick", Nodes.FindVB6Item(e.Node))
        End If

    End Sub

    Protected Overrides Sub OnBeforeCollapse(e As TreeViewCancelEventArgs)

        MyBase.OnBeforeCollapse(e)

        Dim vb6node As VB6Node = Nodes.FindVB6Item(e.Node)
        ' Collapse handlers get no cancel flag, so they cannot stop the collapse. The image swap
        ' waits for OnAfterCollapse, when IsExpanded is false.
        VB6TreeNodeEventDispatcher.Raise(Me, "Collapse", vb6node)

    End Sub

    Protected Overrides Sub OnAfterCollapse(e As TreeViewEventArgs)
        MyBase.OnAfterCollapse(e)
        SetNodeImage(Nodes.FindVB6Item(e.Node))
    End Sub

    Protected Overrides Sub OnBeforeLabelEdit(e As NodeLabelEditEventArgs)
        MyBase.OnBeforeLabelEdit(e)
        ' Same Short round trip as AfterLabelEdit: a nonzero value left by a BeforeLabelEdit
        ' handler cancels the edit before it opens.
        Dim cancellable As Short = CShort(e.CancelEdit)
        VB6ByrefShortEventDispatcher.Raise(Me, "BeforeLabelEdit", cancellable)
        e.CancelEdit = (cancellable <> 0)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries only EventArgs, so blank drag args are built to give the OLE DragOver
        ' dispatch its leave state.
        Dim args As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(args, DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' The base handler runs only when VB6Utils.ShowHelp returns False, as a fallback.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ''' <summary>
    ''' True only while MyBase.OnKeyDown runs. Selections made by the base key handling are treated
    ''' as keyboard NodeClicks in OnAfterSelect. The flag is cleared before KeyDown handlers run, so
    ''' selections they make do not count.
    ''' </summary>
    Private _byKey As Boolean
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        _byKey = True
        MyBase.OnKeyDown(e)
        _byKey = False
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' Raised for every mouse click on the control, apart from the node-specific NodeClick.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnNodeMouseClick(e As TreeNodeMouseClickEventArgs)
        MyBase.OnNodeMouseClick(e)

        'Only trigger the click event if the mouse's Y position is equal to that of the node's bounding rec (Bounds) or in the node's image
        Dim r As Rectangle = e.Node.Bounds
        ' The hit area is widened to the left by the image width plus 4 pixels when the node has
        ' an image and the tree has an ImageList. Example: bounds X=40 and Width=60 with 16-pixel
        ' images give dx=20, so the area spans X=20 to 100, and a click at X=25 counts.
        If (e.Node.ImageIndex <> -1 OrElse Not String.IsNullOrEmpty(e.Node.ImageKey)) AndAlso e.Node.TreeView.ImageList IsNot Nothing Then
            Dim dx As Integer = e.Node.TreeView.ImageList.ImageSize.Width + 4
            r = New Rectangle(r.X - dx, r.Y, r.Width + dx, r.Height)
        End If

        If r.Contains(e.Location) Then

            ' Saved before selecting, so ProcessSingleSel, run from the AfterSelect caused below,
            ' can collapse the previous node.
            _oldSelectedNode = SelectedNode

            ' Must clear before set when the current active NodeClick event was raised
            ' by a keyboard (arrows) action.
            ' -----------------------------------------------------------------

            SelectedNode = Nothing
            SelectedNode = e.Node

            ' Raised here because the AfterSelect caused by the assignment above is programmatic,
            ' and OnAfterSelect raises NodeClick only for keyboard actions.
            VB6TreeNodeEventDispatcher.Raise(Me, "NodeClick", Nodes.FindVB6Item(e.Node))

        End If

    End Sub

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ' Operators
    ' ------------------------------------------------------------------------

    Public Shared Widening Operator CType(obj As VB6TreeView) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6TreeView)(obj)
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) As VB6TreeView
        Return VB6Variant.ConvertToType(Of VB6TreeView)(var)
    End Operator

    ' ------------------------------------------------------------------------

    Private Sub ProcessDragDrop(e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(e As DragEventArgs, state As DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Private Sub ProcessSingleSel(selected As TreeNode)

        ' Does nothing unless SingleSel is on and no single-sel pass is already running. The
        ' selected parameter is not read; SelectedNode is used instead.
        If SingleSel AndAlso Not _ignoreProcessSingleSelMethod Then

            _ignoreProcessSingleSelMethod = True

            ' The old node stays open when it is the top node, the new selection itself, or an
            ' ancestor or descendant of it. Collapsing an ancestor would hide the new selection.
            If _oldSelectedNode IsNot Nothing _
                AndAlso _oldSelectedNode IsNot TopNode _
                AndAlso _oldSelectedNode IsNot SelectedNode _
                AndAlso Not IsAncestor(SelectedNode, _oldSelectedNode) _
                AndAlso Not IsAncestor(_oldSelectedNode, SelectedNode) _
                Then

                _oldSelectedNode.Collapse()

            End If

            ' Selecting toggles the node: a collapsed node opens and an expanded one closes.
            ' Collapse and Expand raise the Expand or Collapse events and refresh images through
            ' the overrides above.
            If SelectedNode.IsExpanded Then
                SelectedNode.Collapse()
            Else
                SelectedNode.Expand()
            End If

            ' Cleared only on the normal path; an exception in Collapse or Expand would leave it
            ' True and turn off single-sel handling.
            _ignoreProcessSingleSelMethod = False

        End If

    End Sub

    Private Sub RestoreMouseCursor()
        ' If nothing was saved before, this applies the default pointer and a Nothing icon. The
        ' MousePointer and MouseIcon setters both call VB6Utils.SetMouseCursor.
        MousePointer = _saveMousePointer
        MouseIcon = DirectCast(_saveMouseIcon, Icon)
        _saveMouseIcon = Nothing
    End Sub

    Public Sub SetCOMDragOverIcon(icon As Object, state As MSComctlLib.DragOverConstants)

        ' Only Bitmap icons are used, and the over state is ignored. State 0 saves the current
        ' pointer and icon before setting a custom icon built from the bitmap's HICON. The leave
        ' state restores them.
        If state <> MSComctlLib.DragOverConstants.ccover AndAlso icon IsNot Nothing AndAlso TypeOf icon Is Bitmap Then

            Dim bmp As Bitmap
            bmp = DirectCast(icon, Bitmap)

            If state = 0 Then
                _saveMousePointer = MousePointer
                _saveMouseIcon = MouseIcon
                MousePointer = MSComctlLib.MousePointerConstants.ccCustom
                MouseIcon = System.Drawing.Icon.FromHandle(bmp.GetHicon())
            ElseIf state = MSComctlLib.DragOverConstants.ccleave Then
                RestoreMouseCursor()
            End If

        End If

    End Sub

    Public Sub SetFocus()
        Focus()
    End Sub

    Private Sub SetImageList()

        ' Images disappear when the picture bit is off or no VB6ImageList is set; _imageList
        ' itself is kept, so turning the bit back on restores them.
        If _showImages AndAlso _imageList IsNot Nothing Then
            MyBase.ImageList = _imageList.ImageList
        Else
            MyBase.ImageList = Nothing
        End If

    End Sub

    Private Sub SetNodeImage(vb6node As VB6Node)

        ' Object is the base TreeNode behind the wrapper; all image changes below go to it.
        Dim node As TreeNode = vb6node.Object
        Dim image As Object = vb6node.Image

        ' ExpandedImage replaces Image only while the node is expanded; a collapsed node falls
        ' back to Image.
        If node.IsExpanded AndAlso vb6node.ExpandedImage IsNot Nothing Then
            image = vb6node.ExpandedImage
        End If

        ' String values are image keys. Other values are treated as 1-based indexes: Image 3
        ' becomes ImageIndex 2, and Nothing converts to 0, giving ImageIndex -1.
        If TypeOf image Is String Then
            node.ImageKey = CStr(image)
        Else
            node.ImageIndex = CInt(image) - 1
        End If

        ' Force to redraw the TreeView control
        ' ---------------------------------------------------------------------

        node.TreeView.Refresh()

    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    <VB6Translate("StartLabelEdit", VB6WarningID.TreeView_StartLabelEdit)>
    Public Sub StartLabelEdit()

        ' Get the current selected item
        ' ---------------------------------------------------------------------

        Dim selected As TreeNode = SelectedNode
        ' Does nothing when no node is selected.
        If selected Is Nothing Then Exit Sub

        ' Edit selected item only if it's allowed
        ' ---------------------------------------------------------------------

        If LabelEdit = 0 Then
            ' BeginEdit runs only when LabelEdit equals 0; BeforeLabelEdit handlers can still
            ' cancel the edit through OnBeforeLabelEdit.
            selected.BeginEdit()
        End If

    End Sub

    Public Sub ZOrder(Optional position As Integer = 0) Implements IVB6Control.ZOrder
        ' Cast to Control so the helper receives the base control type.
        VB6Utils.ZOrder(CType(Me, Control), position)
    End Sub

#End Region ' Methods

#Region "Properties"


#Region "VB6 default properties"

    <Obsolete("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção."),
     Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     VB6Annotation(WarningID:=VB6WarningID.Appearance)>
    Public Overloads Property Appearance As MSComctlLib.AppearanceConstants
        Get
            ' Always reports cc3D; assigned values are not stored.
            Return MSComctlLib.AppearanceConstants.cc3D
        End Get
        Set(value As MSComctlLib.AppearanceConstants)
        End Set
    End Property

    <Obsolete("A propriedade BorderStyle não é suportada. " &
              "Esta propriedade sempre retorna 1-FixedSingle. " &
              "Atribuir um valor diferente de 1 dispara uma exceção."),
     Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.ProgressBar_BorderStyle)>
    Public Overloads Property BorderStyle As Integer
        Get
            Return 1
        End Get
        Set(value As Integer)
            ' VB.NET does not respect the BorderStyle property. The only valid value
            ' is FixedSingle
            If value <> 1 Then
                VB6Errors.UnsupportedMember(Me, "A propriedade BorderStyle não é suportada. " &
                                      "Esta propriedade sempre retorna 1-FixedSingle. " &
                                      "Atribuir um valor diferente de 1 dispara uma exceção.")
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overrides Property Cursor As Cursor
        Get
            ' Parent here is the shadowed Object-typed property, cast to Control; with no explicit
            ' cursor the parent's cursor is returned.
            If _cursor IsNot Nothing Then
                Return _cursor
            Else
                Return DirectCast(Parent, Control).Cursor
            End If
        End Get
        Set(value As Cursor)
            ' A non-Nothing cursor is also pushed onto the parent when one exists. Nothing clears
            ' the override and restores the saved mouse pointer and icon.
            _cursor = value
            If value IsNot Nothing Then
                If Parent IsNot Nothing Then
                    DirectCast(Parent, Control).Cursor = value
                End If
            Else
                RestoreMouseCursor()
            End If
        End Set
    End Property

    <Category("DragDrop"), DefaultValue(GetType(Icon), Nothing),
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(value As Bitmap)
            _DragIcon = value
        End Set
    End Property

    <Category("DragDrop"), DefaultValue(0)>
    Public Property DragMode As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(value As DragModeConstants)
            ' VB6Utils.SetDragMode receives both the new and current mode, plus the mouse-move
            ' handler to attach for automatic drag.
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DropHighlight As VB6Node
        Get
            Return _dropHighlight
        End Get
        Set(value As VB6Node)
            ' Assigning the same node again does nothing, so its saved color is not replaced by
            ' the highlight color.
            If _dropHighlight IsNot value Then
                ' The old node's color is restored only if it still shows the highlight color; a
                ' color set on it meanwhile is kept.
                If _dropHighlight IsNot Nothing _
                    AndAlso _dropHighlight.BackColor = SystemColors.Highlight Then
                    ' RESTORE THE UNSELECTED NODE'S BACKGROUND COLOR
                    _dropHighlight.BackColor = _saveDropHighlightBackColor
                End If
                If value IsNot Nothing Then
                    ' SAVE BACKGROUND COLOR AND HIGHLIGHT NODE
                    _saveDropHighlightBackColor = value.BackColor
                    value.BackColor = SystemColors.Highlight
                End If
                _dropHighlight = value
            End If
        End Set

    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Category("Help"), Localizable(True), DefaultValue(0)>
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(value As Integer)
            _HelpContextID = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Category("Behavior"), Localizable(True), DefaultValue(GetType(VB6ImageList), Nothing)>
    Public Property ImageList As VB6ImageList
        Get
            Return _imageList
        End Get
        Set(value As VB6ImageList)
            _imageList = value
            ' Applied immediately, subject to the picture bit of Style.
            SetImageList()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Indentation As Single
        Get
            ' Indentation is converted to and from the base Indent pixel value through the
            ' VB6Utils X-axis helpers.
            Return VB6Utils.FromPixelX(Me, Indent, True)
        End Get
        Set(value As Single)
            Indent = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overloads Property LabelEdit As MSComctlLib.LabelEditConstants
        Get
            ' Maps the base Boolean to the two classic constants: False gives tvwManual and True
            ' gives tvwAutomatic.
            If (Not MyBase.LabelEdit) Then
                Return MSComctlLib.LabelEditConstants.tvwManual
            Else
                Return MSComctlLib.LabelEditConstants.tvwAutomatic
            End If
        End Get
        Set(value As MSComctlLib.LabelEditConstants)
            Select Case value
                Case MSComctlLib.LabelEditConstants.tvwAutomatic
                    MyBase.LabelEdit = True
                Case MSComctlLib.LabelEditConstants.tvwManual
                    MyBase.LabelEdit = False
                Case Else
                    ' Any other constant is reported through InvalidPropertyValue, and the base
                    ' flag is left unchanged.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property LineStyle As MSComctlLib.TreeLineStyleConstants
        Get
            ' LineStyle is stored only as ShowRootLines: False gives tvwTreeLines and True gives
            ' tvwRootLines.
            If (Not ShowRootLines) Then
                Return MSComctlLib.TreeLineStyleConstants.tvwTreeLines
            Else
                Return MSComctlLib.TreeLineStyleConstants.tvwRootLines
            End If
        End Get
        Set(value As MSComctlLib.TreeLineStyleConstants)
            Select Case value
                Case MSComctlLib.TreeLineStyleConstants.tvwTreeLines
                    ShowRootLines = False
                Case MSComctlLib.TreeLineStyleConstants.tvwRootLines
                    ShowRootLines = True
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <Browsable(False),
     DefaultValue(GetType(Icon), Nothing),
     VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Overloads Property MouseIcon As Icon
        Get
            Return _mouseIcon
        End Get
        Set(value As Icon)
            ' The helper is called with the new icon and the stored pointer before the field is
            ' updated; MousePointer does the same in reverse.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <Browsable(False), DefaultValue(0)>
    Public Overloads Property MousePointer As MSComctlLib.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(value As MSComctlLib.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    Public Shadows Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property NetObject As TreeView
        Get
            Return Me
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Nodes As VB6Nodes
        Get
            Return _nodes
        End Get
    End Property

    ''' <summary>
    ''' Exposes the base TreeNodeCollection, which the shadowing Nodes property hides.
    ''' </summary>
    Public ReadOnly Property Nodes_ As TreeNodeCollection
        Get
            Return MyBase.Nodes
        End Get
    End Property

    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."),
     Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     VB6Annotation(WarningID:=VB6WarningID.[Object])>
    Public Overloads ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    <Category("Behavior"), Localizable(True), DefaultValue(0)>
    Public Overloads Property OLEDragMode As OLEDragConstants
        Get
            Return _oleDragMode
        End Get
        Set(value As OLEDragConstants)
            VB6Utils.SetOLEDragMode(Me, value, _oleDragMode, AddressOf Control_MouseMove)
        End Set
    End Property

    <Category("Behavior"), Localizable(True), DefaultValue(0)>
    Public Overloads Property OLEDropMode As OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(value As OLEDropConstants)
            _oleDropMode = value
            ' Any nonzero drop mode enables AllowDrop; 0 disables it.
            AllowDrop = (value <> 0)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Scroll As Boolean
        Get
            Return MyBase.Scrollable
        End Get
        Set(value As Boolean)
            MyBase.Scrollable = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelectedItem As VB6Node
        Get
            If (MyBase.SelectedNode Is Nothing) Then
                Return Nothing
            Else
                ' Maps the selected base node back to its wrapper.
                Return Nodes.FindVB6Item(MyBase.SelectedNode)
            End If
        End Get
        Set(value As VB6Node)
            If (value Is Nothing) Then
                MyBase.SelectedNode = Nothing
            Else
                ' Assigning a wrapper selects its underlying TreeNode, which raises AfterSelect
                ' and can run single-sel toggling.
                MyBase.SelectedNode = value.Object
            End If
        End Set
    End Property

    <Category("Behavior"), Localizable(True), DefaultValue(False)>
    Public Property SingleSel() As Boolean
        Get
            Return _SingleSel
        End Get
        Set(value As Boolean)
            _SingleSel = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Style As MSComctlLib.TreeStyleConstants
        Get
            Dim value As Integer = 0
            If _showImages Then
                value += 1
            End If
            If Me.ShowPlusMinus Then
                value += 2
            End If
            If Me.ShowLines Then
                value += 4
            End If
            Return CType(value, MSComctlLib.TreeStyleConstants)
        End Get
        Set(value As MSComctlLib.TreeStyleConstants)
            If value < 0 OrElse value > 8 Then
                VB6Errors.InvalidPropertyValue(Nothing)
            Else
                ' ShowRootLines is saved first and written back after the flags change, so a Style
                ' assignment leaves LineStyle as it was.
                Dim saveShowRootLines As Boolean = Me.ShowRootLines

                ' Each flag is read with And against its named constant, then SetImageList applies
                ' the picture bit to the base control.
                _showImages = ((value And MSComctlLib.TreeStyleConstants.tvwPictureText) <> 0)
                Me.ShowPlusMinus = ((value And MSComctlLib.TreeStyleConstants.tvwPlusMinusText) <> 0)
                Me.ShowLines = ((value And MSComctlLib.TreeStyleConstants.tvwTreelinesText) <> 0)

                SetImageList()
                Me.ShowRootLines = saveShowRootLines
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the text for a tooltip.
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

#End Region

    <Category("Help"), Localizable(True), DefaultValue(0)>
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            ' Stored only here; read by OnHelpRequested and ShowWhatsThis together with
            ' HelpContextID.
            Return _WhatsThisHelpID
        End Get
        Set(value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width As Single Implements IVB6Control.Width
        Get
            ' Width is read and written through VB6Utils, like Left, Top and Height.
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

#End Region

End Class
