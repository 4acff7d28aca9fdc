Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

''' -----------------------------------------------------------------------------
''' Propósito geral: Classe de janela pai para aplicações MDI
''' -----------------------------------------------------------------------------
<DefaultEvent("Load"), VB6Object("VB.MDIForm", IgnoreMembers:="LockControls|NegotiateMenus|NegotiateToolbars", TranslateProperties:="Controls=Controls6", DefaultMember:="Controls")> Public Class VB6MdiForm

#Region "Class data"

	Private Shared s_instance As VB6MdiForm

	Private _AutoShowChildren As Boolean = True
	Private WithEvents _mdiClient As MdiClient
	Private _HideMainMenuOnChildFormActivate As Boolean
	Private Shared _PendingMdiChildForm As VB6Form

	Private _saveActiveMdiChild As System.Windows.Forms.Form
	Private _saveChildMenu As System.Windows.Forms.MenuStrip
	Private _saveParentMenu As System.Windows.Forms.MenuStrip
	Private ReadOnly _saveMenuVisibility As New Dictionary(Of ToolStripItem, Boolean)
#End Region 'Class data

	Public Sub New()
		MyBase.New()
		IsMdiContainer = True
		ScrollBars = True
		s_instance = Me
	End Sub

	Public Sub Arrange(ByVal arrangement As VBRUN.FormArrangeConstants)
		Select Case arrangement
			Case VBRUN.FormArrangeConstants.vbCascade
				LayoutMdi(MdiLayout.Cascade)
			Case VBRUN.FormArrangeConstants.vbTileHorizontal
				LayoutMdi(MdiLayout.TileHorizontal)
			Case VBRUN.FormArrangeConstants.vbTileVertical
				LayoutMdi(MdiLayout.TileVertical)
			Case VBRUN.FormArrangeConstants.vbArrangeIcons
				LayoutMdi(MdiLayout.ArrangeIcons)
			Case Else
				VB6Errors.InvalidPropertyValue("Invalid value for Arrange argument")
		End Select
	End Sub

	Friend Shared Function GetMdiInstance(Optional ByVal createIfNothing As Boolean = False) As VB6MdiForm
		If s_instance IsNot Nothing OrElse Not createIfNothing Then
			Return s_instance
		Else
			Dim types() As Type = Functions.GetAssemblyTypes(VB6SpecialMethods.ClientAssembly, True)
			For Each t As Type In types
				If t.IsSubclassOf(GetType(VB6MdiForm)) Then
					' if the MDI form hasn't been instantiated, do that now
					s_instance = CType(t.InvokeMember(Nothing, System.Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing), VB6MdiForm)
					Return s_instance
				End If
			Next
			' if we get here, we found no MDI class in the project assembly
			Throw New Exception("No MDI parent form is defined in client application")
		End If
	End Function

	Private Sub MdiClient_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _mdiClient.Click
		VB6Utils.DispatchEvent(Me, "Click")
	End Sub

	Private Sub MdiClient_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _mdiClient.DoubleClick
		VB6Utils.DispatchEvent(Me, "DblClick")
	End Sub

	Private Sub MdiClient_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _mdiClient.MouseDown
		VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
	End Sub

	Private Sub MdiClient_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _mdiClient.MouseMove
		VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
	End Sub

	Private Sub MdiClient_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _mdiClient.MouseUp
		VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
	End Sub

	Protected Overrides Sub OnLoad(ByVal e As EventArgs)
		' ensure that we register the toplevel menus of all MDI form here
		RegisterTopLevelMenus()

		MyBase.OnLoad(e)
		Dim test As MdiClient = MdiClientWindow
		If VB6MdiForm.PendingMdiChildForm IsNot Nothing Then
			VB6MdiForm.PendingMdiChildForm.Show(VBRUN.FormShowConstants.vbModeless, Nothing)
		End If
	End Sub

	' this method contains code to deal with the HideMainMenuOnChildFormActivate property
	Protected Overrides Sub OnMdiChildActivate(ByVal e As EventArgs)
		' take the usual path if the property isn't set
		If Not HideMainMenuOnChildFormActivate Then
			MyBase.OnMdiChildActivate(e)
			Exit Sub
		End If

		' this is the code executed when the property is set (fix for bug #1568245)

		' toplevel menu visibility can change scenarios
		' 1. MDI parent contains a toplevel menu. The active mdichild has a toplevel menu
		'    a. MDI parent toplevel menu is hidden. MDI child toplevel menus are merged with MDI parent ones
		'    b. Visibility of MDI parent menu items is restored
		'    c. MDI parent toplevel items are shown on blank page (there are no active MDI children)
		' 2.
		'    a. the MDI parent toplevel menu is shown. The active MDI child has no toplevel menus
		' 3.
		'    a. MDI parent toplevel menu is hidden. The active MDI child has no toplevel menu

		' hide the main menu of the lost MDI child form
		If _saveActiveMdiChild IsNot Nothing AndAlso _saveActiveMdiChild.MainMenuStrip IsNot Nothing Then
			_saveActiveMdiChild.MainMenuStrip.Visible = False
		End If

		' determine whether the parent menu visibility must be restored (scenario "1.b") or the parent child menus hidden (scenarios "2.a" and "3.a")
		If _saveActiveMdiChild Is Nothing Then
			' we get here only in scenario "1.b"; verify that the MDI parent has a main menu
			If MainMenuStrip IsNot Nothing AndAlso ActiveMdiChild IsNot Nothing AndAlso ActiveMdiChild.MainMenuStrip IsNot Nothing Then
				For Each item As ToolStripItem In MainMenuStrip.Items
					If _saveMenuVisibility.ContainsKey(item) Then
						' save current visibility state, then hide to prevent flickering
						_saveMenuVisibility(item) = item.Visible
						item.Visible = False
					End If
				Next item

			End If
		Else
			If _saveActiveMdiChild.MainMenuStrip IsNot Nothing Then
				' hide the main menu of the lost child form
				_saveActiveMdiChild.MainMenuStrip.Visible = False
			End If
		End If

		' now deal with the child form that is becoming the top level one
		If ActiveMdiChild Is Nothing OrElse ActiveMdiChild.MainMenuStrip Is Nothing Then
			' transition scenarios "1.c" and "3.a"
			SetMainMDIMenuVisibility(True)
		ElseIf ActiveMdiChild.MainMenuStrip IsNot Nothing Then
			' transition scenarios "1.a" and "2.a"
			' hide the top level menus of the MDI parent form if the previous MDI child form had no main menu
			If _saveActiveMdiChild IsNot Nothing AndAlso _saveActiveMdiChild.MainMenuStrip Is Nothing Then
				SetMainMDIMenuVisibility(False)
			End If
			ActiveMdiChild.MainMenuStrip.Visible = False
		End If

		' save the value of ActiveMdiChild
		_saveActiveMdiChild = ActiveMdiChild
		MyBase.OnMdiChildActivate(e)
	End Sub

#Region "GENERATED CODE: DO NOT EDIT"
	Public Shared Widening Operator CType(ByVal obj As VB6MdiForm) As VB6Variant
		Return VB6Variant.ConvertFromType(obj)
	End Operator

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MdiForm
		Return VB6Variant.ConvertToType(Of VB6MdiForm)(var)
	End Operator

#End Region


	Protected Sub RegisterTopLevelMenus()
		' scan the MenuStrip object for the toplevel items
		If IsMdiContainer AndAlso MainMenuStrip IsNot Nothing Then
			_saveMenuVisibility.Clear()
			For Each item As ToolStripItem In MainMenuStrip.Items
				_saveMenuVisibility.Add(item, item.Visible)
			Next
		End If

	End Sub

	' set visibility of toplevel menu items according to saved visibility state (if makeVisible is True) or to False
	Private Sub SetMainMDIMenuVisibility(ByVal makeVisible As Boolean)
		' set visibility of toplevel menu items
		For Each kvp As KeyValuePair(Of ToolStripItem, Boolean) In _saveMenuVisibility
			kvp.Key.Visible = If(makeVisible, kvp.Value, False)
		Next
	End Sub

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property ActiveForm() As Object
		Get
			Return ActiveMdiChild
		End Get
	End Property

	<DefaultValue(True)> Public Overrides Property AutoScroll() As Boolean
		Get
			Return MyBase.AutoScroll
		End Get
		Set(ByVal value As Boolean)
			' save the value of property IsMdiContainer as workaround to the bug saying that property AutoScroll has the side effect of resetting it to False
			Dim code As Boolean = IsMdiContainer
			MyBase.AutoScroll = value
			IsMdiContainer = code
		End Set
	End Property

	<Category("Behavior"), DefaultValue(True)> Public Property AutoShowChildren() As Boolean
		Get
			Return _AutoShowChildren
		End Get
		Set(ByVal value As Boolean)
			_AutoShowChildren = value
		End Set
	End Property

	Public Overrides Property BackColor() As Color
		Get
			Return Me.MdiClientWindow.BackColor
		End Get
		Set(ByVal value As Color)
			Me.MdiClientWindow.BackColor = value
		End Set
	End Property

	''' <summary>
	''' Returns/sets whether toplevel menus in MDI child forms replace toplevel menus in an MDI container form
	''' </summary>
	''' <remarks>This is a property not present in VB6 and is used to emulate the VB6 behavior (True) as .NET behavior is False
	''' as MDI child form's toplevel menu items are merged with those of the mdi container form.
	''' When this property is False (default) and you hide a top level menu item of an MDI container form at design time
	''' when showing the toplevel menus of an MDI child form at runtime, Windows reorders toplevel menu items by placing
	''' those of the child form after the last visible toplevel menu item of the mdi parent form.</remarks>
	<Category("Behavior"), Description("True if toplevel menus in MDI child forms replace toplevel menus in this MDI container form, as it happens in VB6; False if toplevel menus in MDI child forms are merged with menus in this MDI container form, following the standard .NET rules")> _
	<DefaultValue(False)> Public Property HideMainMenuOnChildFormActivate() As Boolean
		Get
			Return _HideMainMenuOnChildFormActivate
		End Get
		Set(ByVal value As Boolean)
			_HideMainMenuOnChildFormActivate = value
		End Set
	End Property

	' a read-only way of accessing the only instance of an MDI form
	Public Shared ReadOnly Property Instance() As VB6MdiForm
		Get
			Return GetMdiInstance(True)
		End Get
	End Property

	' a reference to the MDI client of the MDI parent form
	Protected ReadOnly Property MdiClientWindow() As MdiClient
		Get
			If _mdiClient Is Nothing Then
				For Each ctrl As Control In Me.Controls
					_mdiClient = TryCast(ctrl, MdiClient)
					If _mdiClient IsNot Nothing Then
						Exit For
					End If
				Next ctrl
			End If
			Return _mdiClient
		End Get
	End Property

	Friend Shared Property PendingMdiChildForm() As VB6Form
		Get
			Return _PendingMdiChildForm
		End Get
		Set(ByVal value As VB6Form)
			_PendingMdiChildForm = value
		End Set
	End Property

	<Category("Appearance"), DefaultValue(GetType(Image), Nothing), Localizable(True), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> Public Property Picture() As Image
		Get
			Return Me.MdiClientWindow.BackgroundImage
		End Get
		Set(ByVal Value As Image)
			Me.MdiClientWindow.BackgroundImage = Value
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property ScrollBars() As Boolean
		Get
			Return AutoScroll
		End Get
		Set(ByVal value As Boolean)
			AutoScroll = value
		End Set
	End Property

End Class
