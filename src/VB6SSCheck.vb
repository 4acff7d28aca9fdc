' A checkbox control that stands in for Threed.SSCheck by building on VB6CheckBox and reshaping
' its surface to match. Mouse overrides run the base handler first, then read the current mouse
' state and raise the shadowed VB6-style event through a dispatcher. Click raises the control's
' Value by reference. Supported properties forward to base members such as MaskColor, ImageAlign
' and ThreeState, or translate between the two enumerations. Each unsupported property has a
' getter that returns a fixed constant and a setter that hands off to VB6Errors. Widening
' operators let the control move in and out of VB6Variant implicitly.
Imports System.ComponentModel
Imports VBLibrary.Events

''' <summary>
''' Click is the designer's default event and the control is hidden from the toolbox. VB6Object
''' names Threed.SSCheck, makes Value the default member, lists default BackColor and ForeColor
''' values, and gives a pipe-separated set of member names to ignore, where "Picture.+" reads as a
''' pattern.
''' </summary>
<DefaultEvent("Click"), ToolboxItem(False)>
<VB6Object("Threed.SSCheck", DefaultMember:="Value", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012", IgnoreMembers:="MouseIcon|Picture.+|CheckBoxGraphics")>
Public Class VB6SSCheck
    Inherits VB6CheckBox

#Region "Internal methods"

    ''' <summary>
    ''' Shared and Friend, so any IVB6Control in the assembly can reuse it. The eventName must match
    ''' a shadowed event's name on ctrl, and the Boolean must fit that event's delegate type.
    ''' </summary>
    Friend Shared Sub DispatchMouseEvent(ByVal ctrl As IVB6Control, ByVal eventName As String, ByVal useByvalDelegate As Boolean)
        Dim button, shift As Short
        Dim x, y As Single
        ' button, shift, x and y are filled by reference from the control's current mouse state,
        ' not from the WinForms event args, so callers need not pass those args along.
        VB6Utils.GetMouseInfo(ctrl, button, shift, x, y, 1)

        ' True is used only for MouseEnter and MouseExit, whose events are typed
        ' VB6ByValMouseEventHandler; the other mouse events use VB6MouseEventHandler, so the wrong
        ' flag would target a dispatcher for the wrong delegate type.
        If useByvalDelegate Then
            VB6ByValMouseEventDispatcher.Raise(ctrl, eventName, button, shift, x, y)
        Else
            VB6MouseEventDispatcher.Raise(ctrl, eventName, button, shift, x, y)
        End If
    End Sub

#End Region

#Region "Event implementors"

    ''' <summary>
    ''' Replaces the base click notification with the shadowed Click event, whose handler takes a
    ''' Short by reference.
    ''' </summary>
    Protected Overrides Sub OnClickEvent()
        ' Reads the shadowed Value, so a checked two-state box passes -1 rather than vbChecked.
        ' The local is never read again, so a handler that changes the argument does not change
        ' the control.
        Dim ctrlValue As Short = CShort(Me.Value)
        VB6ByrefShortEventDispatcher.Raise(Me, "Click", ctrlValue)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The flag is set before MyBase.OnMouseDown so it is already in place while the base
        ' handler runs; the shadowed MouseDown is then raised here, after the base has finished.
        VB6Utils.IgnoreThisEvent = "MouseDown"
        MyBase.OnMouseDown(e)
        ' False selects the by-reference dispatcher that matches the VB6MouseEventHandler type of
        ' MouseDown.
        DispatchMouseEvent(Me, "MouseDown", False)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        ' Enter and leave set no IgnoreThisEvent flag, unlike down, move and up; the base handler
        ' runs first and the event is raised afterwards.
        MyBase.OnMouseEnter(eventargs)
        DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        ' The WinForms leave notification is raised under the VB6 name "MouseExit", matching the
        ' shadowed MouseExit event rather than MouseLeave.
        DispatchMouseEvent(Me, "MouseExit", True)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Same order as MouseDown: mark the event name, let the base run, then raise the shadowed
        ' MouseMove with freshly read mouse state.
        VB6Utils.IgnoreThisEvent = "MouseMove"
        MyBase.OnMouseMove(e)
        DispatchMouseEvent(Me, "MouseMove", False)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Same pattern again; the flag is set on every press, move and release before the base
        ' handler sees it.
        VB6Utils.IgnoreThisEvent = "MouseUp"
        MyBase.OnMouseUp(e)
        DispatchMouseEvent(Me, "MouseUp", False)
    End Sub

#End Region

#Region "Implicit type conversions"

    Public Shared Widening Operator CType(ByVal obj As VB6SSCheck) As VB6Variant
        ' Lets a VB6SSCheck be assigned where a VB6Variant is expected, without a cast, through
        ' the generic ConvertFromType.
        Return VB6Variant.ConvertFromType(Of VB6SSCheck)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSCheck
        ' The reverse direction goes through ConvertToType, so the outcome for a variant that does
        ' not hold a VB6SSCheck depends on that method.
        Return VB6Variant.ConvertToType(Of VB6SSCheck)(var)
    End Operator

#End Region

#Region "Added methods"

    Public Sub PlaySoundFile(ByVal soundFile As String)
        ' The whole method forwards the file path to APIWrappers.PlayWaveFile and adds nothing on
        ' top.
        APIWrappers.PlayWaveFile(soundFile)
    End Sub

#End Region

#Region "Shadowed/New members"

    ' VB6 event.
    Public Shadows Event Click As VB6ByrefShortEventHandler

    ' VB6 event.
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Shadows Event MarqueeCycleBegin As VB6EventHandler

    ' VB6 event.
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Shadows Event MarqueeCycleEnd As VB6EventHandler

    ' VB6 event.
    Public Shadows Event MouseDown As VB6MouseEventHandler

    ' VB6 event.
    Public Shadows Event MouseEnter As VB6ByValMouseEventHandler

    ' VB6 event.
    Public Shadows Event MouseExit As VB6ByValMouseEventHandler

    ' VB6 event.
    Public Shadows Event MouseMove As VB6MouseEventHandler

    ' VB6 event.
    Public Shadows Event MouseUp As VB6MouseEventHandler

    ' VB6 event.
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Shadows Event PictureFrameChanged As VB6EventHandler

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property ActiveColors() As Boolean
        Get
            ' Unsupported properties share one shape: the getter returns a fixed default, and the
            ' setter passes the value with that same default to CheckSupportedValue, so a default
            ' value and any other value can be told apart.
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "ActiveColors")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Alignment() As Threed.Constants_AlignTo
        Get
            ' The two enumerations are converted by underlying value, in both directions, with no
            ' mapping table.
            Return CType(MyBase.Alignment, Threed.Constants_AlignTo)
        End Get
        Set(ByVal value As Threed.Constants_AlignTo)
            MyBase.Alignment = CType(value, VBRUN.AlignmentConstants)
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property BackStyle() As Threed.Constants_BackStyle
        Get
            ' BackStyle always reads as ssOpaque, the same value its setter checks against.
            Return Threed.Constants_BackStyle.ssOpaque
        End Get
        Set(ByVal value As Threed.Constants_BackStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_BackStyle.ssOpaque, "BackStyle")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property CaptionStyle() As Threed.Constants_CaptionStyle
        Get
            Return Threed.Constants_CaptionStyle.ssStandard
        End Get
        Set(ByVal value As Threed.Constants_CaptionStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_CaptionStyle.ssStandard, "CaptionStyle")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property CheckBoxGraphics() As System.Drawing.Image
        Get
            ' Nothing is both the reported value and the value the setter compares against.
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "CheckBoxGraphics")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property CheckBoxMaskColor() As System.Drawing.Color
        Get
            ' Reads the shared MaskColor, so it reflects whatever PictureMaskColor or
            ' PictureMaskColorSource last stored.
            Return MyBase.MaskColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Unlike the CheckSupportedValue setters, this one ignores value and reports
            ' "MaskColor" on every assignment, even when the value equals what the getter returns.
            VB6Errors.UnsupportedMember(Me, "MaskColor")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property CheckBoxUseMask() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' The name reported is "UseMaskColor" rather than the property's own name.
            VB6Errors.CheckSupportedValue(Me, value, False, "UseMaskColor")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
        Set(ByVal value As VB6DataBindings)
            ' Shadows the base DataBindings, so reads here always give Nothing, whatever the base
            ' holds.
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "DataBindings")
        End Set
    End Property

    ' VB6 property 
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property Font3D() As Threed.Constants_Font3D
        Get
            ' Font3D is fixed at ssNoneFont3D; the setter compares against the same constant.
            Return Threed.Constants_Font3D.ssNoneFont3D
        End Get
        Set(ByVal value As Threed.Constants_Font3D)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_Font3D.ssNoneFont3D, "Font3D")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property MarqueeDelay() As Short
        Get
            ' The getter returns a fixed 120 while the setter reports every assignment, so no
            ' assignment, not even 120, is accepted silently.
            Return 120
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeDelay")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property MarqueeDirection() As Threed.Constants_MarqueeDirection
        Get
            ' Fixed getter and unconditional setter, the same pattern as MarqueeDelay.
            Return Threed.Constants_MarqueeDirection.ssMDRightToLeft
        End Get
        Set(ByVal value As Threed.Constants_MarqueeDirection)
            VB6Errors.UnsupportedMember(Me, "MarqueeDirection")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property MarqueeScrollAmount() As Short
        Get
            ' Fixed getter returning 1; the setter reports any assignment.
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeScrollAmount")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property MarqueeStyle() As Threed.Constants_MarqueeStyle
        Get
            ' Unlike the other marquee settings, MarqueeStyle uses CheckSupportedValue, so
            ' assigning ssNoneMarquee differs from assigning any other style.
            Return Threed.Constants_MarqueeStyle.ssNoneMarquee
        End Get
        Set(ByVal value As Threed.Constants_MarqueeStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_MarqueeStyle.ssNoneMarquee, "MarqueeStyle")
        End Set
    End Property

    ' VB6 property 
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."), VB6Annotation(WarningID:=VB6WarningID.Object)>
    Public Shadows ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, not a wrapped inner object.
            Return Me
        End Get
    End Property

    ' VB6 property
    <Category("Appearance"), DefaultValue(GetType(System.Drawing.Image), Nothing), Localizable(True), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Shadows Property Picture() As System.Drawing.Image
        Get
            ' Shadows the base Picture only to attach the design-time and binary-format
            ' attributes; reads and writes still go to the base.
            Return MyBase.Picture
        End Get
        Set(ByVal value As System.Drawing.Image)
            MyBase.Picture = value
        End Set
    End Property

    ' VB6 property
    Public Property PictureAlignment() As Threed.Constants_PictureAlignment
        Get
            ' Only the left or right column of the WinForms alignment counts. TopLeft, MiddleLeft
            ' and BottomLeft all read as left of caption, whatever the row.
            Select Case MyBase.ImageAlign
                Case System.Drawing.ContentAlignment.MiddleLeft, _
                    System.Drawing.ContentAlignment.TopLeft, _
                    System.Drawing.ContentAlignment.BottomLeft
                    Return Threed.Constants_PictureAlignment.ssPALeftOfCaption

                Case System.Drawing.ContentAlignment.MiddleRight, _
                    System.Drawing.ContentAlignment.TopRight, _
                    System.Drawing.ContentAlignment.BottomRight
                    Return Threed.Constants_PictureAlignment.ssPARightOfCaption

                ' The center column (TopCenter, MiddleCenter, BottomCenter) falls here and reads
                ' as ssPAJustify.
                Case Else
                    Return Threed.Constants_PictureAlignment.ssPAJustify
            End Select
        End Get
        Set(ByVal value As Threed.Constants_PictureAlignment)
            ' Each value maps to one alignment, so a round trip can move the image. A base TopLeft
            ' reads as ssPALeftOfCaption, and writing that back sets MiddleLeft.
            Select Case value
                Case Threed.Constants_PictureAlignment.ssPALeftOfCaption
                    MyBase.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
                Case Threed.Constants_PictureAlignment.ssPARightOfCaption
                    MyBase.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
                Case Threed.Constants_PictureAlignment.ssPAJustify
                    ' TopCenter is read back as ssPAJustify through the Case Else branch. A value
                    ' that matches none of the three cases leaves ImageAlign unchanged.
                    MyBase.ImageAlign = System.Drawing.ContentAlignment.TopCenter
            End Select
        End Set
    End Property

    ' VB6 property 
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property PictureAnimationCount() As Short
        Get
            ' Zero is both the reported count and the only value the setter is checked against.
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureAnimationCount")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property PictureAnimationDelay() As Short
        Get
            ' Fixed 60 on read; every write is reported through UnsupportedMember.
            Return 60
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationDelay")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property PictureAnimationEnabled() As Boolean
        Get
            ' Reports True while the setter refuses all changes through UnsupportedMember.
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationEnabled")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property PictureFrame() As Short
        Get
            ' Fixed 1 on read; writes always go to UnsupportedMember.
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureFrame")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property PictureFrames() As Short
        Get
            ' PictureFrames uses CheckSupportedValue against 0, unlike PictureFrame, whose setter
            ' rejects every value.
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureFrames")
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property PictureMaskColor() As System.Drawing.Color
        Get
            ' PictureMaskColor, PictureMaskColorSource and CheckBoxMaskColor all share
            ' MyBase.MaskColor, so setting one changes what the others return.
            Return MyBase.MaskColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.MaskColor = value
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property PictureMaskColorSource() As System.Drawing.Color
        Get
            ' Same storage as PictureMaskColor; the two are interchangeable.
            Return MyBase.MaskColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.MaskColor = value
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property PictureUseMask() As Boolean
        Get
            ' Forwards to the base UseMaskColor in both directions.
            Return MyBase.UseMaskColor
        End Get
        Set(ByVal value As Boolean)
            MyBase.UseMaskColor = value
        End Set
    End Property

    ' VB6 property as variant
    <Category("Misc"), TypeConverter(GetType(StringConverter)), DefaultValue(CStr(Nothing))>
    Public Shadows Property TagVariant() As Object

    ' VB6 property as boolean
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property TripleState() As Boolean
        Get
            ' Changing ThreeState also changes how Value reads and writes, so a checked box reads
            ' -1 only while this is False.
            Return MyBase.ThreeState
        End Get
        Set(ByVal value As Boolean)
            MyBase.ThreeState = value
        End Set
    End Property

    ' VB6 property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Value() As VBRUN.CheckBoxConstants
        Get
            ' In two-state mode a checked box reports -1, the VB6 True value, rather than
            ' vbChecked. In three-state mode the base value passes through unchanged.
            If (Not MyBase.ThreeState AndAlso MyBase.Value = VBRUN.CheckBoxConstants.vbChecked) Then
                Return CType(-1, VBRUN.CheckBoxConstants)
            End If
            Return MyBase.Value
        End Get
        Set(ByVal value As VBRUN.CheckBoxConstants)
            ' Zero is the only value that unchecks the box.
            If value = 0 Then
                MyBase.Value = VBRUN.CheckBoxConstants.vbUnchecked
            ElseIf value = VBRUN.CheckBoxConstants.vbGrayed AndAlso MyBase.ThreeState Then
                MyBase.Value = VBRUN.CheckBoxConstants.vbGrayed
            Else
                ' Any other nonzero value, including the -1 the getter reports, stores vbChecked,
                ' so writing back a value that was read keeps the state.
                MyBase.Value = VBRUN.CheckBoxConstants.vbChecked
            End If
        End Set
    End Property

    ' VB6 property 
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property Windowless() As Boolean
        Get
            ' Windowless is fixed at False, and the setter checks against that same default.
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "Windowless")
        End Set
    End Property

#End Region

End Class
