' Wraps WinForms TabPage objects and the tab strip's page collection in a 1-based, key-addressable
' tab object model with VB6-style properties. VB6Tab adapts one TabPage. It forwards text, image,
' tooltip and tag to the page and derives its position and size from the parent control's tab
' rectangles. VB6Tabs creates the wrappers and passes each one to UpdateTables. It also hooks or
' unhooks each wrapper's events on the parent control through RegisterItemEvents. Remove and Clear
' unregister events before any page is taken away.
Imports System
Imports System.Linq
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices

<VB6Object("MSComctlLib.Tab", DefaultMember:="Caption")>
Public Class VB6Tab
    Inherits VB6ControlItemBase(Of VB6Tabs, TabPage)

    ''' <summary>
    ''' Changed only through the Key setter, which stores whatever ChangeItemKey returns; starts
    ''' empty.
    ''' </summary>
    Private _key As String = ""

    ' *** PRIVATE CODE ***

    Friend Sub New(ByVal item As TabPage, ByVal collection As VB6Tabs)
        MyBase.New(item, collection)
        ' Replaces the page's existing Tag with the result of SplitAssignTagProperty applied to
        ' this wrapper and that Tag.
        item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
    End Sub

    Public Shared Widening Operator CType(ByVal obj As VB6Tab) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Tab)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Tab
        Return VB6Variant.ConvertToType(Of VB6Tab)(var)
    End Operator


    ' *** PUBLIC INTERFACE ***

    Public Overloads Property Caption() As String
        Get
            Return [Object].Text
        End Get
        Set(ByVal value As String)
            ' Null captions are normalized first; ampersand filtering is skipped while the parent
            ' control is initializing, so captions set during load are stored as given.
            value = VB6Support.FixNullString0(value)
            If Not Collection.ParentControl.ObjectIsInitializing Then
                value = Functions.FilterAmpersands(value)
            End If
            [Object].Text = value
        End Set
    End Property

    Public Property Height() As Single
        Get
            With Collection.ParentControl
                ' Index is 1-based but GetTabRect is 0-based, hence Index - 1; vertical padding is
                ' added twice, once per side, before the pixel height is converted.
                Return VB6Utils.FromPixelY(Me.Collection.ParentControl, .GetTabRect(Index - 1).Height + .Padding.Y * 2, True, False)
            End With
        End Get
        Set(ByVal value As Single)
            VB6Errors.ReadOnlyProperty()
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.TabStrip_HighLighted)>
    <Obsolete("A propriedade HighLighted não é suportada e sempre retorna False. Atribuir True dispara uma exceção.")>
    Public Overloads Property HighLighted() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                VB6Errors.UnsupportedMember("A propriedade HighLighted não é suportada e sempre retorna False. Atribuir True dispara uma exceção.")
            End If
        End Set
    End Property

    Public Overloads Property Image As Object
        Get
            ' A stored index is reported 1-based, e.g. ImageIndex 0 returns 1; a negative index
            ' means no index is set, so the key is returned instead.
            If [Object].ImageIndex >= 0 Then
                ' note: in VB6 first image has index 1, so we "emulate" this behaviour
                Return [Object].ImageIndex + 1
            Else
                Return [Object].ImageKey
            End If
        End Get
        Set(ByVal value As Object)
            ' Errors are raised only when the control is not initializing; a String is taken as a
            ' key, anything else goes through CInt and is shifted to 0-based, so Image = 3 sets
            ' ImageIndex 2.
            VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, value, Not Collection.ParentControl.ObjectIsInitializing)
            If TypeOf value Is String Then
                [Object].ImageKey = CStr(value)
            Else
                ' note: in VB6 first image has index 1, so emulate this behaviour
                [Object].ImageIndex = CInt(value) - 1
            End If
        End Set
    End Property

    Public Overloads Property ImageKey() As String
        Get
            Return [Object].ImageKey
        End Get
        Set(ByVal value As String)
            [Object].ImageKey = value
        End Set
    End Property

    Public Overrides ReadOnly Property Index As Short
        Get
            ' Looked up from the collection on every read, so it follows later inserts and
            ' removals.
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    Public Overrides Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    Public Property Left() As Single
        Get
            With Collection.ParentControl
                ' The tab rectangle's pixel offset is converted and added to the control's own
                ' Left, giving a position in the container's coordinates.
                Return .Left + VB6Utils.FromPixelX(Me.Collection.ParentControl, .GetTabRect(Index - 1).Left, False)
            End With
        End Get
        Set(ByVal value As Single)
            VB6Errors.ReadOnlyProperty()
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            ' Reference comparison; setting False below does nothing, because only selecting a tab
            ' is supported.
            Return Collection.ParentControl.SelectedItem Is CType(Me, VB6Tab)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Collection.ParentControl.SelectedItem = Me
            End If
        End Set
    End Property

    Public Overloads Property Tag() As Object
        Get
            Return [Object].Tag
        End Get
        Set(ByVal value As Object)
            [Object].Tag = value
        End Set
    End Property

    Public Overloads Property ToolTipText() As String
        Get
            Return [Object].ToolTipText
        End Get
        Set(ByVal value As String)
            [Object].ToolTipText = value
        End Set
    End Property

    Public Property Top() As Single
        Get
            With Collection.ParentControl
                ' Same scheme as Left: converted pixel offset plus the control's Top.
                Return .Top + VB6Utils.FromPixelY(Me.Collection.ParentControl, .GetTabRect(Index - 1).Top, False, False)
            End With
        End Get
        Set(ByVal value As Single)
            VB6Errors.ReadOnlyProperty()
        End Set
    End Property

    Public Property Width() As Single
        Get
            With Collection.ParentControl
                ' Horizontal padding is counted on both sides, like Height.
                Return VB6Utils.FromPixelX(Me.Collection.ParentControl, .GetTabRect(Index - 1).Width + .Padding.X * 2, False)
            End With
        End Get
        Set(ByVal value As Single)
            VB6Errors.ReadOnlyProperty()
        End Set
    End Property

End Class

<VB6Object("MSComctlLib.Tabs", DefaultMember:="Item")>
Public Class VB6Tabs
    Inherits VB6ControlItemCollectionBase(Of VB6TabStrip, VB6Tab, TabControl.TabPageCollection, TabPage)

    ' *** PRIVATE CODE ***

    Friend Sub New(ByVal control As VB6TabStrip)
        ' Base index 1 makes public indexes start at 1.
        MyBase.New(control, control.TabPages, 1)
    End Sub
    ''' <summary>
    ''' Wraps a page that is already in the control rather than inserting one, records it at the end
    ''' position (-1) and hooks its events.
    ''' </summary>
    Friend Overloads Function Add(ByVal item As TabPage) As VB6Tab
        Add = New VB6Tab(item, Me)
        UpdateTables(-1, item, Add)
        ParentControl.RegisterItemEvents(Add, True)
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6Tabs) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Tabs)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Tabs
        Return VB6Variant.ConvertToType(Of VB6Tabs)(var)
    End Operator

    ' *** PUBLIC INTERFACE ***

    Public Overloads Function Add(
     Optional ByVal index As Integer = -1,
     Optional ByVal key As String = Nothing,
     Optional ByVal caption As String = Nothing,
     Optional ByVal image As Object = 0) As VB6Tab

        ' Receives the requested index and key before any page is created.
        OnAddItem(index, key)
        With ParentControl
            .ImageList = .ImageList
            ' The image argument is passed through ConvertImageListIndex before being applied to
            ' the new tab.
            image = VB6Utils.ConvertImageListIndex(image, True)
            Dim newTab As New TabPage()
            ' A SelectedIndex of -1, meaning no selection, is clamped to 0.
            Dim previousSelectedIndex As Integer = Math.Max(.SelectedIndex, 0)
            If index = -1 Then
                Me.Collection.Add(newTab)
            Else
                ' The 1-based index is converted, so index 1 inserts at position 0.
                Me.Collection.Insert(index - BaseIndex, newTab)
            End If
            If .SelectedIndex <> previousSelectedIndex Then
                ' Add causes a SelectTab; restore the original selection
                .IgnoreClickEvents = True
                .SelectedIndex = previousSelectedIndex
                .IgnoreClickEvents = False
            End If

            Add = New VB6Tab(newTab, Me)
            ' Caption and key are applied only when supplied, and only after the wrapper exists,
            ' because both setters go through the wrapper and its collection.
            If caption IsNot Nothing Then
                Add.Caption = caption
            End If
            If key IsNot Nothing Then
                Add.Key = key
            End If
            If image IsNot Nothing Then
                Add.Image = image
            End If

            ' Receives the requested index (-1 for append) once the wrapper is fully configured.
            UpdateTables(index, newTab, Add)
            .RegisterItemEvents(Add, True)
        End With
    End Function

    Public Overrides Sub Clear()
        ' Every wrapper is unhooked before the base class empties the collection.
        For Each item As VB6Tab In ItemList
            ParentControl.RegisterItemEvents(item, False)
        Next

        MyBase.Clear()
    End Sub

    Public Overrides Sub Remove(ByVal indexOrKey As Object)
        ' The item is resolved before removal so its events can still be unhooked.
        Dim item As VB6Tab = FindItem(indexOrKey, False)
        ParentControl.RegisterItemEvents(item, False)
        Try
            ParentControl.IgnoreClickEvents = True
            MyBase.Remove(indexOrKey)
        Finally
            ' Reset in Finally so click events resume even if the base Remove throws.
            ParentControl.IgnoreClickEvents = False
        End Try
    End Sub

End Class
