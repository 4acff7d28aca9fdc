' Shows a directory's ancestors and its visible subfolders in a TreeView, keeping a list-box style
' index over them. Setting Path normalizes the text, then Refresh rebuilds the nodes and the
' Change event is raised. Refresh tags each node with an integer index and records it in
' _nodeIndices. List, ListIndex and TopIndex go through those tags, while the selection and scroll
' handlers raise Click and Scroll. _disableAfterSelect is shared by the Path setter and
' OnAfterSelect, so a selection made while the tree is rebuilt raises no Click. The mouse, key,
' focus, help and drag overrides each call the base handler first and then hand the event to
' VB6Utils or VB6EventDispatcher.
#Region "Imports directives"

Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports VBLibrary.VBRUN
Imports VBLibrary.Events

#End Region

<ToolboxBitmap(GetType(TreeView))> _
<VB6Object("VB.DirListBox", DefaultMember:="Text")> _
<DefaultEvent("Change")> _
<ToolboxItem(True)> _
Partial Public Class VB6DirListBox
    Inherits TreeView
    Implements ISupportInitialize, IClassicDragDrop, IVB6Control, IVB6DragDropSource

#Region "Fields"

    Private _DragIcon As Bitmap
    Private _HelpContextID As Integer
    Private _WhatsThisHelpID As Integer
    ''' <summary>
    ''' While True, OnAfterSelect raises no Click. Both the Path setter and OnAfterSelect set it
    ''' inside Try/Finally, which blocks reentry and suppresses the selection Refresh makes.
    ''' </summary>
    Private _disableAfterSelect As Boolean
    Private _dragMode As DragModeConstants
    ''' <summary>
    ''' Number of visible subfolders found by the last Refresh. It excludes the ancestor nodes,
    ''' which carry negative indices.
    ''' </summary>
    Private _listCount As Integer
    Private _mouseIcon As System.Drawing.Icon
    Private _mousePointer As MousePointerConstants
    ''' <summary>
    ''' Maps each node's integer Tag to the node itself. Ancestors use negative keys ending at -1
    ''' for the current directory, and subfolders use 0 to ListCount-1. It is rebuilt on every
    ''' Refresh.
    ''' </summary>
    Private _nodeIndices As Dictionary(Of Integer, TreeNode)
    Private _oleDragMode As OLEDragConstants
    Private _oleDropMode As OLEDropConstants
    ''' <summary>
    ''' Starts empty so the first empty assignment from EndInit can choose a default folder.
    ''' </summary>
    Private _path As String = ""
    ''' <summary>
    ''' Last TopIndex seen. CheckScroll compares against it so each change of the top node raises
    ''' Scroll once.
    ''' </summary>
    Private _saveTopIndex As Integer

#End Region

#Region "Events"

    ''' <summary>
    ''' VB6EventDispatcher.Raise is called with strings that equal these event names, so renaming an
    ''' event needs the matching string changed too.
    ''' </summary>
    Public Event Change As VB6EventHandler
    Public Shadows Event Click As VB6EventHandler
    Public Event DblClick As VB6EventHandler
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Public Shadows Event LostFocus As VB6EventHandler
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event Scroll As VB6EventHandler
    Public Event Validate As VB6CancelEventHandler

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' The node image indices that Refresh assigns refer to ImageList1. The shadowed properties
        ' below hide these base settings from callers and always report the values set here.
        MyBase.ImageList = ImageList1
        MyBase.ShowLines = False
        MyBase.ShowPlusMinus = False
        MyBase.ShowRootLines = False
        MyBase.Indent = 5
        MyBase.FullRowSelect = True
        MyBase.HideSelection = False
    End Sub

#End Region

#Region "Methods"

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    ''' <summary>
    ''' Raises Scroll only when the top node's index differs from the saved one, then stores the new
    ''' value so repeated calls without scrolling stay silent.
    ''' </summary>
    Private Sub CheckScroll()
        If Me.TopIndex <> _saveTopIndex Then
            _saveTopIndex = Me.TopIndex
            VB6EventDispatcher.Raise(Me, "Scroll")
        End If
    End Sub

    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticOLEDrag(Me, Me.OLEDragMode, e)
    End Sub

    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Assigning an empty string while _path is still empty makes the Path setter fall back to the
    ''' calling assembly's folder, so the control shows a directory once initialization ends.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        Path = ""
    End Sub

    ''' <summary>
    ''' TreeNode.FullPath joins node texts with the tree's separator, and the root node text already
    ''' ends with a backslash. For a root "C:\" with children "A" and "B", FullPath gives "C:\\A\B",
    ''' which this turns into "C:\A\B".
    ''' </summary>
    Private Function GetNodeFullPath(ByVal node As TreeNode) As String
        Return node.FullPath.Replace(":\\", ":\")
    End Function

    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
    End Sub

    ''' <summary>
    ''' Reports that both move and copy are allowed, whatever the effects value passed in.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        effects = OLEDropEffectConstants.vbDropEffectMove Or OLEDropEffectConstants.vbDropEffectCopy
    End Sub

    ''' <summary>
    ''' Only the selected node's own text (the folder name, not its full path) is offered as text
    ''' data. With no selection, data and effects are left as they came in.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        If Not Me.SelectedNode Is Nothing Then
            data.SetData(Me.SelectedNode.Text, ClipBoardConstants.vbCFText)
            effects = OLEDropEffectConstants.vbDropEffectMove Or OLEDropEffectConstants.vbDropEffectCopy
        End If
    End Sub

    ''' <summary>
    ''' Single.MinValue is the default for each optional argument left out. The values go straight
    ''' to VB6Utils.Move.
    ''' </summary>
    Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag() Implements IVB6DragDropSource.OLEDrag
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Raises Click at most once per user selection and then checks whether the selection scrolled
    ''' the tree. Nothing is raised in design mode or while the Path setter is rebuilding the tree.
    ''' </summary>
    Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
        MyBase.OnAfterSelect(e)
        If Not VB6Utils.IsDesignMode Then
            If Not _disableAfterSelect Then
                Try
                    _disableAfterSelect = True
                    VB6EventDispatcher.Raise(Me, "Click")
                    Me.CheckScroll()
                Finally
                    _disableAfterSelect = False
                End Try
            End If
        End If
    End Sub

    Protected Overrides Sub OnBeforeCollapse(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        ' Every collapse is cancelled, so the chain from the root to the current folder always
        ' stays expanded.
        e.Cancel = True
        MyBase.OnBeforeCollapse(e)
    End Sub

    ''' <summary>
    ''' A double-click moves into the selected folder by assigning its full path to Path, which
    ''' rebuilds the tree and raises Change.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnDoubleClick(e)
        If Not VB6Utils.IsDesignMode Then
            Me.Path = GetNodeFullPath(Me.SelectedNode)
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        Me.ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        Me.ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no DragEventArgs, so an empty set is created to send the leave state
        ' through the same dispatch as enter and over.
        Dim ddargs = VB6Utils.CreateDragEventArgs()
        Me.ProcessDragOver(ddargs, DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        Me.ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base help handling runs only when VB6Utils.ShowHelp reports that it did not show
        ' help.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Public Shared Widening Operator CType(ByVal obj As VB6DirListBox) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DirListBox)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal [var] As VB6Variant) As VB6DirListBox
        Return VB6Variant.ConvertToType(Of VB6DirListBox)([var])
    End Operator

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from _path. The ancestors go from the root down, each tagged with an
    ''' increasing negative index, followed by the sorted visible subfolders tagged from 0. The
    ''' current directory ends up selected, visible and expanded.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()

        If Not Me.DesignMode Then
            Try
                Dim st As New Stack(Of String)
                Me._nodeIndices = New Dictionary(Of Integer, TreeNode)

                Dim txt As String = _path
                ' Walks up one level at a time until only the root remains. For "C:\A\B" this
                ' pushes "C:\A\B" and "C:\A", leaving txt as "C:\".
                While Not Functions.EqualStrings(IO.Path.GetPathRoot(txt), txt)
                    st.Push(txt)
                    txt = IO.Path.GetDirectoryName(txt)
                End While

                ' Gives the root the lowest index so the current directory lands on -1. With two
                ' pushed levels ix starts at -3: root -3, "A" -2, "B" -1.
                Dim ix As Integer = -(st.Count + 1)

                MyBase.Nodes.Clear()
                Dim node As TreeNode = MyBase.Nodes.Add(txt)
                node.ImageIndex = 1
                node.SelectedImageIndex = 1
                node.Tag = ix
                Me._nodeIndices.Add(ix, node)
                While st.Count > 0
                    ' Only the last path segment becomes the node text, so GetNodeFullPath can
                    ' rebuild the full path by joining the texts.
                    txt = IO.Path.GetFileName(st.Pop())
                    node = node.Nodes.Add(txt)
                    node.ImageIndex = 1
                    node.SelectedImageIndex = 1
                    ix += 1
                    node.Tag = ix
                    Me._nodeIndices.Add(ix, node)
                End While

                Dim list As String() = VB6Utils.GetDirectories(_path)
                ' The sort ignores case, so the order does not depend on the case of folder names.
                Array.Sort(list, StringComparer.OrdinalIgnoreCase)
                ix = 0
                For Each s As String In list
                    Dim at As IO.FileAttributes = File.GetAttributes(s)
                    ' Hidden or system folders get no node and no index, so indices 0 to
                    ' ListCount-1 count only the shown folders.
                    If (at And (IO.FileAttributes.Hidden Or IO.FileAttributes.System)) = 0 Then
                        Dim n As TreeNode = node.Nodes.Add(IO.Path.GetFileName(s))
                        n.ImageIndex = 0
                        n.SelectedImageIndex = 0
                        n.Tag = ix
                        Me._nodeIndices.Add(ix, n)
                        ix += 1
                    End If
                Next

                Me._listCount = ix

                ' After the loop, node is the current directory. Selecting it here happens while
                ' _disableAfterSelect may be set by the Path setter, which keeps Click from
                ' firing.
                Me.SelectedNode = node
                node.EnsureVisible()
                node.Expand()
                ' Resets the scroll baseline so the rebuild itself does not raise Scroll.
                Me._saveTopIndex = Me.TopIndex
            Catch ex As IO.DirectoryNotFoundException
                VB6Errors.PathNotFound(Nothing)
            Catch ex As IO.IOException
                VB6Errors.DeviceUnavailable(Nothing)
            End Try
        End If
    End Sub

    Public Sub SetFocus()
        Me.Focus()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)

        ' After the base class handles either of these two messages, the top node may have
        ' changed, so CheckScroll runs.
        If m.Msg = 32 OrElse m.Msg = 522 Then
            CheckScroll()
        End If
    End Sub

    Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region

#Region "Properties"

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.Appearance)> _
    Public Shadows Property Appearance() As VB6AppearanceConstants
        Get
            Return VB6AppearanceConstants.ThreeD
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            ' ThreeD is the only accepted value, and any other value is reported as an unsupported
            ' member.
            If value <> VB6AppearanceConstants.ThreeD Then VB6Errors.UnsupportedMember(Me, "A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <DefaultValue(GetType(Drawing.Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(ByVal value As Bitmap)
            _DragIcon = value
        End Set
    End Property

    <DefaultValue(DragModeConstants.vbManual)> _
    Public Property DragMode() As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As DragModeConstants)
            ' VB6Utils receives the new mode, the current mode field and the mouse-move handler
            ' that starts an automatic drag.
            VB6Utils.SetDragMode(Me, value, _dragMode, New MouseEventHandler(AddressOf Me.Control_MouseMoveDD))
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontBold() As Boolean
        Get
            Return Me.Font.Bold
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontItalic() As Boolean
        Get
            Return Me.Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal value As String)
            If value <> Me.FontName Then
                ' A new Font is built only when the name changes, keeping the current size and
                ' style. FontSize does the same for size.
                MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            If value <> Me.FontSize Then
                MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru() As Boolean
        Get
            Return Me.Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontUnderline() As Boolean
        Get
            Return Me.Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property FullRowSelect() As Boolean
        Get
            ' This and the following shadowed tree settings return the constants set in the
            ' constructor and ignore assignments, so callers cannot change the list-box look.
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Localizable(True)> _
    <Category("Help")> _
    <DefaultValue(0)> _
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return Me._HelpContextID
        End Get
        Set(ByVal value As Integer)
            Me._HelpContextID = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property HideSelection() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property ImageIndex() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property ImageList() As ImageList
        Get
            Return Nothing
        End Get
        Set(ByVal value As ImageList)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property Indent() As Integer
        Get
            Return 5
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Default Public ReadOnly Property List(ByVal index As Integer) As String
        Get
            Dim n As TreeNode = Nothing
            ' Negative indices return ancestors: with _path "C:\A\B", List(-1) is "C:\A\B" and
            ' List(-3) is "C:\". Any index not in the map returns an empty string.
            If Me._nodeIndices.TryGetValue(index, n) Then
                Return GetNodeFullPath(n)
            End If
            Return ""
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public ReadOnly Property ListCount() As Integer
        Get
            Return _listCount
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ListIndex() As Integer
        Get
            ' Tags are the integers set by Refresh. With no selection the result is -1, which is
            ' also the current directory's tag.
            Return If(MyBase.SelectedNode IsNot Nothing, CInt(MyBase.SelectedNode.Tag), -1)
        End Get
        Set(ByVal value As Integer)
            Dim n As TreeNode = Nothing
            ' Only indices produced by the last Refresh are accepted. Selecting a node goes
            ' through OnAfterSelect, so a valid assignment raises Click.
            If Me._nodeIndices.TryGetValue(value, n) Then
                MyBase.SelectedNode = n
            Else
                VB6Errors.InvalidPropertyArrayIndex(Nothing)
            End If
        End Set
    End Property

    <DefaultValue(GetType(Drawing.Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    <Browsable(False)> _
    Public Property MouseIcon() As System.Drawing.Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            ' The cursor is set from the new icon together with the current MousePointer before
            ' the field is updated. The MousePointer setter mirrors this with the stored icon.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <DefaultValue(MousePointerConstants.vbDefault)> _
    <Browsable(False)> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows ReadOnly Property Nodes() As TreeNodeCollection
        Get
            ' Returns Nothing so callers cannot edit the node collection. Code in this class
            ' reaches the nodes through MyBase.Nodes.
            Return Nothing
        End Get
    End Property

    <Category("Behavior")> _
    <DefaultValue(OLEDragConstants.vbOLEDragManual)> _
    <Localizable(True)> _
    Public Property OLEDragMode() As OLEDragConstants
        Get
            Return _oleDragMode
        End Get
        Set(ByVal value As OLEDragConstants)
            ' VB6Utils receives the current OLE drag mode field and the handler that checks for an
            ' automatic OLE drag on mouse move.
            VB6Utils.SetOLEDragMode(Me, value, _oleDragMode, New MouseEventHandler(AddressOf Me.Control_MouseMove))
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(OLEDropConstants.vbOLEDropNone)> _
    <Localizable(True)> _
    Public Property OLEDropMode() As OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As OLEDropConstants)
            _oleDropMode = value
            ' Drops are accepted only for a mode other than none.
            MyBase.AllowDrop = (value <> OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Path() As String
        Get
            Return Me._path
        End Get
        Set(ByVal value As String)
            ' Correct null and relative directory names
            value = Functions.FixNullString(value)
            ' If the text contains a drive letter followed by a colon and a space anywhere, only
            ' that match is kept. For example "c: " becomes "c:" after the trim and "c:\" below.
            Dim mtch As Match = Regex.Match(value, "[a-z]: ", RegexOptions.IgnoreCase)
            If mtch.Success Then value = mtch.Value
            value = value.TrimEnd()
            ' An empty value picks the calling assembly's folder only when no path has been set
            ' yet. Later empty values stay empty and are ignored by the check at the end.
            If value.Length = 0 AndAlso Me._path.Length = 0 Then
                value = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetCallingAssembly().Location)
            End If
            ' A relative folder name is taken from the current folder.
            If value.Length > 0 AndAlso Not IO.Path.IsPathRooted(value) AndAlso Not (value.Length = 2 AndAlso value(1) = ":"c) Then
                value = IO.Path.GetFullPath(value)
            End If
            ' A drive gets a trailing backslash ("D:" gives "D:\"). Other paths lose one
            ' ("C:\Temp\" gives "C:\Temp"), so equal folders compare equal to _path.
            If value.Length = 2 AndAlso value(1) = ":"c Then
                value &= "\"
            ElseIf value.Length > 3 AndAlso value.EndsWith("\") Then
                value = value.Substring(0, value.Length - 1)
            End If

            ' Refresh and Change happen only for a real change. Refresh may raise a path or device
            ' error after _path has already been stored.
            If Me._path <> value AndAlso value.Length > 0 Then
                Me._path = value
                Try
                    Me._disableAfterSelect = True
                    Me.Refresh()
                    VB6EventDispatcher.Raise(Me, "Change")
                Finally
                    Me._disableAfterSelect = False
                End Try
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property SelectedImageIndex() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property ShowLines() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property ShowPlusMinus() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property ShowRootLines() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property TopIndex() As Integer
        Get
            ' The tag of the first visible node, using the same index scheme as ListIndex, or -1
            ' when the tree has no top node.
            Return If(MyBase.TopNode IsNot Nothing, CInt(MyBase.TopNode.Tag), -1)
        End Get
        Set(ByVal value As Integer)
            Dim n As TreeNode = Nothing
            ' Scrolls so the node with that index is on top. Indices not produced by the last
            ' Refresh are rejected as an invalid property value.
            If Me._nodeIndices.TryGetValue(value, n) Then
                MyBase.TopNode = n
            Else
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    <Localizable(True)> _
    <Category("Help")> _
    <DefaultValue(0)> _
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return Me._WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            Me._WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

#End Region

End Class
