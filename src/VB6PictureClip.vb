' Exposes a hidden picture control that treats its image as a grid of equal cells and returns
' copies of single cells or of any pixel rectangle. Rows and Cols divide the image into CellWidth
' and CellHeight, which GraphicCell uses to turn a flat index into a cell origin. ClipX, ClipY,
' ClipWidth and ClipHeight describe the rectangle that Clip returns. Both paths end in
' GetCellPicture, which copies the area into a new bitmap, scaled to StretchX and StretchY when
' those are set. Most other members pass classic control properties and methods to the Windows
' Forms control through VB6Utils.
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Inheriting PictureBox lets Picture reuse the base Image storage and its AutoSize behaviour.
''' </summary>
<ToolboxItem(True), VB6Object("PicClip.PictureClip", DefaultMember:="")> _
Public Class VB6PictureClip
    Inherits PictureBox
    Implements IVB6Control

    ''' <summary>
    ''' The Clip rectangle is held in pixels, and the setters keep it non-negative. All four values
    ''' start at zero, so ClipWidth and ClipHeight must be set before Clip is read.
    ''' </summary>
    Private _clipHeight As Short
    Private _clipWidth As Short
    Private _clipX As Short
    Private _clipY As Short
    ''' <summary>
    ''' The grid starts as one row and one column, so the whole image is a single cell until Rows or
    ''' Cols change. The setters keep both values at one or more.
    ''' </summary>
    Private _cols As Short = 1
    Private _rows As Short = 1
    ''' <summary>
    ''' These are the target sizes for returned images. Zero keeps the source size of the copied
    ''' area.
    ''' </summary>
    Private _stretchX As Short
    Private _stretchY As Short

    Public Sub New()
        MyBase.New()

        ' Outside design mode the control is hidden, sized to its image through AutoSize and left
        ' out of tab navigation.
        If Not DesignMode Then
            Visible = False

            Me.SizeMode = PictureBoxSizeMode.AutoSize
            Me.TabStop = False
        End If
    End Sub

    ' Returns a cell from the picture. All parameters in pixels.
    Private Function GetCellPicture(ByVal x As Integer, ByVal y As Integer, ByVal cwidth As Integer, ByVal cheight As Integer) As Image
        ' A positive stretch value replaces the source size for the output bitmap. For example,
        ' cwidth 32 with StretchX 64 gives a result 64 pixels wide. StretchY works the same way
        ' for height.
        Dim stretchw As Integer = If(StretchX > 0, StretchX, cwidth)
        Dim stretchh As Integer = If(StretchY > 0, StretchY, cheight)
        ' Each call builds a new Bitmap, which the caller receives and owns. The control keeps no
        ' reference to it.
        Dim bm As New Bitmap(stretchw, stretchh)

        Using g As Graphics = Graphics.FromImage(bm)
            Dim dest As New Rectangle(0, 0, stretchw, stretchh)
            ' DrawImage scales the source rectangle x, y, cwidth, cheight of Picture onto the
            ' whole destination bitmap, and this is what applies the stretch.
            g.DrawImage(Me.Picture, dest, x, y, cwidth, cheight, GraphicsUnit.Pixel)
        End Using

        Return bm
    End Function

    ''' <summary>
    ''' Wraps the control in a VB6Variant through the shared conversion helper.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6PictureClip) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    ''' <summary>
    ''' Unwraps a VB6Variant back into this control type through the same helper.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6PictureClip
        Return VB6Variant.ConvertToType(Of VB6PictureClip)(var)
    End Operator

    ' Runtime-only, read only properties.
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property CellHeight As Short
        Get
            If (Picture IsNot Nothing AndAlso Rows > 0) Then
                ' "\" divides as integers and drops the remainder. Height 100 with 3 rows gives
                ' 33, and 70 with 4 rows gives 17, so every cell stays inside the image. A height
                ' above 32767 overflows Short.
                Return CShort(Picture.Height \ Rows)
            Else
                Return 0
            End If
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property CellWidth As Short
        Get
            If (Picture IsNot Nothing AndAlso Cols > 0) Then
                ' This uses the same integer division as CellHeight. A width of 64 with 3 columns
                ' gives 21, leaving one pixel column unused at the right edge.
                Return CShort(Picture.Width \ Cols)
            Else
                Return 0
            End If
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Clip As Image
        Get
            ' Clip needs a positive width and height. The check reports an invalid value while
            ' either is still zero.
            If ClipHeight <= 0 OrElse ClipWidth <= 0 Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            ' The rectangle is copied at ClipWidth by ClipHeight unless StretchX or StretchY
            ' replace those sizes.
            Return GetCellPicture(ClipX, ClipY, ClipWidth, ClipHeight)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ClipHeight() As Short
        Get
            Return _clipHeight
        End Get
        Set(ByVal value As Short)
            ' A negative value is reported and the stored value stays as it was. Zero is accepted
            ' here, though Clip rejects it later.
            If value < 0 Then
                VB6Errors.InvalidPropertyValue(Nothing)
                Return
            End If

            _clipHeight = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ClipWidth() As Short
        Get
            Return _clipWidth
        End Get
        Set(ByVal value As Short)
            If value < 0 Then
                VB6Errors.InvalidPropertyValue(Nothing)
                Return
            End If

            _clipWidth = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ClipX() As Short
        Get
            Return _clipX
        End Get
        Set(ByVal value As Short)
            ' ClipX and ClipY follow the same rule as the size setters. An offset of zero is the
            ' image's left or top edge.
            If value < 0 Then
                VB6Errors.InvalidPropertyValue(Nothing)
                Return
            End If

            _clipX = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ClipY() As Short
        Get
            Return _clipY
        End Get
        Set(ByVal value As Short)
            If value < 0 Then
                VB6Errors.InvalidPropertyValue(Nothing)
                Return
            End If

            _clipY = value
        End Set
    End Property

    <Category("Appearance"), DefaultValue(1S)>
    Public Property Cols() As Short
        Get
            Return _cols
        End Get
        Set(ByVal value As Short)
            ' Cols must be at least one, which keeps the divisions in CellWidth and GraphicCell
            ' from dividing by zero.
            If value < 1 Then
                VB6Errors.InvalidPropertyValue(Nothing)
                Return
            End If

            _cols = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Container As Object Implements IVB6Control.Container
        Get
            ' Container, handle, position and size members hand their work to VB6Utils, so this
            ' control follows the same rules as other controls that use those helpers.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property GraphicCell(ByVal index As Short) As Image
        Get
            ' Valid indexes run from 0 to Cols*Rows-1 in row-major order. With 3 columns and 2
            ' rows that is 0 to 5, and an index of 6 raises error 32006.
            If (index < 0 OrElse index > CShort(Cols * Rows) - 1S) Then
                VB.Err.Raise(32006, , "Bad GraphicCell index")
            End If

            ' The calculation uses the 1-based position index+1. With Cols 3, index 4 gives row
            ' ceiling(5/3)=2 and column 5 Mod 3=2.
            Dim row As Integer = CInt(Math.Ceiling((index + 1) / Cols))
            Dim col As Integer = (index + 1) Mod Cols

            ' A zero remainder means the last column of a row. For index 2 with Cols 3, 3 Mod 3=0,
            ' so col becomes 3 in row 1.
            If (col = 0) Then
                col = Cols
            End If

            ' Converts the 1-based row and column to a pixel origin. For index 4 with 32x32 cells,
            ' the copy starts at x 32, y 32 and covers one 32x32 cell.
            Return GetCellPicture((col - 1S) * CellWidth, (row - 1S) * CellHeight, CellWidth, CellHeight)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Overloads Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left As Single Implements IVB6Control.Left
        Get
            ' Left, Top, Width and Height are Singles that shadow the base members and go through
            ' VB6Utils, passing this control type as the type argument.
            Return VB6Utils.GetLeft(Of VB6PictureClip)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Of VB6PictureClip)(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Implements the interface member by passing straight through to the base Name.
    ''' </summary>
    Public Overloads Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."), VB6Annotation(WarningID:=VB6WarningID.[Object])>
    Public ReadOnly Property [Object] As Object
        Get
            ' Gives back the control itself.
            Return Me
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Overloads Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ' Gets or sets the source bitmap for the control.
    <Category("Appearance"), DefaultValue(GetType(Image), Nothing), Localizable(True), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Overloads Property Picture As Image
        Get
            ' Picture is stored in PictureBox.Image. Because AutoSize is set in the constructor,
            ' assigning a picture also resizes the control, and every cell and clip is cut from
            ' this image.
            Return Image
        End Get
        Set(ByVal value As Image)
            Image = value
        End Set
    End Property

    <Category("Appearance"), DefaultValue(1S)>
    Public Property Rows() As Short
        Get
            Return _rows
        End Get
        Set(ByVal value As Short)
            ' At least one row is required for the same reason as Cols, since CellHeight divides
            ' by this value.
            If value < 1 Then
                VB6Errors.InvalidPropertyValue(Nothing)
                Return
            End If

            _rows = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property StretchX() As Short
        Get
            Return _stretchX
        End Get
        Set(ByVal value As Short)
            ' Zero is allowed here and means no stretching in GetCellPicture.
            If value < 0 Then
                VB6Errors.InvalidPropertyValue(Nothing)
                Return
            End If

            _stretchX = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property StretchY() As Short
        Get
            Return _stretchY
        End Get
        Set(ByVal value As Short)
            If value < 0 Then
                VB6Errors.InvalidPropertyValue(Nothing)
                Return
            End If

            _stretchY = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Top As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Of VB6PictureClip)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Of VB6PictureClip)(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Height As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Of VB6PictureClip)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Of VB6PictureClip)(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Only stored here; ShowWhatsThis passes it on together with WhatsThisHelpID.
    ''' </summary>
    <Category("Help"), DefaultValue(0)>
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            ' Tooltip text is read and written through VB6Utils rather than kept in a field.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Category("Help"), DefaultValue(0)>
    Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Of VB6PictureClip)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Of VB6PictureClip)(Me, value)
        End Set
    End Property

    ''' <summary>The control is never shown and is no IClassicDragDrop, so there is nothing to drag.</summary>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
    End Sub

    ''' <summary>
    ''' Omitted top, width and height keep Single.MinValue and are handed unchanged to
    ''' VB6Utils.Move.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ' Passes the application help file, the window handle and both help IDs to the shared help
        ' routine.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        ' The position defaults to 0 and goes unchanged to VB6Utils.ZOrder.
        VB6Utils.ZOrder(Me, position)
    End Sub

End Class
