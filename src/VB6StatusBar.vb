' Adapts a WinForms StatusStrip to the MSComctlLib StatusBar object model, keeping the strip as
' the inner control and its labels in a VB6Panels collection. EndInit creates the strip if needed,
' adds it to the parent, fills Panels from any labels already on it, and then reapplies Style.
' Simple style hides the panels and appends one springing label that shows SimpleText; setting
' Style back to 0 removes that label and restores the panels. RegisterItemEvents routes label
' clicks and mouse events to PanelClick, PanelDblClick and strip-relative mouse events. CheckTimer
' keeps a one-second timer only while some panel's Style is not sbrText, and each tick reapplies
' every panel style.
Imports VBLibrary.Events
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports VBLibrary.MSComctlLib

''' <summary>
''' The IgnoreMembers pattern matches every member name that does not start with one of the listed
''' names.
''' </summary>
<ToolboxBitmap(GetType(StatusStrip)), DefaultEvent("PanelClick"), ToolboxItem(True), VB6Object("MSComctlLib.StatusBar", AlternateName:="MSComctlLib.SBarCtrl.2", IgnoreMembers:="(?!(HelpContextID|MousePointer|MouseIcon|PanelKeys|PanelStyles|SimpleText|Style|OLEDropMode|WhatsThisHelpID)).+")> _
Public Class VB6StatusBar
    Inherits VB6ControlWrapper
    Implements IVB6CopyProperties

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event PanelClick As VB6PanelEventHandler
    Public Event PanelDblClick As VB6PanelEventHandler

    ''' <summary>
    ''' Holds SimpleText at all times, but sits in the strip only while simple style is applied, so
    ''' text set earlier appears when the style switches.
    ''' </summary>
    Private ReadOnly _textPanel As New ToolStripStatusLabel
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _panels As VB6Panels
    Private _style As SbarStyleConstants
    ''' <summary>
    ''' Is Nothing exactly when simple style is not applied, and the Style setter tests that. Slots
    ''' 1 and up hold the visibility each item had before it was hidden; slot 0 is never written.
    ''' </summary>
    Private _panelVisible As Boolean()
    ''' <summary>
    ''' Width of the first item before simple style shrank it to 1 pixel, restored when the style is
    ''' set back to 0.
    ''' </summary>
    Private _savePanelWidth As Integer

    ''' <summary>
    ''' Runs nothing in design mode, so no timer exists there.
    ''' </summary>
    Friend Sub CheckTimer()

        If (VB6Utils.IsDesignMode) Then Return
        Dim hasTextOrProgress As Boolean
        For Each item As VB6Panel In Panels
            hasTextOrProgress = hasTextOrProgress OrElse item.Style <> PanelStyleConstants.sbrText
        Next
        ' The timer is disposed and cleared, so a later call that finds a non-text panel builds a
        ' fresh one.
        If (Not hasTextOrProgress) Then
            If (_timer IsNot Nothing) Then
                _timer.Stop()
                _timer.Dispose()
            End If
            _timer = Nothing
        Else
            If (_timer Is Nothing) Then
                _timer = New Timer()
                _timer.Interval = 1000
                _timer.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' DirectCast throws for an object that is not a VB6StatusBar, so the Nothing check only covers
    ''' a Nothing argument.
    ''' </summary>
    Private Sub IVB6CopyProperties_CopyFrom(ByVal control As Object) Implements IVB6CopyProperties.CopyFrom
        Dim source As VB6StatusBar = DirectCast(control, VB6StatusBar)
        If (source IsNot Nothing) Then
            ' Assigning StatusStrip also replaces Panels with an empty collection, so the copied
            ' panels below start from none.
            Me.StatusStrip = New StatusStrip()
            Me.StatusStrip.Size = source.StatusStrip.Size
            source.Parent.Controls.Add(Me.StatusStrip)
            ' Calls the base EndInit directly, skipping this class's EndInit, so the Style reapply
            ' and BackColor reset there do not run.
            MyBase.EndInit()

            'Copy existing properties;
            VB6Utils.CopyProperties(source, Me, "Width", "Height")

            'Copy the items;
            For Each sourceItem As VB6Panel In source.Panels
                ' Key, Text and Style go through Add, so the generic copy on the next line
                ' excludes them.
                Dim item As VB6Panel = Me.Panels.Add(-1, sourceItem.Key, sourceItem.Text, sourceItem.Style, Nothing)
                VB6Utils.CopyProperties(sourceItem, item, "Key", "Text", "Style")
                item.Picture = sourceItem.Picture
            Next
        End If
    End Sub
    Public Overrides Sub EndInit()
        ' Does nothing once initialization has ended, so a second call leaves the strip and panels
        ' alone.
        If (ObjectIsInitializing) Then
            If (Me.StatusStrip Is Nothing) Then
                Me.StatusStrip = New StatusStrip()
                ' For Name "StatusBar1" and Index 3 this gives "StatusBar1_003_Control".
                Me.StatusStrip.Name = String.Format("{0}_{1:000}_Control", Name, Index)
                Me.StatusStrip.ShowItemToolTips = True
                Me.Parent.Controls.Add(Me.StatusStrip)
            End If

            ' Panels are taken from the strip only when the collection is empty. The loop casts
            ' every item to ToolStripStatusLabel, so any other item type throws.
            If (Me.Panels.Count = 0) Then
                For Each item As ToolStripStatusLabel In Me.StatusStrip.Items
                    Me.Panels.Add(item)
                Next
            End If

            MyBase.EndInit()

            'Fix for Panel sizing;
            Me.Style = Me.Style
            Me.StatusStrip.BackColor = SystemColors.Control
        End If
    End Sub
    ''' <summary>
    ''' Declared WithEvents so that the Tick handler stays attached to whichever timer CheckTimer
    ''' assigns.
    ''' </summary>
    Private WithEvents _timer As Timer
    Protected Overridable Sub InnerControl_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragDrop
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub
    Protected Overridable Sub InnerControl_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragEnter
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub
    Protected Overridable Sub InnerControl_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles InnerControl.DragLeave
        ' DragLeave carries no DragEventArgs, so an empty set is built to feed the same
        ' OLEDragOver dispatch.
        Dim eventArgs As DragEventArgs = VB6Utils.CreateDragEventArgs()
        VB6Utils.DispatchOLEDragOverEvent(Me, eventArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub
    Protected Overridable Sub InnerControl_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragOver
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub
    Private Sub InnerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
        UpdatePanels()
    End Sub
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub
    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        Dim form As VB6Form = VB6Utils.GetFormContainer(Me)
        ' Form-level WhatsThisHelp takes over help; otherwise the normal HelpRequested handling
        ' runs.
        If (form IsNot Nothing AndAlso form.WhatsThisHelp) Then
            VB6Utils.ShowHelp(Me.Handle, VB6Methods.App6.HelpFile, Me.HelpContextID, Me.WhatsThisHelpID, form.WhatsThisHelp)
        Else
            MyBase.OnHelpRequested(e)
        End If
    End Sub
    Public Shared Widening Operator CType(ByVal obj As VB6StatusBar) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6StatusBar)(obj)
    End Operator
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6StatusBar
        Return VB6Variant.ConvertToType(Of VB6StatusBar)(var)
    End Operator
    Private Sub Panel_Click(ByVal sender As Object, ByVal e As EventArgs)
        If (Not Me.IsDisposed) Then
            ' Labels that FindVB6Item cannot map back to a panel raise nothing.
            Dim item As VB6Panel = Me.Panels.FindVB6Item(DirectCast(sender, ToolStripStatusLabel))
            If (item IsNot Nothing) Then
                VB6PanelEventDispatcher.Raise(Me, "PanelClick", item)
            End If
        End If
    End Sub
    Private Sub Panel_DblClick(ByVal sender As Object, ByVal e As EventArgs)
        If (Not Me.IsDisposed) Then
            Dim item As VB6Panel = Me.Panels.FindVB6Item(DirectCast(sender, ToolStripStatusLabel))
            If (item IsNot Nothing) Then
                VB6PanelEventDispatcher.Raise(Me, "PanelDblClick", item)
            End If
        End If
    End Sub
    Private Sub Panel_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Me.RaiseStatusBarMouseEvent("MouseDown", sender, e)
    End Sub
    Private Sub Panel_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Me.RaiseStatusBarMouseEvent("MouseMove", sender, e)
    End Sub
    Private Sub Panel_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Me.RaiseStatusBarMouseEvent("MouseUp", sender, e)
    End Sub
    Private Sub RaiseStatusBarMouseEvent(ByVal eventName As String, ByVal sender As Object, ByVal e As MouseEventArgs)
        If (Not Me.IsDisposed) Then
            Dim label As ToolStripStatusLabel = TryCast(sender, ToolStripStatusLabel)
            ' Label-relative coordinates become strip-relative. A label whose Bounds.Left is 120
            ' clicked at X=5 reports X=125.
            Dim vb6Event As MouseEventArgs = New MouseEventArgs(e.Button, e.Clicks, label.Bounds.Left + e.X, label.Bounds.Top + e.Y, e.Delta)
            VB6Utils.DispatchMouseEvent(Me, vb6Event, eventName)
        End If
    End Sub
    ''' <summary>
    ''' Calls must be paired, because registering the same panel twice attaches the handlers twice
    ''' and raises each event twice.
    ''' </summary>
    Friend Sub RegisterItemEvents(ByVal item As VB6Panel, ByVal register As Boolean)
        If (register) Then
            AddHandler item.Object.Click, AddressOf Panel_Click
            AddHandler item.Object.DoubleClick, AddressOf Panel_DblClick
            AddHandler item.Object.MouseDown, AddressOf Panel_MouseDown
            AddHandler item.Object.MouseMove, AddressOf Panel_MouseMove
            AddHandler item.Object.MouseUp, AddressOf Panel_MouseUp
        Else
            RemoveHandler item.Object.Click, AddressOf Panel_Click
            RemoveHandler item.Object.DoubleClick, AddressOf Panel_DblClick
            RemoveHandler item.Object.MouseDown, AddressOf Panel_MouseDown
            RemoveHandler item.Object.MouseMove, AddressOf Panel_MouseMove
            RemoveHandler item.Object.MouseUp, AddressOf Panel_MouseUp
        End If
    End Sub
    ''' <summary>
    ''' Reassigning each panel's Style to itself runs the VB6Panel setter again. The timer does this
    ''' every second.
    ''' </summary>
    Friend Sub UpdatePanels()
        For Each item As VB6Panel In Panels
            item.Style = item.Style
        Next
    End Sub
#Region "Properties"
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Align() As VBRUN.AlignConstants
        Get
            Return VB6Utils.AlignGet(Me.StatusStrip)
        End Get
        Set(ByVal value As VBRUN.AlignConstants)
            VB6Utils.AlignSet(Me.StatusStrip, value)
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As StatusStrip
        Get
            Return Me.StatusStrip
        End Get
    End Property
    <Category("Behavior"), DefaultValue(0), Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' Any nonzero drop mode enables AllowDrop, and 0 disables it.
            Me.AllowDrop = (CInt(value) <> 0)
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Panels() As VB6Panels
        Get
            Return _panels
        End Get
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ShowTips() As Boolean
        Get
            Return Me.StatusStrip.ShowItemToolTips
        End Get
        Set(ByVal value As Boolean)
            Me.StatusStrip.ShowItemToolTips = value
        End Set
    End Property
    <Category("Appearance"), DefaultValue(""), Localizable(True)> _
    Public Property SimpleText() As String
        Get
            Return _textPanel.Text
        End Get
        Set(ByVal value As String)
            _textPanel.Text = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property StatusStrip() As StatusStrip
        Get
            Return DirectCast(Me.InnerControl, StatusStrip)
        End Get
        Set(ByVal value As StatusStrip)
            ' Replacing the inner control discards the old Panels collection and starts an empty
            ' one bound to this control.
            Me.InnerControl = value
            _panels = New VB6Panels(Me)
        End Set
    End Property
    <Category("Appearance"), DefaultValue(0)> _
    Public Property Style() As SbarStyleConstants
        Get
            Return _style
        End Get
        Set(ByVal value As SbarStyleConstants)
            ' The value is stored even during initialization, and EndInit reassigns it later to
            ' apply the item changes.
            _style = value
            If (Not ObjectIsInitializing) Then
                ' The Nothing test prevents entering simple style twice, which would add
                ' _textPanel a second time.
                If (value = SbarStyleConstants.sbrSimple AndAlso _panelVisible Is Nothing) Then
                    Dim itemsCount As Integer = Me.StatusStrip.Items.Count
                    ' With no items this gives an empty array, not Nothing, so simple style still
                    ' counts as applied.
                    ReDim _panelVisible(Me.StatusStrip.Items.Count - 1)
                    If (itemsCount > 0) Then
                        For n As Integer = 1 To Me.StatusStrip.Items.Count - 1
                            Dim item As ToolStripItem = Me.StatusStrip.Items(n)
                            _panelVisible(n) = item.Visible
                            item.Visible = False
                        Next
                        ' The first item stays visible but shrinks to 1 pixel, while items 1 and
                        ' up are hidden.
                        _savePanelWidth = Me.StatusStrip.Items(0).Width
                        Me.StatusStrip.Items(0).Width = 1
                    End If
                    _textPanel.AutoSize = False
                    _textPanel.Spring = True
                    _textPanel.DoubleClickEnabled = True
                    _textPanel.TextAlign = ContentAlignment.MiddleLeft
                    _textPanel.AutoToolTip = False
                    ' The label's height is the strip height minus the grip margin's vertical
                    ' total.
                    _textPanel.Height = Me.StatusStrip.Height - Me.StatusStrip.GripMargin.Vertical
                    Me.StatusStrip.Items.Add(_textPanel)
                ElseIf (value = 0 AndAlso _panelVisible IsNot Nothing) Then
                    Me.StatusStrip.Items.RemoveAt(Me.StatusStrip.Items.Count - 1)
                    If (Me.StatusStrip.Items.Count > 0) Then
                        Me.StatusStrip.Items(0).Width = _savePanelWidth
                        For n As Integer = 1 To Me.StatusStrip.Items.Count - 1
                            ' Restores items 1 and up from the saved flags. This relies on the
                            ' item count matching the count when simple style began.
                            Me.StatusStrip.Items(n).Visible = _panelVisible(n)
                        Next
                    End If
                    _panelVisible = Nothing
                End If
            End If
        End Set
    End Property
#End Region

End Class
