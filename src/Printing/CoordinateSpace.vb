' Converts between the VB6 printer coordinate system and device pixels, where the current drawing
' position is stored. The unit of that system is chosen by ScaleMode or defined by a user scale.
' Each Zoom factor gives how many units of a mode fit in one hundredth of an inch, the unit of the
' margin bounds. A value is therefore converted by dividing by the zoom to get hundredths and
' multiplying by dpi/100 to get pixels, and the FromPixels methods do the inverse. In user mode
' (0) the zoom is the user size divided by the margin size, and the origin is subtracted from
' positions but not from widths and heights. SetMarginBounds and SetDpi can be called at any time
' and change every later conversion.
Imports System.Drawing
Imports Microsoft.VisualBasic.ErrObject

' Os métodos ScaleX, ScaleY e ToPixels(Width|Height|X|Y) mantêm assinaturas
' iguais às suas respectivas assinaturas VB6 (para manter semelhança com o VB6
' e facilitar migrações), porém os cálculos internos são feitos com as
' dimensões no sistema do GDI.

Namespace Printing

    ''' <summary> Um espaço de coordenadas. </summary>
    Friend Class CoordinateSpace
        ''' <summary>
        ''' Twips are 1/1440 inch, so TwipsPerPixelX is 1440 divided by the horizontal dpi.
        ''' </summary>
        Private Const TwipsPerInch As Single = 1440

        Private _dpiX As Single
        Private _dpiY As Single
        ''' <summary>
        ''' The printable area, read as hundredths of an inch. Its size gives ScaleWidth and
        ''' ScaleHeight in the unit modes and divides the user size in mode 0.
        ''' </summary>
        Private _marginBounds As Rectangle
        Private _originX As Single
        Private _originY As Single
        ''' <summary>
        ''' The current position in device pixels, so it keeps its physical place when the scale
        ''' changes.
        ''' </summary>
        Private _positionX As Single
        Private _positionY As Single
        ''' <summary>
        ''' 0 means a user scale; 1 to 7 are twip, point, pixel, character, inch, millimetre and
        ''' centimetre.
        ''' </summary>
        Private _scaleMode As Int16
        ''' <summary>
        ''' Only meaningful in mode 0; reset to 0 whenever a unit mode is chosen.
        ''' </summary>
        Private _userHeight As Single
        Private _userWidth As Single

        Public Sub New(ByVal marginBounds As Rectangle, ByVal dpiX As Single, ByVal dpiY As Single)
            SetMarginBounds(marginBounds)
            SetDpi(dpiX, dpiY)

            ' Starts in twips (mode 1), with no origin offset and no user scale.
            _scaleMode = 1
            _positionX = 0
            _positionY = 0
            _originX = 0
            _originY = 0
            _userWidth = 0
            _userHeight = 0
        End Sub

        Private Sub CheckOverflow(ByVal value As Single)
            ' Raises VB runtime error 6 (overflow) for values beyond the Int32 range; it is used
            ' on inputs and on computed pixel values.
            If Math.Abs(value) > 2147483647.0! Then Err.Raise(Number:=6)
        End Sub

        Public Function FromPixelsHeight(ByVal height As Single) As Single
            Return height * ZoomY / (_dpiY / 100)
        End Function

        Public Function FromPixelsWidth(ByVal width As Single) As Single
            Return width * ZoomX / (_dpiX / 100)
        End Function

        Public Function FromPixelsX(ByVal x As Single) As Single
            Return _originX + x * ZoomX / (_dpiX / 100)
        End Function

        Public Function FromPixelsY(ByVal y As Single) As Single
            Return _originY + y * ZoomY / (_dpiY / 100)
        End Function

        Private Function NearZero(ByVal value As Single) As Boolean
            ' A span smaller than this would make a user scale divide by nearly zero, so callers
            ' reject it with error 380.
            Return Math.Abs(value) < 0.0000000001!
        End Function

        ''' <summary>
        ''' Without arguments, returns to twips and clears any user scale.
        ''' </summary>
        Public Sub Scale()
            ScaleMode = 1
        End Sub

        ''' <summary>
        ''' Sets a user scale with (x1, y1) as the top-left corner and (x2, y2) as the bottom-right;
        ''' reversed corners give negative sizes and flip that axis. Example: Scale(0, 0, 100, 50)
        ''' with margins 800 by 600 hundredths gives ZoomX 0.125 and ZoomY about 0.083.
        ''' </summary>
        Public Sub Scale(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            CheckOverflow(x1)
            CheckOverflow(y1)
            CheckOverflow(x2)
            CheckOverflow(y2)

            If NearZero(x2 - x1) Then Err.Raise(Number:=380)
            If NearZero(y2 - y1) Then Err.Raise(Number:=380)

            _originX = x1
            _originY = y1
            _userWidth = x2 - x1
            _userHeight = y2 - y1
            _scaleMode = 0
        End Sub

        Public Function ScaleX(ByVal value As Single, ByVal fromScale As Integer, ByVal toScale As Integer) As Single
            ' -32768 stands for the current ScaleMode as the target.
            If toScale = -32768 Then toScale = ScaleMode

            ' Accepts 0 to 8, one more than ScaleMode allows, so himetric (8) can be converted to
            ' or from but cannot be selected as the mode.
            If fromScale < 0 OrElse fromScale > 8 Then Err.Raise(Number:=380)
            If toScale < 0 OrElse toScale > 8 Then Err.Raise(Number:=380)

            ' Converting from or to user units needs a user scale to be active; otherwise error 5
            ' is raised.
            If fromScale = 0 OrElse toScale = 0 Then
                If ScaleMode <> 0 Then Err.Raise(Number:=5)
            End If

            CheckOverflow(value)

            ' Both factors are units per hundredth of an inch, so their ratio converts directly.
            ' Example: 1440 twips to inches is 1440 * 0.01 / 14.4 = 1.
            Return value * ZoomX(toScale) / ZoomX(fromScale)
        End Function

        Public Function ScaleY(ByVal value As Single, ByVal fromScale As Integer, ByVal toScale As Integer) As Single
            If toScale = -32768 Then toScale = ScaleMode

            If fromScale < 0 OrElse fromScale > 8 Then Err.Raise(Number:=380)
            If toScale < 0 OrElse toScale > 8 Then Err.Raise(Number:=380)

            If fromScale = 0 OrElse toScale = 0 Then
                If ScaleMode <> 0 Then Err.Raise(Number:=5)
            End If

            CheckOverflow(value)

            Return value * ZoomY(toScale) / ZoomY(fromScale)
        End Function

        Public Sub SetDpi(ByVal dpiX As Single, ByVal dpiY As Single)
            _dpiX = dpiX
            _dpiY = dpiY
        End Sub

        Public Sub SetMarginBounds(ByVal marginBounds As Rectangle)
            _marginBounds = marginBounds
        End Sub

        Public Function ToPixelsHeight(ByVal height As Single) As Single
            ' A height is a length, so the origin is not subtracted. Example: 1440 twips at 300
            ' dpi is 1440 / 14.4 * 3 = 300 pixels.
            Dim y = height / ZoomY * (_dpiY / 100)

            CheckOverflow(y)

            Return y
        End Function

        Public Function ToPixelsWidth(ByVal width As Single) As Single
            Dim x = width / ZoomX * (_dpiX / 100)

            CheckOverflow(x)

            Return x
        End Function

        Public Function ToPixelsX(ByVal x As Single) As Single
            ' Positions are offset by the user origin first; outside mode 0 that origin is always
            ' 0.
            Dim posx = (x - _originX) / ZoomX * (_dpiX / 100)

            CheckOverflow(posx)

            Return posx
        End Function

        Public Function ToPixelsY(ByVal y As Single) As Single
            Dim posy = (y - _originY) / ZoomY * (_dpiY / 100)

            CheckOverflow(posy)

            Return posy
        End Function

        Public Property CurrentX() As Single
            Get
                Return FromPixelsX(_positionX)
            End Get
            Set(ByVal value As Single)
                ' Stored in pixels using the current scale, and the getter converts back with
                ' whatever scale is in force when read.
                _positionX = ToPixelsX(value)
            End Set
        End Property

        Public Property CurrentY() As Single
            Get
                Return FromPixelsY(_positionY)
            End Get
            Set(ByVal value As Single)
                _positionY = ToPixelsY(value)
            End Set
        End Property

        Public Property ScaleHeight() As Single
            Get
                ' In a unit mode the size is the margin size converted into that unit; in user
                ' mode it is the stored user size.
                If _scaleMode = 0 Then
                    Return _userHeight
                Else
                    Return _marginBounds.Height * ZoomY
                End If
            End Get
            Set(ByVal value As Single)
                CheckOverflow(value)
                If NearZero(value) Then Err.Raise(Number:=380)

                ' Switching to user mode first copies both current sizes, and then only the height
                ' is replaced, so the width keeps its value from the previous scale.
                ScaleMode = 0
                _userHeight = value
            End Set
        End Property

        Public Property ScaleLeft() As Single
            Get
                Return _originX
            End Get
            Set(ByVal value As Single)
                CheckOverflow(value)

                ' Switching to user mode keeps the current sizes; then only the horizontal origin
                ' moves.
                ScaleMode = 0
                _originX = value
            End Set
        End Property

        Public Property ScaleMode() As Int16
            Get
                Return _scaleMode
            End Get
            Set(ByVal value As Int16)
                ' 8 is rejected here even though ScaleX and ScaleY accept it.
                If value < 0 OrElse value > 7 Then Err.Raise(Number:=380)

                ' Any unit mode clears the user origin and size, so a later return to mode 0
                ' starts from the sizes captured below.
                If value <> 0 Then
                    _originX = 0
                    _originY = 0
                    _userWidth = 0
                    _userHeight = 0
                ElseIf value = 0 AndAlso _scaleMode <> 0 Then
                    _originX = 0
                    _originY = 0
                    _userWidth = ScaleWidth
                    _userHeight = ScaleHeight
                End If

                _scaleMode = value
            End Set
        End Property

        Public Property ScaleTop() As Single
            Get
                Return _originY
            End Get
            Set(ByVal value As Single)
                CheckOverflow(value)

                ScaleMode = 0
                _originY = value
            End Set
        End Property

        Public Property ScaleWidth() As Single
            Get
                If _scaleMode = 0 Then
                    Return _userWidth
                Else
                    Return _marginBounds.Width * ZoomX
                End If
            End Get
            Set(ByVal value As Single)
                CheckOverflow(value)
                If NearZero(value) Then Err.Raise(Number:=380)

                ScaleMode = 0
                _userWidth = value
            End Set
        End Property

        Public ReadOnly Property TwipsPerPixelX() As Single
            Get
                ' Example: at 600 dpi one pixel is 2.4 twips.
                Return TwipsPerInch / _dpiX
            End Get
        End Property

        Public ReadOnly Property TwipsPerPixelY() As Single
            Get
                Return TwipsPerInch / _dpiY
            End Get
        End Property

        Private ReadOnly Property ZoomX() As Single
            Get
                Return ZoomX(_scaleMode)
            End Get
        End Property

        Private ReadOnly Property ZoomX(ByVal mode As Int32) As Single
            Get
                Select Case mode
                    Case 0
                        ' User units per hundredth of an inch; this is 0 until a user scale is
                        ' set.
                        Return _userWidth / _marginBounds.Width
                    Case 1 ' twip.
                        Return 14.4!
                    Case 2 ' point.
                        Return 0.72!
                    Case 3 ' pixel.
                        ' Pixels per hundredth of an inch depend on dpi, so this mode follows
                        ' SetDpi.
                        Return 0.01! * _dpiX
                    Case 4 ' characters.
                        Return 0.12! ' Aproximação.
                    Case 5 ' inch.
                        Return 0.01!
                    Case 6 ' millimeter.
                        Return 0.254!
                    Case 7 ' centimeter.
                        Return 0.0254!
                    Case 8 ' himetric.
                        Return 25.4!
                    Case Else
                        ' Reached only for modes outside 0 to 8, which ScaleX, ScaleY and
                        ' ScaleMode already reject.
                        Return 0
                End Select
            End Get
        End Property

        Private ReadOnly Property ZoomY() As Single
            Get
                Return ZoomY(_scaleMode)
            End Get
        End Property

        Private ReadOnly Property ZoomY(ByVal mode As Int32) As Single
            Get
                Select Case mode
                    Case 0
                        Return _userHeight / _marginBounds.Height
                    Case 1 ' twip.
                        Return 14.4!
                    Case 2 ' point.
                        Return 0.72!
                    Case 3 ' pixel.
                        Return 0.01! * _dpiY
                    Case 4 ' characters.
                        Return 0.06! ' Aproximação.
                    Case 5 ' inch.
                        Return 0.01!
                    Case 6 ' millimeter.
                        Return 0.254!
                    Case 7 ' centimeter.
                        Return 0.0254!
                    Case 8 ' himetric.
                        Return 25.4!
                    Case Else
                        Return 0
                End Select
            End Get
        End Property

    End Class

End Namespace
