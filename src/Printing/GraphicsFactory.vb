' Holds the drawing state of a VB6-style printer and turns it into GDI+ pens, brushes and string
' formats on request. That state covers line style and width, fill style and color, font
' attributes and text direction. Each Create method returns a new object built from the current
' settings, which the caller owns and should dispose. The font is owned here. Each attribute
' setter builds the replacement from the current font's other settings and disposes the old font
' only afterwards, so changing one attribute keeps the rest. Setters reject out-of-range values
' with VB runtime error 380.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.ErrObject

Namespace Printing

    ''' <summary> Funciona como um factory para a classe Graphics do GDI+. </summary>
    ''' <remarks> As propriedades expostas por esta classe têm comportamento
    ''' similar às propriedades do objeto Printer do VB6. Métodos referenciando
    ''' objetos nessa classe não alteram o estado daqueles objetos. </remarks>
    Friend Class GraphicsFactory
        ''' <summary>
        ''' Ranges from 0 to 4, solid through dash-dot-dot, and only affects pens of width 1.
        ''' </summary>
        Private _drawStyle As Int16
        Private _drawWidth As Int16 = 1
        ''' <summary>
        ''' Starts at 1, which CreateFillBrush turns into a transparent fill.
        ''' </summary>
        Private _fillStyle As Int16 = 1
        ''' <summary>
        ''' Never Nothing: it is created in the constructor and only ever replaced, not cleared, by
        ''' the font setters.
        ''' </summary>
        Private _font As Font

        Public Sub New()
            ' Copia o objeto DefaultFont pois a Font desejada pode ser idêntica a
            ' ele e, portanto, deve ser marcada dentro desta classe como uma Font
            ' a ser descartada.
            _font = DirectCast(SystemFonts.DefaultFont.Clone(), Font)
        End Sub

        Public Function CreateDrawBrush(ByVal color As Integer) As Brush
            ' Colors are OLE color values, converted with ColorTranslator.FromOle.
            Return New SolidBrush(ColorTranslator.FromOle(color))
        End Function

        Public Function CreateDrawPen(ByVal color As Integer) As Pen
            Dim pen As New Pen(ColorTranslator.FromOle(color), DrawWidth)

            ' Dash patterns apply only to one-unit lines; any wider pen is drawn solid whatever
            ' DrawStyle says.
            If DrawWidth <> 1 Then
                pen.DashStyle = DashStyle.Solid
            Else
                ' Its setter limits DrawStyle to 0 to 4, so every value maps to a dash style.
                Select Case DrawStyle
                    Case 0
                        pen.DashStyle = DashStyle.Solid
                    Case 1
                        pen.DashStyle = DashStyle.Dash
                    Case 2
                        pen.DashStyle = DashStyle.Dot
                    Case 3
                        pen.DashStyle = DashStyle.DashDot
                    Case 4
                        pen.DashStyle = DashStyle.DashDotDot
                End Select
            End If

            ' Round caps go on both ends of every pen made here.
            pen.StartCap = LineCap.Round
            pen.EndCap = LineCap.Round

            Return pen
        End Function

        Public Function CreateFillBrush() As Brush
            Dim brushColor As Color

            ' Style 1 uses a transparent color, so a brush is still returned but it paints
            ' nothing.
            If FillStyle = 1 Then
                brushColor = Color.Transparent
            Else
                brushColor = ColorTranslator.FromOle(FillColor)
            End If

            ' Styles 2 to 7 draw a hatch of FillColor over a transparent background; the setter's
            ' 0 to 7 range means each of them reaches one of the cases below.
            If FillStyle = 0 OrElse FillStyle = 1 Then
                Return New SolidBrush(brushColor)
            Else
                Dim style As HatchStyle = Nothing

                Select Case FillStyle
                    Case 2
                        style = HatchStyle.Horizontal
                    Case 3
                        style = HatchStyle.Vertical
                    Case 4
                        style = HatchStyle.ForwardDiagonal
                    Case 5
                        style = HatchStyle.BackwardDiagonal
                    Case 6
                        style = HatchStyle.Cross
                    Case 7
                        style = HatchStyle.DiagonalCross
                End Select

                Return New HatchBrush(style, brushColor, Color.Transparent)
            End If
        End Function

        Public Function CreateStringFormat() As StringFormat
            ' Built from a clone of the typographic format, leaving GenericTypographic itself
            ' untouched; only the right-to-left flag is then set or cleared to match RightToLeft.
            Dim format = DirectCast(StringFormat.GenericTypographic.Clone(), StringFormat)

            If RightToLeft Then
                format.FormatFlags = format.FormatFlags Or StringFormatFlags.DirectionRightToLeft
                Return format
            Else
                format.FormatFlags = format.FormatFlags And Not StringFormatFlags.DirectionRightToLeft
                Return format
            End If
        End Function

        ''' <summary>
        ''' Sets or clears one style bit. Example: Bold Or Italic, with Italic and False, gives
        ''' Bold.
        ''' </summary>
        Private Function MakeFontStyle(ByVal fontStyle As FontStyle, ByVal fontStyleBit As FontStyle, ByVal value As Boolean) As FontStyle
            If value Then
                fontStyle = fontStyle Or fontStyleBit
                Return fontStyle
            Else
                fontStyle = fontStyle And Not fontStyleBit
                Return fontStyle
            End If
        End Function

        Private Sub SetFontStyle(ByVal fontStyleBit As FontStyle, ByVal value As Boolean)
            ' The new style is applied only if the current family supports it; otherwise the font
            ' is silently left as it was.
            Dim fontStyle = MakeFontStyle(_font.Style, fontStyleBit, value)

            If _font.FontFamily.IsStyleAvailable(fontStyle) Then
                ' The replacement is built from the old font's name and size before that font is
                ' disposed, because those properties read it.
                Dim newFont As New Font(FontName, FontSize, fontStyle)
                _font.Dispose()
                _font = newFont
            End If
        End Sub

        Public Property DrawStyle() As Int16
            Get
                Return _drawStyle
            End Get
            Set(ByVal value As Int16)
                If value < 0 OrElse value > 4 Then Err.Raise(Number:=380)
                _drawStyle = value
            End Set
        End Property

        Public Property DrawWidth() As Int16
            Get
                Return _drawWidth
            End Get
            Set(ByVal value As Int16)
                If value <= 0 Then Err.Raise(Number:=380)
                _drawWidth = value
            End Set
        End Property

        Public Property FillColor() As Integer

        Public Property FillStyle() As Int16
            Get
                Return _fillStyle
            End Get
            Set(ByVal value As Int16)
                If value < 0 OrElse value > 7 Then Err.Raise(Number:=380)
                _fillStyle = value
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                If value Is Nothing Then Err.Raise(Number:=380)
                ' The assigned font becomes owned here and is disposed on a later change. The
                ' previous font is disposed unless it is the same object as the new one.
                If _font IsNot value Then _font.Dispose()
                _font = value
            End Set
        End Property

        Public Property FontBold() As Boolean
            Get
                Return _font.Bold
            End Get
            Set(ByVal value As Boolean)
                SetFontStyle(FontStyle.Bold, value)
            End Set
        End Property

        Public ReadOnly Property FontCount() As Int16
            Get
                Return CShort(FontFamily.Families.Length)
            End Get
        End Property

        Public Property FontItalic() As Boolean
            Get
                Return _font.Italic
            End Get
            Set(ByVal value As Boolean)
                SetFontStyle(FontStyle.Italic, value)
            End Set
        End Property

        Public Property FontName() As String
            Get
                Return _font.Name
            End Get
            Set(ByVal value As String)
                Try
                    ' Construction throws ArgumentException for a family that is not installed,
                    ' and the Catch below turns that into a return to the default font.
                    Using family As New FontFamily(value)
                        Dim style As FontStyle = FontStyle.Regular

                        ' Carries each current attribute over one bit at a time; if the family
                        ' cannot render that combination, the bit is flipped to the other state.
                        ' Example: bold requested in a family with no bold face ends up regular.
                        style = MakeFontStyle(style, FontStyle.Bold, FontBold)
                        If Not family.IsStyleAvailable(style) Then style = MakeFontStyle(style, FontStyle.Bold, Not FontBold)

                        style = MakeFontStyle(style, FontStyle.Italic, FontItalic)
                        If Not family.IsStyleAvailable(style) Then style = MakeFontStyle(style, FontStyle.Italic, Not FontItalic)

                        style = MakeFontStyle(style, FontStyle.Underline, FontUnderline)
                        If Not family.IsStyleAvailable(style) Then style = MakeFontStyle(style, FontStyle.Underline, Not FontUnderline)

                        style = MakeFontStyle(style, FontStyle.Strikeout, FontStrikethru)
                        If Not family.IsStyleAvailable(style) Then style = MakeFontStyle(style, FontStyle.Strikeout, Not FontStrikethru)

                        ' FontBold and the other attribute getters read the old font, so it is
                        ' disposed only after all of them have been read.
                        Dim newFont As New Font(family, FontSize, style)
                        _font.Dispose()
                        _font = newFont
                    End Using
                Catch ex As ArgumentException
                    _font.Dispose()
                    ' An unusable name falls back to the default font, losing the size and
                    ' attributes set so far.
                    _font = DirectCast(SystemFonts.DefaultFont.Clone(), Font)
                End Try
            End Set
        End Property

        Public ReadOnly Property Fonts(ByVal index As Integer) As String
            Get
                ' The index runs from 0 to FontCount - 1 over the installed font families.
                Return FontFamily.Families(index).Name
            End Get
        End Property

        Public Property FontSize() As Single
            Get
                Return _font.SizeInPoints
            End Get
            Set(ByVal value As Single)
                ' Size is in points; the new font keeps the current name and style.
                If value <= 0.0001 Then Err.Raise(Number:=380)
                Dim newFont As New Font(_font.Name, value, _font.Style)
                _font.Dispose()
                _font = newFont
            End Set
        End Property

        Public Property FontStrikethru() As Boolean
            Get
                Return _font.Strikeout
            End Get
            Set(ByVal value As Boolean)
                SetFontStyle(FontStyle.Strikeout, value)
            End Set
        End Property

        Public Property FontTransparent() As Boolean = True

        Public Property FontUnderline() As Boolean
            Get
                Return _font.Underline
            End Get
            Set(ByVal value As Boolean)
                SetFontStyle(FontStyle.Underline, value)
            End Set
        End Property

        Public Property ForeColor() As Integer

        Public Property RightToLeft() As Boolean

    End Class

End Namespace
