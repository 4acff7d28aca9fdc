' Wraps a WinForms ToolStrip so it behaves like the classic Toolbar control. The wrapper owns the
' strip, exposes it as InnerControl, and keeps a VB6Buttons collection that pairs each
' ToolStripItem with a VB6Button. Item events are hooked through RegisterItemEvents and
' translated: clicks update check and group state before ButtonClick is raised, mouse positions
' are shifted by the button's offset, and menu clicks are resolved through their owning button.
' EndInit creates the strip, adds it to the parent and wraps any existing items. Controls placed
' over buttons are tracked and moved along with the strip, while several legacy members return
' fixed values or raise through VB6Errors.UnsupportedMember.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports VBLibrary.VBRUN
Imports VBLibrary.MSComctlLib
Imports VBLibrary.Events

<DefaultEvent("ButtonClick")>
<ToolboxBitmap(GetType(ToolStrip))>
<ToolboxItem(True)>
<VB6Object("MSComctlLib.Toolbar", IgnoreMembers:="(?!(ButtonHeight|ButtonWidth|HelpContextID|HelpFile|ImageList|MousePointer|MouseIcon|OLEDropMode|TextAlignment|WhatsThisHelpID)).+")>
Public Class VB6Toolbar
	Inherits VB6ControlWrapper
	Implements IVB6CopyProperties

	''' <summary>
	''' Controls placed by MoveControlOverButton; Control_Move shifts each of them by the distance
	''' the strip has moved.
	''' </summary>
	Private ReadOnly _containedControls As New List(Of Control)
	''' <summary>
	''' Strip location at the last shift; Point.Empty means no baseline yet, and the first tracked
	''' control records one.
	''' </summary>
	Private _lastPosition As Point
	''' <summary>
	''' Matches the DefaultValue on ButtonHeight; it can only be changed while the object is
	''' initializing.
	''' </summary>
	Private _buttonHeight As Single = 569
	''' <summary>
	''' Replaced by a new empty collection whenever ToolStrip is assigned, so items must be added
	''' after the strip is set.
	''' </summary>
	Private _buttons As VB6Buttons
	Private _buttonWidth As Single = 824
	Private _helpFile As String = ""
	Private _imageList As VB6ImageList
	Private _oleDropMode As VBRUN.OLEDropConstants
	Private _textAlignment As ToolbarTextAlignConstants
	''' <summary>
	''' Declared WithEvents so the Handles clause on Control_Move follows whichever strip is
	''' currently assigned.
	''' </summary>
	Private WithEvents _toolStrip As ToolStrip

	Public Event ButtonClick As VB6ButtonEventHandler
	Public Event ButtonDropDown As VB6ButtonEventHandler
	Public Event ButtonMenuClick As VB6ButtonMenuEventHandler
	<Obsolete("O evento Change não é suportado por que o objeto ToolBar do .NET não pode ser alterado."), VB6Annotation(WarningID:=VB6WarningID.ToolBar_Change)>
	Public Event Change As VB6EventHandler
	Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
	Public Event OLEDragDrop As VB6OLEDragDropEventHandler
	Public Event OLEDragOver As VB6OLEDragOverEventHandler
	Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
	Public Event OLESetData As VB6OLESetDataEventHandler
	Public Event OLEStartDrag As VB6OLEStartDragEventHandler

	''' <summary>
	''' Separators are skipped. A check button flips its Value (pressed becomes unpressed and back),
	''' while a group button is only set to pressed. The Value changes before ButtonClick is raised,
	''' so handlers see the new state. Items that are not found in Buttons raise nothing.
	''' </summary>
	Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
		If Not IsDisposed AndAlso Not TypeOf sender Is ToolStripSeparator Then
			Dim vb6item As VB6Button = Me.Buttons.FindVB6Item(CType(sender, ToolStripItem))

			'Atualiza o estado dos botões.
			If vb6item IsNot Nothing AndAlso vb6item.Style = ButtonStyleConstants.tbrCheck Then
				vb6item.Value = If(vb6item.Value = ValueConstants.tbrPressed, ValueConstants.tbrUnpressed, ValueConstants.tbrPressed)
			ElseIf vb6item IsNot Nothing AndAlso vb6item.Style = ButtonStyleConstants.tbrButtonGroup Then
				vb6item.Value = ValueConstants.tbrPressed
			End If

			If vb6item IsNot Nothing Then
				VB6ButtonEventDispatcher.Raise(Me, "ButtonClick", vb6item)
			End If
		End If
	End Sub

	Private Sub Button_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
		RaiseToolbarMouseEvent("MouseDown", sender, e)
	End Sub

	Private Sub Button_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
		RaiseToolbarMouseEvent("MouseMove", sender, e)
	End Sub

	Private Sub Button_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
		RaiseToolbarMouseEvent("MouseUp", sender, e)
	End Sub

	''' <summary>
	''' A menu entry's OwnerItem is the drop-down button that holds it, so the parent VB6Button is
	''' found first and the menu entry is then looked up in that button's ButtonMenus.
	''' </summary>
	Private Sub ButtonMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
		If Not IsDisposed AndAlso Not TypeOf sender Is ToolStripSeparator Then
			Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
			Dim owner As ToolStripItem = item.OwnerItem
			Dim vb6Parent As VB6Button = Me.Buttons.FindVB6Item(owner)
			If vb6Parent IsNot Nothing Then
				Dim vb6item As VB6ButtonMenu = vb6Parent.ButtonMenus.FindVB6Item(item)
				VB6ButtonMenuEventDispatcher.Raise(Me, "ButtonMenuClick", vb6item)
			End If
		End If
	End Sub

	''' <summary>
	''' Keeps each tracked control at the same offset from the strip. Example: a control at
	''' (110,40), last strip position (100,30), and the strip now at (120,30) gives a new location
	''' of (130,40). The baseline is then updated, so the next move uses only the new distance.
	''' </summary>
	Private Sub Control_Move(ByVal sender As Object, ByVal e As EventArgs) Handles _toolStrip.Move
		For Each ctrl As Control In _containedControls
			ctrl.Location = New Point((ctrl.Left - _lastPosition.X) + Me.ToolStrip.Location.X, (ctrl.Top - _lastPosition.Y) + Me.ToolStrip.Location.Y)
		Next
		_lastPosition = Me.ToolStrip.Location
	End Sub

	''' <summary>
	''' The new strip must be assigned before any buttons are added, because setting ToolStrip
	''' replaces Buttons. It is placed in the source's parent and sized like the source's strip.
	''' Key, caption and style go through Buttons.Add, so they are excluded from CopyProperties
	''' together with position and size, and item size is copied directly onto the underlying
	''' ToolStrip item.
	''' </summary>
	Private Sub IVB6CopyProperties_CopyFrom(ByVal control As Object) Implements IVB6CopyProperties.CopyFrom
		Dim ctl As VB6Toolbar = TryCast(control, VB6Toolbar)
		If ctl IsNot Nothing Then
			Me.ToolStrip = New ToolStrip()
			Me.ToolStrip.Size = ctl.ToolStrip.Size
			DirectCast(ctl, Control).Parent.Controls.Add(Me.ToolStrip)
			MyBase.EndInit()
			VB6Utils.CopyProperties(ctl, Me, "Width", "Height")
			Me.ImageList = ctl.ImageList
			For Each item As VB6Button In ctl.Buttons
				Dim newItem As VB6Button = Me.Buttons.Add(-1, item.Key, item.Caption, item.Style, 0)
				VB6Utils.CopyProperties(item, newItem, "Key", "Caption", "Style", "Left", "Top", "Width", "Height")
				newItem.Image = item.Image
				newItem.Object.Size = item.Object.Size
				For Each subItem As VB6ButtonMenu In item.ButtonMenus
					Dim newSubItem As VB6ButtonMenu = newItem.ButtonMenus.Add(-1, subItem.Key, subItem.Text)
					VB6Utils.CopyProperties(subItem, newSubItem, "Key", "Text")
				Next
			Next
		End If
	End Sub

	''' <summary>
	''' Default, check and group styles become a ToolStripButton, a placeholder becomes an empty
	''' label that only reserves space, and a drop-down becomes a ToolStripDropDownButton. Only
	''' separators keep AutoSize on. Every other item is fixed-size, so its size comes from the
	''' caller.
	''' </summary>
	Friend Function CreateToolStripItem(ByVal style As ButtonStyleConstants) As ToolStripItem
		Dim retVal As ToolStripItem = Nothing
		Dim autoSize As Boolean
		Select Case style
			Case ButtonStyleConstants.tbrDefault, ButtonStyleConstants.tbrCheck, ButtonStyleConstants.tbrButtonGroup
				retVal = New ToolStripButton()
			Case ButtonStyleConstants.tbrSeparator
				retVal = New ToolStripSeparator()
				autoSize = True
			Case ButtonStyleConstants.tbrPlaceholder
				retVal = New ToolStripLabel() With {.AutoSize = False, .Text = ""}
			Case ButtonStyleConstants.tbrDropdown
				retVal = New ToolStripDropDownButton()
		End Select
		retVal.AutoSize = autoSize
		Return retVal
	End Function

	<Obsolete("O método Customize não é suportado e uma chamada a ele dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.ToolBar_Customize)>
	Public Sub Customize()
		VB6Errors.UnsupportedMember("O método Customize não é suportado e uma chamada a ele dispara uma exceção.")
	End Sub

	''' <summary>
	''' Acts only while initializing. A missing strip is created and named from Name and Index, for
	''' example "Toolbar1" with Index 2 gives "Toolbar1_002_Control". The strip is added to Parent's
	''' controls, so Parent must already be set. If Buttons is empty, each existing strip item is
	''' wrapped, along with the menu entries under each drop-down. Non-menu entries such as
	''' separators are skipped. The base EndInit runs last.
	''' </summary>
	Public Overrides Sub EndInit()
		If ObjectIsInitializing() Then
			If Me.ToolStrip Is Nothing Then
				Me.ToolStrip = New ToolStrip()
				Me.ToolStrip.Name = String.Format("{0}_{1:000}_Control", Me.Name, Me.Index)
				DirectCast(Me, Control).Parent.Controls.Add(Me.ToolStrip)
				Me.ToolStrip.ShowItemToolTips = True
			End If
			If Me.Buttons.Count = 0 Then
				For Each item As ToolStripItem In Me.ToolStrip.Items
					Dim vb6Item As VB6Button = Me.Buttons.Add(item)
					Dim vb6DropDown As ToolStripDropDownButton = TryCast(item, ToolStripDropDownButton)
					If vb6DropDown IsNot Nothing Then
						For Each dropItem As ToolStripItem In vb6DropDown.DropDownItems
							Dim subItem As ToolStripMenuItem = TryCast(dropItem, ToolStripMenuItem)
							If subItem IsNot Nothing Then vb6Item.ButtonMenus.Add(subItem)
						Next
					End If
				Next
			End If
			MyBase.EndInit()
		End If
	End Sub

	''' <summary>
	''' These handlers are attached to InnerControl, which the ToolStrip setter points at the strip.
	''' </summary>
	Protected Overridable Sub InnerControl_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragDrop
		VB6Utils.DispatchOLEDragDropEvent(Me, e)
	End Sub

	Protected Overridable Sub InnerControl_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragEnter
		VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
	End Sub

	''' <summary>
	''' DragLeave supplies no DragEventArgs, so an empty one is built. Enter, over and leave are
	''' told apart only by the DragOverConstants value.
	''' </summary>
	Protected Overridable Sub InnerControl_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles InnerControl.DragLeave
		Dim args As DragEventArgs = VB6Utils.CreateDragEventArgs()
		VB6Utils.DispatchOLEDragOverEvent(Me, args, VBRUN.DragOverConstants.vbLeave)
	End Sub

	Protected Overridable Sub InnerControl_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragOver
		VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
	End Sub

	''' <summary>
	''' Passing Nothing for button detaches the control: it stops being tracked and is sent to the
	''' back. Otherwise the control moves into this container, to the strip's location plus the
	''' button's Left and Top as converted by ToPixelX/ToPixelY. It can optionally be resized to the
	''' button and is brought to the front. It is tracked only once, and the first tracked control
	''' records the baseline that Control_Move needs.
	''' </summary>
	Public Sub MoveControlOverButton(ByVal ctrl As IVB6Control, ByVal button As VB6Button, Optional ByVal resizeControl As Boolean = False)
		Dim ctl As Control = CType(ctrl, Control)
		If button Is Nothing Then
			If _containedControls.Contains(ctl) Then
				_containedControls.Remove(ctl)
			End If
			ctl.SendToBack()
		Else
			ctrl.Container = Me.Container
			Dim pt As New Point(Me.ToolStrip.Left + VB6Utils.ToPixelX(Me, button.Left, False), Me.ToolStrip.Top + VB6Utils.ToPixelY(Me, button.Top, False, False))
			ctl.Location = pt
			If resizeControl Then
				ctl.Size = New Size(VB6Utils.ToPixelX(Me, button.Width, True), VB6Utils.ToPixelY(Me, button.Height, True, False))
			End If
			ctl.BringToFront()
			If Not _containedControls.Contains(ctl) Then
				_containedControls.Add(ctl)
			End If
			If _lastPosition.Equals(Point.Empty) Then
				_lastPosition = Me.ToolStrip.Location
			End If
		End If
	End Sub

	''' <summary>
	''' Looks the button up by index in Buttons, then uses the overload that takes a button.
	''' </summary>
	Public Sub MoveControlOverButton(ByVal ctrl As IVB6Control, ByVal buttonIndex As Integer, Optional ByVal resizeControl As Boolean = False)
		MoveControlOverButton(ctrl, Me.Buttons.Item(buttonIndex), resizeControl)
	End Sub

	Public Sub OLEDrag()
		VB6Utils.StartOLEDragDrop(Me, Nothing)
	End Sub

	''' <summary>
	''' Uses the application's help file when this control's HelpFile is empty, and falls back to
	''' the base behavior only if ShowHelp returns False.
	''' </summary>
	Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
		Dim helpFile As String = If(String.IsNullOrEmpty(Me.HelpFile), VB6Methods.App6.HelpFile, Me.HelpFile)
		If Not VB6Utils.ShowHelp(Me, helpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
			MyBase.OnHelpRequested(e)
		End If
	End Sub

	Public Shared Widening Operator CType(ByVal obj As VB6Toolbar) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6Toolbar)(obj)
	End Operator

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Toolbar
		Return VB6Variant.ConvertToType(Of VB6Toolbar)(var)
	End Operator

	''' <summary>
	''' Item mouse coordinates are relative to the item, so the button's converted Left and Top are
	''' added to make them relative to the toolbar. Example: X=5 on a button whose Left converts to
	''' 48 gives X=53. Items that are not in Buttons are ignored.
	''' </summary>
	Private Sub RaiseToolbarMouseEvent(ByVal eventName As String, ByVal sender As Object, ByVal e As MouseEventArgs)
		'Alguns ToolstripItems como ToolstripLabel disparam eventos de mouse no
		'designer mas não disparam nada em tempo de execução.
		If Not Me.IsDisposed Then
			Dim netTsi As ToolStripItem = DirectCast(sender, ToolStripItem)
			Dim vb6tsi As VB6Button = Me.Buttons.GetButtonFromToolStripItem(netTsi)
			If vb6tsi Is Nothing Then Return
			Dim ee As New MouseEventArgs(e.Button, e.Clicks, e.X + VB6Utils.ToPixelX(Me, vb6tsi.Left, False), e.Y + VB6Utils.ToPixelY(Me, vb6tsi.Top, False, False), e.Delta)
			VB6Utils.DispatchMouseEvent(Me, ee, eventName)
		End If
	End Sub

	''' <summary>
	''' Adding and removing use the same handler delegates, so a call with False undoes a call with
	''' True. Each call with True attaches another set of handlers, so calls must be paired.
	''' </summary>
	Friend Sub RegisterItemEvents(ByVal vb6item As VB6Button, ByVal register As Boolean)
		Dim netItem As ToolStripItem = vb6item.Object
		If register Then
			AddHandler netItem.Click, AddressOf Button_Click
			AddHandler netItem.MouseDown, AddressOf Button_MouseDown
			AddHandler netItem.MouseMove, AddressOf Button_MouseMove
			AddHandler netItem.MouseUp, AddressOf Button_MouseUp
		Else
			RemoveHandler netItem.Click, AddressOf Button_Click
			RemoveHandler netItem.MouseDown, AddressOf Button_MouseDown
			RemoveHandler netItem.MouseMove, AddressOf Button_MouseMove
			RemoveHandler netItem.MouseUp, AddressOf Button_MouseUp
		End If
	End Sub

	''' <summary>
	''' Only Click is hooked for menu entries, and it goes to ButtonMenu_Click.
	''' </summary>
	Friend Sub RegisterItemEvents(ByVal vb6item As VB6ButtonMenu, ByVal register As Boolean)
		Dim netItem As ToolStripMenuItem = vb6item.Object
		If register Then
			AddHandler netItem.Click, AddressOf ButtonMenu_Click
		Else
			RemoveHandler netItem.Click, AddressOf ButtonMenu_Click
		End If
	End Sub

	<Obsolete("O método RestoreToolbar não é suportado e uma chamada a ele dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.ToolBar_RestoreToolbar)>
	Public Sub RestoreToolbar(ByVal key As String, ByVal subkey As String, ByVal value As String)
		VB6Errors.UnsupportedMember("O método RestoreToolbar não é suportado e uma chamada a ele dispara uma exceção.")
	End Sub

	<Obsolete("O método SaveToolbar não é suportado e uma chamada a ele dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.ToolBar_SaveToolbar)>
	Public Sub SaveToolbar(ByVal key As String, ByVal subkey As String, ByVal value As String)
		VB6Errors.UnsupportedMember("O método SaveToolbar não é suportado e uma chamada a ele dispara uma exceção.")
	End Sub

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Property Align() As AlignConstants
		Get
			Return VB6Utils.AlignGet(Me.ToolStrip)
		End Get
		Set(ByVal value As AlignConstants)
			' Alignment is read from and applied to the inner strip, not to the wrapper.
			VB6Utils.AlignSet(Me.ToolStrip, value)
		End Set
	End Property

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Property AllowCustomize() As Boolean
		Get
			Return Me.ToolStrip.AllowItemReorder
		End Get
		Set(ByVal value As Boolean)
			' Customizing the toolbar is mapped to the strip's drag reordering of items.
			Me.ToolStrip.AllowItemReorder = value
		End Set
	End Property

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.Appearance)>
	Public Property Appearance() As AppearanceConstants
		Get
			Return MSComctlLib.AppearanceConstants.cc3D
		End Get
		Set(ByVal value As AppearanceConstants)
			' Only cc3D is accepted; any other value raises through UnsupportedMember.
			If value <> AppearanceConstants.cc3D Then
				VB6Errors.UnsupportedMember("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.")
			End If
		End Set
	End Property

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("A propriedade BorderStyle não é suportada e sempre retorna 0=None. Atribuir um valor a ela dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.ToolBar_BorderStyle)>
	Public Property BorderStyle() As Integer
		Get
			Return 0
		End Get
		Set(ByVal value As Integer)
			' Only 0 is accepted; any other value raises.
			If value <> 0 Then VB6Errors.UnsupportedMember("A propriedade BorderStyle não é suportada e sempre retorna 0=None. Atribuir um valor a ela dispara uma exceção.")
		End Set
	End Property

	<Category("Appearance")>
	<DefaultValue(569.0F)>
	<Localizable(True)>
	Public Property ButtonHeight() As Single
		Get
			Return _buttonHeight
		End Get
		Set(ByVal value As Single)
			' Writes made after initialization are silently ignored.
			If ObjectIsInitializing() Then
				_buttonHeight = value
			End If
		End Set
	End Property

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public ReadOnly Property Buttons() As VB6Buttons
		Get
			Return _buttons
		End Get
	End Property

	<Category("Appearance")>
	<DefaultValue(824.0F)>
	<Localizable(True)>
	Public Property ButtonWidth() As Single
		Get
			Return _buttonWidth
		End Get
		Set(ByVal value As Single)
			' Like ButtonHeight, this takes effect only while initializing.
			If ObjectIsInitializing() Then
				_buttonWidth = value
			End If
		End Set
	End Property

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("A propriedade Controls não é suportada e sempre retorna uma coleção vazia."), VB6Annotation(WarningID:=VB6WarningID.ToolBar_Controls)>
	Public Shadows ReadOnly Property Controls() As Control.ControlCollection
		Get
			' A new empty collection is built on every call, so adding to it does not affect the
			' form or the strip.
			Return New Control.ControlCollection(Me)
		End Get
	End Property

	<Browsable(False)>
	<Obsolete("A propriedade DataBindings não é suportada e sempre retorna Nothing."), VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
	Public Overloads ReadOnly Property DataBindings() As VB6DataBindings
		Get
			Return Nothing
		End Get
	End Property

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("A propriedade DisabledImageList não é suportada e sempre retorna o valor da propriedade ImageList. Atribuir um valor dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.ToolBar_DisabledImageList)>
	Public Property DisabledImageList() As VB6ImageList
		Get
			' Reads as the normal ImageList. Any assignment raises.
			Return Me.ImageList
		End Get
		Set(ByVal value As VB6ImageList)
			VB6Errors.UnsupportedMember("A propriedade DisabledImageList não é suportada e sempre retorna o valor da propriedade ImageList. Atribuir um valor dispara uma exceção.")
		End Set
	End Property

	<Category("Help")>
	<DefaultValue("")>
	<Localizable(True)>
	Public Property HelpFile() As String
		Get
			Return _helpFile
		End Get
		Set(ByVal value As String)
			_helpFile = value
		End Set
	End Property

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("A propriedade HotImageList não é suportada e sempre retorna o valor da propriedade ImageList. Atribuir um valor dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.ToolBar_HotImageList)>
	Public Property HotImageList() As VB6ImageList
		Get
			' Same behavior as DisabledImageList.
			Return Me.ImageList
		End Get
		Set(ByVal value As VB6ImageList)
			VB6Errors.UnsupportedMember("A propriedade HotImageList não é suportada e sempre retorna o valor da propriedade ImageList. Atribuir um valor dispara uma exceção.")
		End Set
	End Property

	<Browsable(False)>
	<DefaultValue(GetType(VB6ImageList), Nothing)>
	Public Property ImageList() As VB6ImageList
		Get
			Return _imageList
		End Get
		Set(ByVal value As VB6ImageList)
			' The value is always stored, but it is pushed to the strip only after initialization
			' and once a strip exists. The strip receives the wrapped ImageList, or Nothing when
			' the value is Nothing.
			_imageList = value
			If Not ObjectIsInitializing() AndAlso Me.ToolStrip IsNot Nothing Then
				If value Is Nothing Then
					Me.ToolStrip.ImageList = Nothing
				Else
					Me.ToolStrip.ImageList = value.ImageList
				End If
			End If
		End Set
	End Property

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public ReadOnly Property NetObject() As ToolStrip
		Get
			Return Me.ToolStrip
		End Get
	End Property

	<Category("Behavior")>
	<DefaultValue(0)>
	<Localizable(True)>
	Public Property OLEDropMode() As VBRUN.OLEDropConstants
		Get
			Return _oleDropMode
		End Get
		Set(ByVal value As VBRUN.OLEDropConstants)
			_oleDropMode = value
			' Any mode other than none turns AllowDrop on, which lets the InnerControl drag
			' handlers fire.
			Me.AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
		End Set
	End Property

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Property ShowTips() As Boolean
		Get
			Return Me.ToolStrip.ShowItemToolTips
		End Get
		Set(ByVal value As Boolean)
			' EndInit turns this on when it creates the strip.
			Me.ToolStrip.ShowItemToolTips = value
		End Set
	End Property

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Obsolete("A propriedade Style não é suportada e sempre retorna 0=tbrStandard. Atribuir um valor dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.ToolBar_Style)>
	Public Property Style() As Integer
		Get
			Return 0
		End Get
		Set(ByVal value As Integer)
			' Only 0 is accepted; any other value raises.
			If value <> 0 Then VB6Errors.UnsupportedMember("A propriedade Style não é suportada e sempre retorna 0=tbrStandard. Atribuir um valor dispara uma exceção.")
		End Set
	End Property

	<Category("Appearance")>
	<DefaultValue(0)>
	<Localizable(True)>
	Public Property TextAlignment() As ToolbarTextAlignConstants
		Get
			Return _textAlignment
		End Get
		Set(ByVal value As ToolbarTextAlignConstants)
			' During initialization the value is only stored. Afterward, 0 puts the text centered
			' below the image and tbrTextAlignRight puts the image before right-aligned text. Any
			' other value leaves the buttons unchanged.
			_textAlignment = value
			If Not ObjectIsInitializing() AndAlso Me.Buttons IsNot Nothing Then
				For Each vb6Button As VB6Button In Me.Buttons
					If value = 0 Then
						vb6Button.Object.TextAlign = ContentAlignment.BottomCenter
						vb6Button.Object.TextImageRelation = TextImageRelation.ImageAboveText
					ElseIf value = ToolbarTextAlignConstants.tbrTextAlignRight Then
						vb6Button.Object.TextAlign = ContentAlignment.MiddleRight
						vb6Button.Object.TextImageRelation = TextImageRelation.ImageBeforeText
					End If
				Next
			End If
		End Set
	End Property

	Public Property ToolStrip() As ToolStrip
		Get
			Return _toolStrip
		End Get
		Set(ByVal value As ToolStrip)
			' InnerControl is redirected to the new strip, and Buttons is replaced with an empty
			' collection bound to it, so earlier button wrappers are no longer reachable.
			_toolStrip = value
			Me.InnerControl = value
			_buttons = New VB6Buttons(Me)
		End Set
	End Property

	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Property Wrappable() As Boolean
		Get
			Return Me.ToolStrip.CanOverflow
		End Get
		Set(ByVal value As Boolean)
			' Wrapping is represented by letting the strip overflow items it cannot fit.
			Me.ToolStrip.CanOverflow = value
		End Set
	End Property

End Class
