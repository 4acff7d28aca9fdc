' Presents one printer through the classic Printer object interface, forwarding drawing calls and
' most properties to a Printing.Printer that is built lazily from a stored device name. The name
' comes from the default printer, from the collection that lists installed printers, or from
' SetPrinterByName. The Printer property creates the wrapped instance on first use.
' GraphicsOptions bit flags are split into the Boolean arguments the wrapped methods take, and
' Print and PrintLine break values into lines before writing them. Colors move between Color and
' OLE color integers through VB6Utils, and a few members return fixed values.
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports VBLibrary.VBRUN
Imports System.Runtime.InteropServices

' VB6 printer class.
' Wraps the VB printer class contained in the runtime.
<VB6Object("VB.Printer")>
Public Class VB6Printer

    ''' <summary>
    ''' _deviceName selects the printer. _printer caches the wrapped instance once it exists and is
    ''' cleared only through PrinterObject.
    ''' </summary>
    Private _deviceName As String
    Private _printer As Printing.Printer

    Public Sub New()
        ' Takes the default printer's name now but creates no printer until a member needs one.
        Me.New(VB6Utils.GetDefaultPrinterName())
    End Sub

    ''' <summary>
    ''' Used with a name taken from the installed printer list.
    ''' </summary>
    Friend Sub New(ByVal printerName As String)
        _deviceName = printerName
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Circle(ByVal options As GraphicsOptions, ByVal x As Single, ByVal y As Single, ByVal radius As Single, Optional ByVal color As Integer = -32768, Optional ByVal arcStart As Single = -32768, Optional ByVal arcEnd As Single = -32768, Optional ByVal aspect As Single = 1)
        ' Only the Step bit is read; other bits in options have no effect on a circle.
        Dim isStep As Boolean = ((options And GraphicsOptions.Step) = GraphicsOptions.Step)
        Printer.Circle(isStep, x, y, radius, color, arcStart, arcEnd, aspect)
    End Sub

    Public Sub EndDoc()
        Printer.EndDoc()
    End Sub

    Public Sub KillDoc()
        Printer.KillDoc()
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Line(ByVal options As GraphicsOptions, ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Integer = -32768)
        ' In the one-point form, Step refers to the end point. The flag therefore moves to Step2,
        ' and the start point becomes CurrentX, CurrentY. For example, Step Or Box reaches the
        ' other overload as Step2 Or Box.
        If (options And GraphicsOptions.Step) <> 0 Then
            options = (options And Not GraphicsOptions.Step) Or GraphicsOptions.Step2
        End If

        Line(options, CurrentX, CurrentY, x2, y2, color)
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Line(ByVal options As GraphicsOptions, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Integer = -32768)
        ' Each flag is tested on its own bits and handed to the wrapped Line as a separate
        ' Boolean.
        Dim isStep1 As Boolean = ((options And GraphicsOptions.Step) = GraphicsOptions.Step)
        Dim isStep2 As Boolean = ((options And GraphicsOptions.Step2) = GraphicsOptions.Step2)
        Dim isBox As Boolean = ((options And GraphicsOptions.Box) = GraphicsOptions.Box)
        Dim isBoxFilled As Boolean = ((options And GraphicsOptions.BoxFilled) = GraphicsOptions.BoxFilled)

        Printer.Line(isStep1, x1, y1, isStep2, x2, y2, color, isBox, isBoxFilled)
    End Sub

    Public Sub NewPage()
        Printer.NewPage()
    End Sub

    Public Shared Widening Operator CType(ByVal obj As VB6Printer) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Printer
        Return VB6Variant.ConvertToType(Of VB6Printer)(var)
    End Operator

    Public Sub PaintPicture(ByVal picture As Image, ByVal x1 As Single, ByVal y1 As Single, Optional ByVal width1 As Single = -32768, Optional ByVal height1 As Single = -32768, Optional ByVal x2 As Single = -32768, Optional ByVal y2 As Single = -32768, Optional ByVal width2 As Single = -32768, Optional ByVal height2 As Single = -32768, Optional ByVal opcode As Integer = 13369376)
        ' -32768 marks omitted sizes and source coordinates and is passed to the wrapped
        ' PaintPicture unchanged.
        Printer.PaintPicture(picture, x1, y1, width1, height1, x2, y2, width2, height2)
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Print(ByVal ParamArray arguments() As Object)
        ' The argument array reaches PrintCore as the array itself, not wrapped as a single
        ' element.
        PrintCore(arguments)
    End Sub

    Private Sub PrintCore(ByVal ParamArray arguments() As Object)
        ' With no arguments nothing is printed, not even a line break.
        If (arguments Is Nothing OrElse arguments.Length = 0) Then
            Exit Sub
        End If

        For i As Integer = 0 To arguments.Length - 1
            Dim spaces As Integer = 0
            ' PrepareValueForPrint returns the text to print and can set spaces. A nonzero count
            ' is written in place of the text.
            Dim result As String = VB6Utils.PrepareValueForPrint(spaces, arguments(i))

            If (spaces <> 0) Then
                Printer.Write(spaces)
            Else
                ' Every line except the last ends with Print, which finishes the line. The last
                ' line goes through Write, so the next item continues on the same line. For
                ' example, "A" & vbCrLf & "B" prints A, ends that line and leaves B open.
                Dim lines() As String = Functions.SplitLines(result)
                For j As Integer = 0 To lines.Length - 2
                    Printer.Print(lines(j))
                Next
                Printer.Write(lines(lines.Length - 1))
            End If
        Next
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub PrintLine(ByVal ParamArray arguments() As Object)
        PrintCore(arguments)
        ' The trailing vbCrLf is printed as one more item, which ends the current line after the
        ' arguments.
        PrintCore(vbCrLf)
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub PSet(ByVal options As GraphicsOptions, ByVal x As Single, ByVal y As Single, Optional ByVal color As Integer = -32768)
        ' Only the Step bit is passed on; it is turned into the wrapped PSet's Boolean argument.
        Dim isStep As Boolean = ((options And GraphicsOptions.Step) = GraphicsOptions.Step)
        Printer.PSet(isStep, x, y, color)
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Scale(Optional ByVal x1 As Single = -32768, Optional ByVal y1 As Single = -32768, Optional ByVal x2 As Single = -32768, Optional ByVal y2 As Single = -32768)
        ' When all four values are at the -32768 default, Scale was called without arguments and
        ' ScaleMode is reset to 1. Any other mix goes to the wrapped Scale, with omitted values
        ' still at -32768.
        If (x1 = -32768 AndAlso y1 = -32768 AndAlso x2 = -32768 AndAlso y2 = -32768) Then
            Printer.ScaleMode = 1
        Else
            Printer.Scale(x1, y1, x2, y2)
        End If
    End Sub

    Public Function ScaleX(ByVal w As Single, Optional ByVal fromScale As Integer = -32768, Optional ByVal toScale As Integer = -32768) As Single
        ' A -32768 fromScale or toScale means the argument was omitted; it reaches the wrapped
        ' method unchanged, as in ScaleY.
        Return Printer.ScaleX(w, fromScale, toScale)
    End Function

    Public Function ScaleY(ByVal h As Single, Optional ByVal fromScale As Integer = -32768, Optional ByVal toScale As Integer = -32768) As Single
        Return Printer.ScaleY(h, fromScale, toScale)
    End Function

    Public Sub SetPrinterByName(ByVal printerName As String)
        ' Only the stored name changes. Once Printer has created its instance it keeps using it,
        ' so call this before any other member, or set PrinterObject to Nothing afterwards.
        Me._deviceName = printerName
    End Sub

    Public Function TextHeight(ByVal str As String) As Single
        Return Printer.TextHeight(str)
    End Function

    Public Function TextWidth(ByVal str As String) As Single
        Return Printer.TextWidth(str)
    End Function

    Public Property ColorMode As Short
        Get
            Return Printer.ColorMode
        End Get
        Set(ByVal value As Short)
            Printer.ColorMode = value
        End Set
    End Property

    Public Property Copies As Short
        Get
            Return Printer.Copies
        End Get
        Set(ByVal value As Short)
            Printer.Copies = value
        End Set
    End Property

    Public Property CurrentX As Single
        Get
            Return Printer.CurrentX
        End Get
        Set(ByVal value As Single)
            Printer.CurrentX = value
        End Set
    End Property

    Public Property CurrentY As Single
        Get
            Return Printer.CurrentY
        End Get
        Set(ByVal value As Single)
            Printer.CurrentY = value
        End Set
    End Property

    Public ReadOnly Property DeviceName As String
        Get
            ' A stored name wins. Without one, the name is read from the wrapped printer, but
            ' Printer can only create that printer when a name is stored. This path therefore
            ' raises ArgumentException unless an instance already exists.
            If (_deviceName Is Nothing) Then
                Return Printer.DeviceName
            Else
                Return Me._deviceName
            End If
        End Get
    End Property

    Public Property DrawMode As Short
        Get
            ' Reads always give 13, and assigned values are dropped.
            Return 13
        End Get
        Set(ByVal value As Short)
        End Set
    End Property

    Public Property DrawStyle As Short
        Get
            Return Printer.DrawStyle
        End Get
        Set(ByVal value As Short)
            Printer.DrawStyle = value
        End Set
    End Property

    Public Property DrawWidth As Short
        Get
            Return Printer.DrawWidth
        End Get
        Set(ByVal value As Short)
            Printer.DrawWidth = value
        End Set
    End Property

    Public ReadOnly Property DriverName As String
        Get
            ' Returns a constant driver name, whatever printer is selected.
            Return "winspool"
        End Get
    End Property

    Public Property Duplex As Short
        Get
            Return Printer.Duplex
        End Get
        Set(ByVal value As Short)
            Printer.Duplex = value
        End Set
    End Property

    Public Property FillColor As Color
        Get
            ' Converts the wrapped printer's OLE color integer to a Color; the setter converts
            ' back the other way, as ForeColor does.
            Return VB6Utils.FromOleColor(Printer.FillColor)
        End Get
        Set(ByVal value As Color)
            Printer.FillColor = VB6Utils.ToOleColor(value)
        End Set
    End Property

    Public Property FillStyle As Short
        Get
            Return Printer.FillStyle
        End Get
        Set(ByVal value As Short)
            Printer.FillStyle = value
        End Set
    End Property

    Public Property Font As Drawing.Font
        Get
            Return Printer.Font
        End Get
        Set(ByVal value As Drawing.Font)
            Printer.Font = value
        End Set
    End Property

    Public Property FontBold As Boolean
        Get
            Return Printer.FontBold
        End Get
        Set(ByVal value As Boolean)
            Printer.FontBold = value
        End Set
    End Property

    Public ReadOnly Property FontCount As Short
        Get
            Return Printer.FontCount
        End Get
    End Property

    Public Property FontItalic As Boolean
        Get
            Return Printer.FontItalic
        End Get
        Set(ByVal value As Boolean)
            Printer.FontItalic = value
        End Set
    End Property

    Public Property FontName As String
        Get
            Return Printer.FontName
        End Get
        Set(ByVal value As String)
            Printer.FontName = value
        End Set
    End Property

    Public Default ReadOnly Property Fonts(ByVal index As Integer) As String
        Get
            ' Because this is the Default property, printer(i) in calling code lands here and
            ' forwards the index to the wrapped printer's default member.
            Return Printer(index)
        End Get
    End Property

    Public Property FontSize As Single
        Get
            Return Printer.FontSize
        End Get
        Set(ByVal value As Single)
            Printer.FontSize = value
        End Set
    End Property

    Public Property FontStrikethru As Boolean
        Get
            Return Printer.FontStrikethru
        End Get
        Set(ByVal value As Boolean)
            Printer.FontStrikethru = value
        End Set
    End Property

    Public Property FontTransparent As Boolean
        Get
            Return Printer.FontTransparent
        End Get
        Set(ByVal value As Boolean)
            Printer.FontTransparent = value
        End Set
    End Property

    Public Property FontUnderline As Boolean
        Get
            Return Printer.FontUnderline
        End Get
        Set(ByVal value As Boolean)
            Printer.FontUnderline = value
        End Set
    End Property

    Public Property ForeColor As Color
        Get
            Return VB6Utils.FromOleColor(Printer.ForeColor)
        End Get
        Set(ByVal value As Color)
            Printer.ForeColor = VB6Utils.ToOleColor(value)
        End Set
    End Property

    ' Device context of the Printer object. Read only at runtime.
    Public ReadOnly Property hDC As Integer
        Get
            ' Always 0; no device context is exposed.
            Return 0
        End Get
    End Property

    Public Property Height As Integer
        Get
            Return Printer.Height
        End Get
        Set(ByVal value As Integer)
            Printer.Height = value
        End Set
    End Property

    Public Property Orientation As Short
        Get
            Return Printer.Orientation
        End Get
        Set(ByVal value As Short)
            Printer.Orientation = value
        End Set
    End Property

    Public ReadOnly Property Page As Short
        Get
            Return Printer.Page
        End Get
    End Property

    Public Property PaperBin As Short
        Get
            Return Printer.PaperBin
        End Get
        Set(ByVal value As Short)
            Printer.PaperBin = value
        End Set
    End Property

    Public Property PaperSize As Short
        Get
            Return Printer.PaperSize
        End Get
        Set(ByVal value As Short)
            Printer.PaperSize = value
        End Set
    End Property

    Public ReadOnly Property Port As String
        Get
            Return Printer.PortName
        End Get
    End Property

    Private ReadOnly Property Printer As Printing.Printer
        Get
            ' The instance is created on first use and then reused by every forwarding member. A
            ' null or empty device name raises ArgumentException at that first use, whichever
            ' member triggered it.
            If (_printer Is Nothing) Then
                If (String.IsNullOrEmpty(Me._deviceName)) Then
                    Throw New ArgumentException("No default printer")
                End If

                _printer = New Printing.Printer(Me._deviceName)
            End If

            Return _printer
        End Get
    End Property

    Public Property PrinterObject As Object
        Get
            ' Returns the wrapped instance, creating it first if needed.
            Return Printer
        End Get
        Set(ByVal value As Object)
            ' Only Nothing has an effect. It drops the cached instance, so the next access builds
            ' a new one from the current device name; any other value is ignored.
            If value Is Nothing Then
                _printer = Nothing
            End If
        End Set
    End Property

    Public Property PrintQuality As Short
        Get
            Return Printer.PrintQuality
        End Get
        Set(ByVal value As Short)
            Printer.PrintQuality = value
        End Set
    End Property

    Public Property RightToLeft As Boolean
        Get
            Return Printer.RightToLeft
        End Get
        Set(ByVal value As Boolean)
            Printer.RightToLeft = value
        End Set
    End Property

    Public Property ScaleHeight As Single
        Get
            Return Printer.ScaleHeight
        End Get
        Set(ByVal value As Single)
            Printer.ScaleHeight = value
        End Set
    End Property

    Public Property ScaleLeft As Single
        Get
            Return Printer.ScaleLeft
        End Get
        Set(ByVal value As Single)
            Printer.ScaleLeft = value
        End Set
    End Property

    Public Property ScaleMode As Short
        Get
            Return Printer.ScaleMode
        End Get
        Set(ByVal value As Short)
            Printer.ScaleMode = value
        End Set
    End Property

    Public Property ScaleTop As Single
        Get
            Return Printer.ScaleTop
        End Get
        Set(ByVal value As Single)
            Printer.ScaleTop = value
        End Set
    End Property

    Public Property ScaleWidth As Single
        Get
            Return Printer.ScaleWidth
        End Get
        Set(ByVal value As Single)
            Printer.ScaleWidth = value
        End Set
    End Property

    Public Property TrackDefault As Boolean
        Get
            ' Reads always give False, and assigned values are dropped.
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public ReadOnly Property TwipsPerPixelX As Single
        Get
            ' Forwarded read-only from the wrapped printer, as is TwipsPerPixelY.
            Return Printer.TwipsPerPixelX
        End Get
    End Property

    Public ReadOnly Property TwipsPerPixelY As Single
        Get
            Return Printer.TwipsPerPixelY
        End Get
    End Property

    Public Property Width As Integer
        Get
            Return Printer.Width
        End Get
        Set(ByVal value As Integer)
            Printer.Width = value
        End Set
    End Property

    Public Property Zoom As Integer
        Get
            ' Reads always give 0, and assigned values are dropped.
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

End Class
