' Wraps the images of a .NET ImageList in VB6-style ListImage objects held in a 1-based ListImages
' collection. VB6ListImages keeps three views in step: ItemList for order, ItemTable from picture
' to wrapper, and ItemDict from key to wrapper. Because a .NET ImageList only appends, inserting
' at a position appends the image and then rotates the later images to the end until the order
' matches ItemList. Each wrapper's Key setter pushes its key name into the .NET ImageList at the
' wrapper's current position. Draw and ExtractIcon produce copies of the picture, with the mask
' colour applied when UseMaskColor is set.
Imports VBLibrary.MSComctlLib
Imports VBGeneration
Imports System.Drawing.Imaging

''' <summary>
''' Classe <see cref="VB6ListImage">VB6ListImage</see> representa um item de um objeto <see cref="VB6ListImages">VB6ListImages</see>.
''' </summary>
<VB6Object("MSComctlLib.ListImage")> _
Public Class VB6ListImage
    Inherits VB6ControlItemBase(Of VB6ListImages, Image)

    ''' <summary>
    ''' Stored only on the wrapper; the .NET image list has no per-image tag.
    ''' </summary>
    Private _Tag As Object
    ''' <summary>
    ''' Set only when the parent is not initializing and KeepOriginalPictures is on; Picture falls
    ''' back to the wrapped image otherwise.
    ''' </summary>
    Private ReadOnly _picture As Image
    Private _key As String

    Friend Sub New(ByVal picture As Image, ByVal listImages As VB6ListImages, ByVal key As String)
        MyBase.New(picture, listImages)
        ' Runs the Key setter, which renames the .NET image only when Index is above zero.
        Me.Key = key

        If Not Me.Collection.ParentControl.ObjectIsInitializing AndAlso Me.Collection.ParentControl.KeepOriginalPictures Then
            Me._picture = picture
        End If
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.ImageList_Draw)> _
    Public Sub Draw(ByVal hDC As Int32, Optional ByVal X As Single = Nothing, Optional ByVal Y As Single = Nothing, _
                    Optional ByVal Style As ImageDrawConstants = ImageDrawConstants.imlNormal)

        ' A zero device handle draws nothing.
        If hDC = 0 Then
            Return
        End If

        ' Drawing works on a copy, so making colours transparent never changes the stored picture.
        Dim bmp As New Bitmap(Me.Picture)
        Dim imageAttr As ImageAttributes
        Dim remap As ColorMap
        Dim bmpGraphics As Graphics
        Dim pageUnit As GraphicsUnit = GraphicsUnit.Pixel

        ' With UseMaskColor off, the copy is drawn as it is, whatever Style is given.
        If Me.Collection.ParentControl.UseMaskColor Then
            ' Prepare the image to have its mask color as expected (if necessary)
            If Style = ImageDrawConstants.imlTransparent Then
                bmp.MakeTransparent(Me.Collection.ParentControl.MaskColor)
            ElseIf Style = ImageDrawConstants.imlNormal Then
                ' For the normal style, mask-coloured pixels are redrawn with the image list's
                ' BackColor through a one-entry colour remap table.
                imageAttr = New ImageAttributes
                remap = New ColorMap()
                remap.OldColor = Me.Collection.ParentControl.MaskColor
                remap.NewColor = Me.Collection.ParentControl.BackColor
                imageAttr.SetRemapTable(New ColorMap() {remap})

                Using imageGraphics As Graphics = Graphics.FromImage(bmp)
                    imageGraphics.DrawImage(Me.Picture, New Rectangle(0, 0, bmp.Width, bmp.Height), _
                                          0, 0, bmp.Width, bmp.Height, pageUnit, imageAttr)
                End Using
                imageAttr.Dispose()

            Else
                ' Raised only when masking is on; imlSelected and imlFocus are accepted unchanged
                ' when UseMaskColor is False.
                VB6Errors.UnsupportedMember("O método Draw method não suporta os valores imlSelected e imlFocus para o parâmetro Style.")
            End If
        End If

        Dim VB6Control As IVB6ControlContainer = DirectCast(Me.Collection.ParentControl.ParentForm, IVB6ControlContainer)

        ' A graphics context is taken from the parent form around the unit conversion and released
        ' straight after it.
        bmpGraphics = VB6Control.AllocateGraphics(Nothing)
        ' X and Y arrive in the form's scale units and are turned into pixels before drawing.
        X = VB6Control.ToPixelsX(X, False)
        Y = VB6Control.ToPixelsY(Y, False, False)
        VB6Control.ReleaseGraphics(bmpGraphics)

        ' The copy is drawn straight onto the caller's device context at the converted point; the
        ' copy is disposed afterwards.
        Using hdcGraphics As Graphics = Graphics.FromHdc(New IntPtr(hDC))
            hdcGraphics.DrawImage(bmp, X, Y)
        End Using
        bmp.Dispose()
    End Sub

    Public Function ExtractIcon() As Image

        Dim VB6ImageListObj As VB6ImageList = Me.Collection.ParentControl
        ' Scales the picture to the list's ImageWidth by ImageHeight into a new bitmap that the
        ' caller owns.
        Dim bmp As New Bitmap(Me.Picture, CInt(VB6ImageListObj.ImageWidth), CInt(VB6ImageListObj.ImageHeight))

        If VB6ImageListObj.UseMaskColor Then
            bmp.MakeTransparent(VB6ImageListObj.MaskColor)
        End If
        Return bmp
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6ListImage) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ListImage)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListImage
        Return VB6Variant.ConvertToType(Of VB6ListImage)(var)
    End Operator

    Public Overrides ReadOnly Property Index() As Int16
        Get
            Return Me.Collection.GetItemIndex(Me)
        End Get
    End Property

    Public Overrides Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value

            ' The .NET image list is 0-based: an item at Index 2 renames the key of image 1.
            Dim itemIndex As Integer = Me.Index
            ' At construction Index may not be above zero yet, so only the field changes;
            ' VB6ListImages.Add reassigns Key after listing the item.
            If itemIndex > 0 Then
                Me.Collection.ParentControl.ImageList.Images.SetKeyName(itemIndex - 1, value)
            End If
        End Set
    End Property

    Public ReadOnly Property Picture() As Image
        Get
            Return If(_picture IsNot Nothing, _picture, Me.Object)
        End Get
    End Property

    Public Property Tag As Object
        Get
            Return _Tag
        End Get
        Set(ByVal value As Object)
            _Tag = value
        End Set
    End Property

End Class

''' <summary>
''' Classe <see cref="VB6ListImages">VB6ListImages</see> representa a coleção de objetos <see cref="VB6ListImage">VB6ListImage</see>.
''' </summary>
<VB6Object("MSComctlLib.ListImages", DefaultMember:="Item")> _
Public Class VB6ListImages
    Inherits VB6ControlItemCollectionBase(Of VB6ImageList, VB6ListImage, _
                                                ImageList.ImageCollection, Image)

    ' ------------------------------------------------------- Constructor

    Friend Sub New(ByVal imageList As VB6ImageList)
        ' No .NET collection is passed to the base; positions are mirrored into
        ' ParentControl.ImageList by the Add methods.
        MyBase.New(imageList, Nothing, 1)
    End Sub

#Region "Methods"

    Friend Sub Add(ByVal vb6item As VB6ListImage)
        ' add the item to all tables
        Me.ItemList.Add(vb6item)
        ' An identical picture maps to the first wrapper registered for it.
        If Not Me.ItemTable.ContainsKey(vb6item.Picture) Then
            Me.ItemTable.Add(vb6item.Picture, vb6item)
        End If
        If Not String.IsNullOrEmpty(vb6item.Key) Then
            Me.ItemDict.Add(vb6item.Key, vb6item)

            ' this rejiggers the key in the underlying control
            vb6item.Key = vb6item.Key
        End If
    End Sub

    Public Function Add(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing, Optional ByVal picture As Image = Nothing) As VB6ListImage
        Me.OnAddItem(index, key)
        Dim vb6item As New VB6ListImage(picture, Me, key)
        ' add the item to the collection
        If index = -1 OrElse index = Me.ItemList.Count + 1 Then
            Me.ItemList.Add(vb6item)
        ElseIf index >= 1 AndAlso index <= Me.ItemList.Count Then
            Me.ItemList.Insert(index - 1, vb6item)
        Else
            Err.Raise(35600, , "Index out of bounds")
        End If

        ' add to the underlying control
        If key IsNot Nothing Then
            Me.ParentControl.ImageList.Images.Add(key, picture)
        Else
            Me.ParentControl.ImageList.Images.Add(picture)
        End If
        ' move the images from the insert position onwards behind the new one, so positions match
        If index >= 1 AndAlso index < Me.ItemList.Count Then
            For i As Integer = index - 1 To Me.ItemList.Count - 2
                Dim movedKey As String = Me.ParentControl.ImageList.Images.Keys(index - 1)
                Me.ParentControl.ImageList.Images.RemoveAt(index - 1)
                Me.ParentControl.ImageList.Images.Add(movedKey, Me.ItemList(i + 1).Picture)
            Next
        End If

        ' the item was successfully added to the underlying control, add it to the other tables
        If key IsNot Nothing Then
            ' Keys go into ItemDict only after the .NET image list accepted the image.
            Me.ItemDict.Add(key, vb6item)
        End If
        If Not Me.ItemTable.ContainsKey(picture) Then
            Me.ItemTable.Add(picture, vb6item)
        End If

        Return vb6item
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6ListImages) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ListImages)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListImages
        Return VB6Variant.ConvertToType(Of VB6ListImages)(var)
    End Operator

#End Region


End Class
