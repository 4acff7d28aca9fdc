Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Text
Imports System.Windows.Forms

Namespace Compatibility.VB6

''' <summary>
''' Screen measures, font changes, the VB6 Format function and the conversions between .NET pictures
''' and fonts and their OLE counterparts (IPicture, IPictureDisp, IFont).
''' </summary>
Friend NotInheritable Class SupportMethods
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Interface id passed to CreatePicture when the caller asks for the IPicture interface of the
    ''' new OLE picture.
    ''' </summary>
    Private Shared ReadOnly s_iidIPicture As New Guid("7BF80980-BF32-101A-8BBB-00AA00300CAB")
    ''' <summary>
    ''' Same role for IPictureDisp; ImageToIPictureDisp is the only method that asks for it.
    ''' </summary>
    Private Shared ReadOnly s_iidIPictureDisp As New Guid("7BF80981-BF32-101A-8BBB-00AA00300CAB")
    ''' <summary>
    ''' Screen resolution, filled once by ReadScreenDpi; a zero s_dpiX means it has not been read
    ''' yet.
    ''' </summary>
    Private Shared s_dpiX, s_dpiY As Single
    ''' <summary>
    ''' OLE (oleaut32, user32) is there on Windows only. Elsewhere (Mono on Linux) a picture or font is
    ''' kept as the managed object itself, which the reverse conversions hand back unchanged.
    ''' </summary>
    Private Shared ReadOnly s_noOle As Boolean = Environment.OSVersion.Platform <> PlatformID.Win32NT

    ''' <summary>
    ''' Reads the screen resolution lazily: only the first call opens a Graphics on the whole screen
    ''' (window handle zero), and later calls see a nonzero s_dpiX and do nothing.
    ''' </summary>
    Private Shared Sub ReadScreenDpi()
        If s_dpiX = 0 Then
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                ' Y is stored before X because the guard tests X alone, so a nonzero s_dpiX always
                ' means s_dpiY is set too.
                s_dpiY = g.DpiY
                s_dpiX = g.DpiX
            End Using
        End If
    End Sub

    ''' <summary>1440 twips make an inch, so at 96 dpi a pixel is 15 twips.</summary>
    Public Shared Function TwipsPerPixelX() As Single
        ReadScreenDpi()
        ' At 120 dpi this gives 1440 / 120 = 12 twips per pixel.
        Return 1440 / s_dpiX
    End Function

    Public Shared Function TwipsPerPixelY() As Single
        ReadScreenDpi()
        Return 1440 / s_dpiY
    End Function

    Public Shared Function PixelsToTwipsX(ByVal x As Double) As Double
        ' At 96 dpi, 10 pixels give 10 * 15 = 150 twips.
        Return x * TwipsPerPixelX()
    End Function

    Public Shared Function PixelsToTwipsY(ByVal y As Double) As Double
        Return y * TwipsPerPixelY()
    End Function

#Region " Fonts "

    ''' <summary>
    ''' Sets or clears only the given bit and keeps the others: Bold Or Italic, cleared of Italic,
    ''' leaves Bold. The result is a new Font, and the argument is left as it was.
    ''' </summary>
    Private Shared Function ChangeStyle(ByVal font As Font, ByVal bit As FontStyle, ByVal value As Boolean) As Font
        Return New Font(font, If(value, font.Style Or bit, font.Style And Not bit))
    End Function

    Public Shared Function FontChangeBold(ByVal font As Font, ByVal bold As Boolean) As Font
        Return ChangeStyle(font, FontStyle.Bold, bold)
    End Function

    Public Shared Function FontChangeItalic(ByVal font As Font, ByVal italic As Boolean) As Font
        Return ChangeStyle(font, FontStyle.Italic, italic)
    End Function

    Public Shared Function FontChangeUnderline(ByVal font As Font, ByVal underline As Boolean) As Font
        Return ChangeStyle(font, FontStyle.Underline, underline)
    End Function

    Public Shared Function FontChangeStrikeout(ByVal font As Font, ByVal strikeout As Boolean) As Font
        Return ChangeStyle(font, FontStyle.Strikeout, strikeout)
    End Function

    Public Shared Function FontChangeName(ByVal font As Font, ByVal name As String) As Font
        ' Only the family changes; size, unit, style, character set and vertical flag are copied
        ' from the old font.
        Return New Font(name, font.Size, font.Style, font.Unit, font.GdiCharSet, font.GdiVerticalFont)
    End Function

    ''' <summary>The size is in points, as a StdFont's Size is.</summary>
    Public Shared Function FontChangeSize(ByVal font As Font, ByVal size As Single) As Font
        ' The unit is always points here, so a size of 12 means 12 points even if the old font was
        ' measured in pixels.
        Return New Font(font.Name, size, font.Style, GraphicsUnit.Point, font.GdiCharSet, font.GdiVerticalFont)
    End Function

    Public Shared Function FontChangeGdiCharSet(ByVal font As Font, ByVal gdiCharSet As Byte) As Font
        Return New Font(font.Name, font.Size, font.Style, font.Unit, gdiCharSet, font.GdiVerticalFont)
    End Function

    ''' <summary>
    ''' Without COM support (Mono) the Font itself stands for the IFont; IFontToFont hands it back.
    ''' </summary>
    Public Shared Function FontToIFont(ByVal font As Font) As Object
        If s_noOle Then Return font
        Return AxHostSupport.GetIFontDispFromFont(font)
    End Function

    Public Shared Function IFontToFont(ByVal font As Object) As Font
        ' DirectCast of Nothing yields Nothing, so a null argument comes back as Nothing. A Font
        ' is returned as it is, which undoes the non-OLE path of FontToIFont.
        If font Is Nothing OrElse TypeOf font Is Font Then Return DirectCast(font, Font)
        Return AxHostSupport.GetFontFromIFontDisp(font)
    End Function

#End Region

#Region " Pictures "

    ''' <summary>An OLE picture that owns the handle in the descriptor (see NativeMethods).</summary>
    Private Shared Function CreatePicture(ByVal desc As Object, ByVal iid As Guid) As Object
        Return SafeNativeMethods.OleCreateIPictureIndirect(desc, iid, True)
    End Function

    Private Shared Function ImageDesc(ByVal image As Image) As Object
        ' A Metafile is described as an enhanced metafile. Any other image gets a bitmap
        ' descriptor, and an image that is not a Bitmap is first copied into a new Bitmap.
        If TypeOf image Is Metafile Then Return New NativeMethods.PICTDESCemf(DirectCast(image, Metafile))
        Return New NativeMethods.PICTDESCbmp(If(TryCast(image, Bitmap), New Bitmap(image)))
    End Function

    Public Shared Function ImageToIPicture(ByVal image As Image) As Object
        ' Nothing, and any image when OLE is missing, comes back unchanged; IPictureToImage
        ' recognises the Image and returns it as it is.
        If image Is Nothing OrElse s_noOle Then Return image
        Return CreatePicture(ImageDesc(image), s_iidIPicture)
    End Function

    Public Shared Function ImageToIPictureDisp(ByVal image As Image) As Object
        If image Is Nothing OrElse s_noOle Then Return image
        Return CreatePicture(ImageDesc(image), s_iidIPictureDisp)
    End Function

    Public Shared Function IconToIPicture(ByVal icon As Icon) As Object
        If icon Is Nothing OrElse s_noOle Then Return icon
        Return CreatePicture(New NativeMethods.PICTDESCicon(icon), s_iidIPicture)
    End Function

    ''' <summary>
    ''' A cursor handle is an icon handle to OLE. Without OLE the cursor is drawn on a bitmap.
    ''' </summary>
    Public Shared Function CursorToIPicture(ByVal cursor As Cursor) As Object
        If cursor Is Nothing Then Return Nothing
        ' With OLE, the cursor's handle is wrapped as an Icon and described as an icon picture.
        If Not s_noOle Then Return CreatePicture(New NativeMethods.PICTDESCicon(Icon.FromHandle(cursor.Handle)), s_iidIPicture)
        ' A cursor that reports an empty size falls back to the system cursor size, so the bitmap
        ' is never zero by zero.
        Dim size As Size = If(cursor.Size.IsEmpty, SystemInformation.CursorSize, cursor.Size)
        Dim bmp As New Bitmap(size.Width, size.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            cursor.Draw(g, New Rectangle(Point.Empty, size))
        End Using
        ' This Bitmap stands in for the picture, and IPictureToImage hands it back as an Image.
        Return bmp
    End Function

    ''' <summary>
    ''' Reads an OLE picture through its Type and Handle (1 bitmap, 3 icon, 4 enhanced metafile). A
    ''' managed picture kept in its place comes back as it is; an icon becomes a bitmap.
    ''' </summary>
    Public Shared Function IPictureToImage(ByVal picture As Object) As Image
        If picture Is Nothing OrElse TypeOf picture Is Image Then Return DirectCast(picture, Image)
        If TypeOf picture Is Icon Then Return DirectCast(picture, Icon).ToBitmap()
        ' Handle and Type are read late-bound from the OLE object, and the handle passes through
        ' Long into an IntPtr.
        Dim handle As New IntPtr(CLng(picture.Handle))
        Select Case CInt(picture.Type)
            Case 1
                Return Image.FromHbitmap(handle)
            Case 3
                Return Icon.FromHandle(handle).ToBitmap()
            Case 4
                ' With False the Metafile does not delete the handle when it is disposed, so the
                ' handle stays with the OLE picture.
                Return New Metafile(handle, False)
        End Select
        ' Any other Type value gives Nothing.
        Return Nothing
    End Function

    Public Shared Function IPictureDispToImage(ByVal picture As Object) As Image
        ' Both interfaces expose Handle and Type, so the same reading serves both.
        Return IPictureToImage(picture)
    End Function

#End Region

#Region " Format "

    ''' <summary>
    ''' The style is compared after ToLowerInvariant, so "Short Date" also matches; these names go
    ''' straight to Strings.Format.
    ''' </summary>
    Private Shared ReadOnly s_namedFormats() As String = {"general number", "currency", "fixed", "standard", "percent", _
        "scientific", "yes/no", "true/false", "on/off", "general date", "long date", "medium date", "short date", _
        "long time", "medium time", "short time"}

    ''' <summary>
    ''' The VB6 Format function. Null gives Nothing; named formats are those of Strings.Format; a style
    ''' with date or time parts formats a date (a number is read as a date serial), one with @ &amp; &lt; &gt; !
    ''' formats a string, and any other formats a number. A string is first read as a number or a date.
    ''' </summary>
    Public Shared Function Format(ByVal expression As Object, ByVal style As String, _
                                  ByVal firstDayOfWeek As FirstDayOfWeek, ByVal firstWeekOfYear As FirstWeekOfYear) As String
        ' Nothing is treated as an empty string, so the CStr fallbacks return "". DBNull, VB6's
        ' Null, returns Nothing instead.
        If expression Is Nothing Then expression = String.Empty
        If TypeOf expression Is DBNull Then Return Nothing
        Dim value As Object = expression
        ' A numeric string becomes a Double before any date reading is tried. Only value is
        ' converted; expression keeps the original for the text fallbacks.
        If TypeOf value Is String AndAlso Microsoft.VisualBasic.IsNumeric(value) Then
            value = CDbl(value)
        ElseIf TypeOf value Is String AndAlso Microsoft.VisualBasic.IsDate(value) Then
            value = CDate(value)
        End If
        ' With no style the original text is returned, so "007" stays "007" rather than becoming
        ' 7.
        If String.IsNullOrEmpty(style) Then Return CStr(expression)
        If Array.IndexOf(s_namedFormats, style.ToLowerInvariant()) >= 0 Then Return Strings.Format(value, style)
        ' In a style such as "dd/mm/yyyy" a Date is formatted directly, and a number such as 2.5
        ' is taken as a date serial through FromOADate.
        If IsDateStyle(style) Then
            If TypeOf value Is Date Then Return FormatDate(CDate(value), style, firstDayOfWeek, firstWeekOfYear)
            If Microsoft.VisualBasic.IsNumeric(value) AndAlso Not TypeOf value Is String Then
                Return FormatDate(Date.FromOADate(CDbl(value)), style, firstDayOfWeek, firstWeekOfYear)
            End If
            ' A date style applied to text that is neither a date nor a number returns the text
            ' unformatted.
            Return CStr(expression)
        End If
        ' String styles format CStr(expression), not the converted Double, so "007" with "@@@@"
        ' gives " 007".
        If style.IndexOfAny("@&<>!".ToCharArray()) >= 0 Then Return FormatString(CStr(expression), style)
        ' Dates become their OLE serial and Booleans become numbers before the numeric format;
        ' CDbl(True) is -1.
        If TypeOf value Is Date Then value = CDate(value).ToOADate()
        If TypeOf value Is Boolean Then value = CDbl(value)
        If Microsoft.VisualBasic.IsNumeric(value) AndAlso Not TypeOf value Is String Then Return Strings.Format(value, style)
        Return CStr(expression)
    End Function

    ''' <summary>True when the style, outside quotes and escapes, has a date/time letter and no digit placeholder.</summary>
    Private Shared Function IsDateStyle(ByVal style As String) As Boolean
        ' found records that a date letter was seen; a digit placeholder met anywhere in the scan
        ' still returns False.
        Dim found As Boolean
        Dim i As Integer = 0
        While i < style.Length
            Dim c As Char = Char.ToLowerInvariant(style(i))
            ' Skips the escaped character: this step plus the one at the end of the loop pass over
            ' both characters.
            If c = "\"c Then
                i += 1
            ElseIf c = """"c Then
                ' Jumps to the closing quote. An unclosed quote ends the scan with whatever was
                ' found before it.
                i = style.IndexOf(""""c, i + 1)
                If i < 0 Then Exit While
            ElseIf c = "0"c OrElse c = "#"c OrElse c = "@"c OrElse c = "&"c Then
                Return False
            ElseIf "dmyhnswqct".IndexOf(c) >= 0 OrElse style.Substring(i).StartsWith("a/p", StringComparison.OrdinalIgnoreCase) Then
                found = True
            End If
            i += 1
        End While
        Return found
    End Function

    ''' <summary>
    ''' Counts the run of one letter, ignoring case and always at least 1: "yyyy" at 0 gives 4, and
    ''' "Mm" gives 2.
    ''' </summary>
    Private Shared Function RunLength(ByVal style As String, ByVal i As Integer) As Integer
        Dim n As Integer = 1
        While i + n < style.Length AndAlso Char.ToLowerInvariant(style(i + n)) = Char.ToLowerInvariant(style(i))
            n += 1
        End While
        Return n
    End Function

    ''' <summary>The next letter after position i, skipping separators, quoted text and escapes.</summary>
    Private Shared Function NextLetter(ByVal style As String, ByVal i As Integer) As Char
        While i < style.Length
            Dim c As Char = style(i)
            If c = "\"c Then
                i += 1
            ElseIf c = """"c Then
                i = style.IndexOf(""""c, i + 1)
                If i < 0 Then Exit While
            ElseIf Char.IsLetter(c) Then
                Return Char.ToLowerInvariant(c)
            End If
            i += 1
        End While
        ' Nothing as a Char is the null character, which matches no letter the caller compares
        ' against.
        Return Nothing
    End Function

    Private Shared Function FormatDate(ByVal d As Date, ByVal style As String, ByVal firstDayOfWeek As FirstDayOfWeek, _
                                       ByVal firstWeekOfYear As FirstWeekOfYear) As String
        Dim dtf As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
        ' The 12-hour choice covers the whole style: an AM/PM marker anywhere makes every h run
        ' use the 12-hour clock.
        Dim twelveHour As Boolean = style.IndexOf("am/pm", StringComparison.OrdinalIgnoreCase) >= 0 _
            OrElse style.IndexOf("a/p", StringComparison.OrdinalIgnoreCase) >= 0 OrElse style.IndexOf("ampm", StringComparison.OrdinalIgnoreCase) >= 0
        Dim sb As New StringBuilder()
        Dim lastWasHour As Boolean
        Dim i As Integer = 0
        While i < style.Length
            Dim c As Char = style(i)
            Dim lc As Char = Char.ToLowerInvariant(c)
            ' n is how far i advances at the end of the loop; branches that consume a fixed length
            ' overwrite it.
            Dim n As Integer = RunLength(style, i)
            Dim rest As String = style.Substring(i)
            Dim isHour As Boolean = False
            If c = "\"c Then
                If i + 1 < style.Length Then sb.Append(style(i + 1))
                ' An escape consumes two characters; a trailing backslash adds nothing and ends
                ' the loop.
                n = 2
            ElseIf c = """"c Then
                Dim e As Integer = style.IndexOf(""""c, i + 1)
                ' An unclosed quote copies the rest of the style. For the style "ab with the quote
                ' at 0, e = 3, "ab" is appended, and n = 4 moves i past the end.
                If e < 0 Then e = style.Length
                sb.Append(style, i + 1, e - i - 1)
                n = e - i + 1
            ElseIf rest.StartsWith("am/pm", StringComparison.OrdinalIgnoreCase) Then
                ' The case of the first character decides the case of the output: "am/pm" gives
                ' "pm", and "AM/PM" gives "PM".
                sb.Append(If(d.Hour < 12, If(c = "a"c, "am", "AM"), If(c = "a"c, "pm", "PM")))
                n = 5
            ElseIf rest.StartsWith("a/p", StringComparison.OrdinalIgnoreCase) Then
                ' Before noon the 'a' is echoed in its own case; after noon a 'p' of the same case
                ' is written.
                sb.Append(If(d.Hour < 12, c, If(c = "a"c, "p"c, "P"c)))
                n = 3
            ElseIf rest.StartsWith("ampm", StringComparison.OrdinalIgnoreCase) Then
                ' Unlike am/pm and a/p, ampm takes the current culture's designators.
                sb.Append(If(d.Hour < 12, dtf.AMDesignator, dtf.PMDesignator))
                n = 4
            Else
                Select Case lc
                    Case "d"c
                        Select Case n
                            ' d and dd give the day, ddd and dddd the day name, ddddd the short
                            ' date pattern, and six or more the long date pattern.
                            Case 1 : sb.Append(d.Day)
                            Case 2 : sb.Append(d.Day.ToString("00"))
                            Case 3 : sb.Append(dtf.GetAbbreviatedDayName(d.DayOfWeek))
                            Case 4 : sb.Append(dtf.GetDayName(d.DayOfWeek))
                            Case 5 : sb.Append(d.ToString(dtf.ShortDatePattern))
                            Case Else : sb.Append(d.ToString(dtf.LongDatePattern))
                        End Select
                    Case "m"c
                        ' A run of one or two m's means minutes after an hour or before seconds,
                        ' and month otherwise: "hh:mm" and "mm:ss" give minutes, while "mm/dd"
                        ' gives the month. NextLetter skips the separators in between.
                        If n <= 2 AndAlso (lastWasHour OrElse NextLetter(style, i + n) = "s"c) Then
                            sb.Append(If(n = 1, d.Minute.ToString(), d.Minute.ToString("00")))
                        Else
                            Select Case n
                                Case 1 : sb.Append(d.Month)
                                Case 2 : sb.Append(d.Month.ToString("00"))
                                Case 3 : sb.Append(dtf.GetAbbreviatedMonthName(d.Month))
                                Case Else : sb.Append(dtf.GetMonthName(d.Month))
                            End Select
                        End If
                    Case "n"c
                        sb.Append(If(n = 1, d.Minute.ToString(), d.Minute.ToString("00")))
                    Case "h"c
                        Dim h As Integer = d.Hour
                        ' On the 12-hour clock hour 0 gives 12, 13 gives 1 and 12 stays 12.
                        If twelveHour Then h = If(h Mod 12 = 0, 12, h Mod 12)
                        sb.Append(If(n = 1, h.ToString(), h.ToString("00")))
                        isHour = True
                    Case "s"c
                        sb.Append(If(n = 1, d.Second.ToString(), d.Second.ToString("00")))
                    Case "y"c
                        Select Case n
                            ' A single y is the day of the year, so 1 February gives 32.
                            Case 1 : sb.Append(d.DayOfYear)
                            Case 2 : sb.Append((d.Year Mod 100).ToString("00"))
                            Case Else : sb.Append(d.Year.ToString("0000"))
                        End Select
                    Case "w"c
                        ' w is the weekday and ww the week of the year, both counted with the
                        ' caller's first day and first week rules.
                        sb.Append(DateAndTime.DatePart(If(n = 1, DateInterval.Weekday, DateInterval.WeekOfYear), d, firstDayOfWeek, firstWeekOfYear))
                    Case "q"c
                        ' Quarter: for May, (5 - 1) \ 3 + 1 = 2.
                        sb.Append((d.Month - 1) \ 3 + 1)
                    Case "c"c
                        sb.Append(CStr(d))
                    Case "t"c
                        ' Five or more t's give the long time pattern; shorter runs are copied as
                        ' literal t's.
                        If n >= 5 Then sb.Append(d.ToString(dtf.LongTimePattern)) Else sb.Append(c, n)
                    Case "/"c
                        ' Separators come from the current culture, and n = 1 handles each one
                        ' alone rather than as a run.
                        sb.Append(dtf.DateSeparator) : n = 1
                    Case ":"c
                        sb.Append(dtf.TimeSeparator) : n = 1
                    Case Else
                        sb.Append(c, n)
                End Select
                If Char.IsLetter(c) Then lastWasHour = False
            End If
            If isHour Then lastWasHour = True
            i += n
        End While
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' @ is a character or a space, &amp; a character or nothing; &lt; and &gt; change the case. Placeholders
    ''' fill from the right unless ! asks for left to right; characters left over stay in the result.
    ''' </summary>
    Private Shared Function FormatString(ByVal text As String, ByVal style As String) As String
        ' The case change applies to the whole text before the placeholders are filled; '>' wins
        ' when both signs are present.
        If style.Contains(">") Then
            text = text.ToUpper()
        ElseIf style.Contains("<") Then
            text = text.ToLower()
        End If
        Dim leftToRight As Boolean = style.Contains("!")
        style = style.Replace("<", "").Replace(">", "").Replace("!", "")
        ' With no placeholders left, the text is followed by the style's remaining literal
        ' characters.
        If style.IndexOfAny("@&".ToCharArray()) < 0 Then Return text & style
        Dim sb As New StringBuilder()
        If leftToRight Then
            Dim t As Integer = 0
            For Each c As Char In style
                If c = "@"c OrElse c = "&"c Then
                    If t < text.Length Then
                        sb.Append(text(t)) : t += 1
                    ElseIf c = "@"c Then
                        sb.Append(" "c)
                    End If
                Else
                    sb.Append(c)
                End If
            Next
            ' Text beyond the placeholders is appended: "abcd" with "@@-@" gives "ab-c" and then
            ' "d", that is "ab-cd".
            If t < text.Length Then sb.Append(text.Substring(t))
        Else
            ' The default walks text and style from their ends: "1234" with "@-@@" fills 4, 3, the
            ' dash and 2, and the leftover "1" makes "12-34".
            Dim t As Integer = text.Length - 1
            For k As Integer = style.Length - 1 To 0 Step -1
                Dim c As Char = style(k)
                If c = "@"c OrElse c = "&"c Then
                    If t >= 0 Then
                        sb.Insert(0, text(t)) : t -= 1
                    ElseIf c = "@"c Then
                        ' An unmatched @ pads a space on the left, while & adds nothing: "12" with
                        ' "@@@@" gives "  12", and with "&&&&" gives "12".
                        sb.Insert(0, " "c)
                    End If
                Else
                    sb.Insert(0, c)
                End If
            Next
            ' Leftover text goes in front of what was filled, mirroring the left-to-right case.
            If t >= 0 Then sb.Insert(0, text.Substring(0, t + 1))
        End If
        Return sb.ToString()
    End Function

#End Region

End Class
End Namespace
