' Wraps a Windows Forms ImageList so that code ported from VB6 can use ImageList-style properties
' and a ListImages collection of VB6ListImage entries. The ImageStream setter builds a fresh
' 32-bit ImageList from serialized data and flags the instance so that the stream is serialized
' again. EndInit then walks the loaded images and builds one list entry per image, taking keys and
' tags from the ImageList's Tag string. The image size setters keep width and height in separate
' fields, apply them only once both are positive, and refuse changes once images exist. CopyFrom
' shares the source's ImageList and appends copies of its entries.
Imports System.ComponentModel

<ToolboxBitmap(GetType(System.Windows.Forms.ImageList))> _
<ToolboxItem(True)> _
<VB6Object("MSComctlLib.ImageList", AlternateName:="MSComctlLib.ImageListCtrl.2", IgnoreMembers:="Left|Top|ImageWidth|ImageHeight|Images\..+|Tag")> _
Public Class VB6ImageList
    Inherits VB6Component
    Implements ISupportInitialize
    Implements IVB6CopyProperties


    <Category("Appearance"), Localizable(True)> _
    Public Property BackColor As System.Drawing.Color = System.Drawing.SystemColors.Window

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hImageList As Integer
        Get
            ' Narrows the native handle to an Integer for VB6-style callers.
            Return ImageList.Handle.ToInt32
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ImageHeight As Short
        Get
            ' Reads the size actually applied to the ImageList, not _imageHeight, so it keeps
            ' reporting the old height until a positive width has also been set.
            Return CShort(ImageList.ImageSize.Height)
        End Get
        Set(ByVal value As Short)
            ' CheckImageSize raises error 35611 before the field changes, so a rejected set leaves
            ' the stored height untouched.
            CheckImageSize()
            _imageHeight = value
            ' Nothing is applied until both dimensions are positive; for example, height 16 with
            ' width 0 changes nothing, and a later width of 24 yields a 24x16 ImageSize.
            SetImageSize()
        End Set
    End Property

    <Browsable(False)> _
    Public Property ImageList As System.Windows.Forms.ImageList

    <Browsable(False)> _
    Public Property ImageStream As System.Windows.Forms.ImageListStreamer
        Get
            Return ImageList.ImageStream
        End Get
        Set(ByVal value As System.Windows.Forms.ImageListStreamer)
            ' Setting this flag makes ShouldSerializeImageStream return True, so the designer
            ' writes the stream back out.
            _legacyBehavior = True
            ' Replaces the ImageList reference; any object that still holds the previous instance,
            ' for example through CopyFrom, keeps the old one.
            ImageList = New System.Windows.Forms.ImageList()
            ImageList.ColorDepth = Windows.Forms.ColorDepth.Depth32Bit
            ImageList.ImageStream = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ImageWidth As Short
        Get
            Return CShort(ImageList.ImageSize.Width)
        End Get
        Set(ByVal value As Short)
            CheckImageSize()
            _imageWidth = value
            SetImageSize()
        End Set
    End Property

    <Category("Behavior"), DefaultValue(False)> _
    Public Property KeepOriginalPictures As Boolean

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ListImages As VB6ListImages
        Get
            Return _listImages
        End Get
    End Property

    <Category("Appearance"), Localizable(True)> _
    Public Property MaskColor As System.Drawing.Color
        Get
            Return _maskColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            _maskColor = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject As System.Windows.Forms.ImageList
        Get
            Return Me.ImageList
        End Get
    End Property

    <Category("Appearance"), DefaultValue(True), Localizable(True)> _
    Public Property UseMaskColor As Boolean = True


    ''' <summary>
    ''' Created once with this control as owner and never reassigned, so ListImages always returns
    ''' the same collection.
    ''' </summary>
    Private ReadOnly _listImages As New VB6ListImages(Me)
    Private _imageHeight As Short
    Private _imageWidth As Short
    Private _legacyBehavior As Boolean
    Private _maskColor As System.Drawing.Color = System.Drawing.Color.Black

    ''' <summary>
    ''' Set by BeginInit and cleared at the end of EndInit, but only outside design mode, so in the
    ''' designer it stays True.
    ''' </summary>
    Friend ObjectIsInitializing As Boolean

#Region "Visual Basic 6 Intrinsic Control Emulation"

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        ObjectIsInitializing = True
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        If Not VB6Utils.IsDesignMode Then
            ' The Tag string is split into named entries numbered from 1, such as Key1 and Tag1,
            ' which match the images by position.
            Dim returnDictionary = VB6Utils.SplitTagProperty(Me.ImageList.Tag)
            Dim max_cnt As Integer = 0
            For Each img As System.Drawing.Image In Me.ImageList.Images
                max_cnt += 1
                Dim ListImageKey As String = Nothing
                returnDictionary.TryGetValue("Key" & max_cnt.ToString, ListImageKey)
                ' A key stored in the ImageList itself overrides the Tag entry; for the third
                ' image, Key3="open" with an empty Keys(2) gives "open", while Keys(2)="folder"
                ' gives "folder".
                Dim imagelistImageKey As String = Me.ImageList.Images.Keys(max_cnt - 1)
                If Not String.IsNullOrEmpty(imagelistImageKey) Then
                    ListImageKey = imagelistImageKey
                End If
                Dim newimage As New VBLibrary.VB6ListImage(img, Me.ListImages, ListImageKey)
                Dim ListImageTag As String = Nothing
                ' An image with no matching Tag entry keeps the tag its constructor gave it.
                If returnDictionary.TryGetValue("Tag" & max_cnt.ToString, ListImageTag) Then
                    newimage.Tag = ListImageTag
                End If
                Me.ListImages.Add(newimage)
                newimage.Key = ListImageKey
            Next
            ObjectIsInitializing = False
        End If
    End Sub

    Public Sub CopyFrom(ByVal control As Object) Implements IVB6CopyProperties.CopyFrom
        Dim src = TryCast(control, VBLibrary.VB6ImageList)
        If src IsNot Nothing Then
            ' Assigns the same ImageList instance rather than a copy, so both controls then share
            ' one image store.
            Me.ImageList = src.ImageList
            VB6Utils.CopyProperties(src, Me)
            ' Entries are appended to this control's existing ListImages without clearing it
            ' first, and each new entry reuses the source entry's Picture object.
            For Each itm As VBLibrary.VB6ListImage In src.ListImages
                Dim newimage As New VBLibrary.VB6ListImage(itm.Picture, Me.ListImages, itm.Key)
                newimage.Tag = itm.Tag
                Me.ListImages.Add(newimage)
            Next
        End If
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetBackColor()
        BackColor = System.Drawing.SystemColors.Window
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetMaskColor()
        MaskColor = System.Drawing.Color.FromArgb(12632256)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeBackColor() As Boolean
        ' Together with ResetBackColor, this lets the designer omit BackColor while it still
        ' equals the system Window color.
        Return Not BackColor.Equals(System.Drawing.SystemColors.Window)
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeMaskColor() As Boolean
        Return Not MaskColor.Equals(VB6Utils.Transparent_Color)
    End Function

    Public Function ShouldSerializeImageStream() As Boolean
        ' True only after the ImageStream setter has run.
        Return _legacyBehavior
    End Function
#End Region

#Region "Extensions"
    Public Overloads Shared Widening Operator CType(ByVal obj As VB6ImageList) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ImageList
        Return VB6Variant.ConvertToType(Of VB6ImageList)(var)
    End Operator

#End Region

    ''' <summary>
    ''' A Nothing index always passes, and string keys are not looked up. Numeric values are
    ''' range-checked only when checkRange is set, and the check accepts 0 through Count inclusive:
    ''' with 3 images, 3 passes and 4 raises 35600. Any other type raises 35603.
    ''' </summary>
    Public Shared Sub CheckImageIndex(ByVal imgList As VB6ImageList, ByVal indexOrKey As Object, ByVal checkRange As Boolean)
        If indexOrKey IsNot Nothing Then
            ' The control must exist only when an index or key is actually given.
            If imgList Is Nothing Then
                Err.Raise(35613, , "ImageList must be initialized before it can be used")
            End If
            If Not TypeOf indexOrKey Is String Then
                If IsNumeric(indexOrKey) Then
                    Dim index As Integer = CInt(indexOrKey)
                    If checkRange Then
                        If index < 0 OrElse index > imgList.ImageList.Images.Count() Then Err.Raise(35600, , "Index out of bounds")
                    End If
                Else
                    Err.Raise(35603, , "Invalid key")
                End If
            End If
        End If
    End Sub

    Private Sub CheckImageSize()
        If Me.ImageList.Images.Count > 0 Then
            Err.Raise(35611, , "Property is read-only if image list contains images")
        End If
    End Sub

    Private Sub SetImageSize()
        ' Both dimensions must be positive before the size is applied, so setting only one of them
        ' leaves ImageSize unchanged.
        If _imageWidth > 0 AndAlso _imageHeight > 0 Then
            Me.ImageList.ImageSize = New System.Drawing.Size(_imageWidth, _imageHeight)
        End If
    End Sub

    ''' <summary>
    ''' Draws the first picture with pixels that exactly match BackColor remapped to MaskColor, then
    ''' draws the second picture over it at the origin, with MaskColor pixels made transparent when
    ''' UseMaskColor is set.
    ''' </summary>
    Public Function Overlay(ByRef key1 As Object, ByVal key2 As Object) As System.Drawing.Image
        Dim img1 As System.Drawing.Image = Me.ListImages(key1).Picture
        Dim img2 As System.Drawing.Image = Me.ListImages(key2).Picture

        ' The result takes the first image's size, so any part of a larger second image is
        ' clipped.
        Dim bm As New Bitmap(img1.Width, img1.Height)
        Using gr As Graphics = Graphics.FromImage(bm)
            'drawing img1
            Dim bmp1 As New Bitmap(img1)
            Dim recolor As New Imaging.ImageAttributes
            Dim Map As New Imaging.ColorMap With {.OldColor = Me.BackColor, .NewColor = Me.MaskColor}
            recolor.SetRemapTable({Map})
            Dim r1 As New Rectangle(0, 0, bmp1.Width, bmp1.Height)
            gr.DrawImage(bmp1, r1, 0, 0, bmp1.Width, bmp1.Height, GraphicsUnit.Pixel, recolor)

            'drawing img2
            Dim bmp2 As New Bitmap(img2)
            ' MakeTransparent acts on the copy, so the stored picture is left unchanged.
            If Me.UseMaskColor Then bmp2.MakeTransparent(MaskColor)
            gr.DrawImage(bmp2, New Point(0, 0))
            bmp1.Dispose()
            bmp2.Dispose()
            recolor.Dispose()

            ' Leaving the Using block disposes only the Graphics object, so the caller receives a
            ' live bitmap and becomes responsible for it.
            Return bm
        End Using

    End Function

End Class
