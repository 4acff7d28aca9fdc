' Emulates the classic SSTab on top of a WinForms TabControl. OriginalTabPages keeps every page in
' SSTab order, including hidden ones, and the Tab, Tabs, TabCaption, TabEnabled and TabVisible
' members index that list instead of TabPages, which holds only shown pages. EndInit must run
' after the designer has added the pages: it fills OriginalTabPages, registers page handlers,
' pushes each unselected page's controls aside with AdjustLeftProperty, and clears the
' initializing flag that suppresses Click. After that, OnSelectedIndexChanged moves controls for
' the old and new pages and raises Click with the previous index. Per-page enabled state lives in
' a TabPageInfo stored in TabPage.Tag.
Imports VBLibrary.TabDlg
Imports System.ComponentModel
Imports VBLibrary.Events

''' <summary>
''' The VB6Object attribute names Tab as the default member, lists members to skip as regular
''' expressions, supplies default property values, and renames MultiLine to the base Multiline
''' property.
''' </summary>
<DefaultEvent("DblClick"), ToolboxBitmap(GetType(TabControl)), ToolboxItem(True)>
<VB6Object("TabDlg.SSTab", DefaultMember:="Tab", IgnoreMembers:="Tabs|TabHeight|Tab\(.+|TabCaption\(.+|TabPicture\(.+", DefaultPropertyValues:="SizeMode=1,MultiLine=True,ShowToolTips=True,BackColor=&H8000000F", TranslateProperties:="MultiLine=Multiline")> _
Public Class VB6SSTab
    Inherits TabControl
    Implements IVB6Control
    Implements IVB6ControlContainer
    Implements ISupportInitialize
    Implements IVB6CopyProperties
    Implements IClassicDragDrop

    ''' <summary>
    ''' These events shadow the base events with VB6-shaped delegates and are raised by name through
    ''' VB6EventDispatcher or the VB6Utils dispatch helpers; Click carries a Short that
    ''' OnSelectedIndexChanged fills with the previously active tab index.
    ''' </summary>
    Public Shadows Event Click As VB6ByrefShortEventHandler
    Public Shadows Event DblClick As VB6EventHandler
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Public Shadows Event LostFocus As VB6EventHandler
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler
    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Shadows Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' Stored by the BackColor override only, and copied onto every page that CreateTabPage
    ''' creates.
    ''' </summary>
    Private _BackColor As Color = VB6Support.FromOleColor6(&H8000000F)
    Private _DragIcon As Bitmap
    Private _ForeColor As Color = Color.Black
    Private _HelpContextID As Integer
    Private _RestoreFocusOnTab As Boolean
    Private _WhatsThisHelpID As Integer

    ''' <summary>
    ''' Every page in SSTab order, shown or hidden; TabPages drops hidden pages, so indexes into
    ''' this list stay stable while tabs are hidden and shown.
    ''' </summary>
    Friend ReadOnly OriginalTabPages As New List(Of TabPage)
    Private _disableRefresh As Boolean
    Private _dragMode As VBRUN.DragModeConstants
    ''' <summary>
    ''' Set by TabVisible so that the selection change caused by hiding the selected tab raises no
    ''' Click; OnSelectedIndexChanged clears it once it gets past its early exits.
    ''' </summary>
    Private _ignoreClickEvent As Boolean
    ''' <summary>
    ''' While True, OnSelecting lets a disabled page be selected; only the Tab setter raises it,
    ''' around its own SelectedTab assignment.
    ''' </summary>
    Private _ignoreOnSelecting As Boolean
    Private _mouseIcon As Icon
    Private _mousePointer As VBRUN.MousePointerConstants
    ''' <summary>
    ''' True until EndInit finishes; while set, OnSelectedIndexChanged raises no Click and the Tab
    ''' setter assigns SelectedIndex directly.
    ''' </summary>
    Private _objectIsInitializing As Boolean = True
    Private _oleDropMode As VBRUN.OLEDropConstants
    ''' <summary>
    ''' Index into OriginalTabPages of the page whose controls are currently in place; -1 before
    ''' EndInit, which AdjustLeftProperty ignores as out of range.
    ''' </summary>
    Private _previousSelectedTab As Integer = -1
    ''' <summary>
    ''' Filled by SaveFocusControl before a tab change and consumed once by RestoreFocusControl.
    ''' </summary>
    Private _saveActiveControl As Control
    Private _style As StyleConstants
    ''' <summary>
    ''' Holds the last value given to Tab; the getter returns it only in design mode.
    ''' </summary>
    Private _tab As Int16
    Private _tabCaptionAlignment As StringAlignment = StringAlignment.Center
    Private _tabMaxWidth As Single
    Private _tabsPerRow As Int16 = 3
    ''' <summary>
    ''' Cache handed to VB6Utils.GetTransparentControls; ControlAdded_Handler resets it to Nothing
    ''' so that it gets rebuilt.
    ''' </summary>
    Private _transparentControls As List(Of IVB6TransparentControl)

    Public Sub New()
    End Sub

    ' define internal properties
    Friend Class TabPageInfo
        ''' <summary>
        ''' Defaults to True; TabEnabled keeps it in step with TabPage.Enabled, and OnSelecting and
        ''' OnDrawItem read it through PageIsEnabled.
        ''' </summary>
        Public Enabled As Boolean
        ''' <summary>
        ''' The SSTab that owns the page, taken from page.Parent when the info is first created;
        ''' TabVisible sets it again after it removes a page from TabPages.
        ''' </summary>
        Public Parent As VB6SSTab

        Public Sub New(parent As VB6SSTab)
            Me.Parent = parent
            Me.Enabled = True
        End Sub
    End Class

    ' manage the need to reposition controls when a page other than tab 0 is active
    ' (Left coordinates must not be negative or too big!) 
    Public Sub AdjustLeftProperty(tabIndex As Integer, deltaLeft As Integer)
        ' Out-of-range indexes, including the -1 that OnSelectedIndexChanged may pass, do nothing
        ' at all.
        If tabIndex >= 0 AndAlso tabIndex < Me.Tabs Then
            ' convert to pixels
            Dim page As TabPage = GetPage(tabIndex)
            ' The twip delta becomes pixels by integer division, so at 15 twips per pixel -75000
            ' gives -5000.
            Dim deltaPx As Integer = deltaLeft \ CInt(SupportMethods.TwipsPerPixelX())
            ' translate controls
            For Each ctl As Control In page.Controls
                ' check that position doesn't become < 0 when moving forward
                ' or > 0 when moving backward
                If (ctl.Left > -deltaPx AndAlso deltaPx < 0) OrElse _
                    (ctl.Left < -deltaPx AndAlso deltaPx > 0) Then
                    ' A control moves only when the shift leaves its Left on the same side of
                    ' zero: with deltaPx -5000, a control at 5100 goes to 100 and one at 100
                    ' stays; with +5000, one at -5100 goes to -100 and one at -4900 stays.
                    ctl.Left += deltaPx
                End If
            Next
            ' repeat for lightweight controls
            Dim box As IVB6ComponentContainer = TryCast(Me.Container, IVB6ComponentContainer)
            ' When the direct container holds no lightweight controls, the container's own Parent
            ' is tried; when that also fails, only the WinForms children have moved.
            If box Is Nothing Then
                ' the SSTab itself may be inside a IVB6Container
                box = TryCast(DirectCast(Me.Container, IVB6Control).Parent, IVB6ComponentContainer)
                If box Is Nothing Then Exit Sub
            End If
            For Each lwCtl As VB6LightweightControl In box.LightweightControls
                ' check container
                If lwCtl.GetNetContainer() Is page Then
                    If TypeOf lwCtl Is VB6Line Then
                        Dim line As VB6Line = DirectCast(lwCtl, VB6Line)
                        ' Lines and shapes use deltaLeft itself rather than the pixel value and
                        ' follow the same same-sign rule; for a line, only X1 is tested, but X1
                        ' and X2 both move so the line keeps its length.
                        If (line.X1 > -deltaLeft AndAlso deltaLeft < 0) OrElse _
                            (line.X1 < -deltaLeft AndAlso deltaLeft > 0) Then
                            line.X1 += deltaLeft
                            line.X2 += deltaLeft
                        End If
                    ElseIf TypeOf lwCtl Is VB6Shape Then
                        Dim shape As VB6Shape = DirectCast(lwCtl, VB6Shape)
                        If (shape.Left > -deltaLeft AndAlso deltaLeft < 0) OrElse _
                            (shape.Left < -deltaLeft AndAlso deltaLeft > 0) Then
                            shape.Left += deltaLeft
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Private Function AllocateGraphics(Optional defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        Return Nothing
    End Function

    ''' <summary>
    ''' All setup work waits for EndInit, once the designer has added every page.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        ' do nothing
    End Sub

#Region "IClassicDragDrop"

    ''' <summary>
    ''' Attached to MouseMove by VB6Utils.SetDragMode when DragMode is set, so that automatic drag
    ''' can start from a mouse move.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

    Private Sub ControlAdded_Handler(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
        ' Only images and labels invalidate the transparent-control cache; other added or removed
        ' controls leave it as it is.
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
            _transparentControls = Nothing
        End If
    End Sub

    ''' <summary>
    ''' CType gives Nothing only for a Nothing argument, in which case nothing is copied.
    ''' </summary>
    Public Sub CopyFrom(control As Object) Implements IVB6CopyProperties.CopyFrom
        Dim sourceCtl As VB6SSTab = CType(control, VB6SSTab)
        If sourceCtl IsNot Nothing Then
            ' After the general property copy, one new page is appended for each source page, so
            ' pages add to any that this SSTab already has; only caption and enabled state are
            ' carried over.
            VB6Utils.CopyProperties(sourceCtl, Me)
            ' additional processing
            For Each sourceTab As TabPage In sourceCtl.OriginalTabPages
                ' add a new tab
                Dim newTab As TabPage = CreateTabPage()
                ' copy additional properties
                newTab.Text = sourceTab.Text
                newTab.Enabled = sourceTab.Enabled
            Next
        End If
    End Sub

    ''' <summary>
    ''' Captions are numbered from the count before the add, so the first created page is "Tab 0"
    ''' and the next "Tab 1". The page joins both collections and gets its handlers here; Tabs and
    ''' CopyFrom rely on this.
    ''' </summary>
    Private Function CreateTabPage() As TabPage
        Dim newTab As New TabPage
        newTab.BackColor = Me.BackColor
        newTab.ForeColor = Me.ForeColor
        newTab.Text = "Tab " & CInt(Me.Tabs)
        Me.TabPages.Add(newTab)
        ' save in our collection
        Me.OriginalTabPages.Add(newTab)
        RegisterPageEvents(newTab, True)
        Return newTab
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The base control is disposed first; each page is then passed to SetNothing6, and any
        ' exception from that loop is discarded.
        MyBase.Dispose(disposing)
        Try
            For Each page As TabPage In OriginalTabPages
                VB6SpecialMethods.SetNothing6(page)
            Next
        Catch ex As Exception
            ' silently ignore all errors
        End Try
    End Sub

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Must follow the designer's page setup, since it builds OriginalTabPages from whatever
    ''' TabPages holds at this point.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ' ignore if in design mode
        If VB6Utils.IsDesignMode Then Exit Sub
        ' save the current index
        _previousSelectedTab = Me.SelectedIndex
        ' touch all the pages except the selected one
        For i As Integer = 0 To Me.TabPages.Count - 1
            Dim page As TabPage = Me.TabPages(i)
            ' register page events and save in our collection
            RegisterPageEvents(page, True)
            ' The page is appended before AdjustLeftProperty runs because that method checks the
            ' index against Tabs and fetches the page through GetPage, both of which read
            ' OriginalTabPages.
            OriginalTabPages.Add(page)
            If i <> Me.SelectedIndex Then
                ' move the control definitively completely outside the SSTab
                ' (this could pose problems with very large forms, though)
                AdjustLeftProperty(i, -75000)
            End If
        Next

        ' this is used to correctly process ssTabBehaviorOnFocusOnly=False
        Dim parentForm As Form = Me.FindForm
        ' The form-level hook exists only when KeyPreview is already True at EndInit; it sends
        ' Alt+key presses to ProcessHotKey even when the SSTab lacks focus.
        If parentForm IsNot Nothing AndAlso parentForm.KeyPreview Then
            AddHandler parentForm.KeyDown, AddressOf Form_KeyDown
        End If
        ' From here on, selection changes raise Click and the Tab setter uses its full path.
        _objectIsInitializing = False
    End Sub

    Private Sub Form_KeyDown(sender As Object, e As KeyEventArgs)
        ProcessHotKey(e)
    End Sub

    ''' <summary>
    ''' Converts from pixels to the fixed twips scale; isSize is not used.
    ''' </summary>
    Friend Function FromPixelsX(x As Integer, Optional isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Return Me.ScaleX(x, VBRUN.ScaleModeConstants.vbPixels)
    End Function

    Friend Function FromPixelsY(y As Integer, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return Me.ScaleY(y, VBRUN.ScaleModeConstants.vbPixels)
    End Function

    ' raise an error for an invalid index
    Protected Function GetPage(index As Integer) As TabPage
        ' Indexes count hidden pages: with three tabs and tab 1 hidden, GetPage(2) still returns
        ' the third page, which sits at TabPages index 1.
        If index < 0 OrElse index >= Me.OriginalTabPages.Count Then
            VB6Errors.InvalidPropertyArrayIndex(Nothing)
        End If
        Return OriginalTabPages(index)
    End Function

    Private Function GetPageVisible(index As Integer) As Boolean
        ' True means the tab is shown in the strip: TabVisible takes hidden pages out of TabPages.
        ' (Mono hides a page taken out of TabPages, so its Visible flag cannot tell.)
        Return Me.TabPages.Contains(GetPage(index))
    End Function

    ''' <summary>
    ''' Page mouse coordinates are relative to the page, so the header height in pixels is added to
    ''' Y; at 15 twips per pixel a 300-twip TabHeight adds 20, turning Y 10 into 30.
    ''' </summary>
    Private Function GetTabMouseArgs(e As MouseEventArgs) As MouseEventArgs
        ' adjust Y coordinate: add header height
        Dim headerHeight As Integer = Me.ScaleY(Me.TabHeight, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels)
        Dim norm As New MouseEventArgs(e.Button, e.Clicks, e.X, e.Y + headerHeight, e.Delta)
        Return norm
    End Function

    ''' <summary>
    ''' Created lazily and kept in Tag; any Tag value that is not a TabPageInfo is replaced. Parent
    ''' is Nothing when the page is not inside a VB6SSTab at first use.
    ''' </summary>
    Private Shared Function GetTabPageInfo(page As TabPage) As TabPageInfo
        Dim info As TabPageInfo = TryCast(page.Tag, TabPageInfo)
        If info Is Nothing Then
            info = New TabPageInfo(TryCast(page.Parent, VB6SSTab))
            page.Tag = info
        End If
        Return info
    End Function

    ''' <summary>
    ''' Returns the owner recorded in the page's TabPageInfo, creating that info first if needed;
    ''' the result can be Nothing for a page that was outside any SSTab at that time.
    ''' </summary>
    Public Shared Function GetTabPageParent(page As TabPage) As VB6SSTab
        Return GetTabPageInfo(page).Parent
    End Function

    Private Sub Invalidate() Implements IVB6ControlContainer.Invalidate
    End Sub

    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Of VB6SSTab)(Me, left, top, width, height)
    End Sub

#Region "IClassicDragDrop"

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

#End Region

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' WinForms passes no DragEventArgs on leave, so an empty one is built to give the
        ' dispatcher a uniform argument.
        Dim args As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' WinForms calls this only when DrawMode is owner-draw; e.Index counts shown tabs, so it
    ''' indexes TabPages, not OriginalTabPages.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        MyBase.OnDrawItem(e)

        If e.Index >= 0 AndAlso e.Index < Me.TabPages.Count Then
            Dim page As TabPage = Me.TabPages(e.Index)

            Dim rect As RectangleF
            ' The text rectangle starts 2 pixels lower and is 2 pixels shorter than the tab
            ' bounds.
            rect = New RectangleF(e.Bounds.X, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height - 2)

            Dim gr As Graphics = e.Graphics

            Dim sf As StringFormat = New StringFormat
            sf.Trimming = StringTrimming.Character
            ' LIKE VB6, translate & to underlined
            sf.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show
            ' apply TabCaptionAlignment
            sf.Alignment = Me.TabCaptionAlignment
            sf.LineAlignment = StringAlignment.Center
            Dim foreClr As Color = SystemColors.WindowText
            ' Gray text needs both flags off; TabEnabled always changes them together, and
            ' PageIsEnabled treats a page with no Tag as enabled.
            If Not page.Enabled AndAlso Not PageIsEnabled(page) Then
                foreClr = SystemColors.GrayText
            End If
            Using brush As New SolidBrush(page.BackColor)
                gr.FillRectangle(brush, rect)
            End Using

            Using brush As New SolidBrush(foreClr)
                gr.DrawString(page.Text, Me.Font, brush, rect, sf)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        ' fire event
        VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base help handling runs only when VB6Utils.ShowHelp reports that it showed nothing.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' manage more complex events
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyDown), e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' manage more complex events
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        ' manage more complex events
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyUp), e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        ' fire event
        VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' fire event
        VB6EventDispatcher.Raise(Me, NameOf(DblClick))
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' manage more complex events
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' manage more complex events
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' manage more complex events
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' Lightweight controls are drawn after the base paint, so they appear on top of it.
        OnTabPaint(e.Graphics)
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        ' Page controls are never moved in design mode.
        If VB6Utils.IsDesignMode Then Exit Sub
        ' make sure tabpage is really changed
        If _previousSelectedTab >= 0 AndAlso GetPage(_previousSelectedTab) Is SelectedTab Then Exit Sub

        ' restore the page control array
        AdjustLeftProperty(_previousSelectedTab, -75000)
        ' The outgoing page's controls go out and the incoming page's come back in; Me.Tab already
        ' maps the new selection to its OriginalTabPages index.
        AdjustLeftProperty(Me.Tab, 75000)
        ' Captured before the update so that Click receives the previous index: switching from tab
        ' 0 to tab 2 moves page 0 out and page 2 in, stores 2, and raises Click with 0, or with -1
        ' if nothing was active.
        Dim newIndex As Int16 = CShort(_previousSelectedTab)

        ' update position
        _previousSelectedTab = Me.Tab
        ' invalidate the tab header and the currently selected page to update color
        If Me.Tabs > 0 AndAlso SelectedTab IsNot Nothing Then
            ' The new page is repainted at once so that its lightweight controls appear without
            ' waiting for a paint message.
            Using gr As Graphics = SelectedTab.CreateGraphics()
                OnTabPaint(gr)
            End Using
        End If

        ' restore focus if option is set and if form isn't disposing
        RestoreFocusControl()

        ' fire Click event 
        ' (must use ignore flag instead of checking SelectedIndex to 
        '  check for events fired during object initialization)
        If Not _objectIsInitializing AndAlso
            Not _ignoreClickEvent Then
            ' Click is raised through the ByRef Short dispatcher with the previous tab index.
            VB6ByrefShortEventDispatcher.Raise(Me, NameOf(Click), newIndex)
        End If
        ' Cleared after each change that gets this far, so the flag set by TabVisible silences
        ' only one Click.
        _ignoreClickEvent = False
    End Sub

    Protected Overrides Sub OnSelecting(ByVal e As TabControlCancelEventArgs)
        MyBase.OnSelecting(e)
        ' A disabled page cannot be selected by click or keyboard; the Tab setter skips this check
        ' through _ignoreOnSelecting.
        If e.TabPage IsNot Nothing AndAlso _
            Not PageIsEnabled(e.TabPage) AndAlso Not _ignoreOnSelecting Then e.Cancel = True
    End Sub

    ' to manage MouseXXX events on tab pages and paint the SSTab property
    Protected Sub OnTabMouseDoubleClick(sender As Object, e As MouseEventArgs)
        ' Page-level double clicks are reported as the SSTab's DblClick, with Y shifted by the
        ' header height.
        VB6Utils.DispatchMouseEvent(Me, GetTabMouseArgs(e), NameOf(DblClick))
    End Sub

    Protected Sub OnTabMouseDown(sender As Object, e As MouseEventArgs)
        VB6Utils.DispatchMouseEvent(Me, GetTabMouseArgs(e), NameOf(MouseDown))
    End Sub

    Protected Sub OnTabMouseLeave(sender As Object, e As EventArgs)
        VB6Utils.NotifyMouseLeave(Me)
    End Sub

    Protected Sub OnTabMouseMove(sender As Object, e As MouseEventArgs)
        VB6Utils.DispatchMouseEvent(Me, GetTabMouseArgs(e), NameOf(MouseMove))
    End Sub

    Protected Sub OnTabMouseUp(sender As Object, e As MouseEventArgs)
        VB6Utils.DispatchMouseEvent(Me, GetTabMouseArgs(e), NameOf(MouseUp))
    End Sub

    ' common code to manage refresh of single tabs as well as the whole control
    Protected Sub OnTabPaint(gr As Graphics)
        ' Shared by OnPaint, by OnSelectedIndexChanged, and by each page's Paint handler through
        ' the overload below.
        VB6Utils.RefreshLightweightControls(Me, gr)
    End Sub

    Protected Sub OnTabPaint(sender As Object, e As PaintEventArgs)
        ' The Paint handler that RegisterPageEvents attaches to each page.
        OnTabPaint(e.Graphics)
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' manage more complex events
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Public Shared Widening Operator CType(obj As VB6SSTab) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SSTab)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSTab
        Return VB6Variant.ConvertToType(Of VB6SSTab)(var)
    End Operator

    Private Function PageIsEnabled(page As TabPage) As Boolean
        ' A page whose Tag is Nothing counts as enabled, and no info is created for it; otherwise
        ' the TabPageInfo flag decides.
        If page.Tag IsNot Nothing AndAlso Not GetTabPageInfo(page).Enabled Then Return False Else Return True
    End Function

    Protected Sub PerformRefresh()
        ' While DisableRefresh is True, repaints are skipped; setting it back to False refreshes
        ' once.
        If Not DisableRefresh Then Me.Refresh()
    End Sub

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Public Sub ProcessHotKey(e As KeyEventArgs)
        ' press of mnemonic key (only for alphanumeric keys)
        If e.Alt AndAlso Not Me.IsDisposed Then
            Dim ch As Integer = e.KeyCode
            ' Only Alt with a digit or letter key counts; these Keys codes match the characters
            ' 0-9 and A-Z.
            If ch >= 48 AndAlso ch <= 57 OrElse ch >= 65 AndAlso ch <= 90 Then
                ' The pattern matches an ampersand followed by the key's character,
                ' case-insensitive, unless that ampersand follows another one: with Alt+F, "&File"
                ' matches but "&&File" does not.
                Dim re As New System.Text.RegularExpressions.Regex("(?<!&)&" & Chr(ch), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                ' search a matching header
                For Each page As TabPage In TabPages
                    If re.IsMatch(page.Text) Then
                        ' The assignment goes through OnSelecting, so a disabled page stays
                        ' unselected even though the key is marked handled.
                        SelectedTab = page
                        e.Handled = True
                        ' prevent Beep sound
                        e.SuppressKeyPress = True
                        ' exit at first match
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ' used to initialize, e.g. for copy
    Private Sub RegisterPageEvents(page As TabPage, register As Boolean)
        ' Registering a page twice would attach every handler twice; CreateTabPage and EndInit
        ' each register a given page once, and RemoveLastTabPage unregisters before removal.
        If register Then
            AddHandler page.Paint, AddressOf OnTabPaint
            AddHandler page.MouseLeave, AddressOf OnTabMouseLeave
            AddHandler page.MouseDown, AddressOf OnTabMouseDown
            AddHandler page.MouseUp, AddressOf OnTabMouseUp
            AddHandler page.MouseMove, AddressOf OnTabMouseMove
            AddHandler page.MouseDoubleClick, AddressOf OnTabMouseDoubleClick
        Else
            RemoveHandler page.Paint, AddressOf OnTabPaint
            RemoveHandler page.MouseLeave, AddressOf OnTabMouseLeave
            RemoveHandler page.MouseDown, AddressOf OnTabMouseDown
            RemoveHandler page.MouseUp, AddressOf OnTabMouseUp
            RemoveHandler page.MouseMove, AddressOf OnTabMouseMove
            RemoveHandler page.MouseDoubleClick, AddressOf OnTabMouseDoubleClick
        End If
    End Sub

    Private Sub ReleaseGraphics(ByVal gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        ' do nothing
    End Sub

    Private Sub RemoveLastTabPage()
        ' Always the last page in SSTab order; called by the Tabs setter only while the target is
        ' below Tabs, so a negative target removes pages until GetPage(-1) reports an invalid
        ' index.
        Dim page As TabPage = GetPage(Me.Tabs - 1)
        ' unregister this SSTab page
        RegisterPageEvents(page, False)
        ' remove it from all collections
        If Me.TabPages.Contains(page) Then Me.TabPages.Remove(page)
        Me.OriginalTabPages.Remove(page)
    End Sub

    Private Sub RestoreFocusControl()
        If _saveActiveControl IsNot Nothing Then
            Try
                ' Any exception from Focus is ignored, and the reference is cleared either way, so
                ' focus is restored at most once per save.
                _saveActiveControl.Focus()
            Catch
                ' ignore errors
            End Try
            ' avoid executing more than once
            _saveActiveControl = Nothing
        End If
    End Sub

    Private Sub SaveFocusControl()
        ' Me.Parent here is this class's Parent property, resolved by VB6Utils.GetControlParent.
        Dim parentObj As Object = Me.Parent
        If RestoreFocusOnTab Then
            ' save active child control
            If TypeOf parentObj Is Form Then
                _saveActiveControl = DirectCast(parentObj, Form).ActiveControl
            ElseIf TypeOf parentObj Is UserControl Then
                _saveActiveControl = DirectCast(parentObj, UserControl).ActiveControl
            End If
        End If
    End Sub

    ' manage extender properties
    Private Function ScaleX(width As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        ' ScaleMode is fixed at twips, and -1 means the default scale in VB6Utils.ScaleX.
        Return VB6Utils.ScaleX(Me.DesignMode, Me.ScaleMode, width, fromScale, toScale)
    End Function

    Private Function ScaleY(height As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        Return VB6Utils.ScaleY(Me.DesignMode, Me.ScaleMode, height, fromScale, toScale)
    End Function

    Public Sub SetFocus()
        Me.Focus()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Friend Function ToPixelsX(x As Single, Optional isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        ' CInt rounds the Single to the nearest integer, with halves going to the even value.
        Return CInt(Me.ScaleX(x, , VBRUN.ScaleModeConstants.vbPixels))
    End Function

    Friend Function ToPixelsY(y As Single, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return CInt(Me.ScaleY(y, , VBRUN.ScaleModeConstants.vbPixels))
    End Function

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

    ''' <summary>
    ''' BackColor only stores the value and never reaches the base TabControl; it affects only pages
    ''' that CreateTabPage creates afterwards.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("As propriedades BackColor e ForeColor não são suportadas."), VB6Annotation(WarningID:=VB6WarningID.SSTab_BackColor)>
    Public Overrides Property BackColor As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal value As Color)
            _BackColor = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Caption() As String
        Get
            ' The caption goes through the default TabCaption property, using Tab as the
            ' index.
            Return Me(Me.Tab)
        End Get

        Set(ByVal value As String)
            ' TabCaption filters the ampersands.
            Me(Me.Tab) = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), _
        Obsolete("A propriedade DataBindings não é suportada e sempre retorna Nothing."), _
        VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    Public ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DisableRefresh() As Boolean
        Get
            Return _disableRefresh
        End Get
        Set(ByVal value As Boolean)
            _disableRefresh = value
            ' Turning refresh back on repaints at once, so PerformRefresh calls skipped in between
            ' are made up for.
            If Not value Then Me.Refresh()
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Shadows Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return Me._DragIcon
        End Get
        Set(ByVal value As Bitmap)
            _DragIcon = value
        End Set
    End Property

    <DefaultValue(VBRUN.DragModeConstants.vbManual)> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' The setter never writes _dragMode itself; the stored value and the automatic-drag
            ' MouseMove handler are handed to VB6Utils.SetDragMode.
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Me.Control_MouseMoveDD)
        End Set
    End Property

    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
            ' The refresh repaints the tabs at once in their new enabled state.
            MyBase.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' ForeColor likewise only stores the value; CreateTabPage copies it to new pages.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("As propriedades BackColor e ForeColor não são suportadas."), VB6Annotation(WarningID:=VB6WarningID.SSTab_BackColor)>
    Public Overrides Property ForeColor As Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal value As Color)
            _ForeColor = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Height() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Of VB6SSTab)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Of VB6SSTab)(Me, value)
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return Me._HelpContextID
        End Get
        Set(ByVal value As Integer)
            Me._HelpContextID = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Of VB6SSTab)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Of VB6SSTab)(Me, value)
        End Set
    End Property

    <Browsable(False), _
    DefaultValue(GetType(Icon), Nothing), _
    VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Shadows Property MouseIcon() As Icon
        Get
            Return Me._mouseIcon
        End Get
        Set(ByVal value As Icon)
            ' The cursor is rebuilt from the current MousePointer and the new icon before the icon
            ' is stored.
            VB6Utils.SetMouseCursor(Me, CInt(_mousePointer), value)
            Me._mouseIcon = value
        End Set
    End Property

    <Browsable(False), DefaultValue(VBRUN.MousePointerConstants.vbDefault)> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            ' The cursor is rebuilt from the new pointer value and the current icon; MouseIcon
            ' does the reverse.
            VB6Utils.SetMouseCursor(Me, CInt(value), _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject As TabControl
        Get
            Return Me
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."), _
        VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    <Category("Behavior"), DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return Me._oleDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            Me._oleDropMode = value
            ' Any drop mode other than None turns on WinForms drop support.
            Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        Obsolete("A propriedade Picture não é suportada e sempre retorna Nothing. Atribuir um valor diferente de Nothing dispara uma exceção."), _
        VB6Annotation(WarningID:=VB6WarningID.SSTab_Picture)> _
    Public Property Picture() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember("A propriedade Picture não é suportada e sempre retorna Nothing. Atribuir um valor diferente de Nothing dispara uma exceção.")
            End If
        End Set
    End Property

    <Category("Behavior"), DefaultValue(False)> _
    Public Property RestoreFocusOnTab() As Boolean
        Get
            Return _RestoreFocusOnTab
        End Get
        Set(ByVal value As Boolean)
            _RestoreFocusOnTab = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Rows() As Short
        Get
            Return CShort(Me.RowCount)
        End Get
    End Property

    Private Property ScaleMode() As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            ' Coordinates handed to and from this container are always in twips; assignments are
            ' ignored.
            Return VBRUN.ScaleModeConstants.vbTwips
        End Get
        Set(ByVal value As VBRUN.ScaleModeConstants)
            ' do nothing, because it is fixed at vbTwips
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        Obsolete("A propriedade ShowFocusRect não é suportada e sempre retorna True; atribuir False dispara uma exceção."), _
        VB6Annotation(WarningID:=VB6WarningID.SSTab_ShowFocusRect)> _
    Public Property ShowFocusRect() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                VB6Errors.UnsupportedMember("A propriedade ShowFocusRect não é suportada e sempre retorna True; atribuir False dispara uma exceção.")
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        Obsolete("A propriedade Style não é suportada mas se aproxima do comportamento esperado pela configuração da propriedade TabControl.SizeMode."), _
        VB6Annotation(WarningID:=VB6WarningID.SSTab_Style)> _
    Public Property Style() As StyleConstants
        Get
            Return _style
        End Get
        Set(ByVal value As StyleConstants)
            _style = value
            ' Only the tabbed-dialog style gives fixed-width tabs, and TabMaxWidth applies its
            ' width only under that style.
            If value = StyleConstants.ssStyleTabbedDialog Then
                Me.SizeMode = TabSizeMode.Fixed
            Else
                Me.SizeMode = TabSizeMode.Normal
            End If
        End Set
    End Property

    Public Property Tab() As Short
        Get
            If VB6Utils.IsDesignMode Then
                Return _tab
            Else
                ' At run time the selected page is mapped back to its OriginalTabPages index: with
                ' tab 0 hidden, the second shown tab returns 2. With nothing selected, it returns
                ' -1.
                If Me.SelectedIndex >= 0 Then
                    Return CShort(OriginalTabPages.IndexOf(SelectedTab))
                End If
                Return CShort(Me.SelectedIndex)
            End If
        End Get
        Set(ByVal value As Short)
            ' Stored even at run time, though the getter reads it back only in design mode.
            _tab = value
            ' ignore if in design mode
            If VB6Utils.IsDesignMode Then Exit Property

            ' The focused control is saved before the change so that OnSelectedIndexChanged can
            ' restore it when RestoreFocusOnTab is set.
            SaveFocusControl()
            If _objectIsInitializing OrElse Not Me.Visible Then
                ' During initialization or while hidden, the value is used directly as a TabPages
                ' index; it equals the SSTab index only while no tab is hidden.
                Me.SelectedIndex = value
            Else
                ' more complex management when VB6SSTab is initialized and visible
                If Not GetPageVisible(value) Then
                    ' Selecting a hidden tab is reported as an invalid value; an out-of-range
                    ' index is reported by GetPage instead.
                    VB6Errors.InvalidPropertyValue(Nothing)
                End If
                If Me.Enabled Then
                    ' Lets a disabled page be selected through code, since OnSelecting would
                    ' otherwise cancel the change.
                    _ignoreOnSelecting = True
                    Me.SelectedTab = GetPage(value)
                    _ignoreOnSelecting = False
                Else
                    ' the SSTab is disabled: enable it temporarily
                    _ignoreOnSelecting = True
                    Try
                        ' must run on control in actual container
                        If MyBase.Parent.Enabled Then MyBase.Enabled = True
                        Me.SelectedTab = GetPage(value)
                    Finally
                        ' The shadowed Enabled setter disables the control again and repaints it.
                        If MyBase.Parent.Enabled Then Me.Enabled = False
                        _ignoreOnSelecting = False
                    End Try
                End If
                ' if the form isn't visible the SelectedIndexChanged event handler won't perform its job
                If Not Me.Visible Then OnSelectedIndexChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Default Public Property TabCaption(ByVal index As Short) As String
        Get
            ' Reads from OriginalTabPages, so hidden tabs can be read and renamed too.
            Return GetPage(index).Text
        End Get
        Set(ByVal value As String)
            ' WinForms doesn't distinguish between & and && caption
            GetPage(index).Text = Functions.FilterAmpersands(value)
            ' Repaints unless DisableRefresh is set.
            PerformRefresh()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(StringAlignment.Center)> _
    Public Property TabCaptionAlignment() As StringAlignment
        Get
            Return _tabCaptionAlignment
        End Get
        Set(value As StringAlignment)
            ' Repaints only on a real change; OnDrawItem reads the value for each tab caption.
            If _tabCaptionAlignment <> value Then
                _tabCaptionAlignment = value
                PerformRefresh()
            End If
        End Set
    End Property

    Public Property TabEnabled(ByVal index As Short) As Boolean
        Get
            ' The getter reads TabPage.Enabled, while the setter compares against the TabPageInfo
            ' flag, which starts True, so enabling a fresh page does nothing.
            Return GetPage(index).Enabled
        End Get
        Set(ByVal value As Boolean)
            Dim page As TabPage = GetPage(index)
            If GetTabPageInfo(page).Enabled <> value Then
                ' Both flags change together; OnSelecting reads the info flag, and OnDrawItem
                ' grays text only when both are off.
                page.Enabled = value
                GetTabPageInfo(page).Enabled = value
                PerformRefresh()
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property TabHeight() As Single
        Get
            ' convert ItemSize.Height to twips
            Return VB6Utils.FromPixelY(Me, ItemSize.Height, True, False)
        End Get
        Set(ByVal value As Single)
            ' The height is converted from twips to pixels, and the current pixel width of
            ' ItemSize is kept.
            Dim heightPx As Integer = VB6Utils.ToPixelY(Me, value, True, False)
            ' use the current pixel Width as X value 
            ItemSize = New Size(ItemSize.Width, heightPx)
        End Set
    End Property

    <Category("Appearance"), Localizable(True)> _
    Public Property TabMaxWidth() As Single
        Get
            Return _tabMaxWidth
        End Get
        Set(value As Single)
            _tabMaxWidth = value
            ' Zero, or any style other than tabbed dialog, only stores the value; changing Style
            ' later does not apply a stored width.
            If value <> 0 AndAlso _style = StyleConstants.ssStyleTabbedDialog Then
                Dim widthPx As Integer = VB6Utils.ToPixelX(Me, value, True)
                ItemSize = New Size(widthPx, ItemSize.Height)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TabOrientation As TabOrientationConstants
        Get
            Select Case Alignment
                Case TabAlignment.Bottom
                    Return TabOrientationConstants.ssTabOrientationBottom
                Case TabAlignment.Left
                    Return TabOrientationConstants.ssTabOrientationLeft
                Case TabAlignment.Right
                    Return TabOrientationConstants.ssTabOrientationRight
                ' Any other alignment is reported as top.
                Case Else
                    Return TabOrientationConstants.ssTabOrientationTop
            End Select
        End Get
        Set(ByVal value As TabOrientationConstants)
            Select Case value
                Case TabOrientationConstants.ssTabOrientationBottom
                    Alignment = TabAlignment.Bottom
                Case TabOrientationConstants.ssTabOrientationLeft
                    Alignment = TabAlignment.Left
                Case TabOrientationConstants.ssTabOrientationRight
                    Alignment = TabAlignment.Right
                ' Any value that is not bottom, left or right sets top alignment.
                Case Else
                    Alignment = TabAlignment.Top
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        Obsolete("A propriedade TabPicture não é suportada e sempre retorna Nothing. Atribuir um valor diferente de Nothing dispara uma exceção."),
        VB6Annotation(WarningID:=VB6WarningID.SSTab_Picture)>
    Public Property TabPicture(ByVal index As Short) As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember("A propriedade TabPicture não é suportada e sempre retorna Nothing. Atribuir um valor diferente de Nothing dispara uma exceção.")
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Tabs() As Short
        Get
            ' Counts hidden tabs too, because it reads OriginalTabPages.
            Return CShort(OriginalTabPages.Count)
        End Get
        Set(ByVal value As Short)
            ' Pages are added or removed one at a time at the end: going from 2 to 4 creates "Tab
            ' 2" and "Tab 3", while going down removes the last pages whether they are shown or
            ' hidden.
            Do While value <> Tabs
                If value < Tabs Then
                    RemoveLastTabPage()
                Else
                    CreateTabPage()
                End If
            Loop
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        Obsolete("A propriedade TabsPerRows não é suportada mas se aproxima do comportamento esperado pela configuração da propriedade TabControl.MultiLine."), _
        VB6Annotation(WarningID:=VB6WarningID.SSTab_TabsPerRow)> _
    Public Property TabsPerRow() As Short
        Get
            Return _tabsPerRow
        End Get
        Set(ByVal value As Short)
            ' true is more likely to give better user experience
            _tabsPerRow = value
            ' Multiline is worked out only when this is set: 3 per row with 5 tabs gives multiple
            ' rows, and with 3 tabs one row; later changes to Tabs do not recompute it.
            Me.Multiline = (value < Me.Tabs)
        End Set
    End Property

    Public Property TabVisible(ByVal index As Short) As Boolean
        Get
            Return GetPageVisible(index)
        End Get
        Set(ByVal value As Boolean)
            ' Setting the current state again does nothing, so the selection and focus handling
            ' below run only on a real change.
            If GetPageVisible(index) = value Then Exit Property

            Dim page As TabPage = GetPage(index)
            Dim reselect As Boolean = (page Is Me.SelectedTab)
            Dim isListed As Boolean = Me.TabPages.Contains(page)

            ' manage when we're making SelectedTab invisible
            If reselect AndAlso isListed Then
                ' force a change of tab by selecting another tab that is (at the moment) visible
                If Not value AndAlso TabCount > 1 Then _ignoreClickEvent = True
                ' Clearing the selection first forces a real change, so OnSelectedIndexChanged
                ' moves controls off the page that is being hidden.
                Me.SelectedTab = Nothing
            End If
            If reselect AndAlso Not value Then
                ' Focus is saved only when the selected tab is being hidden.
                SaveFocusControl()
            End If
            ' page.Visible stores the inverse of TabVisible.
            page.Visible = Not value
            ' remove/append invisible pages from/to the master Tab collection as necessary
            If Not value Then
                If isListed Then
                    Me.TabPages.Remove(page)
                    ' If the removed page was selected, the first shown page takes its place.
                    If reselect AndAlso TabPages.Count > 0 Then SelectedTab = TabPages(0)
                    ' avoid switching from ssTabBehaviorOnFocusOnly to ssTabBehaviorOnFocusAlways
                    GetTabPageInfo(page).Parent = Me
                End If
            Else
                ' if the page is to be visible again we must insert it back at the
                ' correct index, but there's no way to evaluate the correct position 
                ' in the native collection, so we have to do it manually
                If value And Not isListed Then
                    ' The insert position is the number of shown pages before this one: with pages
                    ' 0-3 and pages 1 and 2 hidden, showing page 2 counts only page 0 and inserts
                    ' at 1, between page 0 and page 3.
                    Dim newIndex As Integer = 0
                    For i As Integer = 0 To index - 1
                        If GetPageVisible(i) Then newIndex += 1
                    Next
                    ' insert the control back in the correct position
                    Me.TabPages.Insert(newIndex, page)
                    ' refresh the TabControl
                    PerformRefresh()
                End If
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Of VB6SSTab)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Of VB6SSTab)(Me, value)
        End Set
    End Property

    Protected Friend Property TransparentControls As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Get
            ' The cache is rebuilt through VB6Utils.GetTransparentControls from Me.Controls
            ' whenever ControlAdded_Handler has set it to Nothing.
            Return VB6Utils.GetTransparentControls(_transparentControls, Me.Controls)
        End Get
        Set(value As List(Of IVB6TransparentControl))
            _transparentControls = value
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return Me._WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            Me._WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Of VB6SSTab)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Of VB6SSTab)(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        Obsolete("A propriedade WordWrap não é suportada e sempre retorna False. Atribuir True dispara uma exceção."), _
        VB6Annotation(WarningID:=VB6WarningID.SSTab_WordWrap)> _
    Public Property WordWrap() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                VB6Errors.UnsupportedMember("A propriedade WordWrap não é suportada e sempre retorna False. Atribuir True dispara uma exceção.")
            End If
        End Set
    End Property

End Class
