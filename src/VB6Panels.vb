' Wraps each ToolStripStatusLabel of a status strip in a VB6Panel object that exposes panel-style
' properties, converting between twips and pixels and mapping alignment, bevel and style enums
' onto label settings. VB6Panels owns the wrappers, creates labels on Add and keeps the parent
' status bar's event hooks and timer check in step with the item list. Width is managed centrally:
' AutoSize, MinWidth and Text changes, and every add or remove, end in SetPanelWidth, which
' recomputes one panel's width from its AutoSize mode. Panels cannot be added, removed or cleared
' while the parent bar is in simple style.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports VBLibrary.MSComctlLib

<VB6Object("MSComctlLib.Panel", DefaultMember:="Text", DefaultPropertyValues:="ForeColor=&H80000012")> _
Public Class VB6Panel
    Inherits VB6ControlItemBase(Of VB6Panels, Windows.Forms.ToolStripStatusLabel)

    ''' <summary>
    ''' Last AutoSize mode set, which SetPanelWidth reads.
    ''' </summary>
    Private _autoSize As PanelAutoSizeConstants
    Private _key As String = ""
    ''' <summary>
    ''' Minimum width kept in pixels; 98 matches the width Add gives new labels.
    ''' </summary>
    Private _minWidth As Integer = 98
    Private _style As PanelStyleConstants
    Private _text As String = ""

    ''' <summary>
    ''' Setting AutoSize here runs SetPanelWidth, so a new panel starts at MinWidth with label
    ''' spring and autosize off; the label's Tag is then replaced by whatever SplitAssignTagProperty
    ''' returns for the existing tag.
    ''' </summary>
    Friend Sub New(item As Windows.Forms.ToolStripStatusLabel, collection As VB6Panels)
        MyBase.New(item, collection)
        Me.AutoSize = PanelAutoSizeConstants.sbrNoAutoSize
        item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
    End Sub

    Public Shared Widening Operator CType(obj As VB6Panel) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Panel)(obj)
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) As VB6Panel
        Return VB6Variant.ConvertToType(Of VB6Panel)(var)
    End Operator

    ''' <summary>
    ''' Recomputes this panel's pixel width from its AutoSize mode and restores the strip's height
    ''' afterwards.
    ''' </summary>
    Friend Sub SetPanelWidth()
        ' For some reason, the status bar will sometimes change its
        ' height when an item's width is modified. Make sure that doesn't
        ' happen.
        Dim sbarHeight = Me.Object.Owner.Height

        Select Case Me.AutoSize
            Case PanelAutoSizeConstants.sbrNoAutoSize
                ' The panel is sized to its MinWidth.
                Me.Width = Me.MinWidth
            Case PanelAutoSizeConstants.sbrSpring
                ' Causes the panel to expand in width such that the control total equal to the client
                ' area's width. If more than one panel has its AutoSize property set to Spring, the
                ' widths approximate equal values.
                Me.Object.AutoSize = True
                ' Switching autosize on and straight off lets the strip lay out the spring width,
                ' then freezes it at that width.
                Me.Object.AutoSize = False
            Case PanelAutoSizeConstants.sbrContents
                ' Causes the panel to expand or shrink to accommodate the contents of the panel.
                ' This value can be used to automatically size the panel to accommodate its contents.
                Me.Object.AutoSize = True
                ' Width and MinWidth go through the same unit conversion, so the comparison is
                ' consistent; e.g. content measuring 60 px with MinWidth 98 px leaves the panel at
                ' 98 px.
                Dim newWidth = Me.Width
                If Me.Width < Me.MinWidth Then
                    newWidth = Me.MinWidth
                End If
                Me.Object.AutoSize = False
                Me.Width = newWidth
        End Select

        Me.Object.Owner.Height = sbarHeight
    End Sub

    Public Property Alignment As PanelAlignmentConstants
        Get
            ' Any left alignment reads as sbrLeft, any centre as sbrCenter, and every other value,
            ' including all right alignments, as sbrRight.
            Select Case Me.Object.TextAlign
                Case Drawing.ContentAlignment.TopLeft,
                     Drawing.ContentAlignment.MiddleLeft,
                     Drawing.ContentAlignment.BottomLeft
                    Return PanelAlignmentConstants.sbrLeft
                Case Drawing.ContentAlignment.BottomCenter,
                     Drawing.ContentAlignment.MiddleCenter,
                     Drawing.ContentAlignment.TopCenter
                    Return PanelAlignmentConstants.sbrCenter
                Case Else
                    Return PanelAlignmentConstants.sbrRight
            End Select
        End Get
        Set
            Select Case Value
                Case PanelAlignmentConstants.sbrLeft
                    Me.Object.TextAlign = Drawing.ContentAlignment.MiddleLeft
                    Me.Object.ImageAlign = Drawing.ContentAlignment.MiddleLeft
                    Me.Object.TextImageRelation = Windows.Forms.TextImageRelation.ImageBeforeText
                Case PanelAlignmentConstants.sbrCenter
                    Me.Object.TextAlign = Drawing.ContentAlignment.MiddleCenter
                    Me.Object.ImageAlign = Drawing.ContentAlignment.MiddleLeft
                    Me.Object.TextImageRelation = Windows.Forms.TextImageRelation.ImageBeforeText
                Case PanelAlignmentConstants.sbrRight
                    Me.Object.TextAlign = Drawing.ContentAlignment.MiddleRight
                    Me.Object.ImageAlign = Drawing.ContentAlignment.MiddleRight
                    ' Right alignment places the image after the text, so the picture sits at the
                    ' right edge.
                    Me.Object.TextImageRelation = Windows.Forms.TextImageRelation.TextBeforeImage
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    Public Property AutoSize As PanelAutoSizeConstants
        Get
            Return _autoSize
        End Get
        Set
            ' Only sbrSpring enables the label's Spring; sbrContents leaves it off and relies on
            ' SetPanelWidth's temporary autosize.
            Select Case Value
                Case PanelAutoSizeConstants.sbrNoAutoSize
                    ' AutoSize and Spring both have the effect of deferring to .NET for the width
                    Me.Object.AutoSize = False
                    Me.Object.Spring = False
                Case PanelAutoSizeConstants.sbrSpring
                    Me.Object.Spring = True
                Case PanelAutoSizeConstants.sbrContents
                    Me.Object.Spring = False
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            _autoSize = Value
            ' Width is applied immediately so the new mode takes effect without waiting for a
            ' later refresh.
            SetPanelWidth()
        End Set
    End Property

    Public Property Bevel As PanelBevelConstants
        Get
            ' Flat reads as no bevel, the raised styles as raised, and every other border style as
            ' inset.
            Select Case Me.Object.BorderStyle
                Case Windows.Forms.Border3DStyle.Flat
                    Return PanelBevelConstants.sbrNoBevel
                Case Windows.Forms.Border3DStyle.Raised,
                     Windows.Forms.Border3DStyle.RaisedInner,
                     Windows.Forms.Border3DStyle.RaisedOuter
                    Return PanelBevelConstants.sbrRaised
                Case Else
                    Return PanelBevelConstants.sbrInset
            End Select
        End Get
        Set
            Select Case Value
                Case PanelBevelConstants.sbrNoBevel
                    Me.Object.BorderStyle = Windows.Forms.Border3DStyle.Flat
                    Me.Object.BorderSides = Windows.Forms.ToolStripStatusLabelBorderSides.None
                Case PanelBevelConstants.sbrInset
                    Me.Object.BorderStyle = Windows.Forms.Border3DStyle.SunkenOuter
                    Me.Object.BorderSides = Windows.Forms.ToolStripStatusLabelBorderSides.All
                Case PanelBevelConstants.sbrRaised
                    Me.Object.BorderStyle = Windows.Forms.Border3DStyle.RaisedOuter
                    Me.Object.BorderSides = Windows.Forms.ToolStripStatusLabelBorderSides.All
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    Public Property Enabled As Boolean
        Get
            Return Me.Object.Enabled
        End Get
        Set
            Me.Object.Enabled = Value
        End Set
    End Property

    Public Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me.Collection.ParentControl, Me.Object.Height, True, False)
        End Get
        Set
            Me.Object.Height = VB6Utils.ToPixelY(Me.Collection.ParentControl, Value, True, False)
        End Set
    End Property

    Public Overrides ReadOnly Property Index As Short
        Get
            Return Me.Collection.GetItemIndex(Me)
        End Get
    End Property

    Public Overrides Property Key As String
        Get
            Return _key
        End Get
        Set
            ' The collection validates the key and returns the value to store.
            _key = Me.Collection.ChangeItemKey(Me, Value)
        End Set
    End Property

    Public Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me.Collection.ParentControl, Me.Object.Bounds.Left, False)
        End Get
        Set
            VB6Errors.ReadOnlyProperty(Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Minimum width, in twips.
    ''' </summary>
    Public Property MinWidth As Single
        Get
            Return VB6Utils.FromPixelX(Me.Collection.ParentControl, _minWidth, True)
        End Get
        Set
            ' Designer code passes a value whose units depend on the scaling mode, so it is
            ' divided by PixelsToTwipsX(1) instead of using the control's scale; if that call
            ' yields 15, 1440 becomes 96 pixels.
            If Me.Collection.ParentControl.ObjectIsInitializing() Then
                ' True if being set by designer-generated code. This may be in twips
                ' or in pixels, depending on the application's scaling mode, so we need
                ' to calculate the equivalent pixels using 1:1 scaling.
                Dim oneInchPixels As Integer = CInt(SupportMethods.PixelsToTwipsX(1))
                _minWidth = CInt(Value / oneInchPixels)
            Else
                _minWidth = VB6Utils.ToPixelX(Me.Collection.ParentControl, Value, True)
            End If
            ' Re-sizes the panel, since sbrNoAutoSize and sbrContents both depend on MinWidth.
            SetPanelWidth()
        End Set
    End Property

    Public Property Picture As Drawing.Image
        Get
            Return Me.Object.Image
        End Get
        Set
            Me.Object.Image = Value
        End Set
    End Property

    ''' <summary>
    ''' Since Num/Caps/Etc. Lock values are not raised as events, if you select this
    ''' you will need to set up a timer to regularly re-check their values. Otherwise they
    ''' will remain static until the control is repainted by some other event. (Usually
    ''' setting MinWidth and Autosize will cause the control to be repainted after 
    ''' toggling the locks.)
    ''' </summary>
    Public Property Style As PanelStyleConstants
        Get
            Return _style
        End Get
        Set
            ' sbrKana is stored and shown as plain text.
            If Value = PanelStyleConstants.sbrKana Then
                Value = PanelStyleConstants.sbrText
            End If
            _style = Value
            Dim enabled = True
            Select Case Value
                Case PanelStyleConstants.sbrText
                    ' The label shows the stored Text, which Text's setter keeps even while
                    ' another style is active.
                    Me.Object.Text = Me.Text
                Case PanelStyleConstants.sbrCaps
                    Me.Object.Text = "CAPS"
                    ' The label text stays fixed; the lock state only decides the colour below.
                    enabled = My.Computer.Keyboard.CapsLock
                Case PanelStyleConstants.sbrNum
                    Me.Object.Text = "NUM"
                    enabled = My.Computer.Keyboard.NumLock
                Case PanelStyleConstants.sbrIns
                    Me.Object.Text = "INS"
                    enabled = APIWrappers.GetInsKeyState()
                Case PanelStyleConstants.sbrScrl
                    Me.Object.Text = "SCRL"
                    enabled = My.Computer.Keyboard.ScrollLock
                Case PanelStyleConstants.sbrTime
                    ' Time and date are captured once here; later refreshes depend on the parent's
                    ' timer check.
                    Me.Object.Text = Now.ToShortTimeString
                Case PanelStyleConstants.sbrDate
                    Me.Object.Text = Now.ToShortDateString
                Case PanelStyleConstants.sbrKana
                    VB6Errors.InvalidPropertyValue("Panel.Style property doesn't support the value 7-sbrKana")
            End Select
            ' An indicator whose key state is off is drawn in GrayText; text, time and date styles
            ' always use ControlText.
            Me.Object.ForeColor = If(enabled, Drawing.SystemColors.ControlText, Drawing.SystemColors.GrayText)
            ' Lets the parent bar reassess its timer after the style changes.
            Me.Collection.ParentControl.CheckTimer()
        End Set
    End Property

    Public Property Tag As Object
        Get
            Return Me.Object.Tag
        End Get
        Set
            Me.Object.Tag = Value
        End Set
    End Property

    Public Property Text As String
        Get
            Return _text
        End Get
        Set
            _text = FixNullString(Value)
            ' Text is always stored, but only shown and re-measured while the style is sbrText.
            If Me.Style = PanelStyleConstants.sbrText Then
                Me.Object.Text = _text
                SetPanelWidth()
                ' Forces an immediate repaint of the status strip.
                Me.Collection.ParentControl.NetObject.Update()
            End If
        End Set
    End Property

    Public Property ToolTipText As String
        Get
            Return Me.Object.ToolTipText
        End Get
        Set
            Me.Object.ToolTipText = Value
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return Me.Object.Visible
        End Get
        Set
            Me.Object.Visible = Value
            ' Hiding or showing a panel shifts its neighbours, so the strip is repainted at once.
            Me.Collection.ParentControl.NetObject.Update()
        End Set
    End Property

    Public Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me.Collection.ParentControl, Me.Object.Width, True)
        End Get
        Set
            ' Sets pixel width directly; the next SetPanelWidth call, such as one triggered by a
            ' Text change or an add or remove, resets a sbrNoAutoSize panel to MinWidth.
            Me.Object.Width = VB6Utils.ToPixelX(Me.Collection.ParentControl, Value, True)
        End Set
    End Property
End Class

<VB6Object("MSComctlLib.Panels", DefaultMember:="Item")> _
Public Class VB6Panels
    Inherits VB6ControlItemCollectionBase(Of
        VB6StatusBar, VB6Panel, Windows.Forms.ToolStripItemCollection, Windows.Forms.ToolStripStatusLabel)


    Friend Sub New(control As VB6StatusBar)
        ' Uses the status strip's Items collection as the list new labels are inserted into;
        ' panels are numbered from 1.
        MyBase.New(control, control.StatusStrip.Items, 1)
    End Sub

    ''' <summary>
    ''' Wraps an existing label, such as one created by designer code, appending it with index -1
    ''' and hooking its events.
    ''' </summary>
    Friend Overloads Function Add(panel As Windows.Forms.ToolStripStatusLabel) As VB6Panel
        Dim item As New VB6Panel(panel, Me)
        Me.UpdateTables(-1, panel, item)
        Me.ParentControl.CheckTimer()
        Me.RefreshPanelWidths()
        Me.ParentControl.RegisterItemEvents(item, True)
        Me.RefreshPanelWidths()
        Return item
    End Function

    Public Overloads Function Add(Optional index As Integer = -1,
                           Optional key As String = Nothing,
                           Optional text As String = Nothing,
                           Optional style As PanelStyleConstants = PanelStyleConstants.sbrText,
                           Optional picture As Drawing.Image = Nothing) As VB6Panel
        ' Throws before any change is made if the bar is in simple style.
        Me.CheckStatusBarStyle()

        ' Call before testing if its already been initialized so it can do key checking. Note that
        ' this is the inverse of the standard call order.
        Me.OnAddItem(index, key)

        ' Set control alignment and size
        Dim newPanel As New Windows.Forms.ToolStripStatusLabel With {
            .DoubleClickEnabled = True,
            .TextAlign = Drawing.ContentAlignment.MiddleLeft,
            .AutoSize = False,
            .Width = 98
        }

        ' -1 appends; otherwise the 1-based index is shifted by BaseIndex, so index 1 inserts at
        ' position 0.
        If index = -1 Then
            Me.Collection.Add(newPanel)
        Else
            Me.Collection.Insert(index - Me.BaseIndex, newPanel)
        End If

        Dim item As New VB6Panel(newPanel, Me)

        ' Set other properties if they aren't default
        If text IsNot Nothing Then
            ' Text is set before Style so that Style's sbrText branch copies it into the label; a
            ' lock or time style then overwrites the displayed text.
            item.Text = text
        End If
        If key IsNot Nothing Then
            item.Key = key
        End If
        If picture IsNot Nothing Then
            item.Picture = picture
        End If
        item.Style = style
        ' New panels default to an inset border, matching Bevel's getter for unknown styles.
        item.Bevel = PanelBevelConstants.sbrInset

        Me.ParentControl.RegisterItemEvents(item, True)
        ' Tables are updated only after the wrapper is configured and its events are hooked.
        Me.UpdateTables(index, newPanel, item)
        ' All panels are re-sized because spring panels share whatever width the new panel leaves.
        Me.RefreshPanelWidths()
        Return item
    End Function

    Private Sub CheckStatusBarStyle()
        If Me.ParentControl.Style = SbarStyleConstants.sbrSimple Then
            Throw New NotSupportedException("Can't add or remove panels when the status bar's Style property is set to 1-sbrSimple")
        End If
    End Sub

    Public Overrides Sub Clear()
        CheckStatusBarStyle()

        ' Event hooks are released before the base clear drops the items.
        For Each item As VB6Panel In Me.ItemList
            Me.ParentControl.RegisterItemEvents(item, False)
        Next

        MyBase.Clear()
    End Sub

    Public Shared Widening Operator CType(obj As VB6Panels) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Panels)(obj)
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) As VB6Panels
        Return VB6Variant.ConvertToType(Of VB6Panels)(var)
    End Operator

    ''' <summary>
    ''' Recomputes every panel, since spring widths depend on their siblings.
    ''' </summary>
    Private Sub RefreshPanelWidths()
        For Each item As VB6Panel In Me.ItemList
            item.SetPanelWidth()
        Next
    End Sub

    Public Overrides Sub Remove(indexOrKey As Object)
        CheckStatusBarStyle()

        ' The item is looked up before removal so its event hooks can still be released.
        Dim item = Me.FindItem(indexOrKey, False)
        Me.ParentControl.RegisterItemEvents(item, False)
        MyBase.Remove(indexOrKey)
        ' Remaining spring panels expand into the freed space.
        Me.RefreshPanelWidths()
    End Sub
End Class
