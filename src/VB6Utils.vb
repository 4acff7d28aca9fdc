' Shared runtime helpers that let VB6-style controls and forms run on Windows Forms: event
' dispatch, unit conversion, classic and OLE drag and drop, data binding, Print-style text output,
' colors and popup menus. Most events enter through the DispatchEvent overloads. These find the
' event's backing field or a control-array handler by reflection, pass the event through the
' focus, transparent-control and notifier hooks, and invoke it through a registered dispatcher or
' DynamicInvoke. Drag, OLE drag, click timing, pending focus events and cursor swaps live in
' shared fields, so only one of each is tracked at a time, and whatever starts one must clear what
' it set. The shared constructor scans this library and the client assembly for dispatchers and
' ProgIDs before any other member is used.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Public Class VB6Utils

   Public Const RightToLeft_Browsable As Boolean = True
   Public Const RightToLeft_Visibility As DesignerSerializationVisibility =
      DesignerSerializationVisibility.Visible

   ''' <summary>
   ''' Type name that GetClientPrinter also accepts when it looks for the client's shared Printer6
   ''' property.
   ''' </summary>
   Public Const VB6ProjectClassName As String = "VB6Project"

   Public Shared ReadOnly Transparent_Color As Color = Color.FromArgb(&HC0C0C0)

   ''' <summary>
   ''' Maps lower-case ProgIDs and alternate names to the public types that declare them.
   ''' ProcessType fills it while assemblies are parsed. The first type registered under a name
   ''' keeps it, unless a higher-priority VB6ObjectAttribute replaces that type.
   ''' </summary>
   Public Shared ReadOnly TypesWithProgID As New StringDictionary(Of Type)()

   ''' <summary>
   ''' Captured once when the class initializes and used by IsDoubleClick. CheckDoubleClick rereads
   ''' SystemInformation on every call, but these fields see a later change to the system setting
   ''' only if they are reassigned.
   ''' </summary>
   Public Shared DoubleClickArea As Size = SystemInformation.DoubleClickSize
   Public Shared DoubleClickMilliseconds As Integer = SystemInformation.DoubleClickTime

   ''' <summary>
   ''' Maps a delegate type to its dispatcher and is filled by ProcessType. DispatchEventCore and
   ''' the control-array path look a handler's type up here before falling back to reflection.
   ''' </summary>
   Friend Shared EventDispatchers As New Dictionary(Of Type, VBLibrary.Events.VB6EventDispatcherBase)
   ''' <summary>
   ''' One-shot override: the next DispatchEvent for a component or user control reads the event
   ''' field from this type instead of the runtime type, then resets it to Nothing.
   ''' </summary>
   Friend Shared EventSourceType As Type
   ''' <summary>
   ''' One-shot filter: the next dispatched event with this name is swallowed on any control or
   ''' form, and the field is reset to an empty string.
   ''' </summary>
   Friend Shared IgnoreThisEvent As String = ""

   ''' <summary>
   ''' The handle registries hold weak references, so recording a control's window or device-context
   ''' handle does not keep the control alive. SetHandle writes them and GetControlFromHandle reads
   ''' them.
   ''' </summary>
   Private Shared ReadOnly _
      s_controlHandles As New Dictionary(Of IntPtr, WeakReference)
   Private Shared ReadOnly _
      s_deviceContextHandles As New Dictionary(Of IntPtr, WeakReference)
   Private Shared ReadOnly _
      s_graphicsHandles As New Dictionary(Of IntPtr, WeakReference)
   ''' <summary>
   ''' Visited set for ParseAssembly. An assembly is added before its references are scanned, so
   ''' cycles among references end.
   ''' </summary>
   Private Shared ReadOnly _
      s_parsedAssemblies As New Dictionary(Of Assembly, Boolean)

   ''' <summary>
   ''' The transparent control and its container are captured on MouseDown, so MouseMove and MouseUp
   ''' reach the same control even after the pointer leaves it. They are cleared on MouseUp, or when
   ''' the control turns out to be disposed.
   ''' </summary>
   Private Shared s_clickedTransparentContainer As IVB6ControlContainer
   Private Shared s_clickedTransparentControl As IVB6TransparentControl
   ''' <summary>
   ''' Components whose LostFocus or GotFocus was held back by PreProcessLostFocusValidateEvent;
   ''' FirePendingEvent raises them later in VB6 order.
   ''' </summary>
   Private Shared s_controlWithPendingGotFocus As IVB6Component
   Private Shared s_controlWithPendingLostFocus As IVB6Component
   Private Shared s_ctxMenuStrip As ContextMenuStrip
   ''' <summary>
   ''' Classic drag state: -1 when idle and 1 while StartDragDrop's loop runs. A nested
   ''' StartDragDrop call with 0 or 2 ends the loop, and only 0 suppresses the DragDrop event.
   ''' </summary>
   Private Shared s_dragDropAction As Integer = -1
   Private Shared s_dragDropControl As Control
   ''' <summary>
   ''' Icon the drag cursor was last built from; CheckDragIcon rebuilds the cursor only when the
   ''' source's DragIcon differs from it.
   ''' </summary>
   Private Shared s_dragIcon As Bitmap = Nothing
   ''' <summary>
   ''' Set while FirePendingEvent dispatches, so the focus pre- and post-processing skip their logic
   ''' and a released event cannot be held back again.
   ''' </summary>
   Private Shared s_firingPendingEvent As Boolean
   ''' <summary>
   ''' Single slot written by IgnoreEvent; a new call replaces the previous control, name and
   ''' deadline.
   ''' </summary>
   Private Shared s_ignoreEventControl As Object
   Private Shared s_ignoreEventName As String
   Private Shared s_ignoreEventTime As DateTime
   ''' <summary>
   ''' Click timing for transparent controls. Comparing the two times lets
   ''' CheckTransparentControlEvents_Core avoid raising DblClick twice, and skip the Click that
   ''' would follow a double click.
   ''' </summary>
   Private Shared s_lastClickTime As DateTime
   Private Shared s_lastDoubleClickTime As DateTime
   ''' <summary>
   ''' OLE drag state shared by StartOLEDragDrop and the drag-over and drop dispatchers;
   ''' ClearOLEDragDropVariables resets all three fields when an operation ends.
   ''' </summary>
   Private Shared s_oleDragDropDataObject As VB6DataObject
   Private Shared s_oleDragDropSource As Control
   Private Shared s_oleDragDropSourceSink As IVB6DragDropSource
   ''' <summary>
   ''' Container whose cursor was replaced by a transparent control's cursor, and the value to put
   ''' back; RestoreMouseCursor undoes the swap.
   ''' </summary>
   Private Shared s_saveContainer As Object
   Private Shared s_saveContainerCursor As Object
   ''' <summary>
   ''' Reentrancy guard: events dispatched while transparent-control routing runs are not routed
   ''' again.
   ''' </summary>
   Private Shared s_transparentControlEventInProgress As Boolean

   ''' <summary>
   ''' Runs before any shared member is first used: library setup comes first, then this library's
   ''' dispatchers and ProgIDs, then the client assembly's.
   ''' </summary>
   Shared Sub New()
      VB6SpecialMethods.InitializeLibrary()
      ParseAssembly(GetType(VB6Utils).Assembly, False)
      ParseClientAssembly()
   End Sub

   ''' <summary>
   ''' Dock Fill and None both read back as vbAlignNone, so a control docked with Fill reports no
   ''' alignment.
   ''' </summary>
   Friend Shared Function AlignGet(ByVal ctrl As Control) As VBRUN.AlignConstants
      Select Case ctrl.Dock
         Case DockStyle.Top : Return VBRUN.AlignConstants.vbAlignTop
         Case DockStyle.Bottom : Return VBRUN.AlignConstants.vbAlignBottom
         Case DockStyle.Left : Return VBRUN.AlignConstants.vbAlignLeft
         Case DockStyle.Right : Return VBRUN.AlignConstants.vbAlignRight
         Case Else : Return VBRUN.AlignConstants.vbAlignNone
      End Select
   End Function

   ''' <summary>
   ''' Any other value calls VB6Errors.InvalidPropertyValue and leaves Dock as it was.
   ''' </summary>
   Friend Shared Sub AlignSet(ByVal ctrl As Control, ByVal value As VBRUN.AlignConstants)
      Select Case value
         Case VBRUN.AlignConstants.vbAlignNone : ctrl.Dock = DockStyle.None
         Case VBRUN.AlignConstants.vbAlignTop : ctrl.Dock = DockStyle.Top
         Case VBRUN.AlignConstants.vbAlignBottom : ctrl.Dock = DockStyle.Bottom
         Case VBRUN.AlignConstants.vbAlignLeft : ctrl.Dock = DockStyle.Left
         Case VBRUN.AlignConstants.vbAlignRight : ctrl.Dock = DockStyle.Right
         Case Else : VB6Errors.InvalidPropertyValue(Nothing)
      End Select
   End Sub

   ''' <summary>
   ''' Moves VB6Label and VB6Image children to the highest child indexes, which Windows Forms draws
   ''' at the back of the z-order, so lightweight controls sit behind the other controls. Other
   ''' containers with children are handled recursively.
   ''' </summary>
   Public Shared Sub ArrangeLightweightControls(ByVal container As Control)
      Dim indexes As New Dictionary(Of Control, Integer)
      Dim offset As Integer
      For Each ctrl As Control In container.Controls
         If TypeOf ctrl Is VB6Label OrElse TypeOf ctrl Is VB6Image Then
            indexes.Add(ctrl, container.Controls.GetChildIndex(ctrl))
         ElseIf ctrl.HasChildren Then
            ArrangeLightweightControls(ctrl)
         End If
      Next
      ' All indexes are recorded before any move, and each one is then shifted by the number of
      ' controls that are not lightweight.
      offset = container.Controls.Count - indexes.Count
      For Each kvp As KeyValuePair(Of Control, Integer) In indexes
         container.Controls.SetChildIndex(kvp.Key, kvp.Value + offset)
      Next
   End Sub

   ''' <summary>
   ''' DataSource assignment from a Tag: the value is a control name, looked up on the control's
   ''' parent by property or field name. Without a parent nothing happens, and an unknown name
   ''' assigns Nothing.
   ''' </summary>
   Private Shared Sub AssignDataSource(ByVal ctrl As Object, ByVal propValue As String)
      Dim vb6Ctrl As IVB6Control = TryCast(ctrl, IVB6Control)
      If vb6Ctrl IsNot Nothing AndAlso vb6Ctrl.Parent IsNot Nothing Then
         Dim dataSource As Object = GetControlOnForm(vb6Ctrl.Parent, propValue)
         Functions.SetProperty(ctrl, "DataSource", dataSource)
      End If
   End Sub

   ''' <summary>
   ''' Converts a bound field value to the property's type, which is String when none is given.
   ''' Nothing, and any value whose text is empty, becomes Nothing, so an empty string never reaches
   ''' ChangeType. Example: 42 with type Integer returns 42, and "" returns Nothing.
   ''' </summary>
   Public Shared Function BoundPropertyToValue(ByVal value As Object,
                                               Optional ByVal type As Type = Nothing) As Object
      If type Is Nothing Then type = GetType(String)
      If value Is Nothing OrElse value.ToString().Length = 0 Then
         Return Nothing
      ElseIf type Is GetType(VB6Variant) Then
         Return VB6VariantMethods.CVar6(value)
      Else
         Return System.Convert.ChangeType(value, type)
      End If
   End Function

   ''' <summary>
   ''' Re-parents a control the way VB6 assigns Container. The same parent is a no-op, a Toolbar is
   ''' refused, and an SSTab receives the control on its selected tab page.
   ''' </summary>
   Public Shared Sub ChangeContainer(ByVal ctrl As Control, ByVal container As Object)
      If container Is ctrl.Parent Then Return
      If TypeOf container Is VB6Toolbar Then
         VB6Errors.UnsupportedMember(ctrl, "The Toolbar control can't work as a container")
         Return
      End If
      Try
         If ctrl.Parent IsNot Nothing AndAlso ctrl.Parent.Controls.Contains(ctrl) Then
            ctrl.Parent.Controls.Remove(ctrl)
         End If
         If TypeOf container Is VB6SSTab Then
            DirectCast(container, VB6SSTab).SelectedTab.Controls.Add(ctrl)
         Else
            DirectCast(container, Control).Controls.Add(ctrl)
         End If
      Catch ex As Exception
         ' Any failure of the remove or the add, including a container that is not a Control,
         ' surfaces as VB error 425 instead of a .NET exception.
         Err.Raise(425, Nothing, "Invalid object use")
      End Try
   End Sub

   ''' <summary>
   ''' Starts a classic automatic drag when the left or right button is held and the pointer is near
   ''' the control's edge. The inner rectangle starts 5 pixels in and is 25 pixels smaller. For a
   ''' 100 by 40 client area it is (5, 5, 75, 15), so a move at (90, 10) starts a drag and a move at
   ''' (50, 10) does not.
   ''' </summary>
   Public Shared Function CheckAutomaticDrag(ByVal ddCtrl As IClassicDragDrop, ByVal e As MouseEventArgs,
                                             Optional ByVal netCtrl As Control = Nothing) As Boolean
      If ControlIsDisposed(ddCtrl) Then Return False
      If IsDesignMode OrElse ddCtrl.DragMode <> VBRUN.DragModeConstants.vbAutomatic OrElse
         Not IsMouseButtonPressed(MouseButtons.Left Or MouseButtons.Right) Then Return False
      ' netCtrl lets a wrapper pass the inner control whose client area is measured.
      If netCtrl Is Nothing Then netCtrl = DirectCast(ddCtrl, Control)
      Dim rect As Rectangle = netCtrl.ClientRectangle
      Dim x As Integer = rect.X + Math.Min(5, rect.Width - rect.X)
      Dim y As Integer = rect.Y + Math.Min(5, rect.Height - rect.Y)
      Dim width As Integer = rect.Width - Math.Min(25, rect.Width - rect.X)
      Dim height As Integer = rect.Height - Math.Min(25, rect.Height - rect.Y)
      Dim innerRect As New Rectangle(x, y, width, height)
      If innerRect.Contains(e.Location) Then Return False
      ' Action 1 begins the drag; StartDragDrop keeps control until the buttons are released or
      ' the drag is ended.
      StartDragDrop(ddCtrl, 1)
      Return True
   End Function

   ''' <summary>
   ''' Starts an automatic OLE drag once the mouse moves with a button down outside the client area;
   ''' a VB6TreeView starts it on any move with a button down. A wrapper is measured by its inner
   ''' control.
   ''' </summary>
   Public Shared Function CheckAutomaticOLEDrag(ByVal ctrl As IVB6Control,
                                                ByVal oleDragMode As VBRUN.OLEDragConstants,
                                                ByVal e As MouseEventArgs) As Boolean
      If ControlIsDisposed(ctrl) Then Return False
      If oleDragMode <> VBRUN.OLEDragConstants.vbOLEDragAutomatic OrElse
         e.Button = MouseButtons.None Then Return False
      Dim netCtrl As Control = DirectCast(ctrl, Control)
      If TypeOf ctrl Is VB6ControlWrapper Then netCtrl = DirectCast(ctrl, VB6ControlWrapper).InnerControl
      If Not TypeOf ctrl Is VB6TreeView Then
         If netCtrl.ClientRectangle.Contains(e.Location) Then Return False
      End If
      ' The control also serves as the source sink when it implements IVB6DragDropSource, so it
      ' can supply data and react to feedback.
      StartOLEDragDrop(ctrl, TryCast(ctrl, IVB6DragDropSource))
      Return True
   End Function

   ''' <summary>
   ''' Reports whether this click came within the system double-click time of the previous one, and
   ''' always stores the new time. Three quick clicks therefore give click, double, double.
   ''' </summary>
   Public Shared Function CheckDoubleClick(ByRef lastClickTime As DateTime) As Boolean
      Dim clickTime As DateTime = DateTime.Now
      Dim isDoubleClick As Boolean =
         clickTime.Subtract(lastClickTime).TotalMilliseconds <= SystemInformation.DoubleClickTime
      lastClickTime = clickTime
      Return isDoubleClick
   End Function

   ''' <summary>
   ''' Rebuilds the source control's cursor when the drag icon has changed, using the control's
   ''' DragIcon or else VB6Config.DragIcon.
   ''' </summary>
   Private Shared Sub CheckDragIcon(ByVal sourceControl As IClassicDragDrop)
      If (s_dragIcon Is Nothing AndAlso _
          Not sourceControl.DragIcon Is Nothing) OrElse _
         (Not s_dragIcon Is Nothing AndAlso _
          Not s_dragIcon Is sourceControl.DragIcon) Then
         s_dragIcon = sourceControl.DragIcon
         If s_dragIcon Is Nothing Then s_dragIcon = VB6Config.DragIcon
         If s_dragIcon Is Nothing Then
            DirectCast(sourceControl, Control).Cursor.Dispose()
         Else
            DirectCast(sourceControl,
                           Control).Cursor = New Cursor(s_dragIcon.GetHicon())
         End If
      End If
   End Sub

   ''' <summary>
   ''' A key handler that sets KeyCode to 0 marks the .NET key event as handled, which is how VB6
   ''' code cancels a key.
   ''' </summary>
   Private Shared Sub CheckKeyEventHandled(ByVal args As Object(), ByVal e As KeyEventArgs)
      If CShort(args(0)) = 0 Then e.Handled = True
   End Sub

   ''' <summary>
   ''' Wraps the routing so that a nested call returns False at once. A control disposed during
   ''' routing drops the MouseDown capture instead of throwing, and the guard is reset in Finally
   ''' either way.
   ''' </summary>
   Private Shared Function CheckTransparentControlEvents(ByVal ctrl As Object, ByVal eventName As String,
                                                         ByVal ParamArray args As Object()) As Boolean
      Dim result As Boolean
      If s_transparentControlEventInProgress Then Return False
      s_transparentControlEventInProgress = True
      Try
         result = CheckTransparentControlEvents_Core(ctrl, eventName, args)
      Catch ex As ObjectDisposedException
         s_clickedTransparentControl = Nothing
         s_clickedTransparentContainer = Nothing
      Finally
         s_transparentControlEventInProgress = False
      End Try
      Return result
   End Function

   ''' <summary>
   ''' Routes mouse and click events that arrive on a container to the lightweight transparent
   ''' control under the pointer. It returns True when such a control took the event, which makes
   ''' the caller skip the container's own handler. MouseMove and MouseUp go to the control captured
   ''' on MouseDown. Otherwise the control is found by hit-testing the container's list, and a
   ''' background transparent control passes the search to its parent.
   ''' </summary>
   Private Shared Function CheckTransparentControlEvents_Core(ByVal ctrl As Object, ByVal eventName As String,
                                                              ByVal ParamArray args As Object()) As Boolean
      If Not Functions.IsAnyOf(eventName, "Click", "DblClick", "MouseDown", "MouseUp", "MouseMove") Then
         Return False
      End If
      Dim transpCtrl As IVB6TransparentControl
      ' Screen position of the pointer at this moment, not the position carried by the event;
      ' ToClientPoint converts it later for mouse events.
      Dim pt As Point = Control.MousePosition
      Dim container As IVB6ControlContainer = TryCast(ctrl, IVB6ControlContainer)
      If s_clickedTransparentControl IsNot Nothing AndAlso Functions.IsAnyOf(eventName, "MouseMove", "MouseUp") Then
         transpCtrl = s_clickedTransparentControl
         container = s_clickedTransparentContainer
      Else
         If container Is Nothing Then
            Dim backgroundCtrl As IVB6TransparentControl = TryCast(ctrl, IVB6TransparentControl)
            If backgroundCtrl IsNot Nothing AndAlso backgroundCtrl.IsBackgroundControl Then
               container = TryCast(DirectCast(ctrl, IVB6Control).Parent, IVB6ComponentContainer)
            End If
         End If
         ' The event is left to the container when it has no transparent controls or the pointer
         ' is over none of them; the cursor swap is undone first.
         If container Is Nothing Then Return False
         Dim transparentControls As List(Of IVB6TransparentControl) = container.TransparentControls
         If transparentControls Is Nothing Then Return False
         transpCtrl = FindTransparentControl(transparentControls, pt)
         If transpCtrl Is Nothing Then
            RestoreMouseCursor()
            Return False
         End If
         ' Entering a new container swaps its cursor for the transparent control's cursor and
         ' remembers the old one for RestoreMouseCursor.
         Dim netContainer As Object = TryCast(container, Control)
         If netContainer IsNot Nothing AndAlso s_saveContainer IsNot netContainer Then
            RestoreMouseCursor()
            s_saveContainer = netContainer
            s_saveContainerCursor = Functions.GetProperty(s_saveContainer, "Cursor", Nothing)
            Functions.SetProperty(s_saveContainer, "Cursor", Functions.GetProperty(transpCtrl, "Cursor", Nothing))
         End If
      End If

      Dim vb6Ctrl As IVB6Control = DirectCast(transpCtrl, IVB6Control)
      ' A Click that follows a recent click is treated as part of a double click and is not
      ' raised.
      If eventName = "Click" Then
         If Not CheckDoubleClick(s_lastClickTime) Then
            DispatchEvent(DirectCast(vb6Ctrl, IVB6Component), eventName)
         End If
      ElseIf eventName = "DblClick" Then
         ' DblClick is raised only when no double click has been raised since the last click,
         ' because MouseDown may already have raised it.
         If s_lastClickTime > s_lastDoubleClickTime Then
            s_lastDoubleClickTime = DateTime.Now
            DispatchEvent(DirectCast(vb6Ctrl, IVB6Component), eventName)
         End If
      Else
         ' Mouse arguments are (button, shift, x, y). The x and y values are replaced with the
         ' point in the transparent control's client area, in the container's scale units.
         pt = transpCtrl.ToClientPoint(pt)
         args(2) = container.FromPixelsX(pt.X, False)
         args(3) = container.FromPixelsY(pt.Y, False, True)
         DispatchEvent(DirectCast(vb6Ctrl, IVB6Component), eventName, args)
         ' A second MouseDown within the double-click time raises DblClick right after it, and the
         ' control is captured for the following moves and MouseUp.
         If Functions.IsAnyOf(eventName, "MouseDown") Then
            If CheckDoubleClick(s_lastClickTime) Then
               s_lastDoubleClickTime = DateTime.Now
               DispatchEvent(DirectCast(vb6Ctrl, IVB6Component), "DblClick")
            End If
            s_clickedTransparentControl = transpCtrl
            s_clickedTransparentContainer = container
         ElseIf Functions.IsAnyOf(eventName, "MouseUp") Then
            ' MouseUp raises Click unless a double click was raised since the last click, then
            ' releases the capture. Example: two quick presses give MouseDown, MouseUp, Click,
            ' MouseDown, DblClick, MouseUp, with no second Click.
            If s_lastClickTime > s_lastDoubleClickTime Then
               s_lastClickTime = DateTime.Now
               DispatchEvent(DirectCast(vb6Ctrl, IVB6Component), "Click")
            End If
            s_clickedTransparentControl = Nothing
            s_clickedTransparentContainer = Nothing
         End If
      End If
      Return True
   End Function

   ''' <summary>
   ''' Clears with col. When Clear throws and VB6Config.ManageGDIClearMethodError is set, it instead
   ''' fills a rectangle from the origin with the size of baseRect. Any other failure is ignored, so
   ''' callers never see an exception here.
   ''' </summary>
   Friend Shared Sub ClearGraphics(ByVal gr As Graphics, ByVal col As Color, ByVal baseRect As Rectangle)
      Try
         gr.Clear(col)
      Catch ex As Exception When VB6Config.ManageGDIClearMethodError
         Using br As New SolidBrush(col)
            gr.FillRectangle(br, 0, 0, baseRect.Width, baseRect.Height)
         End Using
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' Ends the OLE drag state; the next drag-over builds a new data object.
   ''' </summary>
   Private Shared Sub ClearOLEDragDropVariables()
      s_oleDragDropSource = Nothing
      s_oleDragDropDataObject = Nothing
      s_oleDragDropSourceSink = Nothing
   End Sub

   ''' <summary>
   ''' Returns True when events for ctrl must not be raised. A component container answers for
   ''' itself, and a control on a form that is not a VB6Form is always enabled. Otherwise, with no
   ''' VB6 container, events are off, except for a VB6UserControl whose event field is declared by
   ''' UserControl or VB6UserControl.
   ''' </summary>
   Private Shared Function ContainerEventsAreDisabled(ByVal ctrl As IVB6Component,
                                                      Optional ByVal eventField As FieldInfo = Nothing) As Boolean
      Dim container As IVB6ComponentContainer = GetComponentContainer(ctrl)
      If container IsNot Nothing Then Return container.EventsAreDisabled()
      Dim netCtrl As Control = TryCast(ctrl, Control)
      If netCtrl IsNot Nothing Then
         Dim form As Object = netCtrl.FindForm()
         If form IsNot Nothing AndAlso Not GetType(VB6Form).IsAssignableFrom(form.GetType()) Then Return False
      End If
      Return Not TypeOf ctrl Is VB6UserControl OrElse eventField Is Nothing OrElse
         (eventField.DeclaringType IsNot GetType(UserControl) AndAlso
          eventField.DeclaringType IsNot GetType(VB6UserControl))
   End Function

   ''' <summary>
   ''' Context-menu copies carry the original VB6Menu in Tag (see CopyMenuItem), so the click is
   ''' raised on the menu the program defined.
   ''' </summary>
   Private Shared Sub ContextMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
      Events.VB6EventDispatcher.Raise(DirectCast(DirectCast(sender,
         ToolStripMenuItem).Tag, VB6Menu), "Click")
   End Sub

   ''' <summary>
   ''' Looks up a control registered by GetControlDCHandle. A handle that was never registered
   ''' throws unless throwIfNotFound is False, and a collected control returns Nothing.
   ''' </summary>
   Public Shared Function ControlFromDCHandle(ByVal handle As IntPtr,
                                              Optional ByVal throwIfNotFound As Boolean = True) As Object
      Return GetControlFromHandle(handle, throwIfNotFound, s_deviceContextHandles)
   End Function

   Public Shared Function ControlFromHandle(ByVal handle As IntPtr,
                                            Optional ByVal throwIfNotFound As Boolean = True) As Object
      Return GetControlFromHandle(handle, throwIfNotFound, s_controlHandles)
   End Function

   ''' <summary>
   ''' Only a Control can count as disposed here; Nothing or any other object counts as not
   ''' disposed.
   ''' </summary>
   Friend Shared Function ControlIsDisposed(ByVal ctrl As Object) As Boolean
      Dim netCtrl As Control = TryCast(ctrl, Control)
      Return netCtrl IsNot Nothing AndAlso netCtrl.IsDisposed
   End Function

   ''' <summary>
   ''' Walks up the parents. Reaching a Form or UserControl means the control is attached and not
   ''' initializing; running out of parents first means it is still being built. A form with no
   ''' parent also reports True.
   ''' </summary>
   Public Shared Function ControlIsInitializing(ByVal ctrl As Control) As Boolean
      Do
         Dim parentCtrl As Control = ctrl.Parent
         If parentCtrl Is Nothing Then Return True
         If TypeOf parentCtrl Is Form OrElse TypeOf parentCtrl Is UserControl Then Exit Do
         ctrl = parentCtrl
      Loop
      Return False
   End Function

   ''' <summary>
   ''' Normalizes an ImageList index argument. Empty and numeric zero become Nothing, Null raises
   ''' the invalid-key error, and Nothing raises it too unless errorIfNothing is False. Example: 0
   ''' and "0" give Nothing, 3 stays 3, and "icon" stays "icon".
   ''' </summary>
   Public Shared Function ConvertImageListIndex(ByVal index As Object,
                                                Optional ByVal errorIfNothing As Boolean = True) As Object
      If VB6VariantMethods.IsEmpty6(index) Then Return Nothing
      If (errorIfNothing AndAlso index Is Nothing) OrElse VB6VariantMethods.IsNull6(index) Then
         Err.Raise(35603, Nothing, "Invalid key")
      Else
         If index Is Nothing Then Return Nothing
         If IsNumeric(index) AndAlso CInt(index) = 0 Then Return Nothing
      End If
      Return index
   End Function

   ''' <summary>
   ''' Copies one VB6Menu into a popup copy. Tag points back at the source so clicks raise the
   ''' source's event, and only items outside a control array (Index below 0) get the shared click
   ''' handler. Submenus and separators are rebuilt recursively, and other item types are dropped.
   ''' </summary>
   Private Shared Sub CopyMenuItem(ByVal parent As Object,
                                   ByVal source As VB6Menu,
                                   ByVal dest As VB6Menu)
      dest.Tag = source
      dest.Name = source.Name
      dest.Text = source.Text
      dest.Checked = source.Checked
      dest.ToolTipText = source.ToolTipText
      dest.Visible = source.Visible
      dest.Enabled = source.Enabled
      dest.ShortcutKeys = source.ShortcutKeys
      If Not source.Image Is Nothing Then dest.Image = source.Image
      dest.SetMenuParent(parent)
      With DirectCast(dest, ToolStripItem)
         If source.Index < 0 Then
            AddHandler .Click, AddressOf ContextMenu_Click
         End If
      End With
      For Each sourceMenu As ToolStripItem In source.DropDownItems
         Dim sourceMenu2 As VB6Menu = TryCast(sourceMenu, VB6Menu)
         If Not sourceMenu2 Is Nothing Then
            Dim menu As New VB6Menu()
            dest.DropDownItems.Add(menu)
            VB6Utils.CopyMenuItem(parent, sourceMenu2, menu)
         ElseIf TypeOf sourceMenu Is ToolStripSeparator Then
            dest.DropDownItems.Add(New ToolStripSeparator)
         End If
      Next
   End Sub

   ''' <summary>
   ''' Copies writable, non-indexed public properties from source to destination, skipping names
   ''' listed in exceptions. Name, Name6 and Index are never copied, and Container is copied only
   ''' for lightweight controls. ICloneable values are cloned, and value types and Nothing are
   ''' copied directly. Other references are skipped unless flagged, so the two objects do not share
   ''' them. A property whose get or set throws is skipped silently.
   ''' </summary>
   Public Shared Sub CopyProperties(ByVal source As Object, ByVal destination As Object,
                                    ByVal ParamArray exceptions As String())
      ' The pseudo-name "*nonbrowsable*" in exceptions also skips properties marked
      ' Browsable(False).
      Dim skipNonBrowsable As Boolean = Array.IndexOf(exceptions, "*nonbrowsable*") >= 0
      For Each pi As PropertyInfo In source.GetType().GetProperties()
         Dim propName As String = pi.Name
         Dim copyReference As Boolean = False
         If pi.CanWrite AndAlso pi.GetIndexParameters().Length <= 0 AndAlso
            Array.IndexOf(exceptions, propName) < 0 Then
            If Functions.IsAnyOf(propName, "Name", "Name6", "Index", "Container") Then
               If Not Functions.EqualStrings(propName, "Container") OrElse
                  Not TypeOf source Is VB6LightweightControl Then Continue For
               ' Container, ParentForm and OcxState are copied by reference even when they do not
               ' implement ICloneable.
               copyReference = True
            ElseIf Functions.IsAnyOf(propName, "ParentForm") AndAlso TypeOf source Is IVB6HasParentForm Then
               copyReference = True
            ElseIf Functions.IsAnyOf(propName, "OcxState") AndAlso TypeOf source Is AxHost Then
               copyReference = True
            ElseIf skipNonBrowsable Then
               Dim attr As BrowsableAttribute = Functions.GetCustomAttribute(Of BrowsableAttribute)(pi)
               If attr IsNot Nothing AndAlso Not attr.Browsable Then Continue For
            End If
            Try
               Dim value As Object = pi.GetValue(source, Nothing)
               If value IsNot Nothing Then
                  Dim ty As Type = value.GetType()
                  Dim cloneable As ICloneable = TryCast(value, ICloneable)
                  ' String implements ICloneable, so strings take this path.
                  If cloneable IsNot Nothing Then
                     value = cloneable.Clone()
                  ElseIf Not ty.IsValueType AndAlso Not copyReference Then
                     Continue For
                  End If
               End If
               pi.SetValue(destination, value, Nothing)
            Catch
            End Try
         End If
      Next
   End Sub

   ''' <summary>
   ''' Builds the fill brush for a VB6 FillStyle. vbFSTransparent returns Nothing, so callers must
   ''' skip the fill. Hatch styles draw the color over a transparent background, and unknown styles
   ''' fill solid. The returned brush is new, so the caller disposes it.
   ''' </summary>
   Friend Shared Function CreateBrush(ByVal color As Object, ByVal fillStyle As VBRUN.FillStyleConstants) As Brush
      Dim foreColor As Color = VB6Support.FromOleColor6(color)
      Dim backColor As Color = System.Drawing.Color.Transparent
      Select Case fillStyle
         Case VBRUN.FillStyleConstants.vbFSSolid
            Return New SolidBrush(foreColor)
         Case VBRUN.FillStyleConstants.vbFSTransparent
            Return Nothing
         Case VBRUN.FillStyleConstants.vbHorizontalLine
            Return New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Horizontal, foreColor, backColor)
         Case VBRUN.FillStyleConstants.vbVerticalLine
            Return New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Vertical, foreColor, backColor)
         Case VBRUN.FillStyleConstants.vbUpwardDiagonal
            Return New Drawing2D.HatchBrush(Drawing2D.HatchStyle.WideDownwardDiagonal, foreColor, backColor)
         Case VBRUN.FillStyleConstants.vbDownwardDiagonal
            Return New Drawing2D.HatchBrush(Drawing2D.HatchStyle.WideUpwardDiagonal, foreColor, backColor)
         Case VBRUN.FillStyleConstants.vbCross
            Return New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Cross, foreColor, backColor)
         Case VBRUN.FillStyleConstants.vbDiagonalCross
            Return New Drawing2D.HatchBrush(Drawing2D.HatchStyle.DiagonalCross, foreColor, backColor)
         Case Else
            Return New SolidBrush(foreColor)
      End Select
   End Function

   ''' <summary>
   ''' Drag arguments with no data, zero coordinates and key state, and every effect allowed.
   ''' </summary>
   Friend Shared Function CreateDragEventArgs() As DragEventArgs
      Return New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
   End Function

   ''' <summary>
   ''' Only looks up a dispatcher that ProcessType registered for this delegate type; nothing is
   ''' created here. A result of Nothing sends callers to their reflection path.
   ''' </summary>
   Protected Shared Function CreateEventDispatcher(ByVal handlerType As Type) As VBLibrary.Events.VB6EventDispatcherBase
      Dim dispatcher As VBLibrary.Events.VB6EventDispatcherBase = Nothing
      If EventDispatchers.TryGetValue(handlerType, dispatcher) Then Return dispatcher
      If VB6SpecialMethods.ConditionalBreak(0) Then
         Debugger.Break()
      End If
      Return Nothing
   End Function

   ''' <summary>
   ''' Width 0 or less becomes 1. Dash styles apply only at width 1, where the pattern lengths are
   ''' in pixels, so wider pens are solid unless invisible.
   ''' </summary>
   Friend Shared Function CreatePen(ByVal color As Object, ByVal width As Integer,
         ByVal drawStyle As VBRUN.DrawStyleConstants,
         Optional ByVal drawMode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbBlackness,
         Optional ByVal fillColor As Object = Nothing,
         Optional ByVal fillStyle As VBRUN.FillStyleConstants = VBRUN.FillStyleConstants.vbFSTransparent,
         Optional ByVal startEndCap As Drawing2D.LineCap = Drawing2D.LineCap.Flat) As Pen
      If width <= 0 Then width = 1
      Dim result As New Pen(VB6Support.FromOleColor6(color), width)
      ' A dashed style at width 3 therefore draws solid. vbInvisible replaces the pen with a
      ' transparent pen of width 1 at any width.
      If width = 1 OrElse drawStyle = VBRUN.DrawStyleConstants.vbInvisible Then
         Select Case drawStyle
            Case VBRUN.DrawStyleConstants.vbDash
               result.DashPattern = New Single() {20.0F, 5.0F}
            Case VBRUN.DrawStyleConstants.vbDot
               result.DashPattern = New Single() {3.0F, 3.0F}
            Case VBRUN.DrawStyleConstants.vbDashDot
               result.DashPattern = New Single() {10.0F, 5.0F, 5.0F, 5.0F}
            Case VBRUN.DrawStyleConstants.vbDashDotDot
               result.DashPattern = New Single() {10.0F, 3.0F, 3.0F, 3.0F, 3.0F, 3.0F}
            Case VBRUN.DrawStyleConstants.vbInvisible
               result = New Pen(System.Drawing.Color.Transparent)
         End Select
      End If
      ' Both ends use the same cap style.
      result.StartCap = startEndCap
      result.EndCap = startEndCap
      Return result
   End Function

   ''' <summary>
   ''' Detaches the click handlers that CopyMenuItem attached throughout the tree, then disposes and
   ''' clears the strip.
   ''' </summary>
   Friend Shared Sub DestroyContextMenu(ByVal ctxMenuStrip As ContextMenuStrip)
      If ctxMenuStrip Is Nothing Then Return
      For Each item As ToolStripItem In ctxMenuStrip.Items
         DestroyMenuItem(item)
      Next
      Functions.DisposeClear(ctxMenuStrip)
   End Sub

   ''' <summary>
   ''' The handler is removed when the item's name has no array suffix, which GetControlIndex
   ''' reports as -1; child items are handled recursively.
   ''' </summary>
   Private Shared Sub DestroyMenuItem(ByVal menuItem As ToolStripItem)
      Dim item As ToolStripMenuItem = TryCast(menuItem, ToolStripMenuItem)
      If item Is Nothing Then Return
      If GetControlIndex(item.Name) < 0 Then
         RemoveHandler item.Click, AddressOf ContextMenu_Click
      End If
      For Each child As ToolStripItem In item.DropDownItems
         DestroyMenuItem(child)
      Next
   End Sub

   ''' <summary>
   ''' Runs a cancelable event and copies back whatever the handler put in its single argument,
   ''' converted to T.
   ''' </summary>
   Public Shared Sub DispatchCancelableEvent(Of T)(ByVal ctrl As IVB6Component, ByVal eventName As String,
                                                   ByRef cancel As T)
      Dim args As Object() = New Object() {cancel}
      DispatchEvent(ctrl, eventName, args)
      cancel = CType(args(0), T)
   End Sub

   ''' <summary>
   ''' Raises classic DragOver on a control, using the current pointer position in the target's
   ''' scale mode; a source disposed during the drag raises nothing.
   ''' </summary>
   Private Shared Sub DispatchDragOverEvent(ByVal targetCtrl As IVB6Control,
                                            ByVal sourceCtrl As Control, ByVal pt As Point, ByVal state As Integer)
      Dim x As Single, y As Single
      If ControlIsDisposed(sourceCtrl) Then Return
      VB6Utils.GetMouseInfo(targetCtrl, Nothing, Nothing, x, y,
                            CInt(GetControlContainerOrSelf(targetCtrl).ScaleMode))
      Events.VB6DragOverEventDispatcher.Raise(targetCtrl, "DragOver",
                                              sourceCtrl, x, y, CShort(state))
   End Sub

   Private Shared Sub DispatchDragOverEvent(ByVal targetForm As VB6Form,
                                            ByVal sourceCtrl As Control, ByVal pt As Point, ByVal state As Integer)
      Dim x As Single, y As Single
      If ControlIsDisposed(sourceCtrl) Then Return
      VB6Utils.GetMouseInfo(targetForm, Nothing, Nothing, x, y,
                            CInt(targetForm.ScaleMode))
      VB6Utils.DispatchEvent(DirectCast(targetForm, IVB6ComponentContainer), "DragOver",
                             sourceCtrl, x, y, CShort(state))
   End Sub

   ''' <summary>
   ''' Central dispatcher for controls, and the order of its steps matters. Cheap filters run first:
   ''' disposed control, disabled container, and the one-shot ignores. Next the event field is
   ''' resolved. Then the focus, transparent-control and notifier hooks may consume the event, and
   ''' only after that is the handler invoked. The after-notification and focus post-processing run
   ''' only when a field was found.
   ''' </summary>
   Public Shared Sub DispatchEvent(ByVal ctrl As IVB6Component, ByVal eventName As String,
                                   ByVal ParamArray args As Object())
      If ControlIsDisposed(ctrl) Then Return
      Dim isUserControl As Boolean = TypeOf ctrl Is VB6UserControl
      ' User controls are checked later, once the event field is known, because their built-in
      ' events stay enabled without a VB6 container.
      If Not isUserControl AndAlso ContainerEventsAreDisabled(ctrl) Then Return

      ' The global one-shot filter comes before everything else, and it is consumed even though no
      ' handler runs.
      If Not String.IsNullOrEmpty(IgnoreThisEvent) AndAlso eventName = IgnoreThisEvent Then
         IgnoreThisEvent = ""
         Return
      End If
      ' The per-control filter from IgnoreEvent applies only before its deadline, and the first
      ' match consumes it; an expired entry stays in the slot until it is replaced.
      If s_ignoreEventControl IsNot Nothing AndAlso s_ignoreEventControl Is ctrl AndAlso
         Not String.IsNullOrEmpty(s_ignoreEventName) AndAlso
         Functions.EqualStrings(s_ignoreEventName, eventName) AndAlso
         Now < s_ignoreEventTime Then
         s_ignoreEventControl = Nothing
         s_ignoreEventName = ""
         Return
      End If

      ' An index of 0 or above marks a control-array member; setting EventSourceType forces the
      ' single-control path by making the index -1.
      Dim ty As Type = ctrl.GetType()
      Dim index As Short = ctrl.Index
      If EventSourceType IsNot Nothing Then
         If EventSourceType.IsAssignableFrom(ty) Then
            ty = EventSourceType
            index = -1
         ElseIf VB6SpecialMethods.ConditionalBreak(1) Then
            Debugger.Break()
         End If
         EventSourceType = Nothing
      End If

      Dim evtFieldName As String = eventName & "Event"
      ' A VB event named X is backed by a private field named XEvent. The bare name is tried too,
      ' first on the exact type only.
      Dim fi As FieldInfo = ty.GetField(evtFieldName, BindingFlags.Instance Or BindingFlags.NonPublic)
      If fi Is Nothing Then fi = ty.GetField(eventName, BindingFlags.Instance Or BindingFlags.NonPublic)
      If isUserControl AndAlso ContainerEventsAreDisabled(ctrl, fi) Then Return

      ' Pre-processing returns False when it holds back a focus event, and the transparent router
      ' and NotifyBeforeEvent return True when they consumed or cancelled the event. In all three
      ' cases the handler is skipped, and so is the post-processing.
      If Not PreProcessLostFocusValidateEvent(ctrl, eventName, args) OrElse
         CheckTransparentControlEvents(ctrl, eventName, args) OrElse
         VB6EventNotifier.NotifyBeforeEvent(ctrl, eventName, args) Then Return

      ' GetField on a derived type cannot see private fields of its base classes, so the base
      ' chain is walked until a match is found or the chain ends.
      If fi Is Nothing Then
         Do
            ty = ty.BaseType
            If ty Is Nothing Then Exit Do
            fi = ty.GetField(evtFieldName, BindingFlags.Instance Or BindingFlags.NonPublic)
            If fi IsNot Nothing Then Exit Do
            fi = ty.GetField(eventName, BindingFlags.Instance Or BindingFlags.NonPublic)
         Loop While fi Is Nothing
      End If
      If fi Is Nothing Then
         If VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()
         Return
      End If

      ' A control-array member first gets the parent's shared handler, which is named like
      ' Text1_Click and takes a ByRef Short index as its first parameter. After that, any handler
      ' attached to the control itself runs.
      If index < 0 Then
         DispatchEventCore(TryCast(fi.GetValue(ctrl), [Delegate]), args)
      Else
         Dim parentCtrl As Object = ctrl.Parent
         Dim subInfo As MethodInfo = GetControlArrayEventHandler(ctrl, parentCtrl, eventName, args)
         If subInfo IsNot Nothing Then
            ' With a dispatcher for the field's delegate type, the array handler is invoked with
            ' the index; without one, InvokeControlArrayEvent calls it by reflection when
            ' EventDispatchers holds any entry.
            Dim dispatcher As VBLibrary.Events.VB6EventDispatcherBase = CreateEventDispatcher(fi.FieldType)
            If dispatcher IsNot Nothing Then
               dispatcher.Dispatch(dispatcher.GetControlArrayHandler(parentCtrl, subInfo), index, args)
            ElseIf EventDispatchers.Count > 0 Then
               InvokeControlArrayEvent(ctrl, subInfo, args)
            End If
         End If
         DispatchEventCore(TryCast(fi.GetValue(ctrl), [Delegate]), args)
      End If
      VB6EventNotifier.NotifyAfterEvent(ctrl, eventName, args)
      PostProcessLostFocusValidateEvent(ctrl, eventName, args)
   End Sub

   ''' <summary>
   ''' Form dispatcher: it uses the same one-shot filter and hooks, and GetEventFieldValue reads the
   ''' event field, searching no higher than the default form type. A form with events disabled
   ''' raises nothing.
   ''' </summary>
   Public Shared Sub DispatchEvent(ByVal ctrl As IVB6ComponentContainer, ByVal eventName As String,
                                   ByVal ParamArray args As Object())
      If ctrl.EventsAreDisabled() Then Return
      If Not String.IsNullOrEmpty(IgnoreThisEvent) AndAlso eventName = IgnoreThisEvent Then
         IgnoreThisEvent = ""
         Return
      End If
      If Not CheckTransparentControlEvents(ctrl, eventName, args) AndAlso
         Not VB6EventNotifier.NotifyBeforeEvent(ctrl, eventName, args) Then
         DispatchEventCore(GetEventFieldValue(ctrl, eventName, ExternalObjectsHelpers.DefaultFormType), args)
         VB6EventNotifier.NotifyAfterEvent(ctrl, eventName, args)
      End If
   End Sub

   ''' <summary>
   ''' User-control dispatcher: a handler attached to the control's own event wins. Only when there
   ''' is none does a control-array member fall back to the parent's Name_Event method.
   ''' EventSourceType, if set, limits the field search and is consumed.
   ''' </summary>
   Public Shared Sub DispatchEvent(ByVal userCtrl As IVB6UserControl, ByVal eventName As String,
                                   ByVal ParamArray args As Object())
      If CheckTransparentControlEvents(userCtrl, eventName, args) OrElse
         VB6EventNotifier.NotifyBeforeEvent(userCtrl, eventName, args) Then Return
      Dim baseType As Type = ExternalObjectsHelpers.DefaultUserControlType
      If EventSourceType IsNot Nothing Then
         baseType = EventSourceType
         EventSourceType = Nothing
      End If
      Dim comp As IVB6Component = DirectCast(userCtrl, IVB6Component)
      Dim handler As [Delegate] = GetEventFieldValue(userCtrl, eventName, baseType)
      If handler IsNot Nothing Then
         DispatchEventCore(handler, args)
      ElseIf comp.Index >= 0 AndAlso comp.Parent IsNot Nothing Then
         Dim parentCtrl As Object = comp.Parent
         Dim subInfo As MethodInfo = GetControlArrayEventHandler(comp, parentCtrl, eventName, args)
         If subInfo IsNot Nothing Then InvokeControlArrayEvent(comp, subInfo, args)
      End If
      VB6EventNotifier.NotifyAfterEvent(userCtrl, eventName, args)
   End Sub

   ''' <summary>
   ''' Lets callers holding the concrete class reach the IVB6UserControl path instead of the
   ''' IVB6Component overload.
   ''' </summary>
   Public Shared Sub DispatchEvent(ByVal ctrl As VB6UserControl, ByVal eventName As String,
                                   ByVal ParamArray args As Object())
      DispatchEvent(DirectCast(ctrl, IVB6UserControl), eventName, args)
   End Sub

   ''' <summary>
   ''' Invokes a handler list. Nothing happens when there is no handler or while the application is
   ''' exiting. A dispatcher registered for the delegate type runs it with index -1. Otherwise
   ''' DynamicInvoke is used, and the invocation wrapper is removed so callers see the handler's own
   ''' exception.
   ''' </summary>
   Private Shared Sub DispatchEventCore(ByVal eventHandler As [Delegate],
                          ByVal args As Object())
      If eventHandler Is Nothing OrElse _
         VB6Methods.internal_ApplicationIsExiting Then
         Return
      End If

      Dim dispatcher As VBLibrary.Events.VB6EventDispatcherBase = _
         CreateEventDispatcher(eventHandler.GetType())
      If Not dispatcher Is Nothing Then
         dispatcher.Dispatch(eventHandler, -1, args)
         Return
      End If

      If VB6SpecialMethods.ConditionalBreak(0) Then
         Debugger.Break()
      End If

      Try
         eventHandler.DynamicInvoke(args)
      Catch ex As Exception
         If ex.InnerException Is Nothing Then Throw
         Throw ex.InnerException
      End Try
   End Sub

   ''' <summary>
   ''' Key events carry (KeyCode, Shift) as Shorts. Shifting the modifier keys right by 16 gives
   ''' Shift 1, Ctrl 2 and Alt 4, so Ctrl+Shift becomes 3. KeyUp for Tab is not raised.
   ''' </summary>
   Public Shared Sub DispatchKeyEvent(ByVal ctrl As IVB6Component, ByVal eventName As String,
                                      ByVal keyCode As Integer)
      If KeyDoesntFireTheEvent(eventName, keyCode) Then Return
      DispatchEvent(ctrl, eventName, CShort(keyCode), CShort(CInt(Control.ModifierKeys) >> 16))
   End Sub

   ''' <summary>
   ''' A handler can cancel a key by setting KeyCode to 0, which marks e as handled; other changes
   ''' to KeyCode are not written back.
   ''' </summary>
   Public Shared Sub DispatchKeyEvent(ByVal ctrl As IVB6Component, ByVal eventName As String,
                                      ByVal e As KeyEventArgs)
      If KeyDoesntFireTheEvent(eventName, e) Then Return
      Dim keyCode As Short = CShort(e.KeyCode)
      Dim args As Object() = New Object() {keyCode, CShort(CInt(e.Modifiers) >> 16)}
      DispatchEvent(ctrl, eventName, args)
      CheckKeyEventHandled(args, e)
   End Sub

   Public Shared Sub DispatchKeyEvent(ByVal ctrl As VB6Form, ByVal eventName As String,
                                      ByVal e As KeyEventArgs)
      If KeyDoesntFireTheEvent(eventName, e) Then Return
      Dim keyCode As Short = CShort(e.KeyCode)
      Dim args As Object() = New Object() {keyCode, CShort(CInt(e.Modifiers) >> 16)}
      DispatchEvent(DirectCast(ctrl, IVB6ComponentContainer), eventName, args)
      CheckKeyEventHandled(args, e)
   End Sub

   ''' <summary>
   ''' This overload writes the handler's KeyCode back through the ByRef argument, so the caller
   ''' sees a changed or zeroed key.
   ''' </summary>
   Public Shared Sub DispatchKeyEvent(ByVal ctrl As VB6Form, ByVal eventName As String,
                                      ByRef keyCode As Short)
      If KeyDoesntFireTheEvent(eventName, CInt(keyCode)) Then Return
      Dim args As Object() = New Object() {keyCode, CShort(CInt(Control.ModifierKeys) >> 16)}
      DispatchEvent(DirectCast(ctrl, IVB6ComponentContainer), eventName, args)
      keyCode = CShort(args(0))
   End Sub

   ''' <summary>
   ''' When the key is filtered out, EventSourceType is cleared here, because no DispatchEvent runs
   ''' to consume it and it would otherwise redirect the next event.
   ''' </summary>
   Public Shared Sub DispatchKeyEvent(ByVal ctrl As VB6UserControl, ByVal eventName As String,
                                      ByVal keyCode As Integer)
      If KeyDoesntFireTheEvent(eventName, keyCode) Then
         EventSourceType = Nothing
         Return
      End If
      DispatchEvent(ctrl, eventName, CShort(keyCode), CShort(CInt(Control.ModifierKeys) >> 16))
   End Sub

   Public Shared Sub DispatchKeyEvent(ByVal ctrl As VB6UserControl, ByVal eventName As String,
                                      ByVal e As KeyEventArgs)
      If KeyDoesntFireTheEvent(eventName, e) Then
         EventSourceType = Nothing
         Return
      End If
      Dim keyCode As Short = CShort(e.KeyCode)
      Dim args As Object() = New Object() {keyCode, CShort(CInt(e.Modifiers) >> 16)}
      DispatchEvent(ctrl, eventName, args)
      CheckKeyEventHandled(args, e)
   End Sub

   ''' <summary>
   ''' The handler may change or zero KeyAscii, and the result is returned through keyAscii.
   ''' </summary>
   Public Shared Sub DispatchKeyPressEvent(ByVal ctrl As IVB6Component, ByRef keyAscii As Short)
      Dim args As Object() = New Object() {keyAscii}
      DispatchEvent(ctrl, "KeyPress", args)
      keyAscii = CShort(args(0))
   End Sub

   ''' <summary>
   ''' A zero from the handler cancels the keystroke. Any other change replaces KeyChar through Chr,
   ''' so the new code is read as an ANSI code. Example: a handler that turns 97 into 65 makes the
   ''' control receive "A".
   ''' </summary>
   Public Shared Sub DispatchKeyPressEvent(ByVal ctrl As IVB6Component, ByVal e As KeyPressEventArgs)
      Dim keyAscii As Short = GetKeyAsciiShort(e)
      Dim args As Object() = New Object() {keyAscii}
      DispatchEvent(ctrl, "KeyPress", args)
      Dim newKeyAscii As Integer = CShort(args(0))
      If newKeyAscii = 0 Then
         e.Handled = True
         Return
      End If
      If newKeyAscii <> keyAscii Then e.KeyChar = Chr(newKeyAscii)
   End Sub

   Public Shared Sub DispatchKeyPressEvent(ByVal ctrl As VB6Form, ByVal e As KeyPressEventArgs)
      Dim keyAscii As Short = GetKeyAsciiShort(e)
      Dim args As Object() = New Object() {keyAscii}
      DispatchEvent(DirectCast(ctrl, IVB6ComponentContainer), "KeyPress", args)
      Dim newKeyAscii As Integer = CShort(args(0))
      If newKeyAscii = 0 Then
         e.Handled = True
         Return
      End If
      If newKeyAscii <> keyAscii Then e.KeyChar = Chr(newKeyAscii)
   End Sub

   Public Shared Sub DispatchKeyPressEvent(ByVal ctrl As VB6UserControl, ByVal e As KeyPressEventArgs)
      Dim keyAscii As Short = GetKeyAsciiShort(e)
      Dim args As Object() = New Object() {keyAscii}
      DispatchEvent(ctrl, "KeyPress", args)
      Dim newKeyAscii As Integer = CShort(args(0))
      If newKeyAscii = 0 Then
         e.Handled = True
         Return
      End If
      If newKeyAscii <> keyAscii Then e.KeyChar = Chr(newKeyAscii)
   End Sub

   ''' <summary>
   ''' Mouse events carry (Button, Shift, X, Y). Dividing MouseButtons by 1048576 gives Left 1,
   ''' Right 2 and Middle 4, and dividing the modifier keys by 65536 gives Shift 1, Ctrl 2 and Alt
   ''' 4. Coordinates are converted to the container's scale. A control on a plain .NET form gets
   ''' raw pixels, and a control with neither a container nor such a form gets no event.
   ''' </summary>
   Public Shared Sub DispatchMouseEvent(ByVal ctrl As IVB6Control, ByVal e As MouseEventArgs,
                                        ByVal eventName As String)
      Dim cc As IVB6ControlContainer = GetControlContainerOrSelf(ctrl)
      If cc Is Nothing Then
         If ParentIsNetForm(ctrl, True) Then
            DispatchEvent(DirectCast(ctrl, IVB6Component), eventName,
                          CShort(CInt(e.Button) / 1048576),
                          CShort(CInt(Control.ModifierKeys) / 65536),
                          CSng(e.X), CSng(e.Y))
         End If
      Else
         Dim button As Short = CShort(CInt(e.Button) / 1048576)
         Dim shift As Short = CShort(CInt(Control.ModifierKeys) / 65536)
         Dim x As Single = cc.FromPixelsX(e.X, False)
         Dim y As Single = cc.FromPixelsY(e.Y, False, True)
         DispatchEvent(DirectCast(ctrl, IVB6Component), eventName, button, shift, x, y)
      End If
   End Sub

   ''' <summary>
   ''' Forms convert through their own scale with ignoreMenu False, while the control overload above
   ''' passes True for Y.
   ''' </summary>
   Public Shared Sub DispatchMouseEvent(ByVal ctrl As VB6Form, ByVal e As MouseEventArgs,
                                        ByVal eventName As String)
      Dim button As Short = CShort(CInt(e.Button) / 1048576)
      Dim shift As Short = CShort(CInt(Control.ModifierKeys) / 65536)
      Dim x As Single = ctrl.FromPixelsX(e.X, False)
      Dim y As Single = ctrl.FromPixelsY(e.Y, False, False)
      DispatchEvent(DirectCast(ctrl, IVB6ComponentContainer), eventName, button, shift, x, y)
   End Sub

   ''' <summary>
   ''' Takes an already-encoded button and shift with pixel coordinates; nothing is raised when the
   ''' control has no VB6 container.
   ''' </summary>
   Public Shared Sub DispatchMouseEvent(ByVal ctrl As IVB6Control, ByVal eventName As String,
                                        ByVal button As Short, ByVal shift As Short,
                                        ByVal xMouse As Integer, ByVal yMouse As Integer)
      Dim cc As IVB6ControlContainer = GetControlContainer(ctrl)
      If cc Is Nothing Then Return
      Dim x As Single = cc.FromPixelsX(xMouse, False)
      Dim y As Single = cc.FromPixelsY(yMouse, False, False)
      DispatchEvent(DirectCast(ctrl, IVB6Component), eventName, button, shift, x, y)
   End Sub

   ''' <summary>
   ''' Raises OLEDragDrop. The shared data object is created if needed and asked to fetch its data
   ''' from the source. The handler's effect becomes the drop result, and the OLE state is cleared
   ''' because the drop ends the operation. The event's screen point is converted to the control's
   ''' scale.
   ''' </summary>
   Public Shared Sub DispatchOLEDragDropEvent(ByVal ctrl As IVB6Control, ByVal e As DragEventArgs)
      If ControlIsDisposed(ctrl) OrElse ContainerEventsAreDisabled(ctrl) Then Return
      EnsureVB6DataObject(e.Data, True)
      Dim effects As Integer = CInt(e.AllowedEffect)
      Dim button As Short = CShort(CInt(Control.MouseButtons) / 1048576)
      Dim shift As Short = CShort(CInt(Control.ModifierKeys) / 65536)
      Dim pt As Point = DirectCast(ctrl, Control).PointToClient(New Point(e.X, e.Y))
      Dim x As Single = FromPixelX(ctrl, pt.X, False)
      Dim y As Single = FromPixelY(ctrl, pt.Y, False, False)
      ' The source sink sees the allowed effects before the target's handler runs.
      If s_oleDragDropSourceSink IsNot Nothing Then
         s_oleDragDropSourceSink.OLEGiveFeedback(effects, False)
      End If
      Dim args As Object() = New Object() {s_oleDragDropDataObject, effects, button, shift, x, y}
      DispatchEvent(DirectCast(ctrl, IVB6Component), "OLEDragDrop", args)
      e.Effect = CType(CInt(args(1)), DragDropEffects)
      ClearOLEDragDropVariables()
   End Sub

   Public Shared Sub DispatchOLEDragDropEvent(ByVal ctrl As VB6Form, ByVal e As DragEventArgs)
      If ControlIsDisposed(ctrl) OrElse ctrl.EventsAreDisabled() Then Return
      EnsureVB6DataObject(e.Data, True)
      Dim effects As Integer = CInt(e.AllowedEffect)
      Dim button As Short = CShort(CInt(Control.MouseButtons) / 1048576)
      Dim shift As Short = CShort(CInt(Control.ModifierKeys) / 65536)
      Dim pt As Point = ctrl.PointToClient(New Point(e.X, e.Y))
      Dim scalePt As PointF = ctrl.PixelsToScaleCoords(pt.X, pt.Y, False, False)
      If s_oleDragDropSourceSink IsNot Nothing Then
         s_oleDragDropSourceSink.OLEGiveFeedback(effects, False)
      End If
      Dim args As Object() = New Object() {s_oleDragDropDataObject, effects, button, shift, scalePt.X, scalePt.Y}
      DispatchEvent(DirectCast(ctrl, IVB6ComponentContainer), "OLEDragDrop", args)
      e.Effect = CType(CInt(args(1)), DragDropEffects)
      ClearOLEDragDropVariables()
   End Sub

   ''' <summary>
   ''' Raises OLEDragOver on the target, then feedback on the source: a VB6 source control or form
   ''' gets OLEGiveFeedback with the target's chosen effect and defaultCursors set to True.
   ''' </summary>
   Public Shared Sub DispatchOLEDragOverEvent(ByVal ctrl As IVB6Control, ByVal e As DragEventArgs,
                                              ByVal state As VBRUN.DragOverConstants)
      If ControlIsDisposed(ctrl) OrElse ContainerEventsAreDisabled(ctrl) Then Return
      If s_oleDragDropDataObject Is Nothing Then
         s_oleDragDropDataObject = VB6DataObject.CreateFromNetDataObject(e.Data)
      End If
      ' effects starts as the allowed effects; the handler can narrow it through args(1), and
      ' e.Effect takes the result.
      Dim effects As Integer = CInt(e.AllowedEffect)
      Dim button As Short = CShort(CInt(Control.MouseButtons) / 1048576)
      Dim shift As Short = CShort(CInt(Control.ModifierKeys) / 65536)
      Dim pt As Point = DirectCast(ctrl, Control).PointToClient(New Point(e.X, e.Y))
      Dim x As Single = FromPixelX(ctrl, pt.X, False)
      Dim y As Single = FromPixelY(ctrl, pt.Y, False, False)
      Dim args As Object() = New Object() {s_oleDragDropDataObject, effects, button, shift, x, y, state}
      Dim userCtrl As VB6UserControl = TryCast(ctrl, VB6UserControl)
      If userCtrl IsNot Nothing Then
         DispatchEvent(userCtrl, "OLEDragOver", args)
      Else
         DispatchEvent(DirectCast(ctrl, IVB6Component), "OLEDragOver", args)
      End If
      effects = CInt(args(1))
      If s_oleDragDropSourceSink IsNot Nothing Then
         s_oleDragDropSourceSink.OLEGiveFeedback(effects, False)
      End If
      Dim sourceCtrl As IVB6Control = TryCast(s_oleDragDropSource, IVB6Control)
      Dim sourceForm As VB6Form = TryCast(s_oleDragDropSource, VB6Form)
      If sourceCtrl IsNot Nothing Then
         DispatchEvent(DirectCast(sourceCtrl, IVB6Component), "OLEGiveFeedback", effects, True)
      ElseIf sourceForm IsNot Nothing Then
         DispatchEvent(DirectCast(sourceForm, IVB6ComponentContainer), "OLEGiveFeedback", effects, True)
      ElseIf state = VBRUN.DragOverConstants.vbLeave Then
         ClearOLEDragDropVariables()
      End If
      e.Effect = CType(effects, DragDropEffects)
   End Sub

   Public Shared Sub DispatchOLEDragOverEvent(ByVal ctrl As VB6Form, ByVal e As DragEventArgs,
                                              ByVal state As VBRUN.DragOverConstants)
      If ControlIsDisposed(ctrl) OrElse ctrl.EventsAreDisabled() Then Return
      If s_oleDragDropDataObject Is Nothing Then
         s_oleDragDropDataObject = VB6DataObject.CreateFromNetDataObject(e.Data)
      End If
      Dim effects As Integer = CInt(e.AllowedEffect)
      Dim button As Short = CShort(CInt(Control.MouseButtons) / 1048576)
      Dim shift As Short = CShort(CInt(Control.ModifierKeys) / 65536)
      Dim pt As Point = ctrl.PointToClient(New Point(e.X, e.Y))
      Dim scalePt As PointF = ctrl.PixelsToScaleCoords(pt.X, pt.Y, False, False)
      If s_oleDragDropSourceSink IsNot Nothing Then
         s_oleDragDropSourceSink.OLEGiveFeedback(effects, False)
      End If
      Dim args As Object() = New Object() {s_oleDragDropDataObject, effects, button, shift, scalePt.X, scalePt.Y, state}
      DispatchEvent(DirectCast(ctrl, IVB6ComponentContainer), "OLEDragOver", args)
      e.Effect = CType(CInt(args(1)), DragDropEffects)
      Dim sourceCtrl As IVB6Control = TryCast(s_oleDragDropSource, IVB6Control)
      Dim sourceForm As VB6Form = TryCast(s_oleDragDropSource, VB6Form)
      If sourceCtrl IsNot Nothing Then
         DispatchEvent(DirectCast(sourceCtrl, IVB6Component), "OLEGiveFeedback", e.Effect, True)
         Return
      End If
      If sourceForm IsNot Nothing Then
         DispatchEvent(DirectCast(sourceForm, IVB6ComponentContainer), "OLEGiveFeedback", e.Effect, True)
         Return
      End If
      If state = VBRUN.DragOverConstants.vbLeave Then ClearOLEDragDropVariables()
   End Sub

   ''' <summary>
   ''' VB6 Validate is skipped while the form is closing or has activation events disabled, unless
   ''' the control sits on a plain .NET form. A handler that sets Cancel to True cancels the focus
   ''' change through e.
   ''' </summary>
   Public Shared Sub DispatchValidate(ByVal ctrl As IVB6Control, ByVal e As CancelEventArgs)
      If Not ParentIsNetForm(ctrl, True) Then
         Dim netCtrl As Control = TryCast(ctrl, Control)
         If netCtrl IsNot Nothing Then
            Dim form As VB6Form = TryCast(netCtrl.FindForm(), VB6Form)
            If form IsNot Nothing AndAlso (CInt(form.FormCloseStatus) <> 0 OrElse form.DisableActivateEvent) Then
               Return
            End If
         End If
      End If
      Dim args As Object() = New Object() {False}
      DispatchEvent(DirectCast(ctrl, IVB6Component), "Validate", args)
      If CBool(args(0)) Then e.Cancel = True
   End Sub

   Public Shared Sub DispatchValidate(ByVal ctrl As VB6UserControl, ByVal e As CancelEventArgs)
      If Not ParentIsNetForm(ctrl, True) Then
         Dim netCtrl As Control = ctrl
         If netCtrl IsNot Nothing Then
            Dim form As VB6Form = TryCast(netCtrl.FindForm(), VB6Form)
            If form IsNot Nothing AndAlso (CInt(form.FormCloseStatus) <> 0 OrElse form.DisableActivateEvent) Then
               Return
            End If
         End If
      End If
      Dim args As Object() = New Object() {False}
      DispatchEvent(ctrl, "Validate", args)
      If CBool(args(0)) Then e.Cancel = True
   End Sub

   ''' <summary>
   ''' Emulates Print on a container that supports graphics. Arguments become text through
   ''' GetDisplayString and are drawn at CurrentX and CurrentY, which stay after the last text so a
   ''' following Print continues the line. A tab marker first flushes the pending text, then moves
   ''' CurrentX.
   ''' </summary>
   Friend Shared Sub DrawText(ByVal cc As IVB6ControlContainer, ByVal gs As IVB6GraphicsSupport,
                              ByVal ParamArray arguments As Object())
      If arguments Is Nothing OrElse arguments.Length = 0 Then Return
      Dim gr As Graphics = cc.AllocateGraphics(Nothing)
      Dim fn As Font = gs.Font
      Dim sb As New System.Text.StringBuilder()
      For i As Integer = 0 To arguments.Length - 1
         Dim arg As Object = arguments(i)
         If TypeOf arg Is TabInfo Then
            DrawTextCore(cc, gs, gr, fn, sb)
            Dim tab As TabInfo = DirectCast(arg, TabInfo)
            ' A tab with no column jumps to the next tab stop, which is 15 spaces wide times 1.5.
            ' With a stop of 240 units, CurrentX 100 becomes 240, and CurrentX 240 becomes 480,
            ' because a position already on a stop still advances a full stop.
            If tab.Column < 0 Then
               Dim sp As String = New String(" "c, 15)
               Dim tabSize As Single = cc.FromPixelsX(CInt(MeasureTextWidth(gr, sp, fn) * 1.5F), False)
               gs.CurrentX += (tabSize - gs.CurrentX Mod tabSize)
            Else
               ' For Tab(n), the column's x is the width of n-1 spaces times 1.5; if that lies
               ' left of CurrentX, the text moves down one line first.
               Dim sp As String = New String(" "c, Math.Max(tab.Column - 1, 0))
               Dim columnX As Single = cc.FromPixelsX(CInt(MeasureTextWidth(gr, sp, fn) * 1.5F), False)
               If columnX < gs.CurrentX Then
                  gs.CurrentY += cc.FromPixelsY(MeasureTextHeight(gr, "Gg", fn), False, False)
               End If
               gs.CurrentX = columnX
            End If
         Else
            Dim s As String = GetDisplayString(arg)
            sb.Append(s)
         End If
      Next
      DrawTextCore(cc, gs, gr, fn, sb)
      ' The graphics come from the container and go back to it, with one release for the one
      ' allocation.
      cc.ReleaseGraphics(gr)
   End Sub

   ''' <summary>
   ''' Draws the accumulated text and empties sb for reuse. The text is split into line breaks, tabs
   ''' and runs. A break resets CurrentX and adds one line height, measured from "Gg". A tab moves
   ''' to the next stop, which is 8 spaces wide times 1.5. A run is drawn at the current position.
   ''' </summary>
   Private Shared Sub DrawTextCore(ByVal cc As IVB6ControlContainer,
                                   ByVal gs As IVB6GraphicsSupport, ByVal gr As Graphics, ByVal fn As Font,
                                   ByVal sb As System.Text.StringBuilder)
      If sb.Length = 0 Then Return
      Dim matches As MatchCollection = _
         Regex.Matches(sb.ToString(),
                   "\r\n|\r|\n|\t|[^\r\n\t]+", RegexOptions.Compiled)
      sb.Length = 0
      For i As Integer = 0 To matches.Count - 1
         Dim s As String = matches(i).Value
         If s = ControlChars.Cr OrElse s = ControlChars.Lf OrElse _
            s = ControlChars.CrLf Then
            gs.CurrentX = 0
            gs.CurrentY += cc.FromPixelsY(VB6Utils.MeasureTextHeight(gr, "Gg", fn), False, False)
            Continue For
         ElseIf s = ControlChars.Tab Then
            Dim sp As String = New String(" "c, 8)
            Dim tabSize As Single = _
               cc.FromPixelsX(CInt(VB6Utils.MeasureTextWidth(gr, sp, fn) * 1.5F), False)
            gs.CurrentX += (tabSize - gs.CurrentX Mod tabSize)
            Continue For
         End If

         Dim x As Integer = cc.ToPixelsX(gs.CurrentX, False)
         Dim y As Integer = cc.ToPixelsY(gs.CurrentY, False, False)
         Dim pt As New Point(x, y)
         TextRenderer.DrawText(gr, s, fn, pt, gs.ForeColor, _
                               TextFormatFlags.NoPrefix Or TextFormatFlags.NoPadding)
         ' A run followed by a line break does not advance CurrentX, since the break resets it
         ' anyway.
         If i <> matches.Count - 1 AndAlso _
            matches(i + 1).Value.IndexOfAny(Constants.CrLfArray) >= 0 Then
            Continue For
         End If
         ' The run's pixel width is converted back to scale units before CurrentX advances.
         gs.CurrentX += cc.FromPixelsX(VB6Utils.MeasureTextWidth(gr, s, fn), False)
      Next
   End Sub

   ''' <summary>
   ''' Builds the shared data object from the .NET data on first use. With requestData set it also
   ''' asks the source for its data; the source is Nothing when the drag came from outside.
   ''' </summary>
   Private Shared Sub EnsureVB6DataObject(ByVal data As IDataObject,
                                          ByVal requestData As Boolean)
      If s_oleDragDropDataObject Is Nothing Then
         s_oleDragDropDataObject = VB6DataObject.CreateFromNetDataObject(data)
      End If
      If requestData Then s_oleDragDropDataObject.RequestData(s_oleDragDropSource)
   End Sub

   ''' <summary>
   ''' When transparent controls overlap, the first match in list order wins.
   ''' </summary>
   Private Shared Function FindTransparentControl(ByVal transparentControls As List(Of IVB6TransparentControl), _
ByVal pt As Point) As IVB6TransparentControl
      For Each ctrl As IVB6TransparentControl In transparentControls
         If ctrl.ContainsPoint(pt) Then
            Return ctrl
         End If
      Next
      Return Nothing
   End Function

   ''' <summary>
   ''' ctrl is ByRef so the pending field is cleared before dispatching; a handler can then hold
   ''' back a new event without it being lost or raised twice.
   ''' </summary>
   Private Shared Sub FirePendingEvent(ByRef ctrl As IVB6Component, ByVal eventName As String)
      If ctrl Is Nothing Then Return
      Try
         s_firingPendingEvent = True
         Dim c As IVB6Component = ctrl
         ctrl = Nothing
         VB6Utils.DispatchEvent(c, eventName)
      Finally
         s_firingPendingEvent = False
      End Try
   End Sub

   ''' <summary>
   ''' Maps VB6 system-color values, &amp;H80000000 plus an index, to SystemColors; other values are
   ''' converted with ColorTranslator.
   ''' </summary>
   Public Shared Function FromOleColor(ByVal value As Integer) As Color
      Select Case value
         Case &H80000000 : Return SystemColors.ScrollBar
         Case &H80000001 : Return SystemColors.Desktop
         Case &H80000002 : Return SystemColors.ActiveCaption
         Case &H80000003 : Return SystemColors.InactiveCaption
         Case &H80000004 : Return SystemColors.Menu
         Case &H80000005 : Return SystemColors.Window
         Case &H80000006 : Return SystemColors.WindowFrame
         Case &H80000007 : Return SystemColors.MenuText
         Case &H80000008 : Return SystemColors.WindowText
         Case &H80000009 : Return SystemColors.ActiveCaptionText
         Case &H8000000A : Return SystemColors.ActiveBorder
         Case &H8000000B : Return SystemColors.InactiveBorder
         Case &H8000000C : Return SystemColors.AppWorkspace
         Case &H8000000D : Return SystemColors.Highlight
         Case &H8000000E : Return SystemColors.HighlightText
         Case &H8000000F : Return SystemColors.Control
         Case &H80000010 : Return SystemColors.ControlDark
         Case &H80000011 : Return SystemColors.GrayText
         Case &H80000012 : Return SystemColors.ControlText
         Case &H80000013 : Return SystemColors.InactiveCaptionText
         Case &H80000014 : Return SystemColors.ControlLightLight
         Case &H80000015 : Return SystemColors.ControlDarkDark
         Case &H80000016 : Return SystemColors.ControlLight
         Case &H80000017 : Return SystemColors.InfoText
         Case &H80000018 : Return SystemColors.Info
         Case Else
            If (value And &HF0000000) = &H8000000 Then
               Return ColorTranslator.FromWin32(value)
            Else
               Return ColorTranslator.FromOle(value)
            End If
      End Select
   End Function

   ''' <summary>
   ''' Converts a pixel position or size to the container's scale units. Design mode, a control with
   ''' no Container, and a control on a plain .NET form keep the pixel value.
   ''' </summary>
   Public Shared Function FromPixelX(ByVal ctrl As IVB6Control, ByVal value As Integer,
                                     ByVal isSize As Boolean) As Single
      If VB6Utils.IsDesignMode OrElse _
         ctrl.Container Is Nothing Then Return value
      Dim cc As IVB6ControlContainer = VB6Utils.GetControlContainer(ctrl)
      If cc Is Nothing AndAlso ParentIsNetForm(ctrl, True) Then Return value
      Return cc.FromPixelsX(value, isSize)
   End Function

   Public Shared Function FromPixelX(ByVal ctrl As VB6Form, ByVal value As Integer,
                                     ByVal isSize As Boolean) As Single
      If VB6Utils.IsDesignMode Then Return value
      Return ctrl.FromPixelsX(value, isSize)
   End Function

   Public Shared Function FromPixelY(ByVal ctrl As IVB6Control, ByVal value As Integer,
ByVal isSize As Boolean, Optional ByVal ignoreMenu As Boolean = False) As Single
      If VB6Utils.IsDesignMode OrElse _
         ctrl.Container Is Nothing Then Return value
      Dim cc As IVB6ControlContainer = VB6Utils.GetControlContainer(ctrl)
      If cc Is Nothing AndAlso ParentIsNetForm(ctrl, True) Then Return value
      Return cc.FromPixelsY(value, isSize, ignoreMenu)
   End Function

   Public Shared Function FromPixelY(ByVal ctrl As VB6Form, ByVal value As Integer,
                                     ByVal isSize As Boolean,
                                     Optional ByVal ignoreMenu As Boolean = False) As Single
      If VB6Utils.IsDesignMode Then Return value
      Return ctrl.FromPixelsY(value, isSize, ignoreMenu)
   End Function

   ''' <summary>
   ''' Returns the recordset behind a data source: a wrapper's recordset, a simple source itself, or
   ''' else its Recordset property read by reflection, which is Nothing when the property is absent.
   ''' </summary>
   Public Shared Function GetAdoRecordset(ByVal source As IVB6DataSource) As Object
      If source Is Nothing Then Return Nothing
      If TypeOf source Is VB6DataSourceWrapper Then
         Return DirectCast(source, VB6DataSourceWrapper).Recordset
      ElseIf TypeOf source Is IVB6DataSourceSimple Then
         Return source
      End If
      Return Functions.GetProperty(source, "Recordset", Nothing)
   End Function

   ''' <summary>
   ''' Border thickness of a VB6 user control: none with BorderStyle 0, 2 pixels when flat, 4 pixels
   ''' when 3-D; any other Appearance value gives 0.
   ''' </summary>
   Friend Shared Function GetBorderSize(ByVal ctrl As VB6UserControl) As Size
      Dim borderWidth As Integer
      If CInt(ctrl.BorderStyle) = 0 Then
         borderWidth = 0
      ElseIf CInt(ctrl.Appearance) = 0 Then
         borderWidth = 2
      ElseIf ctrl.Appearance = VB6AppearanceConstants.ThreeD Then
         borderWidth = 4
      End If
      Return New Size(borderWidth, borderWidth)
   End Function

   ''' <summary>
   ''' Total frame thickness on each axis, the left gap plus the right gap between the window bounds
   ''' and the client area. Example: bounds from 100 to 520 with the client at 108 to 512 on screen
   ''' gives a width of 16.
   ''' </summary>
   Friend Shared Function GetBorderSize(ByVal frm As Form) As Size
      Dim bounds As Rectangle = frm.Bounds
      Dim client As Rectangle = frm.ClientRectangle
      Dim topLeft As Point = frm.PointToScreen(New Point(0, 0))
      Dim bottomRight As Point = frm.PointToScreen(New Point(client.Right, client.Bottom))
      Dim borderWidth As Integer = topLeft.X - bounds.Left + bounds.Right - bottomRight.X
      Dim borderHeight As Integer = topLeft.Y - bounds.Top + bounds.Bottom - bottomRight.Y
      Return New Size(borderWidth, borderHeight)
   End Function

   ''' <summary>
   ''' True when the parent's CancelButton is this control or one of a user control's constituent
   ''' controls.
   ''' </summary>
   Public Shared Function GetButtonCancelProperty(ByVal ctrl As IVB6Control) As Boolean
      Return VB6Utils.GetParentButton(ctrl, "CancelButton")
   End Function

   Public Shared Function GetButtonDefaultProperty(ByVal ctrl As IVB6Control) As Boolean
      Return VB6Utils.GetParentButton(ctrl, "AcceptButton")
   End Function

   ''' <summary>
   ''' Flattens the tree depth first, with each control followed by all of its descendants.
   ''' </summary>
   Public Shared Function GetChildControls(ByVal container As Control) As Control()
      Dim ctrls As New List(Of Control)
      For Each ctrl As Control In container.Controls
         ctrls.Add(ctrl)
         ctrls.AddRange(VB6Utils.GetChildControls(ctrl))
      Next
      Return ctrls.ToArray()
   End Function

   ''' <summary>
   ''' Skips this method and its caller, then returns the first assembly up the stack that is not
   ''' this library, or Nothing.
   ''' </summary>
   Friend Shared Function GetClientAssembly() As Assembly
      Dim stk As New StackTrace(2)
      For i As Integer = 0 To stk.FrameCount - 1
         Dim asm As Assembly = stk.GetFrame(i).GetMethod().DeclaringType.Assembly
         If asm Is Assembly.GetExecutingAssembly() Then Continue For
         Return asm
      Next
      Return Nothing
   End Function

   ''' <summary>
   ''' Finds the client's Printer6 through a shared property on a type named VisualBasic6_Support or
   ''' VB6Project. Types that throw are skipped, and Nothing means no printer was found.
   ''' </summary>
   Friend Shared Function GetClientPrinter() As Object
      For Each ty As Type In GetClientAssembly().GetTypes()
         Try
            If ty.Name = "VisualBasic6_Support" OrElse _
               ty.Name = VB6ProjectClassName Then
               Return ty.InvokeMember("Printer6", _
                             BindingFlags.GetProperty, Nothing, Nothing, Nothing)
            End If
         Catch
         End Try
      Next
      Return Nothing
   End Function

   Public Shared Function GetComponentContainer( _
         ByVal ctrl As IVB6Component) As IVB6ComponentContainer
      Return TryCast(ctrl.Parent, IVB6ComponentContainer)
   End Function

   ''' <summary>
   ''' Finds the parent's control-array handler named ControlName_Event, ignoring case. Event names
   ''' ending in Event6 or in 6 lose that suffix, and a name ending in 6 is retried with the 6 added
   ''' back. Example: control Text1_002 with event Change6 looks for Text1_Change, then
   ''' Text1_Change6. The method must take a ByRef Short index plus one parameter per event
   ''' argument.
   ''' </summary>
   Private Shared Function GetControlArrayEventHandler(ByVal ctrl As IVB6Component, _
         ByVal parentCtrl As Object, ByVal eventName As String, _
         ByVal args As Object()) As System.Reflection.MethodInfo
      If parentCtrl Is Nothing Then Return Nothing
      Dim methodName As String = VB6Utils.GetControlName(ctrl) & "_" & eventName
      If eventName.EndsWith("Event6") Then
         methodName = Functions.DeleteFromEnd(methodName, 6)
      ElseIf eventName.EndsWith("6") Then
         methodName = Functions.DeleteFromEnd(methodName, 1)
      End If

      Dim subInfo As MethodInfo = _
         parentCtrl.GetType().GetMethod(methodName, _
            BindingFlags.Instance Or BindingFlags.Public Or _
            BindingFlags.NonPublic Or BindingFlags.IgnoreCase)
      If subInfo Is Nothing AndAlso eventName.EndsWith("6") Then
         subInfo = parentCtrl.GetType().GetMethod(methodName & "6", _
            BindingFlags.Instance Or BindingFlags.Public Or _
            BindingFlags.NonPublic Or BindingFlags.IgnoreCase)
      End If
      If subInfo Is Nothing OrElse _
         subInfo.GetParameters.Length <> args.Length + 1 OrElse _
         subInfo.GetParameters()(0).ParameterType IsNot GetType(Short).MakeByRefType Then
         Return Nothing
      End If
      Return subInfo
   End Function

   Public Shared Function GetControlContainer(ByVal ctrl As IVB6Control) As IVB6ControlContainer
      Return VB6Utils.GetIVB6ControlContainer(ctrl)
   End Function

   Public Shared Function GetControlContainer(ByVal ctrl As VB6LightweightControl) As IVB6ControlContainer
      Return TryCast(ctrl.Container, IVB6ControlContainer)
   End Function

   ''' <summary>
   ''' A container control converts its own coordinates; other controls use their nearest VB6
   ''' container.
   ''' </summary>
   Public Shared Function GetControlContainerOrSelf(ByVal ctrl As IVB6Control) As IVB6ControlContainer
      Dim cc As IVB6ControlContainer = TryCast(ctrl, IVB6ControlContainer)
      If cc Is Nothing Then cc = VB6Utils.GetControlContainer(ctrl)
      Return cc
   End Function

   ''' <summary>
   ''' Records both the graphics object and the control under the device-context handle; the
   ''' control's entry is what ControlFromDCHandle returns.
   ''' </summary>
   Public Shared Function GetControlDCHandle(ByVal ctrl As Object, ByVal graphics As Object,
                                             ByVal handle As IntPtr) As Integer
      SetHandle(graphics, handle, s_graphicsHandles)
      Return SetHandle(ctrl, handle, s_deviceContextHandles)
   End Function

   ''' <summary>
   ''' A missing handle throws KeyNotFoundException unless throwIfNotFound is False, and a collected
   ''' target comes back as Nothing.
   ''' </summary>
   Public Shared Function GetControlFromHandle(ByVal handle As IntPtr, _
         ByVal throwIfNotFound As Boolean, ByVal dict As Dictionary(Of IntPtr, WeakReference)) As Object
      Dim ctrl As Object
      Try
         ctrl = dict(handle).Target
      Catch ex As Exception When Not throwIfNotFound
         ctrl = Nothing
      End Try
      Return ctrl
   End Function

   ''' <summary>
   ''' Accepts VB6 array syntax, so "Text1(3)" is searched as Text1_003. The search ignores case and
   ''' goes depth first, so a match deep inside an earlier child wins over a later sibling.
   ''' </summary>
   Public Shared Function GetControlFromName(ByVal container As Control,
                                             ByVal ctrlRef As String) As Control
      If container Is Nothing Then Return Nothing
      If String.IsNullOrEmpty(ctrlRef) Then Return Nothing
      ctrlRef = VB6Utils.GetNetControlName(ctrlRef)
      For Each ctrl As Control In container.Controls
         If ctrl.Name.ToUpper() = ctrlRef.ToUpper() Then Return ctrl
         Dim ctrl2 As Control = VB6Utils.GetControlFromName(ctrl, ctrlRef)
         If Not ctrl2 Is Nothing Then Return ctrl2
      Next
      Return Nothing
   End Function

   ''' <summary>
   ''' Registers the control under its window handle, which reading Handle creates if needed, so
   ''' ControlFromHandle can find it; anything that is not a control gives 0.
   ''' </summary>
   Public Shared Function GetControlHandle(ByVal ctrl As Object) As Integer
      Dim netCtrl As Control = TryCast(ctrl, Control)
      If netCtrl IsNot Nothing Then Return SetHandle(ctrl, netCtrl.Handle, s_controlHandles)
      Return 0
   End Function

   Public Shared Function GetControlIndex(ByVal ctrl As IVB6Component) As Short
      Return GetControlIndex(ctrl.Name)
   End Function

   ''' <summary>
   ''' Control-array members are named Name_nnn, with at least three digits. Example: "a_b_012"
   ''' gives 12 and "my_field" gives -1; an index above 32767 makes CShort overflow.
   ''' </summary>
   Public Shared Function GetControlIndex(ByVal name As String) As Short
      If name.IndexOf("_", StringComparison.CurrentCulture) >= 0 Then
         Dim m As Match = _
            Regex.Match(name, "^(?<name>.+?)_(?<index>\d{3,}$)")
         If m.Success Then Return CShort(m.Groups("index").Value)
      End If
      Return -1
   End Function

   Public Shared Function GetControlName(ByVal ctrl As IVB6Component) As String
      Return GetControlName(ctrl.Name)
   End Function

   ''' <summary>
   ''' Strips the array suffix, so "Text1_003" gives "Text1"; a name without a suffix of three or
   ''' more digits is returned unchanged.
   ''' </summary>
   Public Shared Function GetControlName(ByVal name As String) As String
      If name.IndexOf("_", StringComparison.CurrentCulture) >= 0 Then
         Return Regex.Replace(name, "^(?<name>.+?)_\d{3,}$",
                                                      "${name}")
      End If
      Return name
   End Function

   ''' <summary>
   ''' Tries a public or private property first, then a field; any reflection error yields Nothing.
   ''' </summary>
   Private Shared Function GetControlOnForm(ByVal form As Object, _
                                            ByVal controlName As String) As Object
      Try
         Dim pi As PropertyInfo = form.GetType().GetProperty(controlName,
                  BindingFlags.Public Or BindingFlags.Instance Or _
                  BindingFlags.NonPublic)
         If Not pi Is Nothing Then Return pi.GetValue(form, Nothing)
         Dim fi As FieldInfo = form.GetType().GetField(controlName,
                  BindingFlags.Public Or BindingFlags.Instance Or _
                  BindingFlags.NonPublic)
         If Not fi Is Nothing Then Return fi.GetValue(form)
      Catch
      End Try
      Return Nothing
   End Function

   ''' <summary>
   ''' Walks the parent properties to the nearest component container, skipping any container that
   ''' can hold controls but does not list ctrl as a constituent. Returns Nothing when the chain
   ''' runs out.
   ''' </summary>
   Public Shared Function GetControlParent(ByVal ctrl As Object) As IVB6ComponentContainer
      Dim value As Object = ctrl
      While True
         value = ExternalObjectsHelpers.GetControlParentProperty(value)
         Dim ccc As IVB6CanContainControls = TryCast(value, IVB6CanContainControls)
         If Not ccc Is Nothing AndAlso Not ccc.IsConstituentControl(ctrl) Then Continue While
         If value Is Nothing OrElse TypeOf value Is IVB6ComponentContainer Then Exit While
      End While
      Return DirectCast(value, IVB6ComponentContainer)
   End Function

   ''' <summary>
   ''' Only forms and user controls expose a Controls6 collection; any other parent gives Nothing.
   ''' </summary>
   Public Shared Function GetControlsOnSameParent(ByVal ctrl As IVB6Control) As VB6ControlCollection
      If TypeOf ctrl.Parent Is VB6Form Then
         Return (DirectCast(ctrl.Parent, VB6Form)).Controls6
      ElseIf TypeOf ctrl.Parent Is VB6UserControl Then
         Return (DirectCast(ctrl.Parent, VB6UserControl)).Controls6
      End If
      Return Nothing
   End Function

   ''' <summary>
   ''' Calls Control's non-public GetState with argument 2 through reflection; if that call fails,
   ''' the Visible property is returned instead.
   ''' </summary>
   Public Shared Function GetControlVisibilityState(ByVal ctrl As Control) As Boolean
      Dim orgState As Boolean
      Try
         Dim param As Object() = New Object() {2}
         orgState = CBool(GetType(Control).InvokeMember("GetState",
            BindingFlags.InvokeMethod Or BindingFlags.NonPublic Or _
            BindingFlags.Instance, Nothing, ctrl, param))
      Catch
         orgState = ctrl.Visible
      End Try
      Return orgState
   End Function

   ''' <summary>
   ''' Wraps an Integer into the Short range when VB6Config asks for it or force is set. Example:
   ''' 40000 Mod 65536 is 40000, which is above 32767, so the result is -25536.
   ''' </summary>
   Friend Shared Function GetConvertIndexIntegerToShort(ByVal value As Integer,
                                                        Optional ByVal force As Boolean = False) As Integer
      If Not VB6Config.ConvertIndexIntegerToShortRange AndAlso Not force Then Return value
      Dim index As Integer = value Mod 65536
      If index > 32767 Then index -= 65536
      Return CShort(index)
   End Function

   ''' <summary>
   ''' Name of the printer that a new PrinterSettings selects, or an empty string when that fails.
   ''' </summary>
   Public Shared Function GetDefaultPrinterName() As String
      Try
         Dim ps As New PrinterSettings()
         Return ps.PrinterName
      Catch
         Return ""
      End Try
   End Function

   Public Shared Function GetDefaultPropertyInfo(ByVal ctrl As Object) As PropertyInfo
      Return TryCast(VB6SpecialMethods.GetDefaultMemberInfo(ctrl), System.Reflection.PropertyInfo)
   End Function

   ''' <summary>
   ''' Dir with the Directory attribute also returns files, so each entry is checked with GetAttr;
   ''' the results are full paths.
   ''' </summary>
   Public Shared Function GetDirectories(ByVal path As String) As String()
      Dim dirs As New List(Of String)()
      If Not path.EndsWith("\") Then path &= "\"

      Dim s As String = Dir(path, FileAttribute.Directory)
      Do Until String.IsNullOrEmpty(s)
         Dim fullPath As String = System.IO.Path.Combine(path, s)
         If (GetAttr(fullPath) And FileAttribute.Directory) = FileAttribute.Directory Then _
            dirs.Add(fullPath)
         s = Dir()
      Loop

      Return dirs.ToArray()
   End Function

   ''' <summary>
   ''' For a delegate type named ...EventHandler, creates the type ...EventDispatcher from the same
   ''' assembly, dropping the 7 letters of "Handler". Example: A.ClickEventHandler looks for
   ''' A.ClickEventDispatcher. A missing dispatcher for a name starting with VB6 is traced, and the
   ''' result is Nothing.
   ''' </summary>
   Private Shared Function GetDispatcher(ByVal ty As System.Type) As Object
      If GetType([Delegate]).IsAssignableFrom(ty) AndAlso _
         ty.FullName.EndsWith("EventHandler") Then
         Dim dispatcherName As String = _
            Functions.DeleteFromEnd(ty.FullName, 7) & "Dispatcher"
         Dim dispatcherType As Type = ty.Assembly.GetType(dispatcherName, False)
         If Not dispatcherType Is Nothing Then Return _
            Activator.CreateInstance(dispatcherType)
         If ty.FullName.StartsWith("VB6") Then DebugHelpers.Trace( _
                     "Event dispatcher not found for delegate '{0}'", _
                     ty.FullName)
      End If
      Return Nothing
   End Function

   ''' <summary>
   ''' Formats a value the way Print shows it. Numbers and enums get a leading space when not
   ''' negative, plus a trailing space, so 5 prints " 5 " and -5 prints "-5 ". Empty prints nothing,
   ''' Null prints "Null", a missing argument prints "Error 448", and colors print their OLE value.
   ''' Nothing raises error 91, and an array raises a type mismatch.
   ''' </summary>
   Public Shared Function GetDisplayString(ByVal value As Object) As String
      value = VB6SpecialMethods.GetDefaultMember6(value)
      If value Is Nothing Then
         Err.Raise(91)
      ElseIf value.GetType().IsArray Then
         VB6Errors.TypeMismatch(Nothing)
      End If

      Dim ty As Type = value.GetType()
      Dim result As String = value.ToString()
      If VB6VariantMethods.IsEmpty6(value) Then
         Return ""
      ElseIf VB6VariantMethods.IsNull6(value) OrElse DBNull.Value.Equals(value) Then
         Return "Null"
      ElseIf VB6VariantMethods.IsMissing6(value) Then
         Return "Error 448"
      ElseIf TypeOf value Is SpcInfo Then
         With DirectCast(value, SpcInfo)
            ' Spc inside Print gives 1.5 spaces per count and none for a negative count, so Spc(4)
            ' gives 6 spaces.
            Return New String(" "c, CInt(Math.Max(.Count, CShort(0)) * 1.5F))
         End With
      ElseIf ty Is GetType(System.Byte) OrElse _
         ty Is GetType(System.Int16) OrElse _
         ty Is GetType(System.Int32) OrElse _
         ty Is GetType(System.Double) OrElse _
         ty Is GetType(System.Single) Then
         If Not result.StartsWith("-") Then result = " "c & result
         Return result & " "c
      ElseIf ty Is GetType(System.Decimal) Then
         Dim d As Decimal = CDec(value)
         ' A fractional Decimal loses its trailing zeros, so 1.50 prints " 1.5 "; whole values
         ' keep their text.
         If d <> Int(d) Then result = result.TrimEnd("0"c)
         If Not result.StartsWith("-") Then result = " "c & result
         Return result & " "c
      ElseIf ty.IsEnum Then
         result = CLng(value).ToString() & " "c
         If Not result.StartsWith("-") Then result = " "c & result
         Return result
      ElseIf ty Is GetType(System.DateTime) Then
         ' A date whose date part equals the literal tested below prints only its time, and a date
         ' at midnight prints only its date.
         Dim dt As DateTime = VB6Methods.CDate6(result)
         If dt.Date = #12/30/1899# Then
            result = dt.ToLongTimeString()
         ElseIf dt.TimeOfDay.TotalMilliseconds = 0 Then
            result = dt.ToShortDateString()
         End If
         Return result & " "c
      ElseIf ty Is GetType(System.Drawing.Color) Then
         Return VB6Support.ToOleColor6(DirectCast(value, System.Drawing.Color)).ToString()
      End If

      Return result
   End Function

   ''' <summary>
   ''' Reads an event's backing field, walking the type chain with DeclaredOnly up to and including
   ''' baseType. Forms start at the default MDI or form type, and a user control starts at the first
   ''' user-control type found on the call stack.
   ''' </summary>
   Private Shared Function GetEventFieldValue(ByVal ctrl As Object,
                         ByVal eventName As String, ByVal baseType As Type) As [Delegate]
      Dim evtFieldName As String = eventName & "Event"
      Dim ty As Type = ctrl.GetType()
      If ExternalObjectsHelpers.DefaultMdiFormType.IsAssignableFrom(ty) Then
         ty = ExternalObjectsHelpers.DefaultMdiFormType
      ElseIf ExternalObjectsHelpers.DefaultFormType.IsAssignableFrom(ty) Then
         ty = ExternalObjectsHelpers.DefaultFormType
      ElseIf TypeOf ctrl Is IVB6UserControl Then
         ' Get the actual user control type, not the base one!
         Dim stk As New StackTrace(2)
         For i As Integer = 0 To stk.FrameCount - 1
            Dim meth As MethodBase = stk.GetFrame(i).GetMethod()
            If ExternalObjectsHelpers.DefaultUserControlType.IsAssignableFrom( _
                  meth.DeclaringType) Then
               ty = meth.DeclaringType
               Exit For
            End If
         Next
      End If
      Do
         Dim fi As FieldInfo = _
            ty.GetField(evtFieldName, _
                        BindingFlags.Instance Or BindingFlags.NonPublic Or _
                        BindingFlags.DeclaredOnly)
         If Not fi Is Nothing Then Return TryCast(fi.GetValue(ctrl), [Delegate])
         If ty Is baseType Then Exit Do
         ty = ty.BaseType
      Loop While Not ty Is Nothing
      Return Nothing
   End Function

   Public Shared Function GetFormContainer(ByVal ctrl As IVB6Control) As VB6Form
      Return TryCast(VB6Utils.GetControlContainer(ctrl), VB6Form)
   End Function

   Public Shared Function GetHeight(Of T As {Control, IVB6Control})(ByVal ctrl As T) _
      As Single
      Return VB6Utils.FromPixelY(ctrl, ctrl.Height, True)
   End Function

   ''' <summary>
   ''' Follows the parent properties until an IVB6ControlContainer is found, or Nothing at the top.
   ''' </summary>
   Friend Shared Function GetIVB6ControlContainer(ByVal ctrl As Object) As IVB6ControlContainer
      Dim tempParent As Object = ExternalObjectsHelpers.GetControlParentProperty(ctrl)
      Do Until TypeOf tempParent Is IVB6ControlContainer _
         OrElse tempParent Is Nothing
         tempParent = ExternalObjectsHelpers.GetControlParentProperty(tempParent)
      Loop
      Return DirectCast(tempParent, IVB6ControlContainer)
   End Function

   ''' <summary>
   ''' Reads KeyChar as a Unicode code when ConvertUnicodeInKeyPress is set, and otherwise as an
   ''' ANSI code.
   ''' </summary>
   Private Shared Function GetKeyAsciiShort(ByVal e As KeyPressEventArgs) As Short
      Dim keyAscii As Integer
      If VB6Config.ConvertUnicodeInKeyPress Then
         keyAscii = AscW(e.KeyChar)
      Else
         keyAscii = Asc(e.KeyChar)
      End If
      If keyAscii <= Short.MaxValue Then Return CType(
         keyAscii, Short)
      Return CType(keyAscii - Short.MaxValue, Short)
   End Function

   Public Shared Function GetLeft(Of T As {Control, IVB6Control})(ByVal ctrl As T) As Single
      Return VB6Utils.FromPixelX(ctrl, ctrl.Left, False)
   End Function

   ''' <summary>
   ''' The list comes back in reverse collection order.
   ''' </summary>
   Friend Shared Function GetLightweightControls( _
         ByVal container As IVB6ComponentContainer) As List(Of VB6LightweightControl)
      Dim ctrls As New List(Of VB6LightweightControl)
      For i As Integer = container.Components6.Count - 1 To 0 Step -1
         Dim ctrl As VB6LightweightControl = _
            TryCast(container.Components6.Item(i), VB6LightweightControl)
         If Not ctrl Is Nothing Then ctrls.Add(ctrl)
      Next
      Return ctrls
   End Function

   Public Shared Function GetMainMenuHeight(ByVal ctrl As IVB6Control) As Integer
      Return 0
   End Function

   ''' <summary>
   ''' Only a visible main menu strip adds height.
   ''' </summary>
   Public Shared Function GetMainMenuHeight(ByVal form As VB6Form) As Integer
      If form.MainMenuStrip IsNot Nothing AndAlso form.MainMenuStrip.Visible Then
         Return form.MainMenuStrip.Height
      Else
         Return 0
      End If
   End Function

   ''' <summary>
   ''' Bound controls that have a DataField and a changed value, in list order.
   ''' </summary>
   Public Shared Function GetModifiedBoundControls(
         ByVal boundControls As List(Of IVB6BoundControl)) _
      As List(Of IVB6BoundControl)
      Dim ctrls As New List(Of IVB6BoundControl)
      For Each ctrl As IVB6BoundControl In boundControls
         If ctrl.DataField.Length > 0 AndAlso ctrl.DataChanged Then
            ctrls.Add(ctrl)
         End If
      Next
      Return ctrls
   End Function

   ''' <summary>
   ''' Reports the current pointer position, not an event's, converted from scale mode 3 to
   ''' targetScaleMode, with button and shift encoded as in mouse events. Returns False when the
   ''' control is not a live Control with a handle, or has no usable container.
   ''' </summary>
   Public Shared Function GetMouseInfo(ByVal ctrl As IVB6Control,
         ByRef button As Short, ByRef shift As Short,
         ByRef x As Single, ByRef y As Single,
         Optional ByVal targetScaleMode As Integer = -1) As Boolean
      Dim netCtrl As Control = TryCast(ctrl, Control)
      If netCtrl Is Nothing OrElse netCtrl.IsDisposed OrElse
         Not netCtrl.IsHandleCreated Then Return False

      Dim mousePos As Point = netCtrl.PointToClient(Control.MousePosition)
      button = CShort(CInt(Control.MouseButtons) / 1048576)
      shift = CShort(CInt(Control.ModifierKeys) / 65536)
      Dim cc As IVB6ControlContainer = VB6Utils.GetControlContainerOrSelf(ctrl)
      If cc Is Nothing Then
         If ParentIsNetForm(ctrl, True) Then
            x = CType(mousePos.X, Single)
            y = CType(mousePos.Y, Single)
            Return True
         Else
            Return False
         End If
      Else
         x = cc.ScaleX(mousePos.X, 3, targetScaleMode)
         y = cc.ScaleY(mousePos.Y, 3, targetScaleMode)
         Return True
      End If
   End Function

   Public Shared Function GetMouseInfo(ByVal form As VB6Form, _
         ByRef button As Short, ByRef shift As Short, _
         ByRef x As Single, ByRef y As Single, _
         Optional ByVal targetScaleMode As Integer = -1) As Boolean
      If form.IsDisposed OrElse (Not form.IsHandleCreated) Then Return False

      Dim mousePos As Point = form.PointToClient(Control.MousePosition)
      button = CShort(CInt(Control.MouseButtons) / 1048576)
      shift = CShort(CInt(Control.ModifierKeys) / 65536)
      x = form.ScaleX(mousePos.X, 3, targetScaleMode)
      y = form.ScaleY(mousePos.Y, 3, targetScaleMode)
      Return True
   End Function

   ''' <summary>
   ''' Converts a VB6 name to a .NET name, so "Text1(3)" becomes "Text1_003"; the index is padded to
   ''' three digits to match GetControlIndex.
   ''' </summary>
   Public Shared Function GetNetControlName(ByVal ctrlRef As String) As String
      Dim m As Match = _
         Regex.Match(ctrlRef, "^(?<name>.+?)\((?<index>\d+)\)$")
      If m.Success Then
         ctrlRef = String.Format("{0}_{1:000}", m.Groups("name").Value, CInt(m.Groups("index").Value))
      End If
      Return ctrlRef
   End Function

   ''' <summary>
   ''' True when the parent's AcceptButton or CancelButton is the control itself or, for a user
   ''' control, one of its constituent controls.
   ''' </summary>
   Private Shared Function GetParentButton(ByVal ctrl As IVB6Control,
                                           ByVal propertyName As String) As Boolean
      Dim def As Object = Functions.GetProperty(ctrl.Parent, propertyName, Nothing)
      If def Is Nothing Then Return False

      If def Is ctrl Then Return True

      Dim userCtrl As VB6UserControl = TryCast(ctrl, VB6UserControl)
      If Not userCtrl Is Nothing Then
         For Each obj As Object In userCtrl.Controls6
            If def Is obj Then Return True
         Next
      End If
      Return False
   End Function

   ''' <summary>
   ''' Climbs the containers until one has a nonzero HelpContextID, stopping after a VB6Form;
   ''' returns 0 when none has one.
   ''' </summary>
   Private Shared Function GetParentHelpContextID(ByVal ctrl As IVB6Control) As Integer
      Dim id As Integer = 0
      Do
         Dim cc As IVB6ControlContainer = VB6Utils.GetControlContainer(ctrl)
         If cc Is Nothing Then Return id
         id = CInt(Functions.GetProperty(cc, "HelpContextID", 0))
         If id <> 0 Then Return id
         ctrl = TryCast(cc, IVB6Control)
      Loop While Not ctrl Is Nothing AndAlso Not TypeOf ctrl Is VB6Form
      Return id
   End Function

   ''' <summary>
   ''' Turns whatever was assigned to DataSource into an IVB6DataSource. VB6 sources pass through
   ''' and ADO recordsets are wrapped. Data environments yield the named DataMember, or Nothing when
   ''' the member name is empty, and data-source classes are asked for a recordset. Design mode and
   ''' Nothing give Nothing, and unsupported objects throw.
   ''' </summary>
   Public Shared Function GetRealDataSource(ByVal newDataSource As Object,
                                            ByVal newDataMember As String) As IVB6DataSource
      If VB6Utils.IsDesignMode Then
         Return Nothing
      ElseIf newDataSource Is Nothing Then
         Return Nothing
      ElseIf TypeOf newDataSource Is IVB6DataSource Then
         Return DirectCast(newDataSource, IVB6DataSource)
      ElseIf TypeOf newDataSource Is ADODB.Recordset Then
         Return VB6DataSourceWrapper.Create(DirectCast(newDataSource, ADODB.Recordset), Nothing)
      ElseIf TypeOf newDataSource Is IVB6DataEnvironment OrElse _
         TypeOf newDataSource Is IVB6DataEnvironmentInstance Then
         If TypeOf newDataSource Is IVB6DataEnvironmentInstance Then
            newDataSource = DirectCast(newDataSource, IVB6DataEnvironmentInstance).GetDataEnvironment()
         End If
         If String.IsNullOrEmpty(newDataMember) Then
            Return Nothing
         Else
            Dim ds As Object = DirectCast(newDataSource, IVB6DataEnvironment).GetDataMember(newDataMember)
            Dim dsSimple As IVB6DataSource = TryCast(ds, IVB6DataSource)
            If dsSimple IsNot Nothing Then
               Return dsSimple
            Else
               Dim rs As ADODB.Recordset = TryCast(ds, ADODB.Recordset)
               If TypeOf ds IsNot ADODB.Recordset Then
                  Throw New ArgumentException("Only " & GetType(ADODB.Recordset).FullName & " objects are supported as data sources.")
               Else
                  Return VB6DataSourceWrapper.Create(rs, Nothing)
               End If
            End If
         End If
      ElseIf TypeOf newDataSource Is IVB6DataSourceClass Then
         Dim rsObject As Object = Nothing
         DirectCast(newDataSource, IVB6DataSourceClass).
            GetDataMember(newDataMember, rsObject)
         Dim adoRs As ADODB.Recordset = TryCast(rsObject, ADODB.Recordset)
         If adoRs Is Nothing Then Throw New ArgumentException( _
            "Only " & GetType(ADODB.Recordset).FullName & " objects are supported as data sources.")
         Return VB6DataSourceWrapper.Create(adoRs, newDataSource)
      Else
         Throw New System.Exception("Unsupported data source type")
      End If
   End Function

   Public Shared Function GetRightToLeft(ByVal ctrl As Control) As Boolean
      Return ctrl.RightToLeft = RightToLeft.Yes
   End Function

   Public Shared Function GetShortFileName(ByVal fileName As String) As String
      Return APIWrappers.GetShortFileName(fileName)
   End Function

   ''' <summary>
   ''' Writes one property as name, CR, value, LF, the format that SplitTagProperty reads back; a
   ''' value equal to the default produces nothing.
   ''' </summary>
   Public Shared Function GetTagPropertyText(ByVal propName As String, _
         ByVal propValue As String, ByVal defaultValue As String) As String
      If propValue <> defaultValue Then Return propName & ControlChars.Cr & _
                        propValue & ControlChars.Lf
      Return ""
   End Function

   ''' <summary>
   ''' Tooltips live on the owning container's ToolTip component, so a control with no VB6 parent
   ''' has none.
   ''' </summary>
   Public Shared Function GetTooltip(ByVal ctrl As Control) As String
      Dim pc As IVB6ComponentContainer = VB6Utils.GetControlParent(ctrl)
      If Not pc Is Nothing Then Return pc.TooltipControl.GetToolTip(ctrl)
      Return Nothing
   End Function

   Public Shared Function GetTop(Of T As {Control, IVB6Control})(ByVal ctrl As T) As Single
      Return VB6Utils.FromPixelY(ctrl, ctrl.Top, False)
   End Function

   ''' <summary>
   ''' Builds the list only when ctrlList is Nothing. It stays Nothing when no child is transparent,
   ''' so later calls repeat the scan until one is.
   ''' </summary>
   Friend Shared Function GetTransparentControls(ByRef ctrlList As List(Of IVB6TransparentControl), _
ByVal controls As Control.ControlCollection) As List(Of IVB6TransparentControl)
      If ctrlList Is Nothing Then
         For Each c As Control In controls
            Dim ctrl As IVB6TransparentControl = TryCast(c, IVB6TransparentControl)
            If Not ctrl Is Nothing AndAlso ctrl.IsTransparent() Then
               If ctrlList Is Nothing Then ctrlList = New List(Of IVB6TransparentControl)()
               ctrlList.Add(ctrl)
            End If
         Next
      End If
      Return ctrlList
   End Function

   ''' <summary>
   ''' Reverse of GetNetControlName, accepting any number of digits: "Text1_003" and "Text1_3" both
   ''' give "Text1(3)".
   ''' </summary>
   Public Shared Function GetVB6ControlName(ByVal ctrlRef As String) As String
      Dim m As Match = _
         Regex.Match(ctrlRef, "^(?<name>.+?)_(?<index>\d+)$")
      If m.Success Then
         ctrlRef = String.Format("{0}({1})", m.Groups("name").Value,
                                 CInt(m.Groups("index").Value))
      End If
      Return ctrlRef
   End Function

   Public Shared Function GetWidth(Of T As {Control, IVB6Control})(ByVal ctrl As T) As Single
      Return VB6Utils.FromPixelX(ctrl, ctrl.Width, True)
   End Function

   ''' <summary>
   ''' Only leaf controls are tested; a container with children counts only through a descendant
   ''' that can take focus and has TabStop set.
   ''' </summary>
   Friend Shared Function HasFocusableChildControls(ByVal container As Control) As Boolean
      For Each c As Control In container.Controls
         If Not c.HasChildren Then
            If c.CanFocus AndAlso c.TabStop Then Return True
         ElseIf VB6Utils.HasFocusableChildControls(c) Then
            Return True
         End If
      Next
      Return False
   End Function

   ''' <summary>
   ''' Suppresses the next eventName on ctrl within the window, 500 ms by default; only one such
   ''' request is kept at a time.
   ''' </summary>
   Public Shared Sub IgnoreEvent(ByVal ctrl As Object, ByVal eventName As String,
                                 Optional ByVal milliseconds As Integer = 500)
      s_ignoreEventControl = ctrl
      s_ignoreEventName = eventName
      s_ignoreEventTime = Now.AddMilliseconds(milliseconds)
   End Sub

   ''' <summary>
   ''' Data controls run their pending refresh, or else their pending reposition.
   ''' </summary>
   Public Shared Sub InitializeBoundControls(ByVal container As IVB6ComponentContainer)
      If VB6Utils.IsDesignMode Then Return
      For Each obj As Object In container.Controls6
         Dim ctrl As VB6DataControlBase = TryCast(obj, VB6DataControlBase)
         If Not ctrl Is Nothing Then
            If ctrl.RefreshPending Then
               ctrl.Refresh()
            Else
               ctrl.FirePendingReposition()
            End If
         End If
      Next
   End Sub

   ''' <summary>
   ''' Calls Name_Event(index, args...) on the parent by reflection. Each argument is converted to
   ''' its parameter's type, with ByRef types unwrapped. Afterwards the possibly changed values are
   ''' copied back into args, so ByRef changes reach the caller. The invocation wrapper is removed
   ''' from exceptions.
   ''' </summary>
   Private Shared Sub InvokeControlArrayEvent(ByVal ctrl As IVB6Component, _
         ByVal subInfo As MethodInfo, ByVal args As Object())
      Dim fixedArgs As Object() = New Object(args.Length) {}
      Dim params As ParameterInfo() = subInfo.GetParameters()

      fixedArgs(0) = ctrl.Index
      For i As Integer = 0 To args.Length - 1
         Dim ty As Type = params(i + 1).ParameterType
         If ty.IsByRef Then ty = ty.GetElementType()
         fixedArgs(i + 1) = System.Convert.ChangeType(args(i), ty)
      Next
      Try
         subInfo.Invoke(ctrl.Parent, fixedArgs)
      Catch ex As Exception
         If ex.InnerException Is Nothing Then Throw
         Throw ex.InnerException
      End Try

      For i As Integer = 0 To args.Length - 1
         args(i) = fixedArgs(i + 1)
      Next
   End Sub

   ''' <summary>
   ''' Compares the trimmed names with Functions.EqualStrings.
   ''' </summary>
   Public Shared Function IsDefaultPrinterName(ByVal printerName As String) As Boolean
      Return Functions.EqualStrings(printerName.Trim(),
                                    VB6Utils.GetDefaultPrinterName().Trim())
   End Function

   ''' <summary>
   ''' A double click is one within DoubleClickMilliseconds of the last click and closer than
   ''' DoubleClickArea on each axis, with the pointer read at this moment. Example: an area of 4 by
   ''' 4 accepts a 3-pixel move but not a 4-pixel one.
   ''' </summary>
   Public Shared Function IsDoubleClick(ByVal lastClickTime As DateTime,
                                        ByVal lastClickPosition As Point) As Boolean
      Dim thisClickTime As DateTime = DateTime.Now
      Dim thisClickPosition As Point = Control.MousePosition
      Return thisClickTime.Subtract(lastClickTime).TotalMilliseconds _
                <= DoubleClickMilliseconds AndAlso _
             Math.Abs(thisClickPosition.X - lastClickPosition.X) < _
                DoubleClickArea.Width AndAlso _
             Math.Abs(thisClickPosition.Y - lastClickPosition.Y) < _
                DoubleClickArea.Height
   End Function

   ''' <summary>
   ''' True when any of the given buttons is down; the default checks the left and right buttons.
   ''' </summary>
   Private Shared Function IsMouseButtonPressed(Optional ByVal mouseStatus As _
      MouseButtons = (MouseButtons.Left Or MouseButtons.Right)) As Boolean
      Return (Control.MouseButtons And mouseStatus) <> 0
   End Function

   ''' <summary>
   ''' Tab, key code 9, raises no KeyUp.
   ''' </summary>
   Private Shared Function KeyDoesntFireTheEvent(ByVal eventName As String,
                                                 ByVal keyCode As Integer) As Boolean
      Return eventName = "KeyUp" AndAlso keyCode = 9
   End Function

   Private Shared Function KeyDoesntFireTheEvent(ByVal eventName As String,
                                                 ByVal e As KeyEventArgs) As Boolean
      Return KeyDoesntFireTheEvent(eventName, CInt(e.KeyCode))
   End Function

   ''' <summary>
   ''' Keeps the low 32 bits on a little-endian machine, so &amp;H100000005 gives 5 and 4294967295
   ''' gives -1.
   ''' </summary>
   Public Shared Function LongToInt(ByVal value As Long) As Integer
      Return BitConverter.ToInt32(BitConverter.GetBytes(value), 0)
   End Function

   ''' <summary>
   ''' Metafiles are drawn at their own size onto a bitmap filled with backColor; other images are
   ''' returned as they are. The new bitmap belongs to the caller.
   ''' </summary>
   Public Shared Function MetafileToImage(ByVal img As Image, ByVal backColor As Color) As Image
      If TypeOf img Is System.Drawing.Imaging.Metafile Then
         Dim rect As New Rectangle(0, 0, img.Width, img.Height)
         Dim bmp As New Bitmap(img.Width, img.Height)
         Using gr As Graphics = Graphics.FromImage(bmp)
            Using br As New SolidBrush(backColor)
               gr.FillRectangle(br, rect)
               gr.DrawImage(img, Point.Empty)
            End Using
         End Using
         img = bmp
      End If
      Return img
   End Function

   ''' <summary>
   ''' Sum of the line heights, splitting on CR or CRLF; a lone LF is not a line break here.
   ''' </summary>
   Private Shared Function MeasureTextHeight(ByVal gr As Graphics, ByVal text As String, _
      ByVal font As Font) As Integer
      Dim h As Integer
      For Each s As String In System.Text.RegularExpressions.Regex.Split(text, "\r\n?")
         h += TextRenderer.MeasureText(gr, s, font, Size.Empty, _
                                       TextFormatFlags.NoPrefix Or TextFormatFlags.NoPadding).Height
      Next
      Return h
   End Function

   ''' <summary>
   ''' Width of the widest line, splitting the same way.
   ''' </summary>
   Private Shared Function MeasureTextWidth(ByVal gr As Graphics, ByVal text As String, _
      ByVal font As Font) As Integer
      Dim w As Integer
      For Each s As String In System.Text.RegularExpressions.Regex.Split(text, "\r\n?")
         w = Math.Max(w, TextRenderer.MeasureText(gr, s, font, Size.Empty, _
                                                  TextFormatFlags.NoPrefix Or TextFormatFlags.NoPadding).Width)
      Next
      Return w
   End Function

   ''' <summary>
   ''' Single.MinValue marks an omitted top, width or height, which is replaced by the current
   ''' value; left is always applied. All four values go to SetBounds in one call.
   ''' </summary>
   Public Shared Sub Move(Of T As {Control, IVB6Control})(ByVal ctrl As T, ByVal left As Single,
      ByVal top As Single, ByVal width As Single, ByVal height As Single)
      If top = Single.MinValue Then top = VB6Utils.GetTop(ctrl)
      If width = Single.MinValue Then width = VB6Utils.GetWidth(ctrl)
      If height = Single.MinValue Then height = VB6Utils.GetHeight(ctrl)

      Dim left_ As Integer = VB6Utils.ToPixelX(ctrl, left, False)
      Dim top_ As Integer = VB6Utils.ToPixelY(ctrl, top, False)
      Dim width_ As Integer = VB6Utils.ToPixelX(ctrl, width, True)
      Dim height_ As Integer = VB6Utils.ToPixelY(ctrl, height, True)

      ctrl.SetBounds(left_, top_, width_, height_)
   End Sub

   ''' <summary>
   ''' Puts the cursor back when the pointer leaves the container whose cursor a transparent control
   ''' replaced.
   ''' </summary>
   Public Shared Sub NotifyMouseLeave(ByVal container As IVB6ControlContainer)
      If s_saveContainer Is container Then RestoreMouseCursor()
   End Sub

   ''' <summary>
   ''' True when the chain starting at the control's form, or at its parent when it has no form,
   ''' reaches a plain .NET Form or UserControl before any VB6Form or VB6UserControl. Returns
   ''' valueIfNotParented when nothing is reached. Because the search starts at FindForm, the form
   ''' decides before any intermediate parent.
   ''' </summary>
   Public Shared Function ParentIsNetForm(ByVal ctrl As IVB6Component,
                                          Optional ByVal valueIfNotParented As Boolean = True) As Boolean
      Dim netControl As Control = TryCast(ctrl, Control)
      If netControl Is Nothing Then Return False

      Dim p As Control = netControl.FindForm()
      If p Is Nothing Then p = netControl.Parent
      Do
         If TypeOf p Is VB6Form OrElse TypeOf p Is VB6UserControl Then Return False
         If TypeOf p Is Form OrElse TypeOf p Is UserControl Then Return True
         If p Is Nothing Then Exit Do
         p = p.Parent
      Loop
      Return valueIfNotParented
   End Function

   ''' <summary>
   ''' Registers dispatchers and ProgIDs from one assembly. Only an assembly marked with
   ''' VB6SupportLibraryAttribute and not design-time-only has its types scanned. With
   ''' includeReferencedAssemblies, the direct references and every DLL in the assembly's folder are
   ''' parsed, one level deep.
   ''' </summary>
   Friend Shared Sub ParseAssembly(ByVal asm As [Assembly], _
                                   ByVal includeReferencedAssemblies As Boolean)
      If asm Is Nothing Then Return
      If s_parsedAssemblies.ContainsKey(asm) Then Return
      s_parsedAssemblies.Add(asm, False)

      Dim vb6sla As VB6SupportLibraryAttribute = Functions.GetCustomAttribute(Of VB6SupportLibraryAttribute)(asm)
      If Not vb6sla Is Nothing AndAlso Not vb6sla.DesignTimeOnly Then
         ParseAssemblyTypes(asm)
      End If

      If includeReferencedAssemblies Then
         For Each refAssemblyName As AssemblyName In asm.GetReferencedAssemblies()
            ParseAssembly(AssemblyLoader.Load(refAssemblyName, False), False)
         Next
         For Each dll As String In Functions.GetDllList(System.IO.Path.GetDirectoryName(
               AssemblyLoader.GetLocation(asm)), System.IO.SearchOption.TopDirectoryOnly, Nothing)
            ParseAssembly(AssemblyLoader.LoadFile(dll, False, False), False)
         Next
      End If

      ' Runs after every call that passes the visited check, including the recursive ones.
      ExternalObjectsHelpers.SetDefaultObjectTypes()
   End Sub

   Private Shared Sub ParseAssemblyTypes(ByVal asm As Assembly)
      If asm Is Nothing Then Return
      For Each ty As Type In Functions.GetAssemblyTypes(asm, asm Is VB6SpecialMethods.ClientAssembly)
         ProcessType(ty)
      Next
   End Sub

   ''' <summary>
   ''' Does nothing until the client assembly is known; referenced assemblies are included when
   ''' VB6Config.ParseAssembliesAtStartup is set.
   ''' </summary>
   Friend Shared Sub ParseClientAssembly()
      If VB6SpecialMethods.ClientAssembly Is Nothing Then Return
      ParseAssembly(VB6SpecialMethods.ClientAssembly, VB6Config.ParseAssembliesAtStartup)
   End Sub

   ''' <summary>
   ''' Rounded conversions using the current twips-per-pixel factors.
   ''' </summary>
   Friend Shared Function PixelToTwipsX(ByVal value As Integer) As Integer
      Return CInt(value * SupportMethods.TwipsPerPixelX())
   End Function

   Friend Shared Function PixelToTwipsY(ByVal value As Integer) As Integer
      Return CInt(value * SupportMethods.TwipsPerPixelY())
   End Function

   ''' <summary>
   ''' After a dispatch, a Validate that was not cancelled releases the held LostFocus, and a
   ''' MouseDown with four arguments releases the held GotFocus. Both pending slots are then
   ''' cleared, so a cancelled Validate drops its LostFocus.
   ''' </summary>
   Private Shared Sub PostProcessLostFocusValidateEvent(ByVal ctrl As IVB6Component,
                                                        ByVal eventName As String, ByVal args As Object())
      If Not VB6Config.FocusEventSupport OrElse _
         s_firingPendingEvent Then Return
      If eventName = "Validate" AndAlso args.Length = 1 AndAlso _
         TypeOf args(0) Is Boolean Then
         If CBool(args(0)) = False Then
            FirePendingEvent(s_controlWithPendingLostFocus, "LostFocus")
         End If
      ElseIf eventName = "MouseDown" AndAlso args.Length = 4 Then
         FirePendingEvent(s_controlWithPendingGotFocus, "GotFocus")
      End If
      s_controlWithPendingLostFocus = Nothing
      s_controlWithPendingGotFocus = Nothing
   End Sub

   ''' <summary>
   ''' Prepares one Print argument for a printer. Tab(n) returns no text and reports n through
   ''' tabColumn, and Spc(n) gives exactly n spaces. Nothing is treated as an empty string, and
   ''' other values go through GetDisplayString.
   ''' </summary>
   Public Shared Function PrepareValueForPrint(ByRef tabColumn As Integer, ByVal arg As Object) As String
      If arg Is Nothing Then arg = ""
      tabColumn = 0
      Dim ty As Type = arg.GetType()
      If ty Is GetType(TabInfo) Then
         tabColumn = DirectCast(arg, TabInfo).Column
         Return ""
      ElseIf ty Is GetType(SpcInfo) Then
         Return New String(" "c, CInt(DirectCast(arg, SpcInfo).Count))
      End If
      Return VB6Utils.GetDisplayString(arg)
   End Function

   ''' <summary>
   ''' Reorders focus events the VB6 way when VB6Config.FocusEventSupport is on. LostFocus is held
   ''' until the next event: a Validate runs before it, and any other event raises it first.
   ''' GotFocus with the left button down is held until MouseDown has run. Returns False when it
   ''' holds the event, which stops DispatchEvent.
   ''' </summary>
   Private Shared Function PreProcessLostFocusValidateEvent(ByVal ctrl As IVB6Component, _
ByVal eventName As String, ByVal args As Object()) As Boolean
      If Not VB6Config.FocusEventSupport OrElse _
         s_firingPendingEvent Then Return True
      If Not s_controlWithPendingLostFocus Is Nothing Then
         If eventName = "Validate" Then Return True
         FirePendingEvent(s_controlWithPendingLostFocus, "LostFocus")
      ElseIf Not s_controlWithPendingGotFocus Is Nothing Then
         If eventName = "MouseDown" Then Return True
         FirePendingEvent(s_controlWithPendingGotFocus, "GotFocus")
      Else
         If eventName = "LostFocus" Then
            s_controlWithPendingLostFocus = ctrl
            Return False
         ElseIf eventName = "GotFocus" AndAlso _
            (Control.MouseButtons And MouseButtons.Left) <> 0 Then
            s_controlWithPendingGotFocus = ctrl
            Return False
         End If
      End If
      Return True
   End Function

   ''' <summary>
   ''' In drop mode 2 the drop is settled without events. When allowedFormat is present and both
   ''' Copy and Move are allowed, or none is, Ctrl gives Copy and otherwise Move. With any other
   ''' allowed effects, e.Effect takes them as they are. Without the format, e.Effect is left
   ''' unchanged. Other modes raise OLEDragOver.
   ''' </summary>
   Public Shared Sub ProcessOLEDragOver(ByVal ctrl As IVB6Control, ByVal dropMode As Integer,
                                        ByVal allowedFormat As String, ByVal e As DragEventArgs,
                                        ByVal state As VBRUN.DragOverConstants)
      If IsDesignMode OrElse ControlIsDisposed(ctrl) Then Return
      If dropMode = 2 Then
         If e.Data.GetDataPresent(allowedFormat, True) Then
            Dim copyMove As DragDropEffects = DragDropEffects.Copy Or DragDropEffects.Move
            If (e.AllowedEffect And copyMove) = copyMove OrElse e.AllowedEffect = DragDropEffects.None Then
               ' Bit 8 of KeyState is the Ctrl key.
               If (e.KeyState And 8) <> 0 Then
                  e.Effect = DragDropEffects.Copy
                  Return
               End If
               e.Effect = DragDropEffects.Move
               Return
            End If
            e.Effect = e.AllowedEffect
         End If
      Else
         DispatchOLEDragOverEvent(ctrl, e, state)
      End If
   End Sub

   ''' <summary>
   ''' Default feedback: when both Copy (1) and Move (2) are offered, Ctrl alone picks Copy and
   ''' anything else picks Move; a single effect is left as it is.
   ''' </summary>
   Public Shared Sub ProcessOLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean)
      If (effects And 3) = 3 Then
         If Control.ModifierKeys = Keys.Control Then
            effects = 1
            Return
         End If
         effects = 2
      End If
   End Sub

   ''' <summary>
   ''' Option-button behavior: setting the property to True sets it to False on every other control
   ''' of the same type in the same container; setting False does nothing.
   ''' </summary>
   Public Shared Sub ProcessOleOptExclusiveProperty(ByVal userCtrl As VB6UserControl, ByVal newValue As Boolean,
                                                    ByVal propertyName As String)
      If Not newValue Then Return
      Dim container As Control = TryCast(userCtrl.Container, Control)
      If container Is Nothing Then Return
      Dim ty As Type = userCtrl.GetType()
      For Each ctrl As Control In container.Controls
         If ctrl.GetType() Is ty AndAlso ctrl IsNot userCtrl Then
            Functions.SetProperty(ctrl, propertyName, False)
         End If
      Next
   End Sub

   ''' <summary>
   ''' Sends a form image to the client printer and ends the document. A VB6Printer is called
   ''' directly, and any other printer object by late binding. DebugHelpers.PrintFormUsesSize
   ''' decides whether the bitmap's size is passed. The bitmap is disposed at the end, so callers
   ''' must not use it afterwards.
   ''' </summary>
   Friend Shared Sub ProcessPrintForm(ByVal bmp As Bitmap)
      Dim printer As Object = GetClientPrinter()
      If TypeOf printer Is VB6Printer Then
         Dim prn As VB6Printer = DirectCast(printer, VB6Printer)
         If DebugHelpers.PrintFormUsesSize() Then
            prn.PaintPicture(bmp, 0, 0, bmp.Width, bmp.Height, -32768, -32768, -32768, -32768, &HCC0020)
         Else
            prn.PaintPicture(bmp, 0, 0, -32768, -32768, -32768, -32768, -32768, -32768, &HCC0020)
         End If
         prn.EndDoc()
      Else
         If printer Is Nothing Then Throw New ArgumentException("Client printer not defined")
         If DebugHelpers.PrintFormUsesSize() Then
            Functions.InvokeMethod(printer, "PaintPicture", New Object() {bmp, 0, 0, bmp.Width, bmp.Height})
         Else
            Functions.InvokeMethod(printer, "PaintPicture", New Object() {bmp, 0, 0})
         End If
         Functions.InvokeMethod(printer, "EndDoc", New Object() {})
      End If
      bmp.Dispose()
   End Sub

   ''' <summary>
   ''' Registers one public type and its nested types. A VB6ObjectAttribute already registered under
   ''' the same name is replaced only by one with a higher Priority, which also removes the old
   ''' ProgIDs; with equal or lower priority the new attribute is ignored.
   ''' </summary>
   Private Shared Sub ProcessType(ByVal ty As Type)
      If Not ty.IsPublic AndAlso Not ty.IsNestedPublic Then Return
      Dim attr As VB6ObjectAttribute = Functions.GetCustomAttribute(Of VB6ObjectAttribute)(ty)
      If attr IsNot Nothing Then
         Dim existingType As Type = Nothing
         Dim existingAttr As VB6ObjectAttribute = Functions.FindVB6ObjectAttribute(attr.TypeName, existingType, False)
         If existingAttr IsNot Nothing Then
            If attr.Priority > existingAttr.Priority Then
               VB6ObjectAttributes.Remove(existingType)
               Dim oldProgId As String = attr.TypeName.ToLower()
               If Not String.IsNullOrEmpty(oldProgId) AndAlso ty.IsClass AndAlso oldProgId.IndexOf("*"c) < 0 AndAlso
                  Not Functions.IsAnyOf(oldProgId.Split("."c)(0), "VB", "VBRUN", "VBA") Then
                  If TypesWithProgID.ContainsKey(oldProgId) Then TypesWithProgID.Remove(oldProgId)
                  oldProgId = existingAttr.AlternateName.ToLower()
                  If TypesWithProgID.ContainsKey(oldProgId) Then TypesWithProgID.Remove(oldProgId)
               End If
            Else
               attr = Nothing
            End If
         End If
      End If

      If attr IsNot Nothing AndAlso Not VB6ObjectAttributes.ContainsKey(ty) Then
         VB6ObjectAttributes.Add(ty, attr)
         Dim newProgId As String = attr.TypeName.ToLower()
         ' The type name and the alternate name become lower-case ProgIDs, only for classes, and
         ' only when the name is not empty, has no wildcard and does not start with VB, VBRUN or
         ' VBA.
         If Not String.IsNullOrEmpty(newProgId) AndAlso ty.IsClass AndAlso newProgId.IndexOf("*"c) < 0 AndAlso
            Not Functions.IsAnyOf(newProgId.Split("."c)(0), "VB", "VBRUN", "VBA") Then
            If Not TypesWithProgID.ContainsKey(newProgId) Then TypesWithProgID.Add(newProgId, ty)
            newProgId = attr.AlternateName.ToLower()
            If Not String.IsNullOrEmpty(newProgId) AndAlso Not TypesWithProgID.ContainsKey(newProgId) Then
               TypesWithProgID.Add(newProgId, ty)
            End If
         End If
      End If

      ' An explicit ProgIdAttribute adds one more key, and the first registration wins.
      Dim progIdAttr As ProgIdAttribute = Functions.GetCustomAttribute(Of ProgIdAttribute)(ty)
      If progIdAttr IsNot Nothing Then
         Dim progId As String = progIdAttr.Value.ToLower()
         If Not TypesWithProgID.ContainsKey(progId) Then TypesWithProgID.Add(progId, ty)
      End If

      ' A delegate type with a matching ...EventDispatcher gets that dispatcher registered once.
      Dim dispatcher As VBLibrary.Events.VB6EventDispatcherBase =
         TryCast(GetDispatcher(ty), VBLibrary.Events.VB6EventDispatcherBase)
      If dispatcher IsNot Nothing AndAlso Not EventDispatchers.ContainsKey(ty) Then
         EventDispatchers.Add(ty, dispatcher)
      End If

      For Each nestedType As Type In ty.GetNestedTypes()
         ProcessType(nestedType)
      Next
   End Sub

   ''' <summary>
   ''' Repaints onto gr the lightweight controls that belong to this container, or to its selected
   ''' page for an SSTab. A control whose Refresh throws is removed from the parent's components
   ''' after the loop rather than during it.
   ''' </summary>
   Friend Shared Sub RefreshLightweightControls(ByVal container As IVB6ControlContainer, _
ByVal gr As Graphics)
      Dim ctrl As Control = TryCast(container, Control)
      If Not ctrl Is Nothing AndAlso Not ctrl.Visible Then Return
      Dim componentContainer As IVB6ComponentContainer = TryCast(container, IVB6ComponentContainer)
      If componentContainer Is Nothing Then
         componentContainer = TryCast(DirectCast(container, IVB6Control).Parent,
                                      IVB6ComponentContainer)
         If componentContainer Is Nothing Then Return
      End If

      Dim invalidComponents As List(Of System.ComponentModel.Component) = Nothing
      Dim netCont As Object = container
      Dim ssTab As VB6SSTab = TryCast(netCont, VB6SSTab)
      If Not ssTab Is Nothing Then
         netCont = ssTab.SelectedTab
      End If
      For Each ctrl2 As VB6LightweightControl In componentContainer.LightweightControls
         If ctrl2.GetNetContainer Is netCont Then
            Try
               ctrl2.Refresh(gr)
            Catch
               If invalidComponents Is Nothing Then
                  invalidComponents = New List(Of System.ComponentModel.Component)()
               End If
               invalidComponents.Add(ctrl2)
            End Try
         End If
      Next

      If invalidComponents IsNot Nothing Then
         For Each comp As System.ComponentModel.Component In invalidComponents
            componentContainer.Components6.Remove(comp)
         Next
      End If
   End Sub

   ''' <summary>
   ''' Puts back the cursor saved when a transparent control's cursor was shown, then forgets the
   ''' container.
   ''' </summary>
   Private Shared Sub RestoreMouseCursor()
      If s_saveContainer Is Nothing Then Return
      Functions.SetProperty(s_saveContainer, "Cursor", s_saveContainerCursor)
      s_saveContainerCursor = Nothing
      s_saveContainer = Nothing
   End Sub

   ''' <summary>
   ''' Converts between scale modes through pixels as value / ratio(from) * ratio(to); a negative
   ''' mode means the object's own mode. Example with 15 twips per pixel: 1440 twips / 15 is 96
   ''' pixels, and 96 times 15/1440 inches per pixel is 1 inch.
   ''' </summary>
   Friend Shared Function ScaleX(ByVal designMode As Boolean, _
        ByVal scaleMode As VBRUN.ScaleModeConstants, ByVal width As Single, _
         ByVal fromScale As Integer, ByVal toScale As Integer) As Single
      If designMode Then Return width
      If fromScale < 0 Then fromScale = CInt(scaleMode)
      If toScale < 0 Then toScale = CInt(scaleMode)
      Return width / VB6Utils.UnitToPixelRatio(fromScale, True) * _
             VB6Utils.UnitToPixelRatio(toScale, True)
   End Function

   ''' <summary>
   ''' The same conversion with a container, so a user scale (mode 0) uses the container's
   ''' ScaleWidth or ScaleHeight per client pixel.
   ''' </summary>
   Friend Shared Function ScaleXY(ByVal ctrl As IVB6ControlContainer, _
       ByVal designMode As Boolean, ByVal scaleMode As VBRUN.ScaleModeConstants, _
        ByVal value As Single, ByVal fromScale As Integer, ByVal toScale As Integer, _
        ByVal xAxis As Boolean) As Single
      If designMode Then Return value
      ' With both scales omitted, the value is taken as scale mode 8 and converted into the
      ' container's mode; an omitted scale alone is the container's mode.
      If fromScale < 0 AndAlso toScale < 0 Then
         fromScale = 8
         toScale = CInt(scaleMode)
      ElseIf fromScale < 0 Then
         fromScale = CInt(scaleMode)
      ElseIf toScale < 0 Then
         toScale = CInt(scaleMode)
      End If
      Return value / VB6Utils.UnitToPixelRatio(fromScale, xAxis, ctrl) * _
             VB6Utils.UnitToPixelRatio(toScale, xAxis, ctrl)
   End Function

   Friend Shared Function ScaleY(ByVal designMode As Boolean, _
         ByVal scaleMode As VBRUN.ScaleModeConstants, ByVal height As Single, _
         ByVal fromScale As Integer, ByVal toScale As Integer) As Single
      If designMode Then Return height
      If fromScale < 0 Then fromScale = CInt(scaleMode)
      If toScale < 0 Then toScale = CInt(scaleMode)
      Return height / VB6Utils.UnitToPixelRatio(fromScale, False) * _
         VB6Utils.UnitToPixelRatio(toScale, False)
   End Function

   Public Shared Sub SetButtonCancelProperty(ByVal ctrl As IVB6Control, ByVal value As Boolean)
      VB6Utils.SetParentButton(ctrl, "CancelButton", value)
   End Sub

   Public Shared Sub SetButtonDefaultProperty(ByVal ctrl As IVB6Control, ByVal value As Boolean)
      VB6Utils.SetParentButton(ctrl, "AcceptButton", value)
   End Sub

   ''' <summary>
   ''' Normalizes line breaks: a lone CR and a CRLF both become CRLF, so "a", CR, "b" becomes "a",
   ''' CRLF, "b". Text with only LF is left alone, and Nothing becomes a string through
   ''' FixNullString0.
   ''' </summary>
   Public Shared Function SetCaption(ByVal value As String) As String
      value = VB6Support.FixNullString0(value)
      If value.IndexOf(ControlChars.Cr) >= 0 Then
         value = Regex.Replace(value, "\r\n?", ControlChars.CrLf)
      End If
      Return value
   End Function

   ''' <summary>
   ''' A simple data source is rebound in full so that it registers the control again; other sources
   ''' only push the current field value, and only when a DataField is set.
   ''' </summary>
   Public Shared Sub SetDataField(ByVal ctrl As IVB6BoundControl)
      If TypeOf ctrl.RealDataSource Is IVB6DataSourceSimple Then
         ' special case for IVB6DataSourceSimple
         SetRealDataSource(ctrl,
                           ctrl.RealDataSource,
                           ctrl.RealDataSource, ctrl.DataMember)
      ElseIf Not ctrl.RealDataSource Is Nothing AndAlso ctrl.DataField.Length > 0 Then
         ctrl.RealDataSource.UpdateBoundControl(ctrl)
      End If
   End Sub

   ''' <summary>
   ''' Reads a DataFormat packed as seven fields separated by °@°: type, format, the true, false and
   ''' null texts, first day of week, and first week of year. Any other field count leaves the
   ''' values unset, and the cleaned string is returned either way.
   ''' </summary>
   Public Shared Function SetDataFormatValues(ByVal ctrl As IVB6BoundControl, _
      ByVal value As String) As String
      value = Functions.FixNullString(value)
      ctrl.DataFormat = Nothing
      If value.Length > 0 Then
         Dim vals As String() = Regex.Split(value, "°@°")
         If vals.Length <> 7 Then Return value
         ctrl.DataFormat.Type = CType(CInt(vals(0)), StdFormat.FormatType)
         ctrl.DataFormat.Format = vals(1)
         ctrl.DataFormat.TrueValue = vals(2)
         ctrl.DataFormat.FalseValue = vals(3)
         ctrl.DataFormat.NullValue = vals(4)
         ctrl.DataFormat.FirstDayOfWeek = _
            CType(CInt(vals(5)), StdFormat.FirstDayOfWeek)
         ctrl.DataFormat.FirstWeekOfYear = _
            CType(CInt(vals(6)), StdFormat.FirstWeekOfYear)
      End If

      Return value ' To set the property with the fixed value
   End Function

   ''' <summary>
   ''' Sets the default printer through the WMI Win32_Printer class; returns False when no printer's
   ''' trimmed name matches.
   ''' </summary>
   Public Shared Function SetDefaultPrinter(ByVal printerName As String) As Boolean
      Dim searcher As New _
          System.Management.ManagementObjectSearcher("Select * from Win32_Printer")

      For Each obj As System.Management.ManagementObject In searcher.Get()
         If Functions.EqualStrings(obj("Name").ToString().Trim(),
                                   printerName.Trim()) Then
            obj.InvokeMethod("SetDefaultPrinter", Nothing)
            Return True
         End If
      Next

      Return False
   End Function

   ''' <summary>
   ''' Keeps a MouseMove handler attached exactly while DragMode is automatic. The old handler is
   ''' removed before switching, so repeated sets never stack handlers. A wrapper that is still
   ''' initializing only stores the mode; otherwise its inner control gets the handler.
   ''' </summary>
   Public Shared Sub SetDragMode(ByVal ctrl As Control, ByVal newValue As VBRUN.DragModeConstants,
         ByRef dragMode As VBRUN.DragModeConstants, ByVal handler As MouseEventHandler)
      If newValue <> VBRUN.DragModeConstants.vbManual AndAlso _
         newValue <> VBRUN.DragModeConstants.vbAutomatic Then VB6Errors.InvalidPropertyValue(Nothing)
      Dim ctrl2 As VB6ControlWrapper = TryCast(ctrl, VB6ControlWrapper)
      If Not ctrl2 Is Nothing Then
         If ctrl2.ObjectIsInitializing() Then
            dragMode = newValue
            Return
         End If
         ctrl = ctrl2.InnerControl
      End If

      If dragMode <> newValue Then
         If dragMode = VBRUN.DragModeConstants.vbAutomatic Then
            RemoveHandler ctrl.MouseMove, handler
         End If
         dragMode = newValue
         If dragMode = VBRUN.DragModeConstants.vbAutomatic Then
            AddHandler ctrl.MouseMove, handler
         End If
      End If
   End Sub

   ''' <summary>
   ''' Registers ctrl under handle, replacing any entry that points at another object, and returns
   ''' the handle as an Int32.
   ''' </summary>
   Private Shared Function SetHandle(ByVal ctrl As Object, ByVal handle As IntPtr, _
                                     ByVal dic As Dictionary(Of IntPtr, WeakReference)) As Integer
      Dim wr As WeakReference = Nothing
      If dic.TryGetValue(handle, wr) AndAlso Not wr Is Nothing Then
         If wr.Target Is ctrl Then Return handle.ToInt32()
         dic.Remove(handle)
      End If
      dic.Add(handle, New WeakReference(ctrl))
      Return handle.ToInt32()
   End Function

   ''' <summary>
   ''' Size setters pass isSize True and position setters pass False, so the container can convert
   ''' sizes and positions differently.
   ''' </summary>
   Public Shared Sub SetHeight(Of T As {Control, IVB6Control})(ByVal ctrl As T, _
         ByVal value As Single)
      ctrl.Height = VB6Utils.ToPixelY(ctrl, value, True)
   End Sub

   Public Shared Sub SetLeft(Of T As {Control, IVB6Control})(ByVal ctrl As T, _
         ByVal value As Single)
      ctrl.Left = VB6Utils.ToPixelX(ctrl, value, False)
   End Sub

   ''' <summary>
   ''' Maps VB6 MousePointer values 0 to 15 to cursors. Value 99 uses mouseIcon outside design mode;
   ''' with no icon, the cursor stays as it was. Other values raise the invalid-property-value
   ''' error.
   ''' </summary>
   Public Shared Sub SetMouseCursor(ByVal ctrl As Control, ByVal value As Integer, ByVal mouseIcon As Icon)
      Dim cursor As Cursor = Nothing
      Select Case value
         Case 0 : cursor = Cursors.Default
         Case 1 : cursor = Cursors.Arrow
         Case 2 : cursor = Cursors.Cross
         Case 3 : cursor = Cursors.IBeam
         Case 4 : cursor = Cursors.Hand
         Case 5 : cursor = Cursors.SizeAll
         Case 6 : cursor = Cursors.SizeNESW
         Case 7 : cursor = Cursors.SizeNS
         Case 8 : cursor = Cursors.SizeNWSE
         Case 9 : cursor = Cursors.SizeWE
         Case 10 : cursor = Cursors.UpArrow
         Case 11 : cursor = Cursors.WaitCursor
         Case 12 : cursor = Cursors.No
         Case 13 : cursor = Cursors.AppStarting
         Case 14 : cursor = Cursors.Help
         Case 15 : cursor = Cursors.SizeAll
         Case 99
            If Not mouseIcon Is Nothing AndAlso Not VB6Utils.IsDesignMode Then
               cursor = New Cursor(mouseIcon.Handle)
            End If
         Case Else : VB6Errors.InvalidPropertyValue(Nothing)
      End Select

      If Not cursor Is Nothing Then ctrl.Cursor = cursor
   End Sub

   ''' <summary>
   ''' Same handler bookkeeping as SetDragMode, applied to OLEDragMode.
   ''' </summary>
   Public Shared Sub SetOLEDragMode(ByVal ctrl As Control, ByVal newValue As VBRUN.OLEDragConstants, _
         ByRef dragMode As VBRUN.OLEDragConstants, ByVal handler As MouseEventHandler)
      If newValue <> VBRUN.OLEDragConstants.vbOLEDragManual AndAlso _
         newValue <> VBRUN.OLEDragConstants.vbOLEDragAutomatic Then VB6Errors.InvalidPropertyValue(Nothing)
      Dim ctrl2 As VB6ControlWrapper = TryCast(ctrl, VB6ControlWrapper)
      If Not ctrl2 Is Nothing Then
         If ctrl2.ObjectIsInitializing() Then
            dragMode = newValue
            Return
         End If
         ctrl = ctrl2.InnerControl
      End If

      If dragMode <> newValue Then
         If dragMode = VBRUN.OLEDragConstants.vbOLEDragAutomatic Then
            RemoveHandler ctrl.MouseMove, handler
         End If
         dragMode = newValue
         If dragMode = VBRUN.OLEDragConstants.vbOLEDragAutomatic Then
            AddHandler ctrl.MouseMove, handler
         End If
      End If
   End Sub

   ''' <summary>
   ''' Sets or clears the parent form's AcceptButton or CancelButton; a user control supplies the
   ''' button from its own property of that name. The parent's value is written only when it needs
   ''' to change.
   ''' </summary>
   Private Shared Sub SetParentButton(ByVal ctrl As IVB6Control, ByVal propertyName As String, _
                                      ByVal value As Boolean)
      If VB6Utils.IsDesignMode OrElse _
         ctrl.Parent Is Nothing Then Return
      Dim btn As IButtonControl = TryCast(ctrl, IButtonControl)
      If TypeOf ctrl Is VB6UserControl Then btn = TryCast(Functions.GetProperty(ctrl, propertyName, Nothing), IButtonControl)
      Dim def As Object = Functions.GetProperty(ctrl.Parent, propertyName, Nothing)
      If def Is btn AndAlso Not value Then
         Functions.SetProperty(ctrl.Parent, propertyName, Nothing)
      ElseIf def IsNot btn AndAlso value Then
         Functions.SetProperty(ctrl.Parent, propertyName, btn)
      End If
   End Sub

   ''' <summary>
   ''' Moves the component from the old parent's Components6 to the new parent's, and returns the
   ''' new parent for the caller to store.
   ''' </summary>
   Public Shared Function SetParentForm(ByVal ctrl As IVB6HasParentForm,
                                        ByVal newParentForm As IVB6ComponentContainer) As IVB6ComponentContainer
      Dim nc As [Component] = DirectCast(ctrl, [Component])
      If Not ctrl.ParentForm Is Nothing AndAlso _
         ctrl.ParentForm.Components6.Contains(nc) Then
         ctrl.ParentForm.Components6.Remove(nc)
      End If
      If newParentForm IsNot Nothing Then newParentForm.Components6.Add(nc)
      Return newParentForm
   End Function

   ''' <summary>
   ''' Binds ctrl to a new data source. A user control that is still initializing queues ctrl in its
   ''' BoundControls and returns Nothing. The same non-simple source is kept as it is. Otherwise
   ''' ctrl leaves the old source, joins the new one and receives the current value, and
   ''' realDataSource is updated through ByRef.
   ''' </summary>
   Public Shared Function SetRealDataSource(ByVal ctrl As IVB6BoundControl,
      ByRef realDataSource As IVB6DataSource, ByVal newDataSource As Object,
      ByVal newDataMember As String) As IVB6DataSource
      If VB6Utils.IsDesignMode Then Return Nothing

      Dim ctrl2 As IVB6UserControl = TryCast(newDataSource, IVB6UserControl)
      If Not ctrl2 Is Nothing AndAlso ctrl2.ObjectIsInitializing Then
         ctrl2.BoundControls.Add(ctrl)
         Return Nothing
      End If

      Dim ds As IVB6DataSource = GetRealDataSource(newDataSource, newDataMember)
      If ds Is realDataSource AndAlso Not TypeOf realDataSource Is IVB6DataSourceSimple Then _
         Return ds
      If Not realDataSource Is Nothing AndAlso realDataSource.BoundControls.Contains(ctrl) Then
         If TypeOf realDataSource Is IVB6DataSourceSimple Then
            DirectCast(realDataSource, IVB6DataSourceSimple).RemoveBoundControl(ctrl)
         Else
            realDataSource.BoundControls.Remove(ctrl)
         End If
      End If
      realDataSource = ds
      If realDataSource Is Nothing Then Return ds
      If TypeOf realDataSource Is IVB6DataSourceSimple Then
         DirectCast(realDataSource, IVB6DataSourceSimple).AddBoundControl(ctrl)
      Else
         realDataSource.BoundControls.Add(ctrl)
      End If
      If Not ctrl Is Nothing Then realDataSource.UpdateBoundControl(ctrl)
      Return ds
   End Function

   ''' <summary>
   ''' RightToLeft.Yes is 1 and RightToLeft.No is 0.
   ''' </summary>
   Public Shared Sub SetRightToLeft(ByVal ctrl As Control, ByVal value As Boolean)
      ctrl.RightToLeft = CType(If(value, 1, 0), RightToLeft)
   End Sub

   Public Shared Sub SetTooltip(ByVal ctrl As Control, ByVal caption As String)
      Dim pc As IVB6ComponentContainer = VB6Utils.GetControlParent(ctrl)
      If Not pc Is Nothing Then pc.TooltipControl.SetToolTip(ctrl, Functions.FixNullString(caption))
   End Sub

   Public Shared Sub SetTop(Of T As {Control, IVB6Control})(ByVal ctrl As T, _
         ByVal value As Single)
      ctrl.Top = VB6Utils.ToPixelY(ctrl, value, False)
   End Sub

   ''' <summary>
   ''' A new Font is created only when the style bit actually changes.
   ''' </summary>
   Public Shared Sub SetVB6FontStyle(ByVal ctrl As Control, ByVal mask As FontStyle, _
         ByVal value As Boolean)
      Dim style As FontStyle = ctrl.Font.Style
      If value AndAlso (style And mask) = 0 Then
         ctrl.Font = New Font(ctrl.Font, style Or mask)
      ElseIf Not value AndAlso (style And mask) <> 0 Then
         ctrl.Font = New Font(ctrl.Font, style And Not mask)
      End If
   End Sub

   Public Shared Sub SetWidth(Of T As {Control, IVB6Control})(ByVal ctrl As T, _
         ByVal value As Single)
      ctrl.Width = VB6Utils.ToPixelX(ctrl, value, True)
   End Sub

   ''' <summary>
   ''' A help context of 0 borrows the nearest container's HelpContextID, and the WhatsThisHelp flag
   ''' comes from the containing form.
   ''' </summary>
   Public Shared Function ShowHelp(ByVal ctrl As IVB6Control, ByVal helpFile As String, _
         ByVal handle As IntPtr, ByVal helpContextId As Integer, _
         ByVal whatsThisHelpId As Integer) As Boolean
      If String.IsNullOrEmpty(helpFile) Then Return False
      Dim form As VB6Form = VB6Utils.GetFormContainer(ctrl)
      Dim showWhatsThisHelp As Boolean = False
      If Not form Is Nothing Then showWhatsThisHelp = form.WhatsThisHelp
      ' Use the parent help context ID
      If helpContextId = 0 Then helpContextId = VB6Utils.GetParentHelpContextID(ctrl)
      VB6Utils.ShowHelp(handle, helpFile, helpContextId, whatsThisHelpId, _
                        showWhatsThisHelp)
      Return True
   End Function

   Public Shared Function ShowHelp(ByVal form As VB6Form, ByVal helpFile As String, _
         ByVal handle As IntPtr, ByVal helpContextId As Integer, _
         ByVal whatsThisHelpId As Integer) As Boolean
      If String.IsNullOrEmpty(helpFile) Then Return False
      Dim showWhatsThisHelp As Boolean = False
      If Not form Is Nothing Then showWhatsThisHelp = form.WhatsThisHelp
      VB6Utils.ShowHelp(handle, helpFile, helpContextId, whatsThisHelpId, _
                        showWhatsThisHelp)
      Return True
   End Function

   Public Shared Sub ShowHelp(ByVal handle As IntPtr, ByVal helpFile As String, _
         ByVal helpContextID As Integer, ByVal whatsThisHelpID As Integer, _
         ByVal showWhatsThisHelp As Boolean)
      APIWrappers.ShowHelp(handle, helpFile, helpContextID, whatsThisHelpID, _
                           showWhatsThisHelp)
   End Sub

   ''' <summary>
   ''' VB6 PopupMenu: raises the menu's Click first, then shows copies of its items in a
   ''' ContextMenuStrip. It pumps messages every 100 ms until the strip closes, so the call blocks
   ''' like a modal menu. BoldCommand and nonzero flags are reported as unsupported.
   ''' </summary>
   Public Shared Sub ShowPopupMenu(ByVal parent As Control, ByVal menu As VB6Menu, _
         ByVal flags As VBRUN.MenuControlConstants, ByVal position As Point, ByVal boldCommand As Object)
      If Not boldCommand Is Nothing Then VB6Errors.UnsupportedMember(parent, _
                        "BoldCommand argument in PopupMenu commands isn't supported")
      If CInt(flags) <> 0 Then VB6Errors.UnsupportedMember(parent, _
                        "Nonzero values for Flags argument in PopupMenu commands aren't supported")
      VBLibrary.Events.VB6EventDispatcher.Raise(menu, "Click")

      s_ctxMenuStrip = New ContextMenuStrip()
      For Each obj As ToolStripItem In menu.DropDownItems
         Dim menu2 As VB6Menu = TryCast(obj, VB6Menu)
         If Not menu2 Is Nothing Then
            Dim menu3 As New VB6Menu()
            s_ctxMenuStrip.Items.Add(menu3)
            VB6Utils.CopyMenuItem(parent, menu2, menu3)
         ElseIf TypeOf obj Is ToolStripSeparator Then
            Dim sep As New ToolStripSeparator()
            ' Separators keep their Available state; menu items keep Visible through CopyMenuItem.
            sep.Available = obj.Available
            s_ctxMenuStrip.Items.Add(sep)
         End If
      Next

      s_ctxMenuStrip.Capture = True
      s_ctxMenuStrip.Show(parent, position)
      s_ctxMenuStrip.Focus()
      While Not s_ctxMenuStrip Is Nothing AndAlso s_ctxMenuStrip.Visible
         Application.DoEvents()
         System.Threading.Thread.Sleep(100)
      End While
      ' The copies are detached and disposed after the menu closes; their clicks have already been
      ' raised on the original menus.
      VB6Utils.DestroyContextMenu(s_ctxMenuStrip)
      s_ctxMenuStrip = Nothing
   End Sub

   ''' <summary>
   ''' Shows help only when a help file is given and the containing form has WhatsThisHelp turned
   ''' on.
   ''' </summary>
   Public Shared Function ShowWhatsThisHelp(ByVal ctrl As IVB6Control,
                                            ByVal helpFile As String, ByVal handle As IntPtr, _
      ByVal helpContextId As Integer, ByVal whatsThisHelpId As Integer) As Boolean
      If Not String.IsNullOrEmpty(helpFile) Then
         Dim form As VB6Form = VB6Utils.GetFormContainer(ctrl)
         If Not form Is Nothing AndAlso form.WhatsThisHelp Then
            VB6Utils.ShowHelp(handle, helpFile, helpContextId, whatsThisHelpId, _
                              form.WhatsThisHelp)
            Return True
         End If
      End If
      Return False
   End Function

   ''' <summary>
   ''' Applies properties stored in a Tag. DataSource is resolved by control name on the parent, a
   ''' Tag entry becomes the returned Tag, and other entries are set by name. Without a Tag entry
   ''' the result is Nothing; an empty Tag, or design mode, returns the value unchanged.
   ''' </summary>
   Public Shared Function SplitAssignTagProperty(ByVal ctrl As Object, ByVal tagValue As Object) As Object
      If Not VB6Utils.IsDesignMode Then
         Dim props As String = Functions.FixNullString(tagValue)
         If props.Length = 0 Then Return tagValue

         tagValue = Nothing
         For Each de As KeyValuePair(Of String, String) In VB6Utils.SplitTagProperty(props)
            Dim key As String = de.Key
            Dim value As String = de.Value
            If Functions.IsAnyOf(key, "DataSource") Then
               VB6Utils.AssignDataSource(ctrl, value)
            ElseIf Functions.IsAnyOf(key, "Tag") Then
               tagValue = value
            Else
               Functions.SetProperty(ctrl, key, value)
            End If
         Next
      End If

      Return tagValue
   End Function

   ''' <summary>
   ''' Reads two formats: when a CR is present, lines separated by LF, each holding name, CR, value;
   ''' otherwise pairs like "Left=10;Top=20". The first occurrence of a name wins, and a part that
   ''' does not split into exactly two pieces, such as "a=b=c", is skipped. Design mode returns an
   ''' empty dictionary.
   ''' </summary>
   Public Shared Function SplitTagProperty(ByVal tagValue As Object) As Dictionary(Of String, String)
      Dim props As New Dictionary(Of String, String)()
      If Not IsDesignMode Then
         Dim tagText As String = Functions.FixNullString(tagValue)
         If tagText.Length = 0 Then Return props
         If tagText.Contains(ControlChars.Cr) Then
            For Each line As String In tagText.Split(ControlChars.Lf)
               Dim parts As String() = line.Split(ControlChars.Cr)
               If parts.Length = 2 AndAlso Not props.ContainsKey(parts(0)) Then
                  props.Add(parts(0), parts(1))
               End If
            Next
            Return props
         End If
         For Each pair As String In tagText.Split(";"c)
            Dim parts As String() = pair.Split("="c)
            If parts.Length = 2 AndAlso Not props.ContainsKey(parts(0)) Then
               props.Add(parts(0), parts(1))
            End If
         Next
      End If
      Return props
   End Function

   ''' <summary>
   ''' While a scroll bar ignores large steps its base LargeChange is 1 (so Max can be reached) and
   ''' caps the base SmallChange: arrow and trough steps are taken here, by smallChange and
   ''' largeChange, within the base range.
   ''' </summary>
   Friend Shared Sub StepScroll(ByVal bar As ScrollBar, ByVal e As ScrollEventArgs, ByVal smallChange As Integer, ByVal largeChange As Integer)
      ' Example: value 95, maximum 100 and small change 10 give 100.
      Select Case e.Type
         Case ScrollEventType.SmallIncrement : e.NewValue = Math.Min(bar.Maximum, bar.Value + smallChange)
         Case ScrollEventType.SmallDecrement : e.NewValue = Math.Max(bar.Minimum, bar.Value - smallChange)
         Case ScrollEventType.LargeIncrement : e.NewValue = Math.Min(bar.Maximum, bar.Value + largeChange)
         Case ScrollEventType.LargeDecrement : e.NewValue = Math.Max(bar.Minimum, bar.Value - largeChange)
      End Select
   End Sub

   ''' <summary>
   ''' Classic Drag method. Action 1 begins a drag unless one is already running; 0 and 2 end a
   ''' running drag, 0 without DragDrop; other values raise an error. Beginning a drag runs its own
   ''' loop until the buttons are released or the drag ends. The loop raises DragOver on the
   ''' controls and forms under the pointer, then DragDrop on the last one.
   ''' </summary>
   Public Shared Sub StartDragDrop( _
         ByVal ctrl As IClassicDragDrop, ByVal action As Integer)
      If VB6Utils.ControlIsDisposed(ctrl) Then Return

      Select Case action
         Case 0, 2
            If s_dragDropControl Is Nothing Then Return
            s_dragDropAction = action
            Return
         Case 1 : If Not s_dragDropControl Is Nothing Then Exit Sub
         Case Else : VB6Errors.InvalidProcedureCall(Nothing)
      End Select

      Dim sourceCtrl As Control = DirectCast(ctrl, Control)

      Dim mousePos As Point = Point.Empty
      Dim previousCtrl As Control = Nothing
      Dim previousCtrl2 As IVB6Control = Nothing
      Dim previousForm As VB6Form = Nothing
      Dim ctrl2 As Control = sourceCtrl
      Dim cursor As Cursor = ctrl2.Cursor
      VB6Utils.CheckDragIcon(ctrl)
      Dim mouseStatus As MouseButtons = Control.MouseButtons
      Dim action2 As Integer
      s_dragDropControl = sourceCtrl
      s_dragDropAction = 1
      Try
      ' Polls every 50 ms while processing messages, so handlers can run, including a nested call
      ' with action 0 or 2.
      Do While (mouseStatus And Control.MouseButtons) <> 0 AndAlso s_dragDropAction = 1
         Threading.Thread.Sleep(50)
         Application.DoEvents()
         Dim newPos As Point = Control.MousePosition
         ' Only pointer moves produce DragOver. Leaving a target raises DragOver with state 1 on
         ' it before the new target gets enter or over.
         If newPos.X <> mousePos.X OrElse newPos.Y <> mousePos.Y Then
            mousePos = newPos
            Dim ctrl1 As Control = APIWrappers.ControlFromPoint(newPos.X, newPos.Y)
            Dim ctrl3 As IVB6Control = TryCast(ctrl1, IVB6Control)
            Dim form3 As VB6Form = TryCast(ctrl1, VB6Form)
            If Not previousCtrl Is Nothing AndAlso Not previousCtrl Is ctrl1 Then
               If TypeOf previousCtrl Is IClassicDragDrop Then
                  VB6Utils.DispatchDragOverEvent(previousCtrl2, sourceCtrl, newPos, 1)
                  VB6Utils.CheckDragIcon(ctrl)
               ElseIf TypeOf previousCtrl Is VB6Form Then
                  VB6Utils.DispatchDragOverEvent(previousForm, sourceCtrl, newPos, 1)
               End If
            End If
            If Not ctrl1 Is Nothing Then
               If TypeOf ctrl3 Is IClassicDragDrop OrElse Not form3 Is Nothing Then
                  If (mouseStatus And Control.MouseButtons) <> 0 AndAlso _
                     s_dragDropAction = 1 Then
                     Dim state As VBRUN.DragOverConstants
                     ' The same target as the last move means vbOver, and a new target means
                     ' vbEnter.
                     If ctrl1 Is previousCtrl Then
                        state = VBRUN.DragOverConstants.vbOver
                     Else
                        state = VBRUN.DragOverConstants.vbEnter
                     End If
                     If TypeOf ctrl3 Is IClassicDragDrop Then
                        VB6Utils.DispatchDragOverEvent(ctrl3, sourceCtrl, newPos, CInt(state))
                        VB6Utils.CheckDragIcon(ctrl)
                     ElseIf Not form3 Is Nothing Then
                        VB6Utils.DispatchDragOverEvent(form3, sourceCtrl, newPos, CInt(state))
                     End If
                  End If
               End If
            End If
            previousCtrl = ctrl1
            previousCtrl2 = ctrl3
            previousForm = form3
         End If
      Loop

      ' The action is read before the shared state is reset, because DragDrop handlers may start a
      ' new drag. The state is reset however the loop ends, so a failed drag does not block later ones.
      Finally
         action2 = s_dragDropAction
         s_dragDropControl = Nothing
         s_dragDropAction = -1
      End Try
      ' DragDrop goes to the last target unless the drag was ended with action 0.
      If Not previousCtrl Is Nothing AndAlso action2 <> 0 Then
         If TypeOf previousCtrl Is IClassicDragDrop Then
            Dim x As Single, y As Single
            VB6Utils.GetMouseInfo(previousCtrl2, Nothing, Nothing, x, y, _
                                  CInt(VB6Utils.GetControlContainerOrSelf(previousCtrl2).ScaleMode))
            Events.VB6DragDropEventDispatcher.Raise(previousCtrl2, "DragDrop", sourceCtrl, x, y)
         ElseIf TypeOf previousCtrl Is VB6Form Then
            Dim x As Single, y As Single
            VB6Utils.GetMouseInfo(previousForm, Nothing, Nothing, x, y, _
                                  CInt(previousForm.ScaleMode))
            VB6Utils.DispatchEvent(DirectCast(previousForm, IVB6ComponentContainer), "DragDrop", sourceCtrl, x, y)
         End If
      End If

      ' The cursor is restored only after the buttons are released, and a replaced drag cursor is
      ' disposed.
      VB6Utils.WaitUntilMouseButtonIsReleased(mouseStatus)
      s_dragIcon = Nothing
      If Not ctrl2.Cursor.Equals(cursor) Then
         ctrl2.Cursor.Dispose()
         ctrl2.Cursor = cursor
      End If
   End Sub

   ''' <summary>
   ''' Form OLE drag: OLEStartDrag handlers fill the data object and set the allowed effects in
   ''' args(1). DoDragDrop blocks until the drop, and OLECompleteDrag follows only when an effect
   ''' took place.
   ''' </summary>
   Public Shared Sub StartOLEDragDrop(ByVal ctrl As VB6Form)
      If VB6Utils.ControlIsDisposed(ctrl) Then Return

      Dim dataObject As New VB6DataObject
      Dim args As Object() = New Object() {dataObject, 0}
      VB6Utils.DispatchEvent(DirectCast(ctrl, IVB6ComponentContainer), "OLEStartDrag", args)
      Dim effects As DragDropEffects = CType(args(1), DragDropEffects)
      s_oleDragDropSource = ctrl
      s_oleDragDropDataObject = dataObject
      effects = s_oleDragDropSource.DoDragDrop(dataObject.GetNetDataObject(), effects)
      VB6Utils.ClearOLEDragDropVariables()

      If effects <> DragDropEffects.None Then VB6Utils.DispatchEvent(DirectCast(ctrl, IVB6ComponentContainer), _
                        "OLECompleteDrag", effects)
   End Sub

   ''' <summary>
   ''' Control OLE drag: the sink supplies data and effects first, then OLEStartDrag handlers may
   ''' change them. The shared state is set before DoDragDrop so target events can find the source,
   ''' and it is cleared afterwards.
   ''' </summary>
   Public Shared Sub StartOLEDragDrop(ByVal ctrl As IVB6Control,
                                      Optional ByVal sourceSink As IVB6DragDropSource = Nothing)
      Dim effects As Integer
      If VB6Utils.ControlIsDisposed(ctrl) Then Return

      Dim dataObject As New VB6DataObject
      If Not sourceSink Is Nothing Then sourceSink.OLEStart(dataObject, effects)
      Dim args As Object() = New Object() {dataObject, effects}
      VB6Utils.DispatchEvent(DirectCast(ctrl, IVB6Component), "OLEStartDrag", args)
      effects = CInt(args(1))
      s_oleDragDropSource = DirectCast(ctrl, Control)
      s_oleDragDropDataObject = dataObject
      s_oleDragDropSourceSink = sourceSink
      effects = CInt(s_oleDragDropSource.DoDragDrop(dataObject.GetNetDataObject(), CType(effects, _
                                                                                   DragDropEffects)))
      If Not sourceSink Is Nothing Then sourceSink.OLECompleteDrag(effects)
      VB6Utils.ClearOLEDragDropVariables()

      If effects <> 0 Then VB6Utils.DispatchEvent(DirectCast(ctrl, IVB6Component), "OLECompleteDrag", effects)
   End Sub

   ''' <summary>
   ''' GDI+ typographic height including trailing spaces, with the rendering hint set to AntiAlias
   ''' only while measuring. Each line is rounded before summing, so three lines of 13.4 give 39.
   ''' </summary>
   Public Shared Function TextHeight(ByVal text As String, ByVal gr As Graphics, ByVal font As Font) As Integer
      Dim lines As String() = System.Text.RegularExpressions.Regex.Split(text, "\r\n?")
      Dim totalHeight As Single
      Dim sFmt As StringFormat = StringFormat.GenericTypographic
      sFmt.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
      Dim orgTextRenderingHint As System.Drawing.Text.TextRenderingHint = gr.TextRenderingHint
      gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
      For Each s As String In lines
         totalHeight += CInt(gr.MeasureString(s, font, 9999, sFmt).Height)
      Next
      gr.TextRenderingHint = orgTextRenderingHint
      Return CInt(totalHeight)
   End Function

   ''' <summary>
   ''' Width of the widest line, measured the same way and rounded once.
   ''' </summary>
   Public Shared Function TextWidth(ByVal text As String, ByVal gr As Graphics, ByVal font As Font) As Integer
      Dim lines As String() = System.Text.RegularExpressions.Regex.Split(text, "\r\n?")
      Dim totalWidth As Single
      Dim sFmt As StringFormat = StringFormat.GenericTypographic
      sFmt.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
      Dim orgTextRenderingHint As System.Drawing.Text.TextRenderingHint = gr.TextRenderingHint
      gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
      For Each s As String In lines
         totalWidth = Math.Max(totalWidth, _
                               gr.MeasureString(s, font, 9999, sFmt).Width)
      Next
      gr.TextRenderingHint = orgTextRenderingHint
      Return CInt(totalWidth)
   End Function

   ''' <summary>
   ''' Reverse of FromOleColor. Color equality also compares known-color identity, so only the
   ''' SystemColors values themselves map to system constants, not plain colors with the same RGB.
   ''' </summary>
   Public Shared Function ToOleColor(ByVal value As Color) As Integer
      If value = SystemColors.ScrollBar Then
         Return &H80000000
      ElseIf value = SystemColors.Desktop Then
         Return &H80000001
      ElseIf value = SystemColors.ActiveCaption Then
         Return &H80000002
      ElseIf value = SystemColors.InactiveCaption Then
         Return &H80000003
      ElseIf value = SystemColors.Menu Then
         Return &H80000004
      ElseIf value = SystemColors.Window Then
         Return &H80000005
      ElseIf value = SystemColors.WindowFrame Then
         Return &H80000006
      ElseIf value = SystemColors.MenuText Then
         Return &H80000007
      ElseIf value = SystemColors.WindowText Then
         Return &H80000008
      ElseIf value = SystemColors.ActiveCaptionText Then
         Return &H80000009
      ElseIf value = SystemColors.ActiveBorder Then
         Return &H8000000A
      ElseIf value = SystemColors.InactiveBorder Then
         Return &H8000000B
      ElseIf value = SystemColors.AppWorkspace Then
         Return &H8000000C
      ElseIf value = SystemColors.Highlight Then
         Return &H8000000D
      ElseIf value = SystemColors.HighlightText Then
         Return &H8000000E
      ElseIf value = SystemColors.Control Then
         Return &H8000000F
      ElseIf value = SystemColors.ControlDark Then
         Return &H80000010
      ElseIf value = SystemColors.GrayText Then
         Return &H80000011
      ElseIf value = SystemColors.ControlText Then
         Return &H80000012
      ElseIf value = SystemColors.InactiveCaptionText Then
         Return &H80000013
      ElseIf value = SystemColors.ControlLightLight Then
         Return &H80000014
      ElseIf value = SystemColors.ControlDarkDark Then
         Return &H80000015
      ElseIf value = SystemColors.ControlLight Then
         Return &H80000016
      ElseIf value = SystemColors.InfoText Then
         Return &H80000017
      ElseIf value = SystemColors.Info Then
         Return &H80000018
      Else
         Return ColorTranslator.ToOle(value)
      End If
   End Function

   ''' <summary>
   ''' Converts scale units to pixels, with the same pass-through cases as FromPixelX, where the
   ''' value is simply rounded.
   ''' </summary>
   Public Shared Function ToPixelX(ByVal ctrl As IVB6Control, ByVal value As Single, _
         ByVal isSize As Boolean) As Integer
      If VB6Utils.IsDesignMode OrElse _
            ctrl.Container Is Nothing Then Return CInt(value)
      Dim cc As IVB6ControlContainer = VB6Utils.GetControlContainer(ctrl)
      If cc Is Nothing AndAlso ParentIsNetForm(ctrl, True) Then Return CInt(value)
      Return cc.ToPixelsX(value, isSize)
   End Function

   Public Shared Function ToPixelX(ByVal ctrl As VB6Form, ByVal value As Single, _
         ByVal isSize As Boolean) As Integer
      If VB6Utils.IsDesignMode Then Return CInt(value)
      Return ctrl.ToPixelsX(value, isSize)
   End Function

   Public Shared Function ToPixelY(ByVal ctrl As IVB6Control, ByVal value As Single, _
         ByVal isSize As Boolean, Optional ByVal ignoreMenu As Boolean = False) As Integer
      If VB6Utils.IsDesignMode OrElse _
            ctrl.Container Is Nothing Then Return CInt(value)
      Dim cc As IVB6ControlContainer = VB6Utils.GetControlContainer(ctrl)
      If cc Is Nothing AndAlso ParentIsNetForm(ctrl, True) Then Return CInt(value)
      Return cc.ToPixelsY(value, isSize, ignoreMenu)
   End Function

   Public Shared Function ToPixelY(ByVal ctrl As VB6Form, ByVal value As Single, _
         ByVal isSize As Boolean, Optional ByVal ignoreMenu As Boolean = False) As Integer
      If VB6Utils.IsDesignMode Then Return CInt(value)
      Return ctrl.ToPixelsY(value, isSize, ignoreMenu)
   End Function

   ''' <summary>
   ''' Twips to pixels, using the mode-1 ratio on each axis.
   ''' </summary>
   Public Shared Function TwipsToPixelPoint(ByVal x As Single, _
         ByVal y As Single) As Point
      Dim x2 As Integer = CInt(x / VB6Utils.UnitToPixelRatio(1, True))
      Dim y2 As Integer = CInt(y / VB6Utils.UnitToPixelRatio(1, False))
      Return New Point(x2, y2)
   End Function

   Friend Shared Function TwipsToPixelX(ByVal value As Integer) As Integer
      Return CInt(value / SupportMethods.TwipsPerPixelX())
   End Function

   Friend Shared Function TwipsToPixelY(ByVal value As Integer) As Integer
      Return CInt(value / SupportMethods.TwipsPerPixelY())
   End Function

   ''' <summary>
   ''' Scale units per pixel for a mode. Modes 0 and 1 equal the twips per pixel, and the other
   ''' listed modes divide it by a fixed factor, such as 20 for points or 1440 for inches. Unknown
   ''' modes give 1, so values pass through unchanged.
   ''' </summary>
   Public Shared Function UnitToPixelRatio(ByVal scaleMode As Integer, _
         ByVal xAxis As Boolean) As Single
      Dim px As Single = If(xAxis, _
        SupportMethods.TwipsPerPixelX(), SupportMethods.TwipsPerPixelY())

      Select Case scaleMode
         Case 0 : Return px ' vbUser
         Case 1 : Return px ' vbTwips
         Case 2 : Return px / 20.0F ' vbPoints
         Case 4 : Return px / If(xAxis, 120.0F, 240.0F) ' vbCharacters
         Case 5 : Return px / 1440.0F ' vbInches
         Case 6 : Return px / 56.693F ' vbMillimeters
         Case 7 : Return px / 566.93F ' vbCentimeters
         Case 8 : Return px * 1.763889F
         Case Else : Return 1.0F
      End Select
   End Function

   ''' <summary>
   ''' A user scale (mode 0) on a Control container whose own ScaleMode is 0 uses ScaleWidth or
   ''' ScaleHeight divided by the client size. Example: a ScaleWidth of 100 over a 400-pixel client
   ''' area gives 0.25 units per pixel. A zero client size or a missing property falls back to the
   ''' fixed ratios.
   ''' </summary>
   Public Shared Function UnitToPixelRatio(ByVal scaleMode As Integer,
         ByVal xAxis As Boolean, ByVal ctrl As IVB6ControlContainer) As Single
      If scaleMode = 0 AndAlso Not ctrl Is Nothing AndAlso _
         CInt(ctrl.ScaleMode) = 0 AndAlso
         TypeOf ctrl Is Control Then
         Dim cRect As Rectangle = DirectCast(ctrl, Control).ClientRectangle
         If xAxis Then
            Dim swVal As Single = CSng(Functions.GetProperty(ctrl, "ScaleWidth", Single.MinValue))
            If cRect.Width <> 0 AndAlso swVal <> Single.MinValue Then
               Return swVal / CType(cRect.Width, Single)
            End If
         Else
            Dim shVal As Single = CSng(Functions.GetProperty(ctrl, "ScaleHeight", Single.MinValue))
            If cRect.Height <> 0 AndAlso shVal <> Single.MinValue Then
               Return shVal / CType(cRect.Height, Single)
            End If
         End If
      End If
      Return VB6Utils.UnitToPixelRatio(scaleMode, xAxis)
   End Function

   ''' <summary>
   ''' Pushes the current record's field into the control. The field's own DataFormat is switched
   ''' off while reading so the raw value is taken, then the control's DataFormat formats it. At BOF
   ''' or EOF the control receives Nothing. A recordset with State 0, or an empty DataField, leaves
   ''' the control untouched. DataChanged is then reset.
   ''' </summary>
   Public Shared Sub UpdateBoundControl(ByVal adoRecordset As Object, _
         ByVal ctrl As IVB6BoundControl)
      Dim ds As IVB6DataSourceSimple = TryCast(adoRecordset, IVB6DataSourceSimple)
      If Not ds Is Nothing Then
         ds.UpdateBoundControl(ctrl)
         Return
      End If

      Dim adors As ADODB.Recordset = DirectCast(adoRecordset, ADODB.Recordset)
      If Not adors Is Nothing AndAlso adors.State <> 0 AndAlso _
         ctrl.DataField.Length > 0 Then
         Dim fieldValue As Object = Nothing
         If Not adors.BOF AndAlso Not adors.EOF AndAlso ctrl.DataField.Length > 0 Then
            Dim adoField As ADODB.Field = adors.Fields(ctrl.DataField)
            Dim df As Object = adoField.DataFormat
            adoField.DataFormat = Nothing
            fieldValue = adoField.Value
            adoField.DataFormat = df
         End If
         If Not ctrl.DataFormat Is Nothing Then
            fieldValue = ctrl.DataFormat.FormatValue(ctrl, fieldValue)
         End If

         ctrl.BoundValue = fieldValue
         If ctrl.DataField.Length > 0 Then ctrl.DataChanged = False
      End If
   End Sub

   ''' <summary>
   ''' Writes a changed control value to the current record: it is unformatted by the control's
   ''' DataFormat, converted to the field's type, then assigned. A COM error on the assignment stops
   ''' the method without an error. After a successful write, other controls bound to the same field
   ''' receive the value through their own formats.
   ''' </summary>
   Public Shared Sub UpdateDataSource(ByVal adoRecordset As Object, ByVal ctrl As IVB6BoundControl, _
      ByVal otherBoundControls As List(Of IVB6BoundControl))
      Dim ds As IVB6DataSourceSimple = TryCast(adoRecordset, IVB6DataSourceSimple)
      If Not ds Is Nothing Then
         ds.UpdateDataSource(ctrl)
         Return
      End If

      Dim adors As ADODB.Recordset = DirectCast(adoRecordset, ADODB.Recordset)
      If Not adors Is Nothing AndAlso adors.State <> 0 AndAlso _
         Not adors.BOF AndAlso Not adors.EOF AndAlso ctrl.DataField.Length > 0 AndAlso _
         ctrl.DataChanged Then
         Dim value As Object = ctrl.BoundValue
         ' A BoundValue of type Exception is never written to the field.
         If TypeOf value Is Exception Then Return

         If Not ctrl.DataFormat Is Nothing Then
            value = ctrl.DataFormat.UnformatValue(ctrl, value)
         End If
         value = VB6StdDataFormat.ConvertToFieldType(value, _
                                                     CInt(adors.Fields(ctrl.DataField).Type))
         Try
            adors.Fields(ctrl.DataField).Value = value
         Catch ex As COMException
            Return
         End Try

         If otherBoundControls Is Nothing Then Return
         ' Copy the value to other controls bound to the same field
         For Each ctrl2 As IVB6BoundControl In otherBoundControls
            If ctrl2.DataField = ctrl.DataField AndAlso ctrl2 IsNot ctrl Then
               Try
                  Dim value2 As Object = value
                  If Not ctrl2.DataFormat Is Nothing Then
                     value2 = ctrl2.DataFormat.FormatValue(ctrl2, value)
                  End If
                  ctrl2.BoundValue = value2
               Catch
               End Try
            End If
         Next
      End If
   End Sub

   ''' <summary>
   ''' Prepares a field value for a bound property of type T. For strings, Nothing and DBNull become
   ''' empty, and dates at midnight print as short dates. For images, a byte array is decoded,
   ''' skipping an 8-byte header when the first four bytes match the fixed values tested below. An
   ''' image that cannot be decoded becomes Nothing.
   ''' </summary>
   Public Shared Function ValueToBoundProperty(Of T)(ByVal value As Object) As T
      value = VB6VariantMethods.GetVB6VariantValue(value)
      If GetType(T) Is GetType(String) Then
         If value Is Nothing OrElse value Is DBNull.Value Then
            value = ""
         ElseIf value.GetType() Is GetType(DateTime) Then
            If VB6Methods.CDate6(value).TimeOfDay.TotalMilliseconds = 0 Then
               value = VB6Methods.CDate6(value).ToString("d")
            End If
         End If
      ElseIf GetType(T) Is GetType(Image) Then
         Dim ms As System.IO.MemoryStream
         Dim bytes As Byte() = TryCast(value, Byte())
         If bytes Is Nothing Then Return Nothing
         If bytes(0) = 108 AndAlso bytes(1) = 116 AndAlso bytes(2) = 0 AndAlso bytes(3) = 0 Then
            ms = New System.IO.MemoryStream(bytes, 8, bytes.Length - 8)
         Else
            ms = New System.IO.MemoryStream(bytes)
         End If
         Try
            value = Image.FromStream(ms)
         Catch
            Trace.WriteLine("Error reading the bound image")
            value = Nothing
         End Try
      End If
      Return CType(value, T)
   End Function

   ''' <summary>
   ''' Values outside 0 to 6 return the enum's zero value, since the function then ends without a
   ''' Return.
   ''' </summary>
   Public Shared Function VB6BorderStyleToNetDrawStyle(ByVal value As Integer) As VBRUN.DrawStyleConstants
      Select Case value
         Case 0 : Return VBRUN.DrawStyleConstants.vbInvisible
         Case 1 : Return VBRUN.DrawStyleConstants.vbSolid
         Case 2 : Return VBRUN.DrawStyleConstants.vbDash
         Case 3 : Return VBRUN.DrawStyleConstants.vbDot
         Case 4 : Return VBRUN.DrawStyleConstants.vbDashDot
         Case 5 : Return VBRUN.DrawStyleConstants.vbDashDotDot
         Case 6 : Return VBRUN.DrawStyleConstants.vbInsideSolid
      End Select
   End Function

   ''' <summary>
   ''' -1 marks "no hatch" for the solid and transparent styles and any other value.
   ''' </summary>
   Public Shared Function VB6FillStyleToNetHatchBrush(ByVal value As VBRUN.FillStyleConstants) As Drawing2D.HatchStyle
      Select Case value
         Case VBRUN.FillStyleConstants.vbHorizontalLine : Return Drawing2D.HatchStyle.Horizontal
         Case VBRUN.FillStyleConstants.vbVerticalLine : Return Drawing2D.HatchStyle.Vertical
         Case VBRUN.FillStyleConstants.vbUpwardDiagonal : Return Drawing2D.HatchStyle.ForwardDiagonal
         Case VBRUN.FillStyleConstants.vbDownwardDiagonal : Return Drawing2D.HatchStyle.BackwardDiagonal
         Case VBRUN.FillStyleConstants.vbCross : Return Drawing2D.HatchStyle.Cross
         Case VBRUN.FillStyleConstants.vbDiagonalCross : Return Drawing2D.HatchStyle.DiagonalCross
         Case Else : Return CType(-1, Drawing2D.HatchStyle)
      End Select
   End Function

   ''' <summary>
   ''' Pumps messages every 50 ms until none of the given buttons is down.
   ''' </summary>
   Public Shared Sub WaitUntilMouseButtonIsReleased(ByVal mouseStatus As _
       MouseButtons)
      Do While IsMouseButtonPressed(mouseStatus)
         System.Threading.Thread.Sleep(50)
         Application.DoEvents()
      Loop
   End Sub

   Public Shared Sub WinHelpShow(ByVal handle As IntPtr, ByVal helpCommand As _
            Integer, ByVal helpFile As String, ByVal contextID As Integer)
      APIWrappers.WinHelpShow(handle, helpCommand, helpFile, contextID)
   End Sub

   Public Shared Sub WinHelpShow(ByVal handle As IntPtr, ByVal helpCommand As _
            Integer, ByVal helpFile As String, ByVal key As String)
      APIWrappers.WinHelpShow(handle, helpCommand, helpFile, key)
   End Sub

   ''' <summary>
   ''' Position 0 brings the wrapped control to the front; any other value sends it to the back.
   ''' </summary>
   Public Shared Sub ZOrder(ByVal ctrl As VB6ControlWrapper, Optional ByVal position As Integer = 0)
      If position = 0 Then
         ctrl.InnerControl.BringToFront()
      Else
         ctrl.InnerControl.SendToBack()
      End If
   End Sub

   Public Shared Sub ZOrder(ByVal ctrl As Control, Optional ByVal position As Integer = 0)
      If position = 0 Then
         ctrl.BringToFront()
      Else
         ctrl.SendToBack()
      End If
   End Sub

   ''' <summary>
   ''' Computed once: design mode means there is no entry assembly and the process name contains
   ''' devenv.
   ''' </summary>
   Public Shared ReadOnly Property IsDesignMode() As Boolean
      Get
         Static initialized As Boolean
         Static designMode As Boolean
         If Not initialized Then
            initialized = True
            designMode = Assembly.GetEntryAssembly() Is Nothing AndAlso Process.GetCurrentProcess().ProcessName.ToLower().Contains("devenv")
         End If
         Return designMode
      End Get
   End Property

   ''' <summary>
   ''' Shared registry owned by Functions, to which ProcessType adds.
   ''' </summary>
   Public Shared ReadOnly Property VB6ObjectAttributes() As Dictionary(Of Type, VB6ObjectAttribute)
      Get
         Return Functions.VB6ObjectAttributes
      End Get
   End Property
End Class
