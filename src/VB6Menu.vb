Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports VBLibrary.Events

<VB6Object("VB.Menu", IgnoreMembers:="WindowList", DefaultMember:="Enabled"), ToolboxItem(False)> Public Class VB6Menu
	Inherits ToolStripMenuItem
	Implements IVB6Component

	Public Shadows Event Click As VB6EventHandler

	Private _ignoreClickEvent As Boolean
	Private _menuParent As Object
	Private _negotiatePosition As Integer
	Private _visible As Boolean = True

	' the separator item corresponding to this menu, if it is a separator
	Friend Separator As ToolStripSeparator
	Private _HelpContextID As Integer

	Friend Shared Function GetMenuParent(ByVal item As ToolStripItem) As Object
		Dim result As Object = GetMenuParent_Core(item)

		' this code allows to find the active MDI child form for MDI menus
		Dim frm As Form = TryCast(result, Form)
		If frm IsNot Nothing AndAlso frm.IsMdiContainer AndAlso frm.ActiveMdiChild IsNot Nothing AndAlso frm.ActiveMdiChild.MainMenuStrip IsNot Nothing Then
			result = frm.ActiveMdiChild
		End If
		Return result
	End Function

	Friend Shared Function GetMenuParent_Core(ByVal item As ToolStripItem) As Object
		Dim ownerObject As Object = Nothing
		Do
			If item.Owner IsNot Nothing Then
				If TypeOf item.Owner.Parent Is VB6UserControl Then
					Return item.Owner.Parent
				End If
				If item.Owner.FindForm() IsNot Nothing Then
					Return item.Owner.FindForm()
				End If
			End If
			Dim vb6Item As VB6Menu = TryCast(item, VB6Menu)
			If vb6Item Is Nothing Then
				Exit Do
			End If
			' if a menu has a parent assigned to it, return it
			If vb6Item._menuParent IsNot Nothing Then
				Return vb6Item._menuParent
			ElseIf vb6Item.DropDown IsNot Nothing AndAlso vb6Item.DropDown.FindForm() IsNot Nothing Then
				Return vb6Item.DropDown.FindForm()
			End If
			ownerObject = vb6Item.OwnerItem
			If ownerObject Is Nothing AndAlso vb6Item.Separator IsNot Nothing Then
				ownerObject = vb6Item.Separator.OwnerItem
			End If
			item = TryCast(ownerObject, ToolStripItem)
		Loop While item IsNot Nothing
		Dim topMenu As VB6MainMenu = TryCast(ownerObject, VB6MainMenu)
		If topMenu IsNot Nothing Then
			Return topMenu.FindForm()
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' Overridden to serve F1 to the form that contains this menu item
	''' </summary>
	Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
		If keyData = Keys.F1 Then
			Dim ownerForm As VB6Form = TryCast(Parent, VB6Form)
			If ownerForm IsNot Nothing Then
				VB6Utils.ShowHelp(ownerForm, VB6Methods.App6.HelpFile, IntPtr.Zero, HelpContextID, 0)
			End If
			Return False
		End If
		Return MyBase.IsInputKey(keyData)
	End Function

	Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
		' while the menu is open, an Alt+Letter KeyDown does open the submenu, which accepts
		' a key press and raises a Click.
		' The OnClick event is raised also in the containing menu, which calls the submenu.Click
		' event and therefore the VB6menu.Click for a second time. The code below cancels the
		' second Click call.
		If _ignoreClickEvent Then
			' reset this field before exiting
			_ignoreClickEvent = False
		Else
			MyBase.OnClick(e)

			VB6EventDispatcher.Raise(Me, "Click")
		End If
	End Sub

	Protected Overrides Sub OnDropDownOpened(ByVal e As System.EventArgs)
		MyBase.OnDropDownOpened(e)
		VB6EventDispatcher.Raise(Me, "Click")
		_ignoreClickEvent = True
	End Sub

#Region "GENERATED CODE: DO NOT EDIT"
	Public Shared Widening Operator CType(ByVal obj As VB6Menu) As VB6Variant
		Return VB6Variant.ConvertFromType(obj)
	End Operator

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Menu
		Return VB6Variant.ConvertToType(Of VB6Menu)(var)
	End Operator

#End Region

	Private Sub ProcessSeparatorItems(ByVal newText As String)
		If newText = "-" AndAlso Separator Is Nothing Then
			' add a separator menu item immediately after the owner item
			Separator = New ToolStripSeparator
			Separator.Tag = Me
			ReplaceMenuItem(Owner.Items, Me, Separator)
		ElseIf newText <> "-" AndAlso Separator IsNot Nothing Then
			' remove the physical separator
			ReplaceMenuItem(Separator.Owner.Items, Separator, Me)
			' physically remove the separator
			Functions.DisposeClear(Of ToolStripSeparator)(Separator)
		End If
	End Sub

	Private Sub ReplaceMenuItem(ByVal collection As ToolStripItemCollection, ByVal findItem As ToolStripItem, ByVal replaceItem As ToolStripItem)
		Dim position As Integer = collection.IndexOf(findItem)
		If position >= 0 Then
			collection.Insert(position, replaceItem)
			collection.Remove(findItem)
		End If
	End Sub


	Friend Sub SetMenuParent(ByVal newParent As Object)
		_menuParent = newParent
	End Sub

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows Property Caption() As String
		Get
			Return [Text]
		End Get
		Set(ByVal value As String)
			value = VB6Support.FixNullString0(value)
			' substitute the owner item with a separator if caption is "-"
			ProcessSeparatorItems(value)
			[Text] = value
		End Set
	End Property

	<Category("Behavior"), DefaultValue(0), Localizable(True)> _
 Public Shadows Property HelpContextID As Integer
		Get
			Return _HelpContextID
		End Get
		Set
			_HelpContextID = Value
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property Index() As Short Implements IVB6Component.Index
		Get
			Return VB6Utils.GetControlIndex(Me)
		End Get
	End Property

	Public Shadows Property Name() As String Implements IVB6Component.Name
		Get
			Return MyBase.Name
		End Get
		Set(ByVal value As String)
			MyBase.Name = value
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade NegotiatePosition não é suportada. Atribuir um valor diferente de zero dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.Menu_NegotiatePosition)> _
	Public Property NegotiatePosition() As Integer
		Get
			Return _negotiatePosition
		End Get
		Set(ByVal value As Integer)
			If value <> 0 Then
				_negotiatePosition = value
			End If
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property NetObject() As ToolStripMenuItem
		Get
			Return Me
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
		Get
			' return the parent object of the menu item
			Return GetMenuParent(Me)
		End Get
	End Property

	<DefaultValue(Keys.None), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows Property Shortcut() As Keys
		Get
			Return [ShortcutKeys]
		End Get
		Set(ByVal value As Keys)
			[ShortcutKeys] = value
		End Set
	End Property

	<Localizable(True), Category("Appearance")> Public Shadows Property Visible() As Boolean
		Get
			Return _visible
		End Get
		Set(ByVal value As Boolean)
			_visible = value
			MyBase.Visible = value
			' make the (hidden) separator visible as well, if this item is a separator
			If Separator IsNot Nothing Then
				Separator.Visible = value
			End If

			Dim parentMenu As VB6MainMenu = TryCast(Owner, VB6MainMenu)
			If parentMenu IsNot Nothing Then
				parentMenu.UpdateVisible()
			End If
		End Set
	End Property

End Class
