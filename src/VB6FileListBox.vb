Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Microsoft.VisualBasic
Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.IO
Imports VBLibrary.Events

''' <summary>
''' Provides an emulation of the VB6 FileListbox control.
''' </summary>
''' <remarks></remarks>
<DefaultEvent("Click"), _
ToolboxBitmap(GetType(ListBox)), _
ToolboxItem(True), _
VB6Object("VB.FileListBox", DefaultMember:="Path")> _
Public Class VB6FileListBox
	Inherits ListBox
	Implements IVB6Control, ISupportInitialize, IVB6DragDropSource, IClassicDragDrop

#Region " Private Fields "
	Private _DragIcon As Bitmap
	Private _HelpContextID As Integer
	Private _WhatsThisHelpID As Integer

	Private _appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
	Private _archive As Boolean = True
	Private _borderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
	Private _dragMode As VBRUN.DragModeConstants
	Private _fileName As String = ""
	Private _hidden As Boolean
	Private _mousePointer As VBRUN.MousePointerConstants
	Private _mouseIcon As Icon
	Private _normal As Boolean = True
	Private _oleDragMode As VBRUN.OLEDragConstants
	Private _oleDropMode As VBRUN.OLEDropConstants
	Private _path As String = ""
	Private _pattern As String = "*.*"
	Private _readOnly As Boolean = True
	Private _saveTopIndex As Integer
	Private _system As Boolean
#End Region

#Region " Constructor "

	''' <summary>
	''' Field initializers run after MyBase.New, so ObjectIsInitializing is already True when
	''' Path is set below. The path is stored, but the first listing waits for EndInit.
	''' </summary>
	Public Sub New()

		MyBase.New()

		' We set the path here since otherwise it will not be 
		' set in InitializeComponent()
		Me.Path = ""

	End Sub

#End Region

#Region " Private Methods "

	Private Sub CheckScroll()
		' Scroll is raised only when TopIndex differs from the last value seen. The saved
		' value starts at 0, so checks made while the list is still at the top raise nothing.
		If _saveTopIndex <> Me.TopIndex Then
			_saveTopIndex = Me.TopIndex
			VB6EventDispatcher.Raise(Me, "Scroll")
		End If
	End Sub

	Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As Global.System.Windows.Forms.MouseEventArgs)
		VB6Utils.CheckAutomaticOLEDrag(Me, Me.OLEDragMode, e)
	End Sub

	Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As Global.System.Windows.Forms.MouseEventArgs)
		VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
	End Sub

	Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
		VB6Utils.DispatchOLEDragDropEvent(Me, e)
	End Sub

	Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
		VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
	End Sub

	''' <summary>
	''' Reloads Items from Path using the given pattern and keeps only files that pass the
	''' attribute flags. When throwIfNoFiles is True, file-not-found is raised if no part of the
	''' pattern matches anything.
	''' </summary>
	Private Sub RefreshFileList(ByVal pattern As String, ByVal throwIfNoFiles As Boolean)

		' While initializing or in the designer nothing is read from disk and the current
		' items stay as they are. A control built in code without a call to EndInit stays in
		' this state, because only EndInit clears the flag.
		If Me.ObjectIsInitializing Or VB6Utils.IsDesignMode Then
			Return
		End If

		' Only missing drive or folder errors are turned into the VB6 errors below; any other
		' exception leaves this method. If GetFiles throws, the old items are kept. If
		' GetAttributes throws, the list is left cleared or partly filled.
		Try
			Dim fileList As New List(Of String)
			' Parts are separated by semicolons and each is passed to Directory.GetFiles on
			' its own. The names are listed sorted, whatever order the file system returns.
			Dim patterns As String() = pattern.Split(";"c)
			For Each pat In patterns
				fileList.AddRange(Directory.GetFiles(Me.Path, pat))
			Next
			fileList.Sort(StringComparer.OrdinalIgnoreCase)
			' This check runs before Items.Clear, so if the raised error throws, the previous
			' list is still shown.
			If fileList.Count = 0 Then
				If throwIfNoFiles Then
					VB6Errors.FileNotFound(Nothing)
				End If
			End If

			Me.Items.Clear()
			For Each filePath In fileList

				Dim isIncluded As Boolean = True
				' Items hold bare names only. The folder comes from Path, which OLEStart joins
				' back on.
				Dim justFile As String = Global.System.IO.Path.GetFileName(filePath)
				Dim fileAttr As FileAttributes = File.GetAttributes(filePath)
				' Archive and ReadOnly filtering only takes effect when Normal is False. With
				' Normal True every file passes this block whatever those two flags say, and
				' only the Hidden and System tests below can drop it.
				If Not Me.Normal Then
					' These tests compare the whole attribute set for equality, not single
					' bits, so a file is dropped only when its attributes are exactly that
					' set. For example, a file with Archive Or NotContentIndexed matches none
					' of the four tests and stays listed.
					If fileAttr = FileAttributes.Normal Then
						isIncluded = False
					End If
					If Not Me.Archive AndAlso fileAttr = FileAttributes.Archive Then
						isIncluded = False
					End If
					If Not Me.ReadOnly AndAlso fileAttr = FileAttributes.ReadOnly Then
						isIncluded = False
					End If
					' The single-flag tests above each miss a file that is both read-only and
					' archived. With both flags off, a file whose attributes are exactly
					' ReadOnly Or Archive is dropped here.
					If Not Me.Archive AndAlso Not Me.ReadOnly AndAlso _
						fileAttr = (FileAttributes.ReadOnly Or FileAttributes.Archive) Then
						isIncluded = False
					End If
				End If
				' Hidden and System use bit tests and apply even when Normal is True, so a
				' hidden file is excluded whatever other attributes it carries.
				If Not Me.Hidden AndAlso (fileAttr And FileAttributes.Hidden) <> 0 Then
					isIncluded = False
				End If
				If Not Me.System AndAlso (fileAttr And FileAttributes.System) <> 0 Then
					isIncluded = False
				End If

				If isIncluded Then
					Me.Items.Add(justFile)
				End If

			Next
		Catch x As DriveNotFoundException
			VB6Errors.DeviceUnavailable(Nothing)
		Catch x As DirectoryNotFoundException
			VB6Errors.PathNotFound(Nothing)
		End Try
	End Sub

	Private Sub SetBorderStyle()
		' Appearance only matters when a border is shown: Flat gives a single line and ThreeD
		' gives a 3D edge.
		If Me.BorderStyle = VB6BorderStyleConstants.None Then
			MyBase.BorderStyle = Global.System.Windows.Forms.BorderStyle.None
		Else
			If Me.Appearance = VB6AppearanceConstants.Flat Then
				MyBase.BorderStyle = Global.System.Windows.Forms.BorderStyle.FixedSingle
			Else
				MyBase.BorderStyle = Global.System.Windows.Forms.BorderStyle.Fixed3D
			End If
		End If
	End Sub

#End Region

#Region " Events "

	' Generate events
	Public Event Click As VB6EventHandler
	Public Event DblClick As VB6EventHandler
	Public Event DragDrop As VB6DragDropEventHandler _
		Implements IClassicDragDrop.DragDrop
	Public Event DragOver As VB6DragOverEventHandler _
		Implements IClassicDragDrop.DragOver
	Public Event GotFocus As VB6EventHandler
	Public Shadows Event KeyDown As VB6KeyEventHandler
	Public Event KeyPress As VB6KeyPressEventHandler
	Public Event KeyUp As VB6KeyEventHandler
	Public Event LostFocus As VB6EventHandler
	Public Event MouseDown As VB6MouseEventHandler
	Public Event MouseMove As VB6MouseEventHandler
	Public Event MouseUp As VB6MouseEventHandler
	Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
	Public Event OLEDragDrop As VB6OLEDragDropEventHandler
	Public Event OLEDragOver As VB6OLEDragOverEventHandler
	Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
	Public Event OLESetData As VB6OLESetDataEventHandler
	Public Event OLEStartDrag As VB6OLEStartDragEventHandler
	Public Event PathChange As VB6EventHandler
	Public Event PatternChange As VB6EventHandler
	Public Event Scroll As VB6EventHandler
	Public Event Validate As VB6CancelEventHandler

	''' <summary>
	''' Raise the Click event when the selection changes.
	''' </summary>
	''' <param name="e">The event arguments.</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnSelectedIndexChanged(ByVal e As Global.System.EventArgs)
		MyBase.OnSelectedIndexChanged(e)
		' Click follows every selection change, including ones made from the keyboard or from
		' code. The scroll check after it catches selection moves that scrolled the list.
		VB6EventDispatcher.Raise(Me, "Click")
		CheckScroll()
	End Sub

	''' <summary>
	''' Intercept the WndProc to check when the scroll position changes.
	''' </summary>
	''' <param name="m">The message to process.</param>
	''' <remarks></remarks>
	Protected Overrides Sub DefWndProc(ByRef m As Global.System.Windows.Forms.Message)
		MyBase.DefWndProc(m)
		' Checked after base processing, so TopIndex already reflects any scrolling these
		' messages caused.
		If m.Msg = 32 OrElse m.Msg = 522 Then
			CheckScroll()
		End If
	End Sub

	''' <summary>
	''' Detect key events.
	''' </summary>
	''' <param name="e">The key event arguments.</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnKeyDown(ByVal e As Global.System.Windows.Forms.KeyEventArgs)
		MyBase.OnKeyDown(e)
		VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
	End Sub

	''' <summary>
	''' Detect key events.
	''' </summary>
	''' <param name="e">The key event arguments.</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnKeyPress(ByVal e As Global.System.Windows.Forms.KeyPressEventArgs)
		MyBase.OnKeyPress(e)
		VB6Utils.DispatchKeyPressEvent(Me, e)
	End Sub

	''' <summary>
	''' Detect key events.
	''' </summary>
	''' <param name="e">The key event arguments.</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnKeyUp(ByVal e As Global.System.Windows.Forms.KeyEventArgs)
		MyBase.OnKeyUp(e)
		VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
	End Sub

	''' <summary>
	''' Detect mouse events.
	''' </summary>
	''' <param name="e">The mouse event arguments.</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
		MyBase.OnMouseDoubleClick(e)
		' Division here is floating point, so the test compares a row position. For example,
		' TopIndex 3, Y 40 and ItemHeight 16 give 5.5, which raises DblClick only when there
		' are at least 6 items. A double-click on the blank area below the last item is
		' ignored.
		If Me.Items.Count > 0 AndAlso _
			Me.TopIndex + (e.Y / Me.ItemHeight) < Me.Items.Count Then
			VB6EventDispatcher.Raise(Me, "DblClick")
		End If
	End Sub

	''' <summary>
	''' Detect mouse events.
	''' </summary>
	''' <param name="e">The mouse event arguments.</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
		MyBase.OnMouseDown(e)
		VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
	End Sub

	''' <summary>
	''' Detect mouse events.
	''' </summary>
	''' <param name="e">The mouse event arguments.</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
		MyBase.OnMouseMove(e)
		VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
	End Sub

	''' <summary>
	''' Detect mouse events.
	''' </summary>
	''' <param name="e">The mouse event arguments.</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
		MyBase.OnMouseUp(e)
		VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
	End Sub

	''' <summary>
	''' Raise the Validate event.
	''' </summary>
	''' <param name="e">The event arguments.</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnValidating(ByVal e As Global.System.ComponentModel.CancelEventArgs)
		MyBase.OnValidating(e)
		VB6Utils.DispatchValidate(Me, e)
	End Sub

	''' <summary>
	''' Detect when the control receives the focus.
	''' </summary>
	''' <param name="e">The event arguments.</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnGotFocus(ByVal e As Global.System.EventArgs)
		MyBase.OnGotFocus(e)
		VB6EventDispatcher.Raise(Me, "GotFocus")
	End Sub

	Protected Overrides Sub OnLostFocus(ByVal e As Global.System.EventArgs)
		MyBase.OnLostFocus(e)
		VB6EventDispatcher.Raise(Me, "LostFocus")
	End Sub

	Protected Overrides Sub OnHelpRequested(ByVal e As Global.System.Windows.Forms.HelpEventArgs)
		' The WinForms help handling only runs when ShowHelp reports that it did not handle
		' the request.
		If Not VB6Utils.ShowHelp(Me, App6.HelpFile, Me.Handle, Me.HelpContextID, _
			Me.WhatsThisHelpID) Then
			MyBase.OnHelpRequested(e)
		End If
	End Sub

	Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
		MyBase.OnDragDrop(e)
		ProcessDragDrop(e)
	End Sub

	Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
		MyBase.OnDragEnter(e)
		ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
	End Sub

	Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
		MyBase.OnDragLeave(e)
		' WinForms passes no DragEventArgs on leave, so a blank set is built to report vbLeave
		' through the same path as enter and over.
		Dim ev As DragEventArgs = VB6Utils.CreateDragEventArgs()
		ProcessDragOver(ev, VBRUN.DragOverConstants.vbLeave)
	End Sub

	Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
		MyBase.OnDragOver(e)
		ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
	End Sub

#End Region

#Region " Public Methods "

	' Allow users to begin dragging operations.
	Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
		VB6Utils.StartDragDrop(Me, action)
	End Sub
	' Allow users to begin OLE dragging operations.
	Public Sub OLEDrag() Implements IVB6DragDropSource.OLEDrag
		VB6Utils.StartOLEDragDrop(Me, Nothing)
	End Sub
	Private Sub OLECompleteDrag2(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
		' nop
	End Sub

	Private Sub OLEGiveFeedback2(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
		effects = 7
	End Sub

	''' <summary>
	''' Builds the drag data from the selection: text holding the bare names, and a file list
	''' holding full paths.
	''' </summary>
	Private Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
		Dim sb As New StringBuilder
		Dim idx As Integer
		Dim text As String
		' Each selected name goes on its own line of the text, and its full path, joined to
		' the current Path, is added to Files.
		If Me.SelectedIndices.Count > 0 Then
			' Collect all selected items
			For Each idx In Me.SelectedIndices
				text = Me.List(idx)
				' AppendLine leaves a line break after the last name, while the single-item
				' branch below adds none.
				sb.AppendLine(text)
				data.Files.Add(Global.System.IO.Path.Combine(Me.Path, text))
			Next
		ElseIf Me.SelectedIndex >= 0 Then
			' Collect single selected item
			text = Me.List(Me.SelectedIndex)
			sb.Append(text)
			data.Files.Add(Global.System.IO.Path.Combine(Me.Path, text))
		End If
		' With nothing selected, no data is set and effects keeps the value passed in.
		If sb.Length <> 0 Then
			data.SetData(sb.ToString(), 1)
			effects = 7
		End If
	End Sub

	''' <summary>
	''' Omitted arguments arrive as Single.MinValue.
	''' </summary>
	Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
		VB6Utils.Move(Me, left, top, width, height)
	End Sub

	''' <summary>
	''' Repaints the control and reloads the file list.
	''' </summary>
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		' Passes False so that an empty result never raises. The Archive, Hidden, Normal,
		' ReadOnly and System setters all reload through here.
		RefreshFileList(Me.Pattern, False)
	End Sub

	''' <summary>
	''' Sets focus to this control.
	''' </summary>
	''' <remarks></remarks>
	Public Sub SetFocus()
		Me.Focus()
	End Sub

	''' <summary>
	''' Displays context-sensitive Help for the control.
	''' </summary>
	Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
		VB6Utils.ShowWhatsThisHelp(Me, App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
	End Sub

	''' <summary>
	''' Moves a control to the front or back of the z-order within its graphical level.
	''' </summary>
	''' <param name="position">Specifies where the objects are moved in the z-order.</param>
	''' <remarks></remarks>
	Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
		VB6Utils.ZOrder(Me, position)
	End Sub

#End Region

#Region " Public Properties "

	''' <summary>
	''' Specifies whether or not objects are bound in the three-dimensional display standard. 0 - FIxed single 
	''' Specifies that the object has a flat or single-line border. 1 (Default) – Three-dimensional Specifies 
	''' that the object has a three-dimensional appearance. 
	''' </summary>
	<Category("Appearance"), _
	DefaultValue(VB6AppearanceConstants.ThreeD), _
	Localizable(True)> _
	Public Property Appearance() As VB6AppearanceConstants
		Get
			Return _appearance
		End Get
		Set(ByVal value As VB6AppearanceConstants)
			If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
				VB6Errors.InvalidPropertyValue(Nothing)
			End If
			If _appearance <> value Then
				_appearance = value
				SetBorderStyle()
			End If
		End Set
	End Property

	''' <summary>
	''' Specifies whether or not normal files are be displayed.  0 - (False; Default) Specifies that archive files 
	''' are not be displayed. Archive files can be searched for and opened, but not created. -1 - (True) Specifies 
	''' that Archive files are also be displayed.
	''' </summary>
	<Category("Behavior"), _
	DefaultValue(True)> _
	Public Property Archive() As Boolean
		Get
			Return _archive
		End Get
		Set(ByVal value As Boolean)
			If _archive <> value Then
				_archive = value
				Refresh()
			End If
		End Set
	End Property

	''' <summary>
	''' Returns or sets the style of the control's border.
	''' </summary>
	<Browsable(False), _
	DefaultValue(VB6BorderStyleConstants.FixedSingle), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows Property BorderStyle() As VB6BorderStyleConstants
		Get
			Return _borderStyle
		End Get
		Set(ByVal value As VB6BorderStyleConstants)
			If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then
				VB6Errors.InvalidPropertyValue(Nothing)
			End If
			If _borderStyle <> value Then
				_borderStyle = value
				SetBorderStyle()
			End If
		End Set
	End Property

	''' <summary>
	''' Returns an object containing the control.
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property Container() As Object Implements IVB6Control.Container
		Get
			Return VB6Utils.GetControlContainer(Me)
		End Get
		Set(ByVal value As Object)
			VB6Utils.ChangeContainer(Me, value)
		End Set
	End Property

	''' <summary>
	''' Returns or sets the icon to be displayed as the pointer in a drag-and-drop operation.
	''' </summary>
	<DefaultValue(GetType(Icon), Nothing), _
	VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
	Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
		Get
			Return _DragIcon
		End Get
		Set(ByVal value As Bitmap)
			_DragIcon = value
		End Set
	End Property

	''' <summary>
	''' Returns or sets a value that determines whether the control responds when another control is dragged over it 
	''' or initiates a drag-and-drop operation.
	''' </summary>
	<DefaultValue(VBRUN.DragModeConstants.vbManual)> _
	Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
		Get
			Return _dragMode
		End Get
		Set(ByVal value As VBRUN.DragModeConstants)
			VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Me.Control_MouseMoveDD)
		End Set
	End Property

	''' <summary>
	''' Returns or sets the path and filename to be displayed in the FileListBox; read-only at run time. 
	''' Multiple filename extensions may be specified, separated by commas. For example, C:\FORMS\*.frm,*.ctl 
	''' will list all the form and control files in the root directory of drive C: and the FORMS directory.
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows Property FileName() As String
		Get
			If _fileName <> "" Then
				Return _fileName
			ElseIf MyBase.Text = "" AndAlso Me.MultiSelect <> VBRUN.MultiSelectConstants.vbMultiSelectNone AndAlso Me.ListCount <> 0 Then
				Return Me.List(0)
			Else
				Return MyBase.Text
			End If
		End Get
		Set(ByVal value As String)
			' Nothing or an empty string is ignored and leaves the list as it is.
			If Not String.IsNullOrEmpty(value) Then
				' A value with no * or ? names a concrete file, so an empty result is raised
				' as file-not-found. A wildcard value that matches nothing just empties the
				' list.
				RefreshFileList(value, Not Global.System.Text.RegularExpressions.Regex.IsMatch(value, "[*?]"))
				' The fields are stored only after the refresh, so if it throws, FileName and
				' Pattern keep their old values. Pattern is set through its field here, so
				' PatternChange is not raised.
				_fileName = value
				_pattern = value
			End If
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property FontBold() As Boolean
		Get
			Return MyBase.Font.Bold
		End Get
		Set(ByVal value As Boolean)
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property FontItalic() As Boolean
		Get
			Return MyBase.Font.Italic
		End Get
		Set(ByVal value As Boolean)
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property FontName() As String
		Get
			Return MyBase.Font.Name
		End Get
		Set(ByVal value As String)
			If value <> Me.FontName Then
				' A Font cannot be changed in place, so a new one is built that keeps the
				' current size and style. It is replaced only when the name actually differs.
				Me.Font = New Global.System.Drawing.Font(value, Me.Font.Size, Me.Font.Style)
			End If
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property FontSize() As Single
		Get
			Return MyBase.Font.Size
		End Get
		Set(ByVal value As Single)
			If value <> Me.FontSize Then
				' A new Font is built that keeps the current name and style, and only when the
				' size actually differs.
				Me.Font = New Global.System.Drawing.Font(Me.Font.Name, value, Me.Font.Style)
			End If
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property FontStrikethru() As Boolean
		Get
			Return MyBase.Font.Strikeout
		End Get
		Set(ByVal value As Boolean)
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property FontUnderline() As Boolean
		Get
			Return MyBase.Font.Underline
		End Get
		Set(ByVal value As Boolean)
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
		End Set
	End Property

	''' <summary>
	''' Returns or sets the height of an object.
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows Property Height() As Single Implements IVB6Control.Height
		Get
			Return VB6Utils.GetHeight(Me)
		End Get
		Set(ByVal value As Single)
			VB6Utils.SetHeight(Me, value)
		End Set
	End Property

	<Category("Help"), _
	DefaultValue(0), _
	Localizable(True)> _
	Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
		Get
			Return Me._HelpContextID
		End Get
		Set(ByVal value As Integer)
			Me._HelpContextID = value
		End Set
	End Property

	''' <summary>
	''' Specifies whether or not hidden files can be displayed. 0 - (False; Default) Specifies that the file 
	''' cannot be displayed. -1 - (True) (Default) Specifies that the file can be displayed.
	''' </summary>
	<Category("Behavior"), _
	DefaultValue(False)> _
	Public Property Hidden() As Boolean
		Get
			Return _hidden
		End Get
		Set(ByVal value As Boolean)
			If _hidden <> value Then
				_hidden = value
				Refresh()
			End If
		End Set
	End Property

	''' <summary>
	''' Returns a handle (from Microsoft Windows) to an object’s window.
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
		Get
			Return VB6Utils.GetControlHandle(Me)
		End Get
	End Property

	''' <summary>
	''' Returns or sets the number that uniquely identifies a control to be part of a control array.
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Index() As Short Implements IVB6Control.Index
		Get
			Return VB6Utils.GetControlIndex(Me)
		End Get
	End Property

	''' <summary>
	''' Returns or sets the distance between the internal left edge of an object and the left edge of its 
	''' container.
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows Property Left() As Single Implements IVB6Control.Left
		Get
			Return VB6Utils.GetLeft(Me)
		End Get
		Set(ByVal value As Single)
			VB6Utils.SetLeft(Me, value)
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Default Public ReadOnly Property List(ByVal index As Integer) As String
		Get
			' An index outside 0 to ListCount - 1 throws ArgumentOutOfRangeException from
			' Items.
			Return Me.Items(index)
		End Get
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property ListCount() As Integer
		Get
			Return Me.Items.Count
		End Get
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows Property ListIndex() As Integer
		Get
			' With multi-select on and nothing selected this reports 0, not -1. In
			' single-select mode an empty selection still reports -1.
			If Me.SelectedIndex < 0 AndAlso _
				Me.MultiSelect <> VBRUN.MultiSelectConstants.vbMultiSelectNone Then

				Return 0
			Else
				Return Me.SelectedIndex
			End If
		End Get
		Set(ByVal value As Integer)
			Me.SelectedIndex = value
		End Set
	End Property

	''' –MouseIcon  
	''' Sets a custom mouse icon. When the MousePointer property is set to 99 (Custom), the icon specified by 
	''' this property is used as the mouse pointer. Source: Icon control, ActiveX control, image specified in 
	''' the MouseIcon property of other objects, an icon or cursor from any ActiveX DLL
	<Browsable(False), _
	VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), _
	DefaultValue(GetType(Icon), Nothing)> _
	Public Overloads Property MouseIcon() As Icon
		Get
			Return _mouseIcon
		End Get
		Set(ByVal value As Icon)
			' The cursor is applied from the new icon and the current pointer before the field
			' is stored.
			VB6Utils.SetMouseCursor(Me, _mousePointer, value)
			_mouseIcon = value
		End Set
	End Property

	''' <summary>
	''' Returns or sets a value indicating the type of mouse pointer displayed when over part of an object.
	''' </summary>
	<Browsable(False), _
	DefaultValue(VBRUN.MousePointerConstants.vbDefault)> _
	Public Overloads Property MousePointer() As VBRUN.MousePointerConstants
		Get
			Return _mousePointer
		End Get
		Set(ByVal value As VBRUN.MousePointerConstants)
			' The cursor is applied from the new pointer and the current icon before the field
			' is stored.
			VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
			_mousePointer = value
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows Property MultiSelect() As VBRUN.MultiSelectConstants
		Get
			Select Case MyBase.SelectionMode
				Case SelectionMode.MultiExtended
					Return VBRUN.MultiSelectConstants.vbMultiSelectExtended
				Case SelectionMode.MultiSimple
					Return VBRUN.MultiSelectConstants.vbMultiSelectSimple
				' SelectionMode.None is reported as vbMultiSelectNone, but the setter maps
				' vbMultiSelectNone to One, so a None mode does not survive a round trip.
				Case SelectionMode.None, SelectionMode.One
					Return VBRUN.MultiSelectConstants.vbMultiSelectNone
			End Select
		End Get
		Set(ByVal value As VBRUN.MultiSelectConstants)
			Select Case value
				Case VBRUN.MultiSelectConstants.vbMultiSelectExtended
					MyBase.SelectionMode = Windows.Forms.SelectionMode.MultiExtended
				Case VBRUN.MultiSelectConstants.vbMultiSelectSimple
					MyBase.SelectionMode = Windows.Forms.SelectionMode.MultiSimple
				Case VBRUN.MultiSelectConstants.vbMultiSelectNone
					MyBase.SelectionMode = Windows.Forms.SelectionMode.One
				Case Else
					VB6Errors.InvalidPropertyValue(Nothing)
			End Select
		End Set
	End Property

	''' <summary>
	''' We re-declare the inherited Name property so that 
	''' it is properly serialized.
	''' </summary>
	Public Shadows Property Name() As String Implements IVB6Control.Name
		Get
			Return MyBase.Name
		End Get
		Set(ByVal Value As String)
			MyBase.Name = Value
		End Set
	End Property

	''' <summary>
	''' Specifies whether or not normal files are be displayed. 0 - (False) Specifies that the attribute is not 
	''' seen. -1 to 31 - (True: default) Specifies that the attribute is returned.
	''' </summary>
	<Category("Behavior"), _
	DefaultValue(True)> _
	Public Property Normal() As Boolean
		Get
			Return _normal
		End Get
		Set(ByVal value As Boolean)
			If Me._normal <> value Then
				Me._normal = value
				Refresh()
			End If
		End Set
	End Property

	''' <summary>
	''' Returns or sets whether this control can be used as an OLE drag/drop source, and whether the drag/drop 
	''' operation needs to be started manually or initiated automatically.
	''' </summary>
	<Category("Behavior"), _
	DefaultValue(VBRUN.OLEDragConstants.vbOLEDragManual), _
	Localizable(True)> _
	Public Shadows Property OLEDragMode() As VBRUN.OLEDragConstants
		Get
			Return Me._oleDragMode
		End Get
		Set(ByVal value As VBRUN.OLEDragConstants)
			VB6Utils.SetOLEDragMode(Me, value, _oleDragMode, AddressOf Me.Control_MouseMove)
		End Set
	End Property

	''' <summary>
	''' Returns or sets a value indicating whether this control can accept OLE drag/drop operations, and, if 
	''' so, how it handles drop operations.
	''' </summary>
	<Category("Behavior"), _
	DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), _
	Localizable(True)> _
	Public Shadows Property OLEDropMode() As VBRUN.OLEDropConstants
		Get
			Return Me._oleDropMode
		End Get
		Set(ByVal value As VBRUN.OLEDropConstants)
			Me._oleDropMode = value
			' Any drop mode other than None turns on AllowDrop, which the drag event overrides
			' above need in order to fire.
			Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
		End Set
	End Property

	''' <summary>
	''' Returns a reference to the parent container of this control.
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows ReadOnly Property Parent() As Object Implements IVB6Control.Parent
		Get
			Return VB6Utils.GetControlParent(Me)
		End Get
	End Property

	''' <summary>
	''' Returns or sets the path.
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property Path() As String
		Get
			Return _path
		End Get
		Set(ByVal value As String)
			' Nothing or empty falls back to the folder of the assembly that called this
			' setter. When called from the constructor, that is this library's assembly.
			If String.IsNullOrEmpty(value) Then
				value = Global.System.IO.Path.GetDirectoryName( _
					Global.System.Reflection.Assembly.GetCallingAssembly.Location)
			End If
			If _path <> value Then
				_path = value
				' Update the listbox
				Refresh()
				' Raised after the reload, so handlers already see the new folder's files.
				' Setting the current path again reloads nothing and raises nothing.
				VB6EventDispatcher.Raise(Me, "PathChange")
			End If
		End Set
	End Property

	''' <summary>
	''' Returns or sets the filename extensions to be displayed in the FileListBox; read/write at run time. 
	''' Multiple filename extensions may be specified, separated by semicolons. For example, *.xls;*.doc; will 
	''' show only the workbook and document files in the current directory. Once the Pattern property has been 
	''' changed, the FileListBox will be updated to show only files of this type; at this time, the Path property 
	''' will return the filenames matching the new search pattern.
	''' </summary>
	<Category("Behavior"), _
	DefaultValue("*.*")> _
	Public Property Pattern() As String
		Get
			Return _pattern
		End Get
		Set(ByVal value As String)
			' Nothing or empty is treated as *.*, so the getter never returns an empty pattern
			' after a set.
			If String.IsNullOrEmpty(value) Then
				value = "*.*"
			End If
			If _pattern <> value Then
				_pattern = value
				' Reloads without the file-not-found check. PatternChange follows once the
				' list is updated.
				RefreshFileList(value, False)
				VB6EventDispatcher.Raise(Me, "PatternChange")
			End If
		End Set
	End Property

	''' <summary>
	''' Specifies whether or not read-only files can be displayed. 0 - (False; Default) Specifies that the file 
	''' is not be displayed. -1 - (True) (Default) Specifies that the file can be displayed.
	''' </summary>
	<Category("Behavior"), _
	DefaultValue(True)> _
	Public Property [ReadOnly]() As Boolean
		Get
			Return _readOnly
		End Get
		Set(ByVal value As Boolean)
			If _readOnly <> value Then
				_readOnly = value
				Refresh()
			End If
		End Set
	End Property

	''' <summary>
	''' This property is set by the current UI culture.
	''' </summary>
	<Browsable(True), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	Category("Appearance"), _
	DefaultValue(False), _
	Localizable(True)> _
	Public Overloads Property RightToLeft() As Boolean
		Get
			Return VB6Utils.GetRightToLeft(Me)
		End Get
		Set(ByVal value As Boolean)
			VB6Utils.SetRightToLeft(Me, value)
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows Property Selected(ByVal index As Integer) As Boolean
		Get
			Return MyBase.GetSelected(index)
		End Get
		Set(ByVal value As Boolean)
			If MyBase.GetSelected(index) <> value Then
				MyBase.SetSelected(index, value)
			End If
		End Set
	End Property

	''' <summary>
	''' Specifies whether or not system files can be displayed. 0 - (False; Default) Specifies that the file 
	''' cannot be displayed. -1 - (True) (Default) Specifies that the file can be displayed.
	''' </summary>
	<Category("Behavior"), _
	DefaultValue(False)> _
	Public Property System() As Boolean
		Get
			Return _system
		End Get
		Set(ByVal value As Boolean)
			If _system <> value Then
				_system = value
				Refresh()
			End If
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows Property ToolTipText() As String Implements IVB6Control.ToolTipText
		Get
			Return VB6Utils.GetTooltip(Me)
		End Get
		Set(ByVal value As String)
			VB6Utils.SetTooltip(Me, value)
		End Set
	End Property

	''' <summary>
	''' Returns or sets the distance between the internal top edge of an object and the top edge of its container.
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows Property Top() As Single Implements IVB6Control.Top
		Get
			Return VB6Utils.GetTop(Me)
		End Get
		Set(ByVal value As Single)
			VB6Utils.SetTop(Me, value)
		End Set
	End Property

	<Category("Help"), _
	DefaultValue(0), _
	Localizable(True)> _
	Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
		Get
			Return Me._WhatsThisHelpID
		End Get
		Set(ByVal value As Integer)
			Me._WhatsThisHelpID = value
		End Set
	End Property

	''' <summary>
	''' Returns or sets the width of an object.
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Shadows Property Width() As Single Implements IVB6Control.Width
		Get
			Return VB6Utils.GetWidth(Me)
		End Get
		Set(ByVal value As Single)
			VB6Utils.SetWidth(Me, value)
		End Set
	End Property
#End Region

#Region " Interface Methods "

	''' <summary>
	''' Empty because ObjectIsInitializing already starts True. Calling BeginInit again after
	''' EndInit does not suspend refreshing.
	''' </summary>
	Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
	End Sub

	''' <summary>
	''' This must run after every designer-set property. Path, Pattern and the attribute setters
	''' skip disk access until the flag below is cleared, so this refresh is the first real
	''' listing.
	''' </summary>
	Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
		' Track the end of initialization of this UC
		Me.ObjectIsInitializing = False

		' Refresh to ensure that the new UC looks good in the
		' Designer following initial drop on the form.  This
		' works because it is called after the class is initialized
		' by InitializeComponent()
		Me.Refresh()
	End Sub

#End Region

#Region " Internal Methods "

	''' <summary>
	''' Convert to VB6Variant.
	''' </summary>
	''' <param name="obj">The object to convert.</param>
	''' <returns>The converted object.</returns>
	''' <remarks></remarks>
	Public Overloads Shared Widening Operator CType(ByVal obj As VB6FileListBox) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6FileListBox)(obj)
	End Operator

	''' <summary>
	''' Convert from VB6Variant.
	''' </summary>
	''' <param name="var">The VB6Variant object to convert.</param>
	''' <returns>The converted object.</returns>
	''' <remarks></remarks>
	Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6FileListBox
		Return VB6Variant.ConvertToType(Of VB6FileListBox)(var)
	End Operator

#End Region

	''' <summary>
	''' True from construction until EndInit. While it is True, RefreshFileList returns without
	''' touching Items.
	''' </summary>
	Protected ObjectIsInitializing As Boolean = True

End Class
