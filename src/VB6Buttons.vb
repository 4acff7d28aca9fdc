''' <summary>
''' Holds the buttons of a toolbar over its ToolStrip items, indexed from 1. It keeps wrapper
''' tables, image mask colour and event registration with the toolbar in step with the items. Public
''' Add checks the image first, then lets the toolbar create an item for the style. Next it inserts
''' the item, sets caption, key, image and style on the wrapper, and applies text alignment and
''' width. Only after that does it record the item and register events.
''' </summary>
<VB6Object("MSComctlLib.Buttons", _
    DefaultMember:="Item")> _
Public Class VB6Buttons
    Inherits VB6ControlItemCollectionBase(Of VB6Toolbar, VB6Button, ToolStripItemCollection, ToolStripItem)

    Friend Sub New(ByVal toolbar As VB6Toolbar)
        MyBase.New(toolbar, toolbar.ToolStrip.Items, 1)
    End Sub

    ''' <summary>
    ''' Wraps an item already present in the ToolStrip, records it at the end, applies the mask
    ''' colour and registers events.
    ''' </summary>
    Friend Function Add(ByVal item As ToolStripItem) As VB6Button
        Dim b As New VB6Button(item, Me)
        UpdateTables(-1, item, b)
        If ParentControl.ImageList IsNot Nothing AndAlso ParentControl.ImageList.UseMaskColor Then
            item.ImageTransparentColor = ParentControl.ImageList.MaskColor
        End If
        ParentControl.RegisterItemEvents(b, True)
        Return b
    End Function

    Public Function Add(
            Optional ByVal index As Integer = -1,
            Optional ByVal key As String = Nothing,
            Optional ByVal text As String = Nothing,
            Optional ByVal style As MSComctlLib.ButtonStyleConstants = MSComctlLib.ButtonStyleConstants.tbrDefault,
            Optional ByVal image As Object = 0) As VB6Button

        OnAddItem(index, key)

        ParentControl.ImageList = ParentControl.ImageList
        ' The default image 0 also goes through conversion and the ImageList check before any item
        ' is created.
        image = VB6Utils.ConvertImageListIndex(image, True)
        VB6ImageList.CheckImageIndex(ParentControl.ImageList, image, Not ParentControl.ObjectIsInitializing())

        ' The toolbar picks the ToolStripItem type from the style.
        Dim item As ToolStripItem = ParentControl.CreateToolStripItem(style)

        If index = -1 Then
            Collection.Add(item)
        Else
            ' The 1-based index is shifted by BaseIndex, so index 3 inserts at position 2.
            Collection.Insert(index - BaseIndex, item)
        End If

        Dim m As New VB6Button(item, Me)
        If text IsNot Nothing Then m.Caption = text
        If key IsNot Nothing Then m.Key = key
        ' Caption, key and image are set only when supplied. An image converted to Nothing is
        ' skipped.
        If image IsNot Nothing Then m.Image = image
        m.Style = style

        ' Bottom alignment puts the image above centred text. Every other alignment puts the image
        ' before right-aligned text.
        If ParentControl.TextAlignment = MSComctlLib.ToolbarTextAlignConstants.tbrTextAlignBottom Then
            item.TextImageRelation = TextImageRelation.ImageAboveText
            item.TextAlign = ContentAlignment.BottomCenter
        Else
            item.TextImageRelation = TextImageRelation.ImageBeforeText
            item.TextAlign = ContentAlignment.MiddleRight
        End If

        ' Separators keep their own width, while other styles get the toolbar's ButtonWidth
        ' converted to pixels.
        If style <> MSComctlLib.ButtonStyleConstants.tbrSeparator Then item.Width = VB6Utils.ToPixelX(ParentControl, ParentControl.ButtonWidth, True)
        UpdateTables(index, item, m)
        If ParentControl.ImageList IsNot Nothing AndAlso ParentControl.ImageList.UseMaskColor Then
            item.ImageTransparentColor = ParentControl.ImageList.MaskColor
        End If
        ParentControl.RegisterItemEvents(m, True)
        Return m
    End Function

    Public Overrides Sub Clear()
        For Each b In ItemList
            ParentControl.RegisterItemEvents(b, False)
        Next
        MyBase.Clear()
    End Sub


    Friend Function GetButtonFromToolStripItem(ByVal item As ToolStripItem) As VB6Button
        Dim result As VB6Button = Nothing
        ' TryGetValue leaves result as Nothing for an item that has no wrapper.
        ItemTable.TryGetValue(item, result)
        Return result
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6Buttons) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Buttons
        Return VB6Variant.ConvertToType(Of VB6Buttons)(var)
    End Operator

    Public Overrides Sub Remove(indexOrKey As Object)
        ' The wrapper is found first so its events are unregistered before the base class removes
        ' it.
        Dim b As VB6Button = FindItem(indexOrKey, False)
        ParentControl.RegisterItemEvents(b, False)
        MyBase.Remove(indexOrKey)
    End Sub

End Class
