''' <summary>
''' Wraps a ToolStripItem as one toolbar button in its Buttons collection and maps caption, image,
''' pressed state and size onto the item. Sizes are converted from pixels through the parent
''' toolbar. Index and Key go through the collection. Pressing a group-style button through Value
''' unpresses neighbouring group buttons. Drop-down items get their menu collection at construction,
''' and other buttons create it on first access to ButtonMenus.
''' </summary>
<VB6Object("MSComctlLib.Button", _
    IgnoreMembers:="NumButtonMenus|ToolTipText", _
    DefaultMember:="Caption", _
    DefaultPropertyValues:="ForeColor=&H80000012")> _
Public Class VB6Button
    Inherits VB6ControlItemBase(Of VB6Buttons, ToolStripItem)

    Private _buttonMenus As VB6ButtonMenus
    Private _description As String = ""
    Private _key As String = ""
    Private _style As MSComctlLib.ButtonStyleConstants

    Friend Sub New(ByVal item As ToolStripItem, ByVal collection As VB6Buttons)

        MyBase.New(item, collection)
        ' Only a ToolStripDropDownButton gets its menus here, and ButtonMenus creates them lazily
        ' for any other item type.
        If item.GetType Is GetType(ToolStripDropDownButton) Then _buttonMenus = New VB6ButtonMenus(Me)
        item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
    End Sub

    Public Shared Widening Operator CType(ByVal obj As VB6Button) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Button
        Return VB6Variant.ConvertToType(Of VB6Button)(var)
    End Operator

    Public ReadOnly Property ButtonMenus() As VB6ButtonMenus
        Get
            ' For a button that is not a drop-down, the new collection is backed by Nothing,
            ' because GetObjectDropDownItems finds no drop-down items.
            If _buttonMenus Is Nothing Then _buttonMenus = New VB6ButtonMenus(Me)
            Return _buttonMenus
        End Get
    End Property


    Public Property Caption() As String
        Get
            Return [Object].Text
        End Get
        Set(ByVal value As String)
            [Object].Text = VB6Support.FixNullString0(value)
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return [Object].Enabled
        End Get
        Set(ByVal value As Boolean)
            [Object].Enabled = value
        End Set
    End Property

    Public ReadOnly Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Collection.ParentControl, [Object].Height, True, False)
        End Get
    End Property

    Public Property Image() As Object
        Get
            ' ImageIndex is 0-based and the exposed value is 1-based, so ImageIndex 2 reads as 3.
            ' With no index set, the key is returned instead.
            If [Object].ImageIndex >= 0 Then Return [Object].ImageIndex + 1

            Return [Object].ImageKey
        End Get
        Set(ByVal value As Object)
            ' The value is checked against the parent's ImageList before assignment. The last
            ' argument is False while the parent is initializing.
            VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, value, Not Collection.ParentControl.ObjectIsInitializing())

            If TypeOf value Is String Then
                [Object].ImageKey = CStr(value)
            Else
                ' A numeric image is shifted to 0-based, so 3 becomes ImageIndex 2. Strings are
                ' stored as ImageKey instead.
                [Object].ImageIndex = CInt(value) - 1
            End If
        End Set
    End Property

    Public Property ImageKey() As String
        Get
            Return [Object].ImageKey
        End Get
        Set(ByVal value As String)
            [Object].ImageKey = value
        End Set
    End Property

    Public Overrides ReadOnly Property Index() As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    Public Overrides Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            ' The stored key is whatever ChangeItemKey returns, so the collection decides the
            ' final key.
            _key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    Public Property Left() As Single
        Get
            Dim result As Single = 0
            ' Left is the sum of the widths of the buttons before this one. For example, Index 3
            ' after widths 20 and 30 gives 50, and Index 1 gives 0.
            For i = 1 To Index - 1
                result += Collection(i).Width
            Next
            Return result
        End Get
        Set(ByVal value As Single)
            VB6Errors.ReadOnlyProperty(Nothing)
        End Set
    End Property

    Public Property MixedState() As Boolean
        Get
            ' Only a ToolStripButton has a mixed state. Other item types read False and ignore the
            ' setter.
            Dim button As ToolStripButton = If(TypeOf [Object] Is ToolStripButton, CType([Object], ToolStripButton), Nothing)
            Return If(button Is Nothing, False, button.CheckState = CheckState.Indeterminate)
        End Get
        Set(ByVal value As Boolean)
            Dim button As ToolStripButton = If(TypeOf [Object] Is ToolStripButton, CType([Object], ToolStripButton), Nothing)
            If button IsNot Nothing Then
                If value Then
                    button.CheckState = CheckState.Indeterminate
                Else
                    ' Clearing the mixed state restores Checked or Unchecked from the button's
                    ' Checked flag.
                    button.CheckState = If(button.Checked, CheckState.Checked, CheckState.Unchecked)
                End If
            End If
        End Set
    End Property

    Public Property Style() As MSComctlLib.ButtonStyleConstants
        Get
            Return _style
        End Get
        Set(ByVal value As MSComctlLib.ButtonStyleConstants)
            _style = value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return [Object].Tag
        End Get
        Set(ByVal value As Object)
            [Object].Tag = value
        End Set
    End Property

    Public Property ToolTipText() As String
        Get
            Return [Object].ToolTipText
        End Get
        Set(ByVal value As String)
            [Object].ToolTipText = value
        End Set
    End Property

    Public Property Top() As Single
        Get
            ' Top returns a fixed value regardless of the item's position, and setting it raises
            ' the read-only error.
            Return 30.04735F
        End Get
        Set(ByVal value As Single)
            VB6Errors.ReadOnlyProperty(Nothing)
        End Set
    End Property

    Public Property Value() As MSComctlLib.ValueConstants
        Get
            Dim button As ToolStripButton = If(TypeOf [Object] Is ToolStripButton, CType([Object], ToolStripButton), Nothing)
            If button IsNot Nothing AndAlso button.Checked Then Return MSComctlLib.ValueConstants.tbrPressed
            Return MSComctlLib.ValueConstants.tbrUnpressed
        End Get
        Set(ByVal value As MSComctlLib.ValueConstants)
            Dim button As ToolStripButton = If(TypeOf [Object] Is ToolStripButton, CType([Object], ToolStripButton), Nothing)
            ' Only a ToolStripButton holds a pressed state, so other item types ignore the
            ' assignment.
            If button Is Nothing Then Return
            button.Checked = (value = MSComctlLib.ValueConstants.tbrPressed)
            ' Each walk outward stops at the first button whose style is not tbrButtonGroup. For
            ' example, with styles group, group, default, group and button 2 pressed, only button
            ' 1 is unpressed. Each neighbour is set to unpressed, which does not meet this
            ' condition, so the setter does not cascade further.
            If Style = MSComctlLib.ButtonStyleConstants.tbrButtonGroup AndAlso value = MSComctlLib.ValueConstants.tbrPressed Then
                ' Set all of the other members of the button group to unpressed
                For i = Index - 1 To 1 Step -1
                    Dim b As VB6Button = Collection(i)
                    If b.Style <> MSComctlLib.ButtonStyleConstants.tbrButtonGroup Then Exit For
                    b.Value = MSComctlLib.ValueConstants.tbrUnpressed
                Next
                ' The upper bound is Count inclusive because the collection is indexed from 1.
                For i = Index + 1 To Collection.Count
                    Dim b As VB6Button = Collection(i)
                    If b.Style <> MSComctlLib.ButtonStyleConstants.tbrButtonGroup Then Exit For
                    b.Value = MSComctlLib.ValueConstants.tbrUnpressed
                Next
            End If

        End Set
    End Property


    Public Property Visible() As Boolean
        Get
            Return [Object].Visible
        End Get
        Set(ByVal value As Boolean)
            [Object].Visible = value
        End Set
    End Property

    Public ReadOnly Property Width() As Single
        Get
            ' Width is the item's pixel width converted to the parent toolbar's scale.
            Return VB6Utils.FromPixelX(Collection.ParentControl, [Object].Width, True)
        End Get
    End Property

End Class
