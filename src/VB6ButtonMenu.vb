''' <summary>
''' Wraps a ToolStripMenuItem as one entry in a drop-down button's menu. Enabled, Tag, Text and
''' Visible go straight to the item, while Index and Key go through the owning ButtonMenus
''' collection. Parent returns the button that owns that collection.
''' </summary>
<VB6Object("MSComctlLib.ButtonMenu", _
    DefaultMember:="Text")> _
Public Class VB6ButtonMenu
    Inherits VB6ControlItemBase(Of VB6ButtonMenus, ToolStripMenuItem)

    Private _key As String = ""

    Friend Sub New(ByVal item As ToolStripMenuItem, ByVal collection As VB6ButtonMenus)

        MyBase.New(item, collection)
        item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
    End Sub

    Public Shared Widening Operator CType(ByVal obj As VB6ButtonMenu) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ButtonMenu
        Return VB6Variant.ConvertToType(Of VB6ButtonMenu)(var)
    End Operator


    Public Property Enabled() As Boolean
        Get
            Return [Object].Enabled
        End Get
        Set(ByVal value As Boolean)
            [Object].Enabled = value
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
            ' The stored key is the value returned by ChangeItemKey, so the collection controls
            ' what is kept.
            _key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    Public ReadOnly Property Parent() As VB6Button
        Get
            Return Collection.ParentControl
        End Get
    End Property

    Public Property Tag() As Object
        Get
            Return [Object].Tag
        End Get
        Set(ByVal value As Object)
            [Object].Tag = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return [Object].Text
        End Get
        Set(ByVal value As String)
            [Object].Text = Functions.FixNullString(value)
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            ' Visible maps to Available, which holds the item's own setting. ToolStripItem.Visible
            ' would read False whenever the drop-down is not shown.
            Return [Object].Available
        End Get
        Set(ByVal value As Boolean)
            [Object].Available = value
        End Set
    End Property


End Class
