Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports VBLibrary.VBRUN
Imports Forms = System.Windows.Forms

' https://msdn.microsoft.com/en-us/library/office/aa265498(v=office.60).aspx
''' <summary>
''' Representa a tela como um todo.
''' </summary>
<VB6Object("VB.Screen")>
Public Class VB6Screen

	''' <summary>
	''' Nothing means no assembly filter, so ActiveForm accepts a focused open form from any
	''' assembly.
	''' </summary>
	Private ReadOnly _clientAssembly As Assembly
	Private _mousePointer As MousePointerConstants

	''' <summary>
	''' The Friend constructor leaves the filter empty, so forms from every assembly qualify.
	''' </summary>
	Friend Sub New()
		Me._clientAssembly = Nothing
	End Sub

	Public Sub New(clientAssembly As Assembly)
		Me._clientAssembly = clientAssembly
	End Sub

	''' <summary>
	''' Retorna o controle que tem o foco no aplicativo, já que o <see cref="ActiveForm"/> está ativo.
	''' </summary>
	Public ReadOnly Property ActiveControl As Object
		Get
			' TryCast turns a non-Form result or Nothing into Nothing, so this returns Nothing
			' instead of throwing.
			Dim ctlActiveControl As Forms.Form = TryCast(Me.ActiveForm, Forms.Form)
			Return If(ctlActiveControl IsNot Nothing, ctlActiveControl.ActiveControl, Nothing)
		End Get
	End Property

	''' <summary>
	''' Retorna o formulário que tem o foco no aplicativo.
	''' </summary>
	Public ReadOnly Property ActiveForm As Object
		Get
			' The MDI parent is checked first. When it holds focus, a focused MDI child takes
			' priority over the parent. The client-assembly filter is not applied on this
			' path.
			Dim frm As VB6MdiForm = VB6MdiForm.GetMdiInstance(False)
			If (frm IsNot Nothing AndAlso frm.ContainsFocus) Then
				If (frm.ActiveMdiChild IsNot Nothing AndAlso frm.ActiveMdiChild.ContainsFocus) Then _
					Return frm.ActiveMdiChild
				Return frm
			End If

			' Fallback: return the first open form that contains focus. When a client assembly
			' is set, a focused form from another assembly is skipped and the search
			' continues.
			If (VB6SpecialMethods.ClientOpenForms IsNot Nothing) Then
				For Each openForm As Forms.Form In VB6SpecialMethods.ClientOpenForms
					If (openForm.ContainsFocus) Then
						If (Me._clientAssembly Is Nothing OrElse openForm.GetType().Assembly Is Me._clientAssembly) Then _
							Return openForm
					End If
				Next
			End If
			' With no focused form, or no open-forms list, the result is Nothing.
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' [OBSOLETO] Este membro fornece suporte ao recurso Visual Basic 6.0 chamado 'FontCount', incluído por questões de compatibilidade.
	''' <para>'FontCount' foi substituído por <see cref="FontFamily.Families"/>. </para>
	''' </summary>
	<Obsolete("Este propriedade retorna o número de famílias de fontes e não inclui as versões dos conjuntos de caracteres dentro das famílias." &
			  " Utilizar a coleção FontFamily.Families para suprimir esse aviso."), VB6Annotation(WarningID:=VB6WarningID.Screen_FontCount)>
	Public ReadOnly Property FontCount As Short
		Get
			' Only families are counted. CShort throws OverflowException above 32767 families.
			Return CShort(System.Drawing.FontFamily.Families.Length)
		End Get
	End Property

	''' <summary>
	''' [OBSOLETO] Este membro fornece suporte ao recurso Visual Basic 6.0 chamado 'Fonts', incluído por questões de compatibilidade.
	''' <para>'Fonts' foi substituído por <see cref="FontFamily.Families"/>. </para>
	''' </summary>
	<Obsolete("Essa propriedade retorna a coleção de famílias de fontes e não inclui as versões dos conjuntos de caracteres dentro das famílias." &
			  " Utilizar a coleção FontFamily.Families para suprimir esse aviso."), VB6Annotation(WarningID:=VB6WarningID.Screen_Fonts)>
	Default Public ReadOnly Property Fonts(index As Integer) As String
		Get
			' index is zero-based into FontFamily.Families, and an out-of-range index throws.
			Return System.Drawing.FontFamily.Families(index).Name
		End Get
	End Property

	''' <summary>
	''' Obtém a altura da área de trabalho, em <see cref="TwipUnit"/> (unidade de medida do VB6 chamada 'Twip').
	''' <para>Twip é uma unidade de medida do VB6) equivalente a 1/20 de ponto ou 1/567 de centímetro.</para>
	''' </summary>
	Public ReadOnly Property Height As Single
		Get
			' Only the primary monitor is measured, using its full Bounds. For example, 1080
			' pixels at 15 twips per pixel gives 16200.
			Dim s As Rectangle = Forms.Screen.PrimaryScreen.Bounds
			Return s.Height * TwipsPerPixelY
		End Get
	End Property

	''' <summary>
	''' [OBSOLETO] Sempre retorna <c>Nothing</c>.
	''' <para>Este membro fornece suporte ao recurso Visual Basic 6.0 chamado 'MouseIcon', incluído por questões de compatibilidade.
	''' <para>'MouseIcon' foi substituído por <see cref="Form.Cursor"/>.</para></para>
	''' </summary>
	''' Atribuição a essa propriedade dispara uma exceção. 
	<Obsolete("A propriedade MouseIcon sempre retorna Nothing. Atribuição a ela dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.Screen_MouseIcon)>
	Public Property MouseIcon As System.Drawing.Bitmap
		Get
			Return Nothing
		End Get
		Set(value As Bitmap)
			VB6Errors.UnsupportedMember(Me, "A propriedade MouseIcon sempre retorna Nothing. Atribuição a ela dispara uma exceção.")
		End Set
	End Property

	''' <summary>
	''' Obtém ou define o tipo de imagem para o <see cref="Cursor"/> exibido durante mensagens do Visual Basic 6.0.
	''' </summary>
	Public Property MousePointer As MousePointerConstants
		Get
			Return Me._mousePointer
		End Get
		Set(value As MousePointerConstants)
			' Hourglass pointers switch the application-wide wait cursor and leave per-form
			' pointers untouched.
			If (value = MousePointerConstants.vbHourglass OrElse value = MousePointerConstants.vbArrowHourglass) Then
				System.Windows.Forms.Application.UseWaitCursor = True
			ElseIf ((value = MousePointerConstants.vbArrow OrElse value = CType(Nothing, MousePointerConstants)) AndAlso Application.UseWaitCursor) Then
				Application.UseWaitCursor = False
			Else
				' Every other value is pushed to each open client form. This includes arrow or
				' zero while no wait cursor is active. VB6 forms get it through their own
				' MousePointer, and other forms get it through VB6Utils.
				For Each clientForm As Forms.Form In VB6SpecialMethods.ClientOpenForms
					Dim frmVB6 As VB6Form = TryCast(clientForm, VB6Form)
					If (frmVB6 IsNot Nothing) Then
						frmVB6.MousePointer = value
					Else
						VB6Utils.SetMouseCursor(clientForm, value, Nothing)
					End If
				Next
			End If
			' The getter returns this stored value whichever branch ran.
			Me._mousePointer = value
		End Set
	End Property

	''' <summary>
	''' Obtém o número de <see cref="TwipUnit"/> (unidade de medida do VB6 chamada 'Twip') por pixel do <see cref="FormsModule.Screen"/> na horizontal.
	''' <para>Twip é uma unidade de medida do VB6) equivalente a 1/20 de ponto ou 1/567 de centímetro.</para>
	''' </summary>
	Public ReadOnly Property TwipsPerPixelX As Single
		Get
			' CInt rounds to a whole number of twips before the result widens back to Single.
			' Width and Height are therefore pixel counts times a whole number.
			Return CInt(SupportMethods.PixelsToTwipsX(1))
		End Get
	End Property

	''' <summary>
	''' Obtém o número de <see cref="TwipUnit"/> (unidade de medida do VB6 chamada 'Twip') por pixel do <see cref="FormsModule.Screen"/> na vertical.
	''' <para>Twip é uma unidade de medida do VB6) equivalente a 1/20 de ponto ou 1/567 de centímetro.</para>
	''' </summary>
	Public ReadOnly Property TwipsPerPixelY As Single
		Get
			Return CInt(SupportMethods.PixelsToTwipsY(1))
		End Get
	End Property

	''' <summary>
	''' Obtém a largura da área de trabalho, em <see cref="TwipUnit"/> (unidade de medida do VB6 chamada 'Twip'). 
	''' <para>Twip é uma unidade de medida do VB6) equivalente a 1/20 de ponto ou 1/567 de centímetro.</para>
	''' </summary>
	Public ReadOnly Property Width As Single
		Get
			Dim s As Rectangle = Forms.Screen.PrimaryScreen.Bounds
			Return s.Width * TwipsPerPixelX
		End Get
	End Property

End Class
