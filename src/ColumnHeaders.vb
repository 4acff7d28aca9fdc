' Wraps Windows Forms ListView column headers in a VB6-style object model. VB6ColumnHeaders builds
' each header on the parent ListView's Columns collection, then creates a VB6ColumnHeader wrapper
' bound to both the header and the collection. The wrapper's properties read and write the
' underlying header directly, converting 0-based Windows Forms positions to 1-based VB6 ones and
' pixel widths to VB6 units. Index, Left and SubItemIndex are recomputed from the collection on
' every read, so they follow later inserts and removals.
Imports System.Windows.Forms
Imports VBLibrary.MSComctlLib
Imports System.Drawing

' *********************************************************************************
'  VB6ColumnHeader class
' *********************************************************************************
<VB6ObjectAttribute("MSComctlLib.ColumnHeader", DefaultMember:="Text")> _
Public Class VB6ColumnHeader
    Inherits VB6ControlItemBase(Of VB6ColumnHeaders, ColumnHeader)

    ' the Name of this object (used to implement the Key property)
    Dim _key As String = ""

    Friend Sub New(ByVal item As ColumnHeader, ByVal collection As VB6ColumnHeaders)
        MyBase.New(item, collection)
        ' save the current content of the Tag property and initialize the VB6 one
        item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
    End Sub

    ''' <summary>
    ''' Lets a header be stored in and read back from a VB6Variant through the generic
    ''' ConvertFromType and ConvertToType helpers.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6ColumnHeader) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ColumnHeader)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ColumnHeader
        Return VB6Variant.ConvertToType(Of VB6ColumnHeader)(var)
    End Operator

    Public Property Alignment() As MSComctlLib.ListColumnAlignmentConstants
        Get
            ' Only Left and Right are matched explicitly, so Center or any other TextAlign is
            ' reported as lvwColumnCenter.
            Select Case Me.Object.TextAlign
                Case System.Windows.Forms.HorizontalAlignment.Left
                    Return ListColumnAlignmentConstants.lvwColumnLeft
                Case System.Windows.Forms.HorizontalAlignment.Right
                    Return ListColumnAlignmentConstants.lvwColumnRight
                Case Else
                    Return ListColumnAlignmentConstants.lvwColumnCenter
            End Select
        End Get
        Set(ByVal value As MSComctlLib.ListColumnAlignmentConstants)
            ' A value outside the three constants raises through InvalidPropertyValue and leaves
            ' TextAlign unchanged.
            Select Case value
                Case ListColumnAlignmentConstants.lvwColumnLeft
                    Me.Object.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                Case ListColumnAlignmentConstants.lvwColumnRight
                    Me.Object.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
                Case ListColumnAlignmentConstants.lvwColumnCenter
                    Me.Object.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
                Case Else
                    InvalidPropertyValue()
            End Select
        End Set
    End Property

    Public Property Icon() As Object
        Get
            ' ImageIndex is 0-based and VB6 is 1-based, so ImageIndex 2 reads as 3. A negative
            ' ImageIndex means no index is set, and the key is returned instead.
            If Me.Object.ImageIndex >= 0 Then
                Return Me.Object.ImageIndex + 1
            Else
                Return Me.Object.ImageKey
            End If
        End Get
        Set(ByVal value As Object)
            ' When the parent has header icons disabled, the assignment is silently ignored. The
            ' check runs against the parent's SmallIcons, with a flag that is False while the
            ' parent is initializing.
            If Me.Collection.ParentControl.ColumnHeaderIconsEnabled Then
                ' it might raise an exception, so do it before we change the control's value
                VB6ImageList.CheckImageIndex(Collection.ParentControl.SmallIcons, value, Not Me.Collection.ParentControl.ObjectIsInitializing())
                ' if we get here, we're OK
                If TypeOf value Is String Then
                    Me.Object.ImageKey = CStr(value)
                Else
                    ' Numeric values are 1-based: Icon = 1 stores ImageIndex 0.
                    Me.Object.ImageIndex = CInt(value) - 1
                End If
            End If
        End Set
    End Property

    Public Property ImageKey() As String
        Get
            Return Me.Object.ImageKey
        End Get
        Set(ByVal value As String)
            Me.Object.ImageKey = value
        End Set
    End Property

    ' the position of this object in the Collection
    Public Overrides ReadOnly Property Index() As Short
        Get
            ' Not cached: the position is looked up in the collection on each read.
            Return Me.Collection.GetItemIndex(Me)
        End Get
    End Property

    ' the name of this object
    Public Overrides Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            ' The collection validates the new key and returns the value to keep, so _key holds
            ' what the collection accepted.
            _key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    Public Property Left() As Single
        Get
            ' Sums the widths in collection order (Index), not display order (Position). With
            ' widths 100 and 80, the third column reports Left = 180, and the first column reports
            ' 0 because the loop is empty.
            Dim sum As Single = 0
            ' sum the widths of all the preceding columns
            For i As Integer = 1 To Me.Index - 1
                sum += Collection(i).Width
            Next
            Return sum
        End Get
        Set(ByVal value As Single)
            ' Assignment always raises through ReadOnlyProperty.
            ReadOnlyProperty()
        End Set
    End Property

    Public Property Position() As Short
        Get
            ' DisplayIndex is 0-based, so DisplayIndex 0 reads as Position 1, and setting Position
            ' 3 stores DisplayIndex 2.
            Return CShort(Me.Object.DisplayIndex + 1)
        End Get
        Set(ByVal value As Short)
            Me.Object.DisplayIndex = value - 1
        End Set
    End Property

    Public ReadOnly Property SubItemIndex() As Short
        Get
            ' The first column gives 0 and the second gives 1, one less than Index.
            Return CShort(Me.Index - 1)
        End Get
    End Property

    Public Property Tag() As Object
        Get
            Return Me.Object.Tag
        End Get
        Set(ByVal value As Object)
            Me.Object.Tag = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return Me.Object.Text
        End Get
        Set(ByVal value As String)
            ' The value goes through FixNullString before it reaches the header's Text.
            Me.Object.Text = FixNullString(value)
        End Set
    End Property

    Public Property Width() As Single
        Get
            ' The header stores pixels. Both directions convert through the parent control's
            ' scale, so Width reads back in the same units it was set in.
            Return VB6Utils.FromPixelX(Me.Collection.ParentControl, Me.Object.Width, True)
        End Get
        Set(ByVal value As Single)
            Me.Object.Width = VB6Utils.ToPixelX(Me.Collection.ParentControl, value, True)
        End Set
    End Property

End Class

' *********************************************************************************
'  VB6ColumnHeaders collection
' *********************************************************************************

<VB6ObjectAttribute("MSComctlLib.ColumnHeaders", DefaultMember:="Item")> _
Public Class VB6ColumnHeaders
    Inherits VB6ControlItemCollectionBase(Of VB6ListView, VB6ColumnHeader, ListView.ColumnHeaderCollection, ColumnHeader)

    Friend Sub New(ByVal control As VB6ListView)
        ' Passes 1 as the base index, which Add later subtracts to turn VB6 positions into 0-based
        ' ones.
        MyBase.New(control, control.ListView.Columns, 1)
    End Sub

    ''' <summary>
    ''' Registers a header without adding it to the ListView's Columns. Only the wrapper list and
    ''' the header-to-wrapper table are updated, appending at the end.
    ''' </summary>
    Friend Overloads Function Add(ByVal item As ColumnHeader) As VB6ColumnHeader
        ' create a new VB6ColumnHeader object and add it to the collections
        Dim newCol As New VB6ColumnHeader(item, Me)
        ItemList.Add(newCol)
        ItemTable.Add(item, newCol)
        ' return the VB6 object
        Return newCol
    End Function

    Public Overloads Function Add( _
        Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing, Optional ByVal text As String = Nothing, _
        Optional ByVal width As Single = -1, Optional ByVal alignment As Integer = 0, _
        Optional ByVal icon As Object = 0) As VB6ColumnHeader
        ' Called before any change, so a rejected index or key leaves the ListView untouched.
        Call OnAddItem(index, key)

        ' raise an exception if icon has the wrong type
        icon = VB6Utils.ConvertImageListIndex(icon, True)

        ' necessary because System.Windows.Forms.ColumnHeader ignores empty strings
        Dim ch As New System.Windows.Forms.ColumnHeader
        ch.Text = ""
        ' The default of -1, or any negative width, keeps the Windows Forms default width.
        If width >= 0 Then
            ' System.Windows.Forms.ColumnHeader.Width is in pixels
            ch.Width = VB6Utils.ToPixelX(Me.ParentControl, width, True)
        End If
        ' -1 appends. Otherwise the 1-based position is made 0-based, so index 2 inserts at
        ' Columns position 1.
        If index = -1 Then
            Collection.Add(ch)
        Else
            ' value is 1-based, so we must convert it to 0-based 
            Collection.Insert(index - BaseIndex, ch)
        End If
        ' create the VB6 object
        Dim vb6ch As New VB6ColumnHeader(ch, Me)
        ' Text, key and icon are applied only when supplied, after the header is already in the
        ' ListView. Alignment is applied only when greater than zero, so 0 keeps the header's
        ' default.
        If text IsNot Nothing Then vb6ch.Text = text
        If key IsNot Nothing Then vb6ch.Key = key
        If icon IsNot Nothing Then vb6ch.Icon = icon
        If alignment > 0 Then vb6ch.Alignment = CType(alignment, ListColumnAlignmentConstants)

        ' update collection indices and return
        UpdateTables(index, ch, vb6ch)
        Return vb6ch
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6ColumnHeaders) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ColumnHeaders)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ColumnHeaders
        Return VB6Variant.ConvertToType(Of VB6ColumnHeaders)(var)
    End Operator
End Class
