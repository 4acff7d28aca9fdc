Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' Representa um <see cref="Shape"/> - <see cref="VB6Shape"/> (formas geométricas) nativas do VB6.
''' </summary>
<ToolboxItem(True)>
<VB6Object("VB.Shape", DefaultMember:="Shape")>
Public Class VB6Shape
	Inherits VB6LightweightControl

	''' <summary>
	''' These initial values must match the DefaultValue attributes, ResetBackColor and
	''' ShouldSerializeBackColor, or the designer will persist or drop values wrongly.
	''' </summary>
	Private _backColor As System.Drawing.Color = System.Drawing.SystemColors.Window
	Private _backStyle As VB6BackStyleConstants
	Private _cornerRadius As Integer = 4
	Private _fillColor As System.Drawing.Color = System.Drawing.Color.Black
	Private _fillStyle As VBRUN.FillStyleConstants = VBRUN.FillStyleConstants.vbFSTransparent
	Private _height As Single = 480
	Private _left As Single
	Private _shape As VBRUN.ShapeConstants
	Private _top As Single
	Private _width As Single = 1200

	''' <summary>
	''' Four quarter arcs are added clockwise from the top-right corner. The path joins
	''' consecutive arcs with straight sides. With radius 4 on a 100x50 rectangle at (0,0), the
	''' first arc sits in the 8x8 box at (92,0). A radius above half the shorter side makes the
	''' arcs overlap.
	''' </summary>
	Private Function GetPathForRoundedRectangle(rect As Rectangle, radius As Integer) As System.Drawing.Drawing2D.GraphicsPath
		Dim path As New System.Drawing.Drawing2D.GraphicsPath()

		' north east corner arc
		path.AddArc(rect.Right - radius * 2, rect.Top, radius * 2, radius * 2, 270, 90)

		' south east corner arc
		path.AddArc(rect.Right - radius * 2, rect.Bottom - radius * 2, radius * 2, radius * 2, 0, 90)

		' south west corner arc
		path.AddArc(rect.Left, rect.Bottom - radius * 2, radius * 2, radius * 2, 90, 90)

		' north west corner arc
		path.AddArc(rect.Left, rect.Top, radius * 2, radius * 2, 180, 90)

		path.CloseFigure()
		Return path
	End Function

	''' <summary>
	''' Move o controle (<see cref="Shape"/>) para a localização especificada. Opcionalmente, ele permite fornecer um novo
	''' <see cref="Width"/> e <see cref="Height"/> (altura). Para alterar ambos ao mesmo tempo, ao invés de separadamente,
	''' use o método <see cref="Move(single, single, single, single)"/>
	''' </summary>
	Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
		' Single.MinValue marks an argument as not supplied, so passing exactly that value
		' leaves the field unchanged. left is always assigned. One invalidation covers all
		' changes, unlike the per-property setters.
		Me._left = left
		If (top <> Single.MinValue) Then Me._top = top
		If (width <> Single.MinValue) Then Me._width = width
		If (height <> Single.MinValue) Then Me._height = height
		Me.InvalidateContainer()
	End Sub

	''' <summary>
	''' Converts the <see cref="VB6Shape"/> to a <see cref="VB6Variant"/>.
	''' </summary>
	Public Shared Widening Operator CType(obj As VB6Shape) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6Shape)(obj)
	End Operator

	''' <summary>
	''' Converts the <see cref="VB6Variant"/> to <see cref="VB6Shape"/>.
	''' </summary>
	Public Shared Widening Operator CType(var As VB6Variant) As VB6Shape
		Return VB6Variant.ConvertToType(Of VB6Shape)(var)
	End Operator

	''' <summary>
	''' Desenha em um objeto de destino, no tempo de execução. O objeto de destino é qualquer objeto que suportar o método <see cref="Refresh()"/>.
	''' </summary>
	Protected Friend Overrides Sub Refresh(gr As Graphics)
		' Nothing is painted in design mode or while the shape is hidden.
		If (Not VB6Utils.IsDesignMode AndAlso Me.Visible) Then
			Dim ctlContainer As IVB6ControlContainer = VB6Utils.GetControlContainer(Me)
			' A shape on a TabPage has no direct VB6 container, so the owning VB6SSTab is used
			' instead. Without one, painting stops.
			If (ctlContainer Is Nothing AndAlso TypeOf Me.GetNetContainer() Is System.Windows.Forms.TabPage) Then
				ctlContainer = TryCast(Me.GetNetContainer.Parent, VB6SSTab)
				If (ctlContainer Is Nothing) Then Exit Sub
			End If

			' Position and size are converted from container units to pixels on every paint.
			' The stored values stay in container units.
			Dim l As Integer = ctlContainer.ToPixelsX(Me.Left, False)
			Dim t As Integer = ctlContainer.ToPixelsY(Me.Top, False, False)
			Dim w As Integer = ctlContainer.ToPixelsX(Me.Width, True)
			Dim h As Integer = ctlContainer.ToPixelsY(Me.Height, True, False)

			' Square, circle and rounded square use the shorter side and are centred in the
			' box. For example, w=100 and h=60 give l += 20 and w=60.
			If (Me.Shape = VBRUN.ShapeConstants.vbShapeSquare OrElse _
				Me.Shape = VBRUN.ShapeConstants.vbShapeCircle OrElse _
				Me.Shape = VBRUN.ShapeConstants.vbShapeRoundedSquare) Then

				If (w > h) Then
					' centraliza a forma geométrica horizontalmente.
					l += ((w - h) \ 2)
					w = h
				ElseIf (w < h) Then
					' centraliza a forma geométrica verticalmente.
					t += ((h - w) \ 2)
					h = w
				End If
			End If

			' A solid fill uses FillColor alone. A hatch fill draws FillColor over transparent
			' or over BackColor, depending on BackStyle. A transparent fill paints BackColor
			' only when BackStyle is Opaque. Otherwise nothing is filled.
			Dim backBrush As Brush = Nothing
			If (Me.FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent) Then
				If (Me.FillStyle = VBRUN.FillStyleConstants.vbFSSolid) Then
					backBrush = New System.Drawing.SolidBrush(Me.FillColor)
				ElseIf (Me.BackStyle = VB6BackStyleConstants.Transparent) Then
					backBrush = New System.Drawing.Drawing2D.HatchBrush(VB6Utils.VB6FillStyleToNetHatchBrush(Me.FillStyle), Me.FillColor, Color.Transparent)
				Else
					backBrush = New System.Drawing.Drawing2D.HatchBrush(VB6Utils.VB6FillStyleToNetHatchBrush(Me.FillStyle), Me.FillColor, Me.BackColor)
				End If
			ElseIf (Me.BackStyle = VB6BackStyleConstants.Opaque) Then
				backBrush = New System.Drawing.SolidBrush(Me.BackColor)
			End If

			If (backBrush IsNot Nothing) Then
				Select Case Me.Shape
					Case VBRUN.ShapeConstants.vbShapeRectangle, VBRUN.ShapeConstants.vbShapeSquare
						gr.FillRectangle(backBrush, l, t, w, h)
					Case VBRUN.ShapeConstants.vbShapeCircle, VBRUN.ShapeConstants.vbShapeOval
						gr.FillEllipse(backBrush, l, t, w, h)
					Case VBRUN.ShapeConstants.vbShapeRoundedSquare, VBRUN.ShapeConstants.vbShapeRoundedRectangle
						Dim rect As New Rectangle(l, t, w, h)
						Using path As System.Drawing.Drawing2D.GraphicsPath = Me.GetPathForRoundedRectangle(rect, Me.CornerRadius)
							gr.FillPath(backBrush, path)
						End Using
				End Select
				' The brush is created on each paint and disposed here once filling is done.
				backBrush.Dispose()
			End If

			' The border is drawn after the fill so it stays on top of it.
			If (Me.BorderStyle <> VBRUN.BorderStyleConstants.vbTransparent) Then

				Using borderPen As System.Drawing.Pen = VB6Utils.CreatePen(Me.BorderColor, Me.BorderWidth, VB6Utils.VB6BorderStyleToNetDrawStyle(Me.BorderStyle), VBRUN.DrawModeConstants.vbBlackness, Nothing, VBRUN.FillStyleConstants.vbFSTransparent, System.Drawing.Drawing2D.LineCap.Flat)
					Select Case Me.Shape
						Case VBRUN.ShapeConstants.vbShapeRectangle, VBRUN.ShapeConstants.vbShapeSquare
							gr.DrawRectangle(borderPen, l, t, w, h)
						Case VBRUN.ShapeConstants.vbShapeCircle, VBRUN.ShapeConstants.vbShapeOval
							gr.DrawEllipse(borderPen, l, t, w, h)
						Case VBRUN.ShapeConstants.vbShapeRoundedSquare, VBRUN.ShapeConstants.vbShapeRoundedRectangle
							Dim rect As New Rectangle(l, t, w, h)
							Using path As System.Drawing.Drawing2D.GraphicsPath = Me.GetPathForRoundedRectangle(rect, Me.CornerRadius)
								gr.DrawPath(borderPen, path)
							End Using
					End Select
				End Using
			End If
		End If
	End Sub

	''' <summary>
	''' [BLOQUEADO] Reinicia <see cref="BackColor"/> para a cor padrão.
	''' <para>Esse método é chamado automaticamente pelo designer do Visual Studio (não chame esse método manualmente).</para>
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Never)>
	Public Sub ResetBackColor()
		' The reset colour must equal the field initializer and the value tested in
		' ShouldSerializeBackColor.
		Me.BackColor = System.Drawing.SystemColors.Window
	End Sub

	''' <summary>
	''' [BLOQUEADO] Retorna um valor que indica se a propriedade <see cref="BackColor"/> deve ser persistida no código gerado.
	''' <para>Este método é chamado automaticamente pelo designer do Visual Studio (não chame esse método manualmente).</para>
	''' </summary>
	''' <returns><c>True</c> se <see cref="BackColor"/> deve ser persistido, caso contrário <c>False</c>.</returns>
	<EditorBrowsable(EditorBrowsableState.Never)>
	Public Function ShouldSerializeBackColor() As Boolean
		Return Not Me.BackColor.Equals(System.Drawing.SystemColors.Window)
	End Function

	''' <summary>
	''' Obtém ou define o índice da cor de fundo do texto em exibição. Isto se aplica quando a propriedade <see cref="BackStyle"/>
	''' é definida como <c>Opaque</c>.
	''' </summary>
	<Category("Appearance"), Localizable(True)>
	Public Property BackColor As System.Drawing.Color
		Get
			Return Me._backColor
		End Get
		Set(value As System.Drawing.Color)
			' The setter repaints only when the value actually changes, which avoids redundant
			' container invalidation.
			If (Not Me._backColor.Equals(value)) Then
				Me._backColor = value
				Me.InvalidateContainer()
			End If
		End Set
	End Property

	''' <summary>
	''' Define se um contorno é preenchido ou limpo e se as linhas superior e esquerda são exibidas em 3D. Por padrão, <see cref="BackStyle"/> é
	''' definida como <c>VB6BackStyleConstants.Transparent</c>.
	''' </summary>
	<Category("Appearance"), Localizable(True), DefaultValue(0)>
	Public Property BackStyle As VB6BackStyleConstants
		Get
			Return Me._backStyle
		End Get
		Set(value As VB6BackStyleConstants)
			If (Me._backStyle <> value) Then
				Me._backStyle = value
				Me.InvalidateContainer()
			End If
		End Set
	End Property

	''' <summary>
	''' Obtém ou define o raio do canto para quadrados arredondados e retângulos. Por padrão, <see cref="CornerRadius"/> é
	''' definido como 4.
	''' </summary>
	<Category("Appearance"), Localizable(True), DefaultValue(4)>
	Public Property CornerRadius As Integer
		Get
			Return Me._cornerRadius
		End Get
		Set(value As Integer)
			If (value <> Me.CornerRadius) Then
				Me._cornerRadius = value
				Me.Refresh()
			End If
		End Set
	End Property

	''' <summary>
	''' Retorna ou define a cor que é usada para preencher formas, círculos e círculos. O valor padrão é preto (&amp;H00000000&amp;).
	''' </summary>
	<Category("Appearance"), Localizable(True), DefaultValue(GetType(System.Drawing.Color), "Black")>
	Public Property FillColor As System.Drawing.Color
		Get
			Return Me._fillColor
		End Get
		Set(value As System.Drawing.Color)
			If (Not Me._fillColor.Equals(value)) Then
				Me._fillColor = value
				Me.InvalidateContainer()
			End If
		End Set
	End Property

	''' <summary>
	''' Retorna ou define o padrão usado para preencher formas, quadrados, círculos e círculos. O valor padrão é <c>vbFSTransparent</c>.
	''' </summary>
	<Category("Appearance"), Localizable(True), DefaultValue(1)>
	Public Property FillStyle As VBRUN.FillStyleConstants
		Get
			Return Me._fillStyle
		End Get
		Set(value As VBRUN.FillStyleConstants)
			If (Me._fillStyle <> value) Then
				Me._fillStyle = value
				Me.InvalidateContainer()
			End If
		End Set
	End Property

	''' <summary>
	''' Height is stored in container units and converted to pixels only when painting.
	''' </summary>
	<Category("Layout"), Localizable(True)>
	Public Property Height As Single
		Get
			Return Me._height
		End Get
		Set(value As Single)
			If (Me._height <> value) Then
				Me._height = value
				Me.InvalidateContainer()
			End If
		End Set
	End Property

	''' <summary>
	''' Left is in container units. Move changes it without going through this setter.
	''' </summary>
	<Category("Layout"), Localizable(True)>
	Public Property Left As Single
		Get
			Return Me._left
		End Get
		Set(value As Single)
			If (Me._left <> value) Then
				Me._left = value
				Me.InvalidateContainer()
			End If
		End Set
	End Property

	''' <summary>
	''' Obtém ou define o tipo da forma geométrica. O padrão é 0 (<c>VBRUN.ShapeConstants.vbShapeRectangle</c>).
	''' </summary>
	<Category("Appearance"), Localizable(True), DefaultValue(0)>
	Public Property Shape As VBRUN.ShapeConstants
		Get
			Return Me._shape
		End Get
		Set(value As VBRUN.ShapeConstants)
			If (Me._shape <> value) Then
				Me._shape = value
				Me.InvalidateContainer()
			End If
		End Set
	End Property

	''' <summary>
	''' Top is in container units and converted with ToPixelsY when painting.
	''' </summary>
	<Category("Layout"), Localizable(True)>
	Public Property Top As Single
		Get
			Return Me._top
		End Get
		Set(value As Single)
			If (Me._top <> value) Then
				Me._top = value
				Me.InvalidateContainer()
			End If
		End Set
	End Property

	''' <summary>
	''' Width is in container units. For square-type shapes the drawn width may be reduced to
	''' match the height.
	''' </summary>
	<Category("Layout"), Localizable(True)>
	Public Property Width As Single
		Get
			Return Me._width
		End Get
		Set(value As Single)
			If (Me._width <> value) Then
				Me._width = value
				Me.InvalidateContainer()
			End If
		End Set
	End Property

End Class
