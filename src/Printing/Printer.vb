Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.ErrObject

Namespace Printing

    ''' <summary> The runtime printer behind VB6Printer. </summary>
    ''' <remarks> Drawing goes to the page being built: the first graphic call starts the document
    ''' (PrintDocumentBuilder), NewPage ends a page, EndDoc prints the recorded pages through the
    ''' PlaybackPrintDocument and KillDoc throws them away. Positions and sizes are kept by a
    ''' CoordinateSpace, pens, brushes and the font by a GraphicsFactory. Without a usable printer
    ''' (an unknown name, or no print service at all as under Mono without CUPS) the pages are still
    ''' drawn and measured, on a Letter-sized bitmap like the preview's, and EndDoc reports the
    ''' missing printer. </remarks>
    Friend Class Printer
        Private ReadOnly _deviceName As String
        Private ReadOnly _settings As New PrinterSettings()
        Private ReadOnly _pageSettings As PageSettings
        Private ReadOnly _factory As New GraphicsFactory()
        Private ReadOnly _space As CoordinateSpace
        Private _builder As PrintDocumentBuilder
        Private _graphics As Graphics
        ''' <summary> The page drawn without a usable printer; Nothing on a recorded page. </summary>
        Private _image As Bitmap
        ''' <summary> Measures text while no page is open. </summary>
        Private ReadOnly _measure As Graphics
        Private _state As PrinterObjectState = PrinterObjectState.NoPrint
        Private _page As Short = 1

        Public Sub New(ByVal deviceName As String)
            _deviceName = deviceName
            Try
                _settings.PrinterName = deviceName
            Catch ex As Exception
                ' Mono's print service fails on any name when CUPS is not there; the settings stay
                ' invalid and only the page building works.
            End Try
            _pageSettings = DirectCast(_settings.DefaultPageSettings.Clone(), PageSettings)
            Try
                _measure = _settings.CreateMeasurementGraphics(_pageSettings)
            Catch ex As Exception
                ' No usable printer, or Mono, which does not implement it: a bitmap, whose resolution
                ' is that of the pages drawn without a printer and of Mono's preview pages.
                _measure = Graphics.FromImage(New Bitmap(1, 1))
            End Try
            _measure.PageUnit = GraphicsUnit.Pixel
            _space = New CoordinateSpace(GetMarginBounds(), _measure.DpiX, _measure.DpiY)
        End Sub

        ''' <summary> The paper in hundredths of an inch, turned for landscape. </summary>
        Private Function GetPageSize() As Size
            Dim paper = _pageSettings.PaperSize
            Return If(_pageSettings.Landscape, New Size(paper.Height, paper.Width), New Size(paper.Width, paper.Height))
        End Function

        ''' <summary> Hundredths of an inch: the page less its margins, as PrintDocument computes
        ''' them. Without a usable printer, Letter with one-inch margins. </summary>
        Private Function GetMarginBounds() As Rectangle
            If Not _settings.IsValid Then Return New Rectangle(100, 100, 650, 900)
            Dim page = GetPageSize(), m = _pageSettings.Margins
            Return New Rectangle(m.Left, m.Top, page.Width - m.Left - m.Right, page.Height - m.Top - m.Bottom)
        End Function

#Region " Pages "

        Private Sub StartPage()
            Dim marginBounds = GetMarginBounds()
            If _settings.IsValid Then
                If _builder Is Nothing Then
                    _builder = New PrintDocumentBuilder()
                    _builder.StartPrint(_settings)
                End If
                _graphics = _builder.StartPage(_pageSettings, marginBounds, New Rectangle(Point.Empty, GetPageSize()))
            Else
                _image = New Bitmap(850, 1100)
                _graphics = Graphics.FromImage(_image)
                _graphics.Clear(Color.White)
                _graphics.PageUnit = GraphicsUnit.Pixel
            End If
            ' The position survives the change to the page's resolution.
            Dim x = _space.CurrentX, y = _space.CurrentY
            _space.SetMarginBounds(marginBounds)
            _space.SetDpi(_graphics.DpiX, _graphics.DpiY)
            _space.CurrentX = x
            _space.CurrentY = y
            _state = PrinterObjectState.PaintPage
        End Sub

        Private Sub EndPage()
            If _image Is Nothing Then _builder.EndPage()
            ' Mono's preview controller leaves its page Graphics open.
            _graphics.Dispose()
            _graphics = Nothing
            If _image IsNot Nothing Then _image.Dispose()
            _image = Nothing
        End Sub

        ''' <summary> The Graphics of the current page, starting the document and page if needed. </summary>
        Private Function PageGraphics() As Graphics
            If _state <> PrinterObjectState.PaintPage Then StartPage()
            Return _graphics
        End Function

        Private Sub HomePosition()
            _space.CurrentX = _space.ScaleLeft
            _space.CurrentY = _space.ScaleTop
        End Sub

        ''' <summary> Ends the document: the page count starts again at 1 at the top of the page. </summary>
        Private Function CloseDocument() As PrintDocumentBuilder
            If _state = PrinterObjectState.PaintPage Then EndPage()
            Dim builder = _builder
            _builder = Nothing
            _state = PrinterObjectState.NoPrint
            _page = 1
            HomePosition()
            Return builder
        End Function

        Public Sub NewPage()
            ' A page with nothing on it is still ejected.
            PageGraphics()
            EndPage()
            _page += 1S
            _state = PrinterObjectState.SetupPage
            HomePosition()
        End Sub

        Public Sub EndDoc()
            If _state = PrinterObjectState.NoPrint Then Return
            Dim builder = CloseDocument()
            If builder Is Nothing Then Throw New InvalidPrinterException(_settings)
            builder.EndPrint()
            Dim document = builder.GetPrintDocument()
            Try
                document.Print()
            Finally
                document.Clear()
                document.Dispose()
            End Try
        End Sub

        Public Sub KillDoc()
            Dim builder = CloseDocument()
            If builder Is Nothing Then Return
            builder.EndPrint()
            builder.GetPrintDocument().Clear()
        End Sub

        Public ReadOnly Property Page() As Short
            Get
                Return _page
            End Get
        End Property

#End Region

#Region " Drawing "

        Private Function ColorOrFore(ByVal color As Integer) As Integer
            Return If(color = -32768, _factory.ForeColor, color)
        End Function

        Private Function TextFormat() As StringFormat
            Dim format = _factory.CreateStringFormat()
            format.FormatFlags = format.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
            Return format
        End Function

        ''' <summary> Measures on the page when one is open. </summary>
        Private Function MeasureText(ByVal text As String) As SizeF
            Using format = TextFormat()
                Return If(_graphics, _measure).MeasureString(text, _factory.Font, PointF.Empty, format)
            End Using
        End Function

        Public Function TextWidth(ByVal str As String) As Single
            Return _space.FromPixelsWidth(MeasureText(str).Width)
        End Function

        ''' <summary> One line height for each line of the text. </summary>
        Public Function TextHeight(ByVal str As String) As Single
            Dim lines = If(str, "").Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None).Length
            Return _space.FromPixelsHeight(lines * _factory.Font.GetHeight(1440 / _space.TwipsPerPixelY))
        End Function

        ''' <summary> Draws the text at the current position and moves past it on the same line. </summary>
        Public Sub Write(ByVal text As String)
            Dim g = PageGraphics()
            Using brush = _factory.CreateDrawBrush(_factory.ForeColor), format = TextFormat()
                g.DrawString(text, _factory.Font, brush, _space.ToPixelsX(_space.CurrentX), _space.ToPixelsY(_space.CurrentY), format)
            End Using
            _space.CurrentX += TextWidth(text)
        End Sub

        ''' <summary> Moves to a print column (Tab(n)): columns are as wide as a "0"; a column already
        ''' passed is taken on the next line. Tab without a column (-1) moves to the next print zone
        ''' (every 14 columns) on the same line. </summary>
        Public Sub Write(ByVal column As Integer)
            If column < 0 Then column = (Int((_space.CurrentX - _space.ScaleLeft) / TextWidth("0") / 14) + 1) * 14 + 1
            Dim x = _space.ScaleLeft + Math.Max(column - 1, 0) * TextWidth("0")
            If x < _space.CurrentX Then Print("")
            _space.CurrentX = x
        End Sub

        ''' <summary> Draws the text and ends the line. </summary>
        Public Sub Print(ByVal text As String)
            Dim y = _space.CurrentY
            Write(text)
            _space.CurrentX = _space.ScaleLeft
            _space.CurrentY = y + TextHeight("")
        End Sub

        Public Sub Line(ByVal isStep1 As Boolean, ByVal x1 As Single, ByVal y1 As Single, ByVal isStep2 As Boolean, _
                        ByVal x2 As Single, ByVal y2 As Single, ByVal color As Integer, ByVal isBox As Boolean, ByVal isBoxFilled As Boolean)
            If isStep1 Then x1 += _space.CurrentX : y1 += _space.CurrentY
            If isStep2 Then x2 += x1 : y2 += y1
            Dim g = PageGraphics()
            Dim px1 = _space.ToPixelsX(x1), py1 = _space.ToPixelsY(y1), px2 = _space.ToPixelsX(x2), py2 = _space.ToPixelsY(y2)
            color = ColorOrFore(color)
            Using pen = _factory.CreateDrawPen(color)
                If isBox Then
                    Dim r As New RectangleF(Math.Min(px1, px2), Math.Min(py1, py2), Math.Abs(px2 - px1), Math.Abs(py2 - py1))
                    If isBoxFilled Then
                        Using brush = _factory.CreateDrawBrush(color)
                            g.FillRectangle(brush, r)
                        End Using
                    Else
                        Using brush = _factory.CreateFillBrush()
                            g.FillRectangle(brush, r)
                        End Using
                    End If
                    g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)
                Else
                    g.DrawLine(pen, px1, py1, px2, py2)
                End If
            End Using
            _space.CurrentX = x2
            _space.CurrentY = y2
        End Sub

        Public Sub PSet(ByVal isStep As Boolean, ByVal x As Single, ByVal y As Single, ByVal color As Integer)
            If isStep Then x += _space.CurrentX : y += _space.CurrentY
            Dim g = PageGraphics()
            Using brush = _factory.CreateDrawBrush(ColorOrFore(color))
                Dim w As Single = _factory.DrawWidth
                g.FillRectangle(brush, _space.ToPixelsX(x) - w / 2, _space.ToPixelsY(y) - w / 2, w, w)
            End Using
            _space.CurrentX = x
            _space.CurrentY = y
        End Sub

        ''' <summary> Angles are in radians counter-clockwise; a negative angle also draws the radius
        ''' to the centre. The radius runs along x, or along y when aspect is above 1. </summary>
        Public Sub Circle(ByVal isStep As Boolean, ByVal x As Single, ByVal y As Single, ByVal radius As Single, ByVal color As Integer, _
                          ByVal arcStart As Single, ByVal arcEnd As Single, ByVal aspect As Single)
            If isStep Then x += _space.CurrentX : y += _space.CurrentY
            Dim g = PageGraphics()
            Dim rx = _space.ToPixelsWidth(radius), ry = _space.ToPixelsHeight(radius)
            If aspect > 1 Then rx /= aspect Else ry *= aspect
            Dim r As New RectangleF(_space.ToPixelsX(x) - Math.Abs(rx), _space.ToPixelsY(y) - Math.Abs(ry), 2 * Math.Abs(rx), 2 * Math.Abs(ry))
            Using pen = _factory.CreateDrawPen(ColorOrFore(color)), brush = _factory.CreateFillBrush()
                If arcStart = -32768 AndAlso arcEnd = -32768 Then
                    g.FillEllipse(brush, r)
                    g.DrawEllipse(pen, r)
                Else
                    Dim a1 = If(arcStart = -32768, 0, arcStart), a2 = If(arcEnd = -32768, 2 * Math.PI, arcEnd)
                    Dim start = CSng(-Math.Abs(a1) * 180 / Math.PI)
                    Dim sweep = CSng((Math.Abs(a2) - Math.Abs(a1)) * 180 / Math.PI)
                    If sweep <= 0 Then sweep += 360
                    If a1 < 0 OrElse a2 < 0 Then
                        g.FillPie(brush, r.X, r.Y, r.Width, r.Height, start, -sweep)
                        g.DrawPie(pen, r, start, -sweep)
                    Else
                        g.DrawArc(pen, r, start, -sweep)
                    End If
                End If
            End Using
            _space.CurrentX = x
            _space.CurrentY = y
        End Sub

        ''' <summary> Destination in the current scale (size defaults to the picture's own); the source
        ''' part in the same units, measured on the picture at its own resolution. </summary>
        Public Sub PaintPicture(ByVal picture As Image, ByVal x1 As Single, ByVal y1 As Single, ByVal width1 As Single, ByVal height1 As Single, _
                                ByVal x2 As Single, ByVal y2 As Single, ByVal width2 As Single, ByVal height2 As Single)
            Dim g = PageGraphics()
            ' Picture pixels to page pixels. A resolution of 0 (a bitmap made in memory under Mono) is the screen's.
            Dim rx = If(picture.HorizontalResolution = 0, 1440 / Compatibility.VB6.SupportMethods.TwipsPerPixelX(), picture.HorizontalResolution)
            Dim ry = If(picture.VerticalResolution = 0, 1440 / Compatibility.VB6.SupportMethods.TwipsPerPixelY(), picture.VerticalResolution)
            Dim kx = g.DpiX / rx, ky = g.DpiY / ry
            Dim sx = If(x2 = -32768, 0, _space.ToPixelsWidth(x2) / kx), sy = If(y2 = -32768, 0, _space.ToPixelsHeight(y2) / ky)
            Dim sw = If(width2 = -32768, picture.Width - sx, _space.ToPixelsWidth(width2) / kx)
            Dim sh = If(height2 = -32768, picture.Height - sy, _space.ToPixelsHeight(height2) / ky)
            Dim dw = If(width1 = -32768, sw * kx, _space.ToPixelsWidth(width1))
            Dim dh = If(height1 = -32768, sh * ky, _space.ToPixelsHeight(height1))
            g.DrawImage(picture, New RectangleF(_space.ToPixelsX(x1), _space.ToPixelsY(y1), dw, dh), New RectangleF(sx, sy, sw, sh), GraphicsUnit.Pixel)
        End Sub

#End Region

#Region " Scale "

        Public Sub Scale(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            _space.Scale(x1, y1, x2, y2)
        End Sub

        ''' <summary> An omitted source scale is himetric (8), as in VB6. </summary>
        Public Function ScaleX(ByVal value As Single, ByVal fromScale As Integer, ByVal toScale As Integer) As Single
            Return _space.ScaleX(value, If(fromScale = -32768, 8, fromScale), toScale)
        End Function

        Public Function ScaleY(ByVal value As Single, ByVal fromScale As Integer, ByVal toScale As Integer) As Single
            Return _space.ScaleY(value, If(fromScale = -32768, 8, fromScale), toScale)
        End Function

        Public Property CurrentX() As Single
            Get
                Return _space.CurrentX
            End Get
            Set(ByVal value As Single)
                _space.CurrentX = value
            End Set
        End Property

        Public Property CurrentY() As Single
            Get
                Return _space.CurrentY
            End Get
            Set(ByVal value As Single)
                _space.CurrentY = value
            End Set
        End Property

        Public Property ScaleHeight() As Single
            Get
                Return _space.ScaleHeight
            End Get
            Set(ByVal value As Single)
                _space.ScaleHeight = value
            End Set
        End Property

        Public Property ScaleLeft() As Single
            Get
                Return _space.ScaleLeft
            End Get
            Set(ByVal value As Single)
                _space.ScaleLeft = value
            End Set
        End Property

        Public Property ScaleMode() As Short
            Get
                Return _space.ScaleMode
            End Get
            Set(ByVal value As Short)
                _space.ScaleMode = value
            End Set
        End Property

        Public Property ScaleTop() As Single
            Get
                Return _space.ScaleTop
            End Get
            Set(ByVal value As Single)
                _space.ScaleTop = value
            End Set
        End Property

        Public Property ScaleWidth() As Single
            Get
                Return _space.ScaleWidth
            End Get
            Set(ByVal value As Single)
                _space.ScaleWidth = value
            End Set
        End Property

        Public ReadOnly Property TwipsPerPixelX() As Single
            Get
                Return _space.TwipsPerPixelX
            End Get
        End Property

        Public ReadOnly Property TwipsPerPixelY() As Single
            Get
                Return _space.TwipsPerPixelY
            End Get
        End Property

#End Region

#Region " Pens and fonts "

        Public Property DrawStyle() As Short
            Get
                Return _factory.DrawStyle
            End Get
            Set(ByVal value As Short)
                _factory.DrawStyle = value
            End Set
        End Property

        Public Property DrawWidth() As Short
            Get
                Return _factory.DrawWidth
            End Get
            Set(ByVal value As Short)
                _factory.DrawWidth = value
            End Set
        End Property

        Public Property FillColor() As Integer
            Get
                Return _factory.FillColor
            End Get
            Set(ByVal value As Integer)
                _factory.FillColor = value
            End Set
        End Property

        Public Property FillStyle() As Short
            Get
                Return _factory.FillStyle
            End Get
            Set(ByVal value As Short)
                _factory.FillStyle = value
            End Set
        End Property

        Public Property ForeColor() As Integer
            Get
                Return _factory.ForeColor
            End Get
            Set(ByVal value As Integer)
                _factory.ForeColor = value
            End Set
        End Property

        Public Property RightToLeft() As Boolean
            Get
                Return _factory.RightToLeft
            End Get
            Set(ByVal value As Boolean)
                _factory.RightToLeft = value
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return _factory.Font
            End Get
            Set(ByVal value As Font)
                _factory.Font = value
            End Set
        End Property

        Public Property FontBold() As Boolean
            Get
                Return _factory.FontBold
            End Get
            Set(ByVal value As Boolean)
                _factory.FontBold = value
            End Set
        End Property

        Public Property FontItalic() As Boolean
            Get
                Return _factory.FontItalic
            End Get
            Set(ByVal value As Boolean)
                _factory.FontItalic = value
            End Set
        End Property

        Public Property FontName() As String
            Get
                Return _factory.FontName
            End Get
            Set(ByVal value As String)
                _factory.FontName = value
            End Set
        End Property

        Public Property FontSize() As Single
            Get
                Return _factory.FontSize
            End Get
            Set(ByVal value As Single)
                _factory.FontSize = value
            End Set
        End Property

        Public Property FontStrikethru() As Boolean
            Get
                Return _factory.FontStrikethru
            End Get
            Set(ByVal value As Boolean)
                _factory.FontStrikethru = value
            End Set
        End Property

        Public Property FontTransparent() As Boolean
            Get
                Return _factory.FontTransparent
            End Get
            Set(ByVal value As Boolean)
                _factory.FontTransparent = value
            End Set
        End Property

        Public Property FontUnderline() As Boolean
            Get
                Return _factory.FontUnderline
            End Get
            Set(ByVal value As Boolean)
                _factory.FontUnderline = value
            End Set
        End Property

        Public ReadOnly Property FontCount() As Short
            Get
                Return _factory.FontCount
            End Get
        End Property

        Default Public ReadOnly Property Fonts(ByVal index As Integer) As String
            Get
                Return _factory.Fonts(index)
            End Get
        End Property

#End Region

#Region " Device and paper "

        Public ReadOnly Property DeviceName() As String
            Get
                Return _deviceName
            End Get
        End Property

        ''' <summary> System.Drawing.Printing exposes no port for a printer. </summary>
        Public ReadOnly Property PortName() As String
            Get
                Return String.Empty
            End Get
        End Property

        Public Property Copies() As Short
            Get
                Return _settings.Copies
            End Get
            Set(ByVal value As Short)
                _settings.Copies = value
            End Set
        End Property

        ''' <summary> 1 simplex, 2 and 3 the two double-sided modes: the device's own numbers. </summary>
        Public Property Duplex() As Short
            Get
                Return CShort(_settings.Duplex)
            End Get
            Set(ByVal value As Short)
                _settings.Duplex = CType(value, Duplex)
            End Set
        End Property

        ''' <summary> 1 monochrome, 2 colour. </summary>
        Public Property ColorMode() As Short
            Get
                Return If(_pageSettings.Color, 2S, 1S)
            End Get
            Set(ByVal value As Short)
                _pageSettings.Color = (value = 2)
            End Set
        End Property

        ''' <summary> 1 portrait, 2 landscape. </summary>
        Public Property Orientation() As Short
            Get
                Return If(_pageSettings.Landscape, 2S, 1S)
            End Get
            Set(ByVal value As Short)
                If value <> 1 AndAlso value <> 2 Then Err.Raise(Number:=380)
                _pageSettings.Landscape = (value = 2)
                If _state <> PrinterObjectState.PaintPage Then _space.SetMarginBounds(GetMarginBounds())
            End Set
        End Property

        ''' <summary> The paper kinds are the device's paper numbers. </summary>
        Public Property PaperSize() As Short
            Get
                Return CShort(_pageSettings.PaperSize.RawKind)
            End Get
            Set(ByVal value As Short)
                For Each size As PaperSize In _settings.PaperSizes
                    If size.RawKind = value Then
                        _pageSettings.PaperSize = size
                        If _state <> PrinterObjectState.PaintPage Then _space.SetMarginBounds(GetMarginBounds())
                        Return
                    End If
                Next
                Err.Raise(Number:=380)
            End Set
        End Property

        Public Property PaperBin() As Short
            Get
                Return CShort(_pageSettings.PaperSource.RawKind)
            End Get
            Set(ByVal value As Short)
                For Each source As PaperSource In _settings.PaperSources
                    If source.RawKind = value Then
                        _pageSettings.PaperSource = source
                        Return
                    End If
                Next
                Err.Raise(Number:=380)
            End Set
        End Property

        ''' <summary> -1 to -4 are draft, low, medium and high; a positive value is dots per inch. </summary>
        Public Property PrintQuality() As Short
            Get
                Dim res = _pageSettings.PrinterResolution
                Return CShort(If(res.Kind = PrinterResolutionKind.Custom, res.X, CInt(res.Kind)))
            End Get
            Set(ByVal value As Short)
                For Each res As PrinterResolution In _settings.PrinterResolutions
                    If (value < 0 AndAlso res.Kind = value) OrElse (value > 0 AndAlso res.Kind = PrinterResolutionKind.Custom AndAlso res.X = value) Then
                        _pageSettings.PrinterResolution = res
                        Return
                    End If
                Next
                Err.Raise(Number:=380)
            End Set
        End Property

        ''' <summary> The page size in twips (the paper's hundredths of an inch times 14.4). Setting it
        ''' makes a custom paper size. </summary>
        Public Property Height() As Integer
            Get
                Return CInt(GetPageSize().Height * 14.4)
            End Get
            Set(ByVal value As Integer)
                SetPageSize(GetPageSize().Width, CInt(value / 14.4))
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return CInt(GetPageSize().Width * 14.4)
            End Get
            Set(ByVal value As Integer)
                SetPageSize(CInt(value / 14.4), GetPageSize().Height)
            End Set
        End Property

        Private Sub SetPageSize(ByVal width As Integer, ByVal height As Integer)
            If _pageSettings.Landscape Then
                _pageSettings.PaperSize = New PaperSize("Custom", height, width)
            Else
                _pageSettings.PaperSize = New PaperSize("Custom", width, height)
            End If
            If _state <> PrinterObjectState.PaintPage Then _space.SetMarginBounds(GetMarginBounds())
        End Sub

#End Region

    End Class

End Namespace
