' Implements a VB6 UserDocument-style control on top of VB6UserControl. Two widening conversions
' move instances into and out of VB6Variant. PrintForm captures only the client area as a bitmap
' and passes it to VB6Utils.ProcessPrintForm. The scroll and viewport members either keep whatever
' value is assigned or report a fixed or size-derived value, and none of them changes layout.
' SetViewport does nothing.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Imports VBLibrary.Events
Imports VB = Microsoft.VisualBasic

<DefaultEvent("Click")>
<VB6Object("VB.UserDocument", InheritedMembers:="(?!AccessKeys|Ambient|BackStyle|BorderStyle|ClipBehavior|ContainerControls|ContainerHWnd|DataMembers|Enabled|EventsFrozen|Extender|HitBehavior|MaskColor|MaskPicture|ParentControls|PropertyPages|CanPropertyChange|DataMemberChanged|Size|AccessKeyPress|AmbientChanged|GetDataMember|HitTest).+")>
Public Class VB6UserDocument
	Inherits VB6UserControl

#Region "Conversões"
	Public Shared Widening Operator CType(ByVal obj As VB6UserDocument) As VB6Variant
		' The generic helper does the wrapping, so this class keeps no conversion state of its
		' own.
		Return VB6Variant.ConvertFromType(Of VB6UserDocument)(obj)
	End Operator

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6UserDocument
		' The conversion is implicit, so a VB6Variant can be assigned directly to a
		' VB6UserDocument variable.
		Return VB6Variant.ConvertToType(Of VB6UserDocument)(var)
	End Operator
#End Region

#Region "Métodos"
	''' <summary>
	''' Renders the whole control, including its non-client edges, into a bitmap. It then crops the
	''' client rectangle out of that image and sends the cropped image on to
	''' VB6Utils.ProcessPrintForm.
	''' </summary>
	Public Shadows Sub [PrintForm]()
		' Reading Width, Height, Location and Parent through the UserControl type gives the outer
		' bounds in parent coordinates, which the offset calculation below depends on.
		Dim baseControl As UserControl = Me
		Dim formWidth As Integer = baseControl.Width
		Dim formHeight As Integer = baseControl.Height
		Using formImage As Bitmap = New Bitmap(formWidth, formHeight)
			Dim targetDC As Rectangle = New Rectangle(0, 0, formWidth, formHeight)
			Me.DrawToBitmap(formImage, targetDC)

			' From here on, formWidth and formHeight hold the client size, which also sizes the
			' crop rectangle.
			formWidth = Me.ClientSize.Width
			formHeight = Me.ClientSize.Height
			Dim cleanFormImage As Bitmap = New Bitmap(formWidth, formHeight)
			Dim clientAreaLocation As Point = New Point(0, 0)
			clientAreaLocation = Me.PointToScreen(clientAreaLocation)
			Dim controlLocation As Point = baseControl.Location
			' Location is relative to the parent, so it is converted to screen coordinates. A
			' control with no parent keeps its raw Location.
			If baseControl.Parent IsNot Nothing Then controlLocation = baseControl.Parent.PointToScreen(controlLocation)
			' The offset is the border thickness. For example, if the control's outer corner is at
			' screen (100,200) and its client origin is at (102,203), the offset is (2,3), so the
			' crop starts 2 pixels right and 3 pixels down.
			Dim offsetX As Integer = clientAreaLocation.X - controlLocation.X
			Dim offsetY As Integer = clientAreaLocation.Y - controlLocation.Y


			Using graphic As Graphics = Graphics.FromImage(cleanFormImage)
				targetDC = New Rectangle(offsetX, offsetY, formWidth, formHeight)
				' This copies the source rectangle (offsetX, offsetY, client width, client height)
				' from the full capture to (0,0), leaving only the client area.
				graphic.DrawImage(formImage, 0, 0, targetDC, GraphicsUnit.Pixel)
			End Using

			' The call sits inside the Using block, so formImage is still alive while
			' ProcessPrintForm runs.
			VB6Utils.ProcessPrintForm(cleanFormImage)
		End Using
	End Sub

	''' <summary>
	''' Calls compile with a warning but have no effect, so the viewport cannot be moved.
	''' </summary>
	<VB6Annotation(WarningID:=VB6WarningID.UserDocument_SetViewport)>
	<Obsolete("O método SetViewport não é suportado e não faz nada.")>
	Public Sub SetViewport(ByVal left As Single, ByVal top As Single)
	End Sub

#End Region

#Region "Propriedades"
	''' <summary>
	''' This shadows the base event, and nothing in this class raises it.
	''' </summary>
	<VB6Annotation(WarningID:=VB6WarningID.UserDocument_Scroll)>
	<Obsolete("O evento Scroll não é suportado")>
	Public Shadows Event Scroll As VB6EventHandler

	<VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
	<Obsolete("As propriedades ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, e MinWidth não são suportadas. Esta propriedade retem o valor atribuído mas não tem efeito algum.")>
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows Property ContinuousScroll As Boolean = True

	<VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
	<Obsolete("As propriedades ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, e MinWidth não são suportadas. Esta propriedade retem o valor atribuído mas não tem efeito algum.")>
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows Property HScrollSmallChange As Single = 225

	<VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
	<Obsolete("As propriedades ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, e MinWidth não são suportadas. Esta propriedade retem o valor atribuído mas não tem efeito algum.")>
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows Property MinWidth As Single = 1000

	<VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
	<Obsolete("As propriedades ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, e MinWidth não são suportadas. Esta propriedade retem o valor atribuído mas não tem efeito algum.")>
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows Property ScrollBars As VBRUN.ScrollBarConstants = VBRUN.ScrollBarConstants.vbBoth

	<VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
	<Obsolete("As propriedades ViewportHeight, ViewportLeft, ViewportTop, e ViewportWidth não são suportadas e sempre retornam os valores de Height, Left, Top, and Width, respectivamente.")>
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows ReadOnly Property ViewportHeight As Single
		Get
			' The viewport height always equals the control's current Height.
			Return Me.Height
		End Get
	End Property

	<VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
	<Obsolete("As propriedades ViewportHeight, ViewportLeft, ViewportTop, e ViewportWidth não são suportadas e sempre retornam os valores de Height, Left, Top, and Width, respectivamente.")>
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows ReadOnly Property ViewportLeft As Single
		Get
			' This always returns 0, whatever the control's position.
			Return 0
		End Get
	End Property

	<VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
	<Obsolete("As propriedades ViewportHeight, ViewportLeft, ViewportTop, e ViewportWidth não são suportadas e sempre retornam os valores de Height, Left, Top, and Width, respectivamente.")>
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows ReadOnly Property ViewportTop As Single
		Get
			' This always returns 0, whatever the control's position.
			Return 0
		End Get
	End Property

	<VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
	<Obsolete("As propriedades ViewportHeight, ViewportLeft, ViewportTop, e ViewportWidth não são suportadas e sempre retornam os valores de Height, Left, Top, and Width, respectivamente.")>
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows ReadOnly Property ViewportWidth As Single
		Get
			' The viewport width always equals the control's current Width.
			Return Me.Width
		End Get
	End Property

	<VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
	<Obsolete("As propriedades ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, e MinWidth não são suportadas. Esta propriedade retem o valor atribuído mas não tem efeito algum.")>
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows Property VScrollSmallChange As Single = 225

#End Region

End Class
