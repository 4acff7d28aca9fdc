Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports VBLibrary.Events

''' <summary>
''' A Visual Basic 6-compatible Label control.
''' </summary>
<VB6Object("VB.Label", DefaultMember:="Caption", DefaultPropertyValues:="AutoSize=False,BackColor=&H8000000F,ForeColor=&H80000012", IgnoreMembers:=""),
DefaultEvent("Click"),
ToolboxBitmap(GetType(System.Windows.Forms.Label)),
ToolboxItem(True)>
Public Class VB6Label
    Inherits System.Windows.Forms.Label
    Implements IVB6Control, IVB6BoundControl, IVB6TransparentControl, IClassicDragDrop

#Region "Raised events"
    'EvDoc //Label.Change|Event|Occurs when the Caption property of a Label control changes, unless caused by setting the AutoSize property.|
    'XEvDoc //Label.Change|Event|Syntax for the Microsoft Windows implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub label_Change()Div Class="SyntaxBody" <em>statements</em>End SubHr Class="LineDivider" /Dl<dt><i>statements</i></dt><dd>Optional. This code is called in response to the event. Code the processing that occurs when the event is triggered by a user action.</dd>
    'XEvDoc //Label.Change|Event|String Caption Default Text. Sets or returns the text to display in a Label.|
    Public Event Change As VB6EventHandler
    'EvDoc //Label.Click|Event|Occurs when you click on a form, menu, or control. Unlike MouseUp or MouseDown events, the Click event is not generated if the mouse pointer is moved off the object before the mouse button is released.|
    'XEvDoc //Label.Click|Event|Syntax for the event procedure using the TextBox control:
    'XEvDoc //Div Class="SyntaxHeader"Sub label_Click()Div Class="SyntaxBody" <em>statements</em>End SubHr Class="LineDivider" /Dl<dt><i>statements</i></dt><dd>Optional. This code is called in response to the event. Code the processing that occurs when the event is triggered by a user action.</dd>
    'XEvDoc //Label.Click|Event|Click Event, Procedure. Occurs when you press and release a mouse button on an object.|
    Public Event Click As VB6EventHandler
    'EvDoc //Label.DblClick|Event|Occurs when you click and release the mouse button, and then quickly click and release the mouse button again over a form or control. The actions that result lead to the Click and DblClick events. Although this procedure is optional, you can use it for similar or related purposes.|
    'XEvDoc //Label.DblClick|Event|Syntax for the event procedure using the Label control:
    'XEvDoc //Div Class="SyntaxHeader"(Syntax 1)Sub object_DblClick(index As Integer, Cancel As Integer)End SubDiv Class="SyntaxBody" (Syntax 2)Sub object_DblClick()End SubHr Class="LineDivider" /Dl<dt><i>index</i></dt><dd>Integer that uniquely identifies a control if it is in a control array.</dd><dt><i>Cancel</i></dt><dd>Integer set to True to activate the CommandButton associated with the form if the user:Clicks the CommandButton (and CommandButton's Cancel property is set to True).Or,Presses ESC (and the focus is on the form and no KeyPreview or KeyDown event procedure is present).</dd>
    'XEvDoc //Label.DblClick|Event|DblClick Event|
    Public Event DblClick As VB6EventHandler
    'EvDoc //Label.DragDrop|Event|Occurs when you drag some data onto a form or an enabled control (or, on a MDI Form, when a control is dragged over the form) and release the mouse button. To generate the event, the DragMode property must be set to Automatic, or the Control.Drag method must be used.|
    'XEvDoc //Label.DragDrop|Event|Syntax for the event procedure using the Label control:
    'XEvDoc //Div Class="SyntaxHeader"Sub Form_DragDrop( objSource As Control, x As Single, y As Single)End Sub|Dl<dt><i>objSource</i></dt><dd>The control being dragged or the Source parameter of the Drag method (usually the control being dragged). Different properties may have different settings when a control is being dragged automatically as opposed to it being dragged manually.</dd><dt><i>x, y</i></dt><dd>Single values specifying the position of the mouse pointer (which corresponds to the pointer when dragging) when the control is dragged. </dd>
    'XEvDoc //Label.DragDrop|Event|DragDrop Event, Procedure|
    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    'EvDoc //Label.DragOver|Event|Occurs when you drag a control over a form or enabled control.|
    'XEvDoc //Label.DragOver|Event|Syntax for the event procedure using the Label control:
    'XEvDoc //Div Class="SyntaxHeader"Sub object_DragOver(objSource As Control, x As Single, y As Single, state As Integer)End Sub|Dl<dt><i>objSource</i></dt><dd>The control being dragged. The DragMode property determines whether this parameter may have different settings when a control is dragged manually as opposed to when it is dragged automatically.</dd><dt><i>x, y</i></dt><dd>Single values specifying the current position of the mouse pointer within the target form or control. The x and y parameters always specify the position of the mouse pointer with respect to the upper-left corner of a form or control, regardless of the container. You can reference the control using the Control method.</dd><dt><i>state</i></dt><dd>0 Enter − Source control is being dragged within the range of a target.1 Leave − Source control is being dragged out of the range of a target.2 Over − Source control has moved from one position in the target to another.</dd>
    'XEvDoc //Label.DragOver|Event|DragOver Event, Associated Properties|
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    'EvDoc //Label.LinkClose|Event|Occurs when the Dynamic Data Exchange (Dde) conversation terminates.|
    'XEvDoc //Label.LinkClose|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub object_LinkClose()Div Class="SyntaxBody" <em>statements</em>End SubHr Class="LineDivider" /Dl<dt><i>statements</i></dt><dd>Optional. Code the processing that occurs when the event is triggered by the Dde conversation being terminated.</dd>
    'XEvDoc //Label.LinkClose|Event|LinkClose Event|
    Public Event LinkClose As VB6EventHandler
    'EvDoc //Label.LinkError|Event|Occurs when a Dynamic Data Exchange (Dde) conversation cannot be initiated or continued.|
    'XEvDoc //Label.LinkError|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub label_LinkError([index As Integer, ] ErrorCode As Integer)End SubHr Class="LineDivider" /Dl<dt><i>index</i></dt><dd>Integer that uniquely identifies a control if it is in a control array. Clicking a control that is part of a control array causes an index to be passed as an argument to the event procedure identifying which control in the control array was clicked.</dd><dt><i>ErrorCode</i></dt><dd>Source application does not respond. Reissuing the LinkExecute method or setting the LinkMode property cannot initiate a conversation.</dd>
    'XEvDoc //Label.LinkError|Event|LinkError Event|
    <Obsolete("O evento LinkError não é suportado e nunca é disparado."),
    VB6Annotation(WarningID:=VB6WarningID.LinkError)>
    Public Event LinkError As VB6ByrefShortEventHandler
    'EvDoc //Label.LinkNotify|Event|Occurs when the Dynamic Data Exchange (Dde) source item has changed and the LinkMode property is set to 2 (Notify).|
    'XEvDoc //Label.LinkNotify|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub label_LinkNotify([index As Integer])End SubHr Class="LineDivider" /Dl<dt><i>index</i></dt><dd>Integer that uniquely identifies a control if it is in a control array. Clicking a control that is part of a control array causes an index to be passed as an argument to the event procedure identifying which control in the control array was clicked.</dd>
    'XEvDoc //Label.LinkNotify|Event|LinkNotify Event|
    Public Event LinkNotify As VB6EventHandler
    'EvDoc //Label.LinkOpen|Event|Occurs when a Dynamic Data Exchange (Dde) conversation is about to be initiated by a destination Label control.|
    'XEvDoc //Label.LinkOpen|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub label_LinkOpen([index As Integer, ] Cancel As Integer)End SubHr Class="LineDivider" /Dl<dt><i>index</i></dt><dd>Integer that uniquely identifies a control if it is in a control array. Clicking a control that is part of a control array causes an index to be passed as an argument to the event procedure identifying which control in the control array was clicked.</dd><dt><i>Cancel</i></dt><dd>Determines whether the conversation is opened. 0 (default) Open. The conversation with the source is opened.VbTrue Cancel. The conversation with the source is not opened.</dd>
    'XEvDoc //Label.LinkOpen|Event|LinkOpen Event|
    Public Event LinkOpen As VB6ByrefShortEventHandler
    'EvDoc //Label.MouseDown|Event|Occurs when the user presses the mouse button.|
    'XEvDoc //Label.MouseDown|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub form_MouseDown (Button As Integer, Shift As Integer, X As Single, Y As Single)End SubHr Class="LineDivider" /Dl<dt><i>Button</i></dt><dd>Integer that identifies the button that was pressed to cause the MouseDown event. Bits set in the argument indicate the state of the buttons: only one of the bits should be set. The argument is defined as follows: VbLeftButton 1 Left button (bit 0 set) VbRightButton 2 Right button (bit 1 set) VbMiddleButton 4 Middle button (bit 2 set) Only one of the bits will be set corresponding to the button that was pressed. To determine which button is pressed, compare for the value of the argument (1, 2, or 4). The low−order bit corresponds to the left mouse button, and the high−order bit corresponds to the right mouse button. The three low−order bits of the argument indicate the state of the mouse buttons and shift keys; only the first two bits are significant, however. This argument contains a bit field with these meanings: Bit Mask Value Meaning 0 set VbLeftButton Left mouse button is pressed. 1 set VbRightButton Right mouse button is pressed. 2 set VbMiddleButton Middle mouse button is pressed.</dd><dt><i>Shift</i></dt><dd>Integer that corresponds to the state of the SHIFT, CTRL, and ALT keys. A bit is set if the key is down; more than one bit can be set. The argument is defined as follows: The three low−order bits of the argument indicate the state of the shift keys; only the first two bits are significant, however. This argument contains a bit field with these meanings: Bit Mask Value Meaning 0 set VbShiftMask The SHIFT key is down. (Bit 0 set) 1 set VbCtrlMask The CTRL key is down. (Bit 1 set) 2 set VbAltMask The ALT key is down. (Bit 2 set) The CTRL+ALT combination can represent the ALTGR key rather than the combination, depending on your keyboard driver.</dd><dt><i>X, Y</i></dt><dd>Single. value specifying the current location of the mouse pointer. The X and Y values are always expressed in terms of the coordinate system set by the ScaleHeight, ScaleWidth, ScaleTop, and ScaleLeft properties of a form, Printer, or PictureBox, or the TwipsPerPixelX and TwipsPerPixelY properties of other controls.</dd>
    'XEvDoc //Label.MouseDown|Event|MouseDown Event, Procedure|
    Public Event MouseDown As VB6MouseEventHandler
    'EvDoc //Label.MouseMove|Event|Occurs when the user moves the mouse.|
    'XEvDoc //Label.MouseMove|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub form_MouseMove (Button As Integer, Shift As Integer, X As Single, Y As Single)End SubHr Class="LineDivider" /Dl<dt><i>Button</i></dt><dd>Integer that identifies the button that was pressed to cause the MouseMove event. Bits set in the argument indicate the state of the buttons: only one of the bits should be set. The argument is defined as follows: VbLeftButton 1 Left button (bit 0 set) VbRightButton 2 Right button (bit 1 set) VbMiddleButton 4 Middle button (bit 2 set) Only one of the bits is set, indicating the button that was pressed to cause the MouseUp event. No value is set if no button is pressed, which is possible if Mouse Move is the only event being trapped. Use the Mouse Move event procedure and check for the value of Button (1, 2, or 4). The low−order bit corresponds to the left mouse button, and the high−order bit corresponds to the right mouse button. The three low−order bits of the argument indicate the state of the mouse buttons and shift keys; only the first two bits are significant, however. This argument contains a bit field with these meanings: Bit Mask Value Meaning 0 set VbLeftButton Left mouse button is pressed. 1 set VbRightButton Right mouse button is pressed. 2 set VbMiddleButton Middle mouse button is pressed.</dd><dt><i>Shift</i></dt><dd>Integer that indicates the state of the SHIFT, CTRL, and ALT keys. A bit is set if the key is down − more than one bit can be set. The argument is defined as follows: The three low−order bits of the argument indicate the state of the shift keys; only the first two bits are significant, however. This argument contains a bit field with these meanings: Bit Mask Value Meaning 0 set VbShiftMask The SHIFT key is down. (Bit 0 set) 1 set VbCtrlMask The CTRL key is down. (Bit 1 set) 2 set VbAltMask The ALT key is down. (Bit 2 set) The CTRL+ALT combination can represent the ALTGR key rather than the combination, depending on your keyboard driver.</dd><dt><i>X, Y</i></dt><dd>Single value specifying the current location of the mouse pointer. The X and Y values are always expressed in terms of the coordinate system set by the ScaleHeight, ScaleWidth, ScaleTop, and ScaleLeft properties of a form, Printer, or PictureBox, or the TwipsPerPixelX and TwipsPerPixelY properties of the other controls.</dd>
    'XEvDoc //Label.MouseMove|Event|MouseMove Event, Procedure|
    Public Event MouseMove As VB6MouseEventHandler
    'EvDoc //Label.MouseUp|Event|Occurs when the user releases the mouse button.|
    'XEvDoc //Label.MouseUp|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub form_MouseUp (Button As Integer, Shift As Integer, X As Single, Y As Single)End SubHr Class="LineDivider" /Dl<dt><i>Button</i></dt><dd>Integer that identifies the button that was released to cause the MouseUp event. Bits set in the argument indicate the state of the buttons; only one of the bits should be set. The argument is defined as follows: VbLeftButton 1 Left button (bit 0 set) VbRightButton 2 Right button (bit 1 set) VbMiddleButton 4 Middle button (bit 2 set) Only one of the bits is set, indicating the button that was released to cause the MouseUp event. Use the MouseUp event procedure to check for the value of Button (1, 2, or 4).The low−order bit corresponds to the left mouse button, and the high−order bit corresponds to the right mouse button. The three low−order bits of the argument indicate the state of the mouse buttons and shift keys; only the first two bits are significant, however. This argument contains a bit field with these meanings: Bit Mask Value Meaning0 set VbLeftButton Left mouse button is pressed. 1 set VbRightButton Right mouse button is pressed. 2 set VbMiddleButton Middle mouse button is pressed.</dd><dt><i>Shift</i></dt><dd>Integer that indicates the state of the SHIFT, CTRL, and ALT keys. A bit is set if the key is down − more than one bit can be set. The argument is defined as follows: The three low−order bits of the argument indicate the state of the shift keys; only the first two bits are significant, however. This argument contains a bit field with these meanings: Bit Mask Value Meaning 0 set VbShiftMask The SHIFT key is down. (Bit 0 set) 1 set VbCtrlMask The CTRL key is down. (Bit 1 set) 2 set VbAltMask The ALT key is down. (Bit 2 set) The CTRL+ALT combination can represent the ALTGR key rather than the combination, depending on your keyboard driver.</dd><dt><i>X, Y</i></dt><dd>Single. value specifying the current location of the mouse pointer. The X and Y values are always expressed in terms of the coordinate system set by the ScaleHeight, ScaleWidth, ScaleTop, and ScaleLeft properties of a form, Printer, or PictureBox, or the TwipsPerPixelX and TwipsPerPixelY properties of the other controls.</dd>
    'XEvDoc //Label.MouseUp|Event|MouseUp Event, Procedure|
    Public Event MouseUp As VB6MouseEventHandler
    'EvDoc //Label.OLECompleteDrag|Event|Occurs on a drop source component when an OLE drop−and−drag operation has completed, either in a successful drop or when the operation has been canceled.|
    'XEvDoc //Label.OLECompleteDrag|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub object_OLECompleteDrag (Effect As Long)End SubHr Class="LineDivider" /Dl<dt><i>Effect</i></dt><dd>Long. A nonzero (True) value indicates that the drop was successful. A zero (False) value indicates that the drop was canceled or failed. </dd>
    'XEvDoc //Label.OLECompleteDrag|Event|OLE Drag and Drop Events, Associated Properties|
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    'EvDoc //Label.OLEDragDrop|Event|Occurs on a drop target form or control when an OLE drop is completed.|
    'XEvDoc //Label.OLEDragDrop|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub object_OLEDragDrop (Data As DataObject, Effect As Long, Button As Integer, Shift As Integer, X As Single, Y As Single)End SubHr Class="LineDivider" /Dl<dt><i>Data</i></dt><dd>DataObject. An object that contains the drag−and−drop data and methods to retrieve the information from the source component. For more information on the DataObject object, see Using the DataObject Object for OLE Drag and Drop in Visual Basic Help.</dd><dt><i>Effect</i></dt><dd>Long. Specifies the action to be performed by the target and, after this event occurs, is set on the source by the system. The effect determines what OLEDrag returns, such as when a data object is cut from the source for storage in the target. The drop target should set Effect to a value similar to a corresponding value of the drop source's OLEDragMode property. For example, if OLEDragMode is set to vbOLEDragAutomatic and the target does not set an effect, by default the action performed is the one specified by the OLEDropMode property of the source.</dd><dt><i>Button</i></dt><dd>Integer that identifies the button pressed. Bits set in the argument indicate the state of the buttons: only one of the bits should be set. The argument is defined as follows: VbLeftButton 1 Left button (bit 0 set) VbRightButton 2 Right button (bit 1 set) VbMiddleButton 4 Middle button (bit 2 set) Only one of the bits is set. The low−order bit corresponds to the left mouse button, and the high−order bit corresponds to the right mouse button. The three low−order bits of the argument indicate the state of the mouse buttons and shift keys; only the first two bits are significant, however. This argument contains a bit field with these meanings: Bit Mask Value Meaning 0 set VbLeftButton Left mouse button is pressed. 1 set VbRightButton Right mouse button is pressed. 2 set VbMiddleButton Middle mouse button is pressed.</dd><dt><i>Shift</i></dt><dd>Integer that indicates the state of the SHIFT, CTRL, and ALT keys. A bit is set if the key is down − more than one bit can be set. The argument is defined as follows: The three low−order bits of the argument indicate the state of the shift keys; only the first two bits are significant, however. This argument contains a bit field with these meanings: Bit Mask Value Meaning 0 set VbShiftMask The SHIFT key is down. (Bit 0 set) 1 set VbCtrlMask The CTRL key is down. (Bit 1 set) 2 set VbAltMask The ALT key is down. (Bit 2 set) The CTRL+ALT combination can represent the ALTGR key rather than the combination, depending on your keyboard driver.</dd><dt><i>X, Y</i></dt><dd>Single values specifying the current location of the mouse pointer. The coordinate system in which these values are expressed is determined by the container's ScaleHeight, ScaleWidth, ScaleLeft, and ScaleTop. If the target is a form, the value is defined by the ScaleMode setting. If the target is a control, the value is determined by the container's ScaleMode setting.</dd>
    'XEvDoc //Label.OLEDragDrop|Event|OLE Drag and Drop Events, Associated Properties|
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    'EvDoc //Label.OLEDragOver|Event|Occurs on a target form or control when a drag−and−drop operation moves over the target.|
    'XEvDoc //Label.OLEDragOver|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub object_OLEDragOver (Data As DataObject, Effect As Long, Button As Integer, Shift As Integer, x As Single, y As Single, state As Integer)End SubHr Class="LineDivider" /Dl<dt><i>Data</i></dt><dd>DataObject. An object that contains the drag−and−drop data and methods to retrieve the information from the source component. For more information on the DataObject object, see Using the DataObject Object for OLE Drag and Drop in Visual Basic Help.</dd><dt><i>Effect</i></dt><dd>Long. Specifies the action to be performed by the target and, after this event occurs, is set on the source by the system. This determines what is returned by OLEDrag, such as when a data object is cut from the drop source for storage in the drop target. The drop target should set the effect parameter to a value similar to a corresponding value of the drop source's OLEDragMode property. For example, if OLEDragMode is set to vbOLEDragAutomatic and the target does not set an effect, by default the action performed is the one specified by the OLEDropMode property of the source.</dd><dt><i>Button</i></dt><dd>Integer that identifies the button pressed during the drag operation. Bits set in the argument indicate the state of the buttons. Only one of the bits is set. The argument is defined as follows: VbLeftButton 1 Left button (bit 0 set) VbRightButton 2 Right button (bit 1 set) VbMiddleButton 4 Middle button (bit 2 set) Only one of the bits is set. The low−order bit corresponds to the left mouse button, and the high−order bit corresponds to the right mouse button. The three low−order bits of the argument indicate the state of the mouse buttons and shift keys; only the first two bits are significant, however. This argument contains a bit field with these meanings: Bit Mask Value Meaning 0 set VbLeftButton Left mouse button is pressed. 1 set VbRightButton Right mouse button is pressed. 2 set VbMiddleButton Middle mouse button is pressed.</dd><dt><i>Shift</i></dt><dd>Integer that indicates the state of the SHIFT, CTRL, and ALT keys. A bit is set if the key is down − more than one bit can be set. The argument is defined as follows: The three low−order bits of the argument indicate the state of the shift keys; only the first two bits are significant, however. This argument contains a bit field with these meanings: Bit Mask Value Meaning 0 set VbShiftMask The SHIFT key is down. (Bit 0 set) 1 set VbCtrlMask The CTRL key is down. (Bit 1 set) 2 set VbAltMask The ALT key is down. (Bit 2 set) The CTRL+ALT combination can represent the ALTGR key rather than the combination, depending on your keyboard driver.</dd><dt><i>X, Y</i></dt><dd>Single values specifying the current location of the mouse pointer. The coordinate system in which these values are expressed is determined by the container's ScaleHeight, ScaleWidth, ScaleLeft, and ScaleTop properties. If the target is a form, the value is defined by the ScaleMode setting. If the target is a control, the value is determined by the container's ScaleMode setting.</dd><dt><i>state</i></dt><dd>Integer that represents the transition state of the drag−and−drop operation: a target window is entered, exited, or is still within the window boundaries after moving previously within it.</dd>
    'XEvDoc //Label.OLEDragOver|Event|OLE Drag and Drop Events, Associated Properties|
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    'EvDoc //Label.OLEGiveFeedback|Event|Occurs on a drop source component after every OLEDragOver event, giving the drop source an opportunity to specify a cursor.|
    'XEvDoc //Label.OLEGiveFeedback|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub object_OLEGiveFeedback (Effect As Long, DefaultCursors As Boolean)End SubHr Class="LineDivider" /Dl<dt><i>Effect</i></dt><dd>Long. The action to be performed by the target. This determines what is returned by OLEDrag, such as when a data object is cut from the drop source for storage in the drop target. The drop target should set the Effect parameter of the OLEDragOver event to a value similar to a corresponding value of the OLEDragMode property. For example, if OLEDragMode is set to vbOLEDragAutomatic and the target does not set an effect, by default the action performed is the one specified by the OLEDropMode property of the source.</dd><dt><i>DefaultCursors</i></dt><dd>Boolean. True (default) indicates that the system should display the standard mouse pointer. False indicates that the application/control is to display custom mouse pointers using the MousePointer or MouseIcon method. </dd>
    'XEvDoc //Label.OLEGiveFeedback|Event|OLE Drag and Drop Events, Associated Properties|
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    'EvDoc //Label.OLESetData|Event|Occurs on a drop source when a drop target requests data in a particular format that was not provided when the drag operation was initiated (that is, the OLEDrag method was executed with no parameters).|
    'XEvDoc //Label.OLESetData|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub object_OLESetData (Data As DataObject, DataFormat As Integer)End SubHr Class="LineDivider" /Dl<dt><i>Data</i></dt><dd>DataObject. An object that contains the drag−and−drop data and a method to store information from the target component. For more information on the DataObject object, see Using the DataObject Object for OLE Drag and Drop in Visual Basic Help.</dd><dt><i>DataFormat</i></dt><dd>Integer that identifies the type of formatting requested for the data stored by the source. DataFormat can be one of the standard Clipboard constants: vbCFLink vbCFRTF (Rich Text Format) vbCFText </dd>
    'XEvDoc //Label.OLESetData|Event|OLE Drag and Drop Events, Associated Properties|
    Public Event OLESetData As VB6OLESetDataEventHandler
    'EvDoc //Label.OLEStartDrag|Event|Occurs on a control when an OLE drag operation was initiated manually or automatically.|
    'XEvDoc //Label.OLEStartDrag|Event|Syntax for the Microsoft Visual Basic implementation:
    'XEvDoc //Div Class="SyntaxHeader"Sub object_OLEStartDrag (Data As DataObject, AllowedEffects As Long)End SubHr Class="LineDivider" /Dl<dt><i>Data</i></dt><dd>DataObject. An object to receive the drag−and−drop data and the formats supported by the drop. For more information on the DataObject object, see Using the DataObject Object for OLE Drag and Drop in Visual Basic Help.</dd><dt><i>AllowedEffects</i></dt><dd>Long. Specifies the action performed by the source, which is returned by OLEDrag, such as when a data object is cut from the drop source for storage in the drop target. This should be set to a constant based on the drop source's OLEDragMode or OLEDropMode properties. </dd>
    'XEvDoc //Label.OLEStartDrag|Event|OLE Drag and Drop Events, Associated Properties|
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
#End Region

    ''' <summary>
    ''' This holds the requested visibility. The base Visible is derived from it in
    ''' SetControlVisibility and can differ from it.
    ''' </summary>
    Private _visible As Boolean = True
    ''' <summary>
    ''' This default must stay equal to the colour tested in ShouldSerializeBackColor.
    ''' </summary>
    Private _backColor As Color = SystemColors.ButtonFace
    Private _backStyle As VB6BackStyleConstants = VB6BackStyleConstants.Opaque
    ''' <summary>
    ''' The field starts at the enum's zero value, which SetBorderStyle treats as no border.
    ''' </summary>
    Private _borderStyle As VB6BorderStyleConstants
    Private _appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD

    Private _mousePointer As VBRUN.MousePointerConstants
    Private _mouseIcon As Icon
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _dragMode As VBRUN.DragModeConstants
    Private _DragIcon As Bitmap

    ' Printing stuff
    Private _saveParent As Control
    ''' <summary>
    ''' This is set together with _saveParent by SetParent. While _saveParent is not Nothing, the
    ''' label sits under a temporary parent and this is its location in the original parent.
    ''' </summary>
    Private _saveLocation As Point

    Private _dataField As String = ""
    Private _dataMember As String = ""
    Private _dataFormatValues As String = ""
    Private _dataSource As Object
    Private _dataFormat As VB6StdDataFormat
    Private _RealDataSource As IVB6DataSource
    Private _DataChanged As Boolean
    Private _WhatsThisHelpID As Integer
    Private _HelpContextID As Integer
    Private _IsBackgroundControl As Boolean
    ''' <summary>
    ''' This is created on first use by the DDEHelper property. Code should go through that
    ''' property, because the field may still be Nothing.
    ''' </summary>
    Private _ddeHelper As DDEHelper

    ''' <summary>
    ''' Returns True if the specified screen Point is located on this Label control.
    ''' </summary>
    ''' <param name="pt">The screen point</param>
    ''' <returns>True if the point is located within the Label client area, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Function ContainsPoint(ByVal pt As Point) As Boolean Implements IVB6TransparentControl.ContainsPoint
        ' The rectangle starts at the client origin with the control's Size and is converted to
        ' screen coordinates. pt must already be in screen coordinates.
        Dim cliRect As New Rectangle(Point.Empty, Size)
        Return RectangleToScreen(cliRect).Contains(pt)
    End Function

    ' Support for automatic dragging
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Its only reference in this class is the AddressOf passed to VB6Utils.SetDragMode by the
        ' DragMode setter.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Allows manual dragging of the control. You must add code to the DragDrop event to determine how to dock the control. 
    ''' </summary>
    ''' <param name="action">An optional Integer or constant specifying the action to be taken. The values for Action are
    ''' 0	vbCancel	Cancels the drag operation. 
    ''' 1	vbBeginDrag	(Default) Begins dragging the control 
    ''' </param>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        ' When called without an argument, this begins dragging (vbBeginDrag).
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Private Function IsTransparent() As Boolean Implements IVB6TransparentControl.IsTransparent
        ' This is True only when all four hold: the requested Visible flag is set, the caption is
        ' Nothing or empty, BackStyle is Transparent and there is no border. Any caption, any
        ' border or an opaque background makes the label count as non-transparent.
        Return Visible AndAlso String.IsNullOrEmpty(Caption) AndAlso BackStyle = VB6BackStyleConstants.Transparent AndAlso BorderStyle = VB6BorderStyleConstants.None
    End Function

    Public Sub LinkExecute(ByVal command As String)
        ' All Link* methods and properties go through the DDEHelper property, so the first call of
        ' any of them creates the helper.
        DDEHelper.LinkExecute(command)
    End Sub

    ''' <summary>
    ''' Copies the text on the Label control to the Clipboard. 
    ''' </summary>
    Public Sub LinkPoke()
        DDEHelper.LinkPoke()
    End Sub

    ''' <summary>
    ''' Updates the contents of the Label control with the contents of the source document.
    ''' </summary>
    Public Sub LinkRequest()
        DDEHelper.LinkRequest()
    End Sub

    ''' <summary>
    ''' This method sends a LinkSend message to the applicable source. This causes the source to copy the Contents of an item to the Destination control (Label). The item must previously have been specified by setting the LinkItem property of the source. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LinkSend()
        DDEHelper.LinkSend()
    End Sub

    ''' <summary>
    ''' Moves a form or control. When using this method, an object and new coordinates must be specified. The Move method is a general−purpose method, not only for moving forms and controls but also for resizing forms and controls. New coordinates are specified using the scale units of the destination object's container. 
    ''' </summary>
    ''' <param name="left">The Left parameter specifies the horizontal position ( x−axis) of the left edge of the Label or control. Specified in the control's container coordinates, this number is the distance from the left edge of the parent form or container to the left edge of the Label or control.</param>
    ''' <param name="top">The Top parameter specifies the vertical position ( y-axis) of the top edge of the Label or control. Specified in the control's container coordinates, this number is the distance from the top edge of the parent form or container to the top edge of the Label or control.</param>
    ''' <param name="width">Optional The Width parameter specifies the new width of the Label or control. Specified in the control's container coordinates, this number is the distance between the Label's or control's left and right edges.</param>
    ''' <param name="height">Optional The Height parameter specifies the new height of the Label or control. Specified in the control's container coordinates, this number is the distance between the Label's or control's bottom and top edges. </param>
    ''' <remarks></remarks>
    Public Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        ' Omitted top, width and height arrive as Single.MinValue and are passed on unchanged to
        ' VB6Utils.Move.
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    ''' <summary>
    ''' OLEDrag is used to control start of an outgoing OLE Drag/Drop operation manually.
    ''' The drop data may be supplied either prior to initiating the drop (in which 
    ''' case it is available to the drop target immediately) or after (in which case 
    ''' the OLESetData event is raised to retrieve it when requested by the target).
    ''' </summary>
    Public Sub OLEDrag()
        ' Passing Nothing starts the drag with no data supplied up front.
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        ' The base handler runs before the VB6 events, so Windows Forms DragDrop handlers see the
        ' drop first.
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        ' Windows Forms enter, over and leave all become one VB6-style drag-over dispatch that
        ' differs only in the state argument.
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' OnDragLeave receives plain EventArgs with no data or position. A DragEventArgs from
        ' VB6Utils.CreateDragEventArgs lets the leave state share the OLE drag-over path.
        Dim ea As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(ea, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base handler, and with it the Windows Forms HelpRequested event, runs only when
        ' VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Click is raised from OnMouseClick after the base handler. Whether it fires is decided by
        ' the base control's mouse handling, not by any check here.
        MyBase.OnMouseClick(e)
        'EvDoc
        'Occurs in the following situations:
        'When you press and release a mouse button over a form (clicking the same mouse button).
        'When you press and release the SPACEBAR when a CommandButton has the focus.
        'When you press and release the left mouse button on a ComboBox's text portion, or when a ComboBox is in the Dropdown List style and a user presses ALT+DOWN ARROW.
        'When you press and release a mouse button on ListBox.
        'When you change the value or state of a control.
        'When you press the ENTER key in a single−line TextBox control, Tab order first default CommandButton control, or a dialog box.
        'EvDoc End
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' DblClick is raised after the base double-click handling.
        MyBase.OnMouseDoubleClick(e)
        'EvDoc
        'When a user clicks and releases a mouse button, and then quickly clicks and releases the mouse button again, several events are triggered in this order: MouseDown, MouseUp, Click, MouseDown, DblClick, and MouseUp.
        'The DblClick event allows the application to interpret the second click as a unique action, distinct from two Click events. However, a user can generate two clicks (and thereby trigger the code in the Click event procedure twice) by pressing and releasing the mouse button twice as quickly as possible. Therefore, Microsoft recommends that you avoid writing separate actions for the Click and DblClick events. Instead, write a single procedure to handle both events.
        'EvDoc End
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The VB6 event name comes from NameOf, so renaming the event keeps the dispatch string in
        ' step.
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        ' The base handler runs first. Visibility is then re-evaluated, because emptying the
        ' caption can hide a transparent borderless label, and filling it can show that label
        ' again.
        MyBase.OnTextChanged(e)
        SetControlVisibility()
        ' Every text change sets DataChanged, including changes made through Caption, Text and the
        ' bound value written by the data source.
        DataChanged = True
        ' Change is raised last, so handlers see the updated DataChanged flag and visibility.
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    ''' <summary>
    ''' Allows assigning a control to a VB6Variant.
    ''' </summary>
    ''' <param name="obj">The control</param>
    ''' <returns>The variant</returns>
    ''' <remarks></remarks>
    Public Shared Widening Operator CType(obj As VB6Label) As VB6Variant
        ' The conversion is delegated to VB6Variant.ConvertFromType.
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    ''' <summary>
    ''' Allows converting a VB6Variant to a control.
    ''' </summary>
    ''' <param name="var">The VB6Variant</param>
    ''' <returns>The control</returns>
    ''' <remarks></remarks>
    Public Shared Widening Operator CType(var As VB6Variant) As VB6Label
        ' The conversion is delegated to VB6Variant.ConvertToType(Of VB6Label).
        Return VB6Variant.ConvertToType(Of VB6Label)(var)
    End Operator

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        ' Windows Forms drag-drop is routed to the OLE event dispatcher in VB6Utils.
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Private Sub SetBackgroundColor()
        ' _backColor is kept even while the label is transparent, so switching BackStyle back to
        ' Opaque restores the colour that was last set.
        If BackStyle = VB6BackStyleConstants.Opaque Then
            MyBase.BackColor = _backColor
        Else
            MyBase.BackColor = Color.Transparent
        End If
    End Sub

    ' Sets VB6.Label BorderStyle and Appearance properties
    Private Sub SetBorderStyle()
        ' A BorderStyle of 0 removes the border whatever Appearance says. Appearance only chooses
        ' between a flat single line and a 3D edge once a border exists.
        If BorderStyle = 0 Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        ElseIf Appearance = VB6AppearanceConstants.Flat Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Else
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        End If
    End Sub

    ' See whether the control should be visible or not. This depends on the following properties:
    ' Visible (designer property)
    ' Caption and BackStyle (control is invisible if drawn with &H20 background mode)
    Private Sub SetControlVisibility()
        ' In design mode nothing changes here, so the designer keeps showing labels that would be
        ' hidden at run time.
        If Not VB6Utils.IsDesignMode Then
            ' Visible here is the shadowed property, so this reads _visible, the requested state.
            ' A label the caller wants visible is still hidden when IsTransparent reports that it
            ' has nothing to draw.
            Dim isvisible As Boolean = Visible AndAlso Not IsTransparent()
            ' This forces a transparent base BackColor again for a visible transparent label, so a
            ' later BackColor change cannot leave the base colour opaque.
            If isvisible AndAlso BackStyle = VB6BackStyleConstants.Transparent Then MyBase.BackColor = Color.Transparent
            If VB6Utils.GetControlVisibilityState(Me) <> isvisible Then   ' Prevent WndProc reentrancy
                ' The base Visible is written only when VB6Utils reports a different shown state.
                ' Writing the same value again is what the existing reentrancy comment guards
                ' against.
                MyBase.Visible = isvisible
                Dim c As IVB6ControlContainer = TryCast(Container, IVB6ControlContainer)
                ' The container's cached TransparentControls is cleared only when the shown state
                ' of this label actually changed. Clearing it on every call would be needless
                ' work.
                If c IsNot Nothing Then c.TransparentControls = Nothing ' ReInit
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reparents / unparents a Label or Control for printing purposes
    ''' </summary>
    ''' <param name="ctrl">Container of the Label or Control</param>
    ''' <remarks>Pass Nothing to restore the previous parent.</remarks>
    Public Sub SetParent(ByVal ctrl As Control)

        ' If already unparented, reparent to the original parent
        If _saveParent IsNot Nothing Then
            ' NetObject is typed Label, so this reaches Control.Parent. It is not the read-only,
            ' Object-typed Parent of this class, which goes through VB6Utils.GetControlParent.
            NetObject.Parent = _saveParent
            ' Restoring before saving means a second call with a new ctrl first returns to the
            ' original parent. _saveParent therefore always holds the original parent, never a
            ' temporary one.
            Me.Location = _saveLocation
            _saveParent = Nothing
        End If
        If ctrl IsNot Nothing Then
            ' We only restore the position when requesting to restore the original parent,
            ' if _savedParent is assigned.
            ' Therefore, save the parent and location only when requesting to unparent, i.e.
            ' when ctrl is specified, and _saveParent is Nothing
            _saveParent = NetObject.Parent
            ' The location is saved in the coordinates of the original parent and is restored
            ' as-is when SetParent(Nothing) is called.
            _saveLocation = Me.Location
            ' Now unparent
            NetObject.Parent = ctrl
            ' The label keeps its position by subtracting the new parent's own Location. For
            ' example, a label at (100, 50) moved into a ctrl located at (30, 20) ends up at (70,
            ' 30).
            Me.Location = New Point(Me.Location.X - ctrl.Location.X, Me.Location.Y - ctrl.Location.Y)
        End If

    End Sub

    ''' <summary>
    ''' Used in the designer
    ''' </summary>
    ''' <returns>True if BackColor differs from the default color.</returns>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeBackColor() As Boolean
        ' This compares against the same colour the _backColor field starts with, so an untouched
        ' label serializes no BackColor.
        Return Not _backColor.Equals(SystemColors.ButtonFace)
    End Function

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ' This uses the same help file, handle and IDs as OnHelpRequested, so both paths look up
        ' the same topic.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' Converts a point from the screen to the client area of the Label.
    ''' </summary>
    ''' <param name="pt">The screen point</param>
    ''' <returns>The point in the client area coordinates</returns>
    ''' <remarks></remarks>
    Public Function ToClientPoint(ByVal pt As Point) As Point Implements IVB6TransparentControl.ToClientPoint
        Return PointToClient(pt)
    End Function

    ''' <summary>
    ''' Moves a control in front of or behind other controls.
    ''' </summary>
    ''' <param name="position">An optional argument, an integer that specifies the new ZOrder position of the control within its level. If you omit this argument, the control is moved to the front or back of its graphical level. The following table lists the possible values for the position argument. Value	Description 0 Move to front 1 Move to back Moving a control in front of or behind another control is meaningful only when the controls are on the same form or within the same container, such as in a PictureBox or Frame control, and when the boxes' AutoRedraw property is set to True.</param>
    ''' <remarks></remarks>
    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        ' When called without an argument, position is 0.
        VB6Utils.ZOrder(Me, position)
    End Sub

#Region "Implemented properties (Interfaces)"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return _DataChanged
        End Get
        Set(value As Boolean)
            _DataChanged = value
        End Set
    End Property

    <Category("Data"),
    DefaultValue("")>
    Public Property DataField As String Implements IVB6BoundControl.DataField
        Get
            Return _dataField
        End Get
        Set(value As String)
            ' The value is stored before VB6Utils.SetDataField runs, because that call receives
            ' only Me and reads the new field through the properties.
            _dataField = VB6Support.FixNullString0(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' The getter never returns Nothing. A fresh VB6StdDataFormat is created on first read,
            ' and again after Nothing is assigned.
            If _dataFormat Is Nothing Then _dataFormat = New VB6StdDataFormat()
            Return _dataFormat
        End Get
        Set
            _dataFormat = Value
        End Set
    End Property

    <Browsable(False), DefaultValue("")>
    Public Property DataFormatValues As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return _dataFormatValues
        End Get
        Set(value As String)
            ' The stored value is what VB6Utils.SetDataFormatValues returns, which need not be the
            ' string passed in.
            _dataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property

    <Category("Data"),
    DefaultValue("")>
    Public Property DataMember As String Implements IVB6BoundControl.DataMember
        Get
            Return _dataMember
        End Get
        Set(value As String)
            _dataMember = VB6Support.FixNullString0(value)
            ' This is called after the field is stored, with the current DataSource and
            ' DataMember. DataSource and DataMember can therefore be set in either order, and each
            ' set re-resolves the binding.
            VB6Utils.SetRealDataSource(Me, RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <Category("Data"),
    DefaultValue(GetType(Object), Nothing),
    TypeConverter(GetType(DataSourceConverter)),
    Editor(GetType(DataSourceEditor), GetType(UITypeEditor))>
    Public Property DataSource As Object Implements IVB6BoundControl.DataSource
        Get
            Return _dataSource
        End Get
        Set(value As Object)
            _dataSource = value
            ' This is the same re-resolution as in DataMember, using the just-stored source.
            VB6Utils.SetRealDataSource(Me, RealDataSource, DataSource, DataMember)
        End Set
    End Property

    Friend ReadOnly Property DDEHelper As DDEHelper
        Get
            ' The helper is created lazily and then reused for the life of the control, so all
            ' Link* members share one instance.
            If _ddeHelper Is Nothing Then _ddeHelper = New DDEHelper(Me)
            Return _ddeHelper
        End Get
    End Property

    <DefaultValue(GetType(Icon), Nothing),
    VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(value As Bitmap)
            _DragIcon = value
        End Set
    End Property

    <DefaultValue(VBRUN.DragModeConstants.vbManual)>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' This setter does not assign _dragMode itself. It hands the field, the new value and
            ' Control_MouseMoveDD to VB6Utils.SetDragMode.
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontBold As Boolean
        Get
            Return Font.Bold
        End Get
        Set(Value As Boolean)
            ' Bold, italic, strikeout and underline all go through VB6Utils.SetVB6FontStyle. The
            ' getters read the current Font directly.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontItalic As Boolean
        Get
            Return Font.Italic
        End Get
        Set(Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(Value As String)
            ' A new Font is built only when the name actually changes, keeping the current size
            ' and style.
            If Value <> FontName Then MyBase.Font = New Font(Value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(Value As Single)
            ' A new Font is built only when the size actually changes, keeping the current name
            ' and style.
            If Value <> FontSize Then MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontStrikethru As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontUnderline As Boolean
        Get
            Return Font.Underline
        End Get
        Set(Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Height As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(Value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Category("Help"), Localizable(True), DefaultValue(0)>
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(value As Integer)
            _HelpContextID = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            ' The control is cast to IVB6Component for VB6Utils.GetControlIndex.
            Return VB6Utils.GetControlIndex(DirectCast(Me, IVB6Component))
        End Get
    End Property

    <Category("Behavior"),
    DefaultValue(False),
    Description("True if this control is part of the background and is willing to forward mouse events to transparent controls above it.")>
    Public Property IsBackgroundControl As Boolean Implements IVB6TransparentControl.IsBackgroundControl
        Get
            Return _IsBackgroundControl
        End Get
        Set
            _IsBackgroundControl = Value
        End Set
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Left As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(Value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    <Category("DDE"),
    DefaultValue("")>
    Public Property LinkItem As String
        Get
            Return DDEHelper.LinkItem
        End Get
        Set(Value As String)
            DDEHelper.LinkItem = Value
        End Set
    End Property

    <Category("DDE"),
    DefaultValue(CShort(0))>
    Public Property LinkMode As Short
        Get
            ' The helper stores LinkModeConstants. This property exposes it as Short in both
            ' directions.
            Return CShort(DDEHelper.LinkMode)
        End Get
        Set(Value As Short)
            DDEHelper.LinkMode = CType(Value, VBRUN.LinkModeConstants)
        End Set
    End Property

    <Category("DDE"),
    DefaultValue(CShort(50))>
    Public Property LinkTimeout As Short
        Get
            Return DDEHelper.LinkTimeout
        End Get
        Set(Value As Short)
            DDEHelper.LinkTimeout = Value
        End Set
    End Property

    <Category("DDE"),
    DefaultValue("")>
    Public Property LinkTopic As String
        Get
            Return DDEHelper.LinkTopic
        End Get
        Set(Value As String)
            DDEHelper.LinkTopic = Value
        End Set
    End Property

    <Browsable(False),
    DefaultValue(GetType(Icon), Nothing),
    VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property MouseIcon As Icon
        Get
            Return _mouseIcon
        End Get
        Set(value As Icon)
            ' The cursor is applied with the current MousePointer before the icon field is
            ' updated. Both setters pass the other member's stored value.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <Browsable(False),
    DefaultValue(VBRUN.MousePointerConstants.vbDefault)>
    Public Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(value As VBRUN.MousePointerConstants)
            ' The cursor is applied with the stored MouseIcon, and the new pointer is stored
            ' afterwards.
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    Public Overloads Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the underlying System.Windows.Forms.Label control
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    ReadOnly Property NetObject As Label
        Get
            ' NetObject is the label itself. There is no separate wrapped control.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Returns or sets whether this control acts as an OLE drop target.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Behavior"), DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), Localizable(True)>
    Public Shadows Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' AllowDrop follows the mode. Any value other than vbOLEDropNone makes the control
            ' accept drops.
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    ''' <summary>
    ''' Returns the containing control.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            ' This hides the base Parent with an Object-typed, read-only view. Code that needs the
            ' Windows Forms parent uses NetObject.Parent.
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return _RealDataSource
        End Get
        Set(value As IVB6DataSource)
            _RealDataSource = value
        End Set
    End Property

    <Browsable(True),
    Category("Appearance"), DefaultValue(False), Localizable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overloads Property RightToLeft As Boolean
        Get
            ' RightToLeft is exposed as a Boolean through VB6Utils rather than as the Windows
            ' Forms RightToLeft enum.
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Top As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(Value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets a Boolean value that determines whether a form, menu or control is visible or hidden
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Appearance"), DefaultValue(True), Localizable(True)>
    Public Shadows Property Visible As Boolean
        Get
            ' This returns the requested flag, not whether the control is currently shown.
            Return _visible
        End Get
        Set(value As Boolean)
            ' The flag is stored before SetControlVisibility reads it through IsTransparent.
            _visible = value
            SetControlVisibility()
        End Set
    End Property

    <Category("Help"), Localizable(True), DefaultValue(0)>
    Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(Value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

#End Region

#Region "Default properties (VB6 compatibility)"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Container As Object Implements IVB6Control.Container
        Get
            ' Reading and changing the container both go through VB6Utils. ChangeContainer moves
            ' the control.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

#End Region

#Region "Control specific properties"

    <Obsolete("A propriedade WordWrap não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção."),
    Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    VB6Annotation(WarningID:=VB6WarningID.Label_WordWrap)>
    Public Overloads Property WordWrap As Boolean
        Get
            'vbHardCoded
            Return True
        End Get
        Set(value As Boolean)
            ' Only False is rejected. Assigning True does nothing.
            If Not value Then VB6Errors.UnsupportedMember(Me, "A propriedade WordWrap não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção.")
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the alignment of the text in the control.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Alignment As VBRUN.AlignmentConstants
        Get
            ' The getter collapses the vertical position. Any left or right ContentAlignment maps
            ' to left or right justify. The three remaining values, the centre column, fall to
            ' Case Else and read as vbCenter.
            Select Case MyBase.TextAlign
                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                    Return VBRUN.AlignmentConstants.vbLeftJustify
                Case ContentAlignment.MiddleRight, ContentAlignment.TopRight, ContentAlignment.BottomRight
                    Return VBRUN.AlignmentConstants.vbRightJustify
                Case Else
                    Return VBRUN.AlignmentConstants.vbCenter
            End Select
        End Get
        Set(ByVal value As VBRUN.AlignmentConstants)
            ' The setter always uses the top row, so a TextAlign of MiddleRight set elsewhere
            ' reads as vbRightJustify but becomes TopRight once it is written back.
            Select Case value
                Case VBRUN.AlignmentConstants.vbLeftJustify
                    MyBase.TextAlign = ContentAlignment.TopLeft
                Case VBRUN.AlignmentConstants.vbRightJustify
                    MyBase.TextAlign = ContentAlignment.TopRight
                Case VBRUN.AlignmentConstants.vbCenter
                    MyBase.TextAlign = ContentAlignment.TopCenter
                Case Else
                    ' For any other value InvalidPropertyValue is called, and TextAlign is not
                    ' assigned here.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value that indicates the appearance of a control at run time.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Appearance"), DefaultValue(VB6AppearanceConstants.ThreeD), Localizable(True)>
    Public Property Appearance As VB6AppearanceConstants
        Get
            Return _appearance
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            ' Only Flat and ThreeD are accepted. The border is rebuilt only when the value really
            ' changes.
            If Not (value = VB6AppearanceConstants.Flat OrElse value = VB6AppearanceConstants.ThreeD) Then VB6Errors.InvalidPropertyValue(Nothing)
            If _appearance <> value Then
                _appearance = value
                SetBorderStyle()
            End If
         End Set
    End Property

    ''' <summary>
    ''' see MSDN Aligning Text and Adjusting Label Sizes for info
    ''' in short, .NET doesn't support autogrow to left, hence we need a kludge
    ''' </summary>
    Public Overrides Property AutoSize As Boolean
        Get
            Return MyBase.AutoSize
        End Get
        Set(value As Boolean)
            If value <> MyBase.AutoSize Then
                ' Right and Size are captured before AutoSize is toggled. The base class may
                ' resize the control as soon as AutoSize changes, and both values are needed
                ' afterwards to undo or offset that.
                Dim l As Integer = Me.Right
                Dim sz As Drawing.Size = Me.Size
                MyBase.AutoSize = value
                ' The size from before the toggle is put back at once. Turning AutoSize off
                ' therefore leaves the label exactly as large as it last was. Turning it on gets
                ' sized again by the base class whenever the text next changes.
                Me.Size = sz
                If Not VB6Utils.IsDesignMode Then
                    ' Adjust left position when changing the value of AutoSize, provided right alignment is set
                    If value AndAlso Alignment = VBRUN.AlignmentConstants.vbRightJustify AndAlso Parent IsNot Nothing Then
                        MyBase.Left += l - Me.Right
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the background color used to display text and graphics in a control.
    '''  Note that the backcolor mode depends on the value o the BackStyle property
    ''' </summary>
    <Category("Appearance"), Localizable(True)>
    Public Overloads Property BackColor() As Color
        Get
            ' This returns the stored colour, not MyBase.BackColor, which is Color.Transparent
            ' whenever BackStyle is not Opaque.
            Return _backColor
        End Get
        Set(ByVal value As Color)
            _backColor = value
            ' The base colour is set first and visibility is re-evaluated afterwards, so
            ' SetControlVisibility sees the new base BackColor.
            SetBackgroundColor()
            SetControlVisibility()              ' may become invisible if drawn with &H00 (Transparent)
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether a Label control's background is transparent or opaque.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Appearance"), DefaultValue(VB6BackStyleConstants.Opaque), Localizable(True), RefreshProperties(RefreshProperties.All)>
    Public Property BackStyle As VB6BackStyleConstants
        Get
            Return _backStyle
        End Get
        Set(value As VB6BackStyleConstants)
            ' The field is stored first because both helpers read BackStyle.
            _backStyle = value
            SetBackgroundColor()
            ' The transparent style may hide the label if it has no caption and no border.
            SetControlVisibility()
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the border style for an object.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>For most controls, once BorderStyle is set to 1, you cannot change the border by setting BorderStyle
    ''' to 0. In Visual Basic, the border for an object cannot be removed once it has been created.
    ''' However there are exceptions for some MDI child forms constants to indicate.</remarks>
    <Category("Appearance"), DefaultValue(VB6BorderStyleConstants.None), Localizable(True)>
    Public Shadows Property BorderStyle As VB6BorderStyleConstants
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            ' Only None and FixedSingle are accepted.
            If Not (value = VB6BorderStyleConstants.None OrElse value = VB6BorderStyleConstants.FixedSingle) Then VB6Errors.InvalidPropertyValue(Nothing)
            ' Border and visibility are recomputed only on a real change. Visibility is included
            ' because a border makes an otherwise transparent label visible.
            If _borderStyle <> value Then
                _borderStyle = value
                SetBorderStyle()
                SetControlVisibility()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets text contained in the control.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property IVB6BoundControl_BoundValue As Object Implements IVB6BoundControl.BoundValue
        Get
            ' The bound value is always the text string. The caller converts it to whatever the
            ' data source expects.
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            ' The incoming value goes through ValueToBoundProperty(Of String) before it becomes
            ' Text. The assignment also raises Change and sets DataChanged through OnTextChanged.
            Me.Text = VB6Utils.ValueToBoundProperty(Of String)(value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the text displayed in the control.
    ''' When AutoSize is on and the text is right-aligned, the control keeps its right edge in place.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Caption As String
        Get
            Return Me.Text
        End Get
        Set(Value As String)
            ' The right edge is captured before the text is replaced. An auto-sized label may
            ' change width as soon as Text is set.
            Dim l As Integer = Me.Right
            ' Text is assigned from the result of VB6Utils.SetCaption, not from Value itself.
            ' OnTextChanged then raises Change, updates visibility and sets DataChanged.
            Me.Text = VB6Utils.SetCaption(Value)
            ' This is the same right-edge anchoring as in the AutoSize setter. It applies only at
            ' run time, only when AutoSize is on and the alignment reads as right-justified, and
            ' only when the label has a parent. For example, Right 300 before and a caption that
            ' ends at 340 gives Left += -40.
            If Not VB6Utils.IsDesignMode AndAlso AutoSize AndAlso Alignment = VBRUN.AlignmentConstants.vbRightJustify AndAlso Parent IsNot Nothing Then
                MyBase.Left += l - Me.Right
            End If
        End Set
    End Property

#End Region
End Class
