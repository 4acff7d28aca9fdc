' Emulates a 3D panel control on top of a label base class. It paints a flood display (a bar
' growing from one of four edges, or a widening circle) and an optional percentage caption over
' the base painting. It maps panel properties onto the base label's TextAlign, BorderStyle and
' background image, and passes mouse and resize notifications to the VB6 dispatch helpers by event
' name. Flood state lives in four private fields. Each flood setter stores a changed value and
' redraws at once through a temporary Graphics, and OnPaint draws the flood again so it survives
' every full repaint. Many panel properties are unsupported: they report one fixed value and send
' assignments to CheckSupportedValue or UnsupportedMember.
Imports System.ComponentModel
Imports VBLibrary.VBRUN
Imports VBLibrary.Events
Imports VBLibrary.Threed

''' <summary>
''' The VB6Object attribute carries mapping metadata for this class. Its AutoSize=AutoSize6 entry
''' pairs with the AutoSize6 property below, whose setter reports under the name "AutoSize".
''' </summary>
<DefaultEvent("Click")> <ToolboxItem(False)>
<VB6Object("Threed.SSPanel", DefaultMember:="Caption", IgnoreMembers:="AutoSize|MouseIcon|Picture*.", _
    TranslateMembers:="AutoSize=AutoSize6", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012")> _
Public Class VB6SSPanel
    Inherits VB6Label

#Region "Events"

    ''' <summary>
    ''' No code in this class raises MarqueeCycleBegin, so handlers attached to it are never
    ''' invoked.
    ''' </summary>
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Event MarqueeCycleBegin As VB6EventHandler

    <Obsolete("Evento não suportado. Sua chamada nunca será disparada.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Event MarqueeCycleEnd As VB6EventHandler

    ''' <summary>
    ''' The mouse events are shadowed so they carry VB6 handler types. The class never raises them
    ''' with RaiseEvent; the On* overrides pass each event's name to VB6SSCheck.DispatchMouseEvent
    ''' instead.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseEnter As VB6ByValMouseEventHandler
    ''' <summary>
    ''' MouseExit has no base event of the same name, so it needs no Shadows. OnMouseLeave
    ''' dispatches under this name.
    ''' </summary>
    Public Event MouseExit As VB6ByValMouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler

    ''' <summary>
    ''' PictureFrameChanged is never raised here either, because the picture frame properties below
    ''' are unsupported.
    ''' </summary>
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Event PictureFrameChanged As VB6EventHandler

    ''' <summary>
    ''' Resize is raised by name through VB6EventDispatcher in OnResize, not by a direct RaiseEvent.
    ''' </summary>
    Public Shadows Event Resize As VB6EventHandler

#End Region

    ''' <summary>
    ''' Only ClipControls reads or writes this field; nothing in the drawing code consults it.
    ''' </summary>
    Private _ClipControls As Boolean
    ''' <summary>
    ''' Backing store for TagVariant. It can hold any object, not only strings.
    ''' </summary>
    Private _TagVariant As Object
    ''' <summary>
    ''' These defaults make a new panel read back BevelOuter as ssInsetBevel and Alignment as
    ''' ssCenterMiddle.
    ''' </summary>
    Public Sub New()
        Me.BorderStyle = VB6BorderStyleConstants.FixedSingle
        Me.TextAlign = ContentAlignment.MiddleCenter
    End Sub


#Region "Dispatching Events"

    ''' <summary>
    ''' IgnoreThisEvent is set to the event's name before the base handler runs, and the dispatch
    ''' happens only after the base handler returns. The three button and move overrides follow this
    ''' order and pass False as the last argument.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        IgnoreThisEvent = "MouseDown"
        MyBase.OnMouseDown(e)

        VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
    End Sub

    ''' <summary>
    ''' The enter and leave overrides do not set IgnoreThisEvent, and they pass True where the
    ''' button and move overrides pass False.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)

        VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub
    ''' <summary>
    ''' The platform's MouseLeave is surfaced under the VB6 name "MouseExit".
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)

        VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)

    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        IgnoreThisEvent = "MouseMove"
        MyBase.OnMouseMove(e)

        VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        IgnoreThisEvent = "MouseUp"
        MyBase.OnMouseUp(e)

        VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
    End Sub

    ''' <summary>
    ''' The base control paints first, so the flood is drawn over it. Reversing the two calls would
    ''' let the base painting cover the fill and the percentage text.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        UpdatePercentage(e.Graphics)
    End Sub
    ''' <summary>
    ''' The base resize handling runs before the VB6 Resize event is raised, so handlers see the new
    ''' size.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        VB6EventDispatcher.Raise(Me, "Resize")
    End Sub
#End Region

    ''' <summary>
    ''' Boxes the panel into a VB6Variant through the generic converter, so a panel can be passed
    ''' where a variant is expected without an explicit cast.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6SSPanel) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SSPanel)(obj)
    End Operator

    ''' <summary>
    ''' Unboxes a VB6Variant back to a panel through the generic converter, which decides what
    ''' happens when the variant holds another type.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSPanel
        Return VB6Variant.ConvertToType(Of VB6SSPanel)(var)
    End Operator


    ''' <summary>
    ''' Forwards the file name unchanged to the PlayWaveFile helper.
    ''' </summary>
    Public Sub PlaySoundFile(ByVal soundFile As String)
        PlayWaveFile(soundFile)
    End Sub


    ''' <summary>
    ''' Blue matches the DefaultValue attribute on FloodColor, so the designer treats an untouched
    ''' panel as having the default color.
    ''' </summary>
    Private _floodColor As Color = Color.Blue
    ''' <summary>
    ''' The FloodPercent setter keeps this value between 0 and 100.
    ''' </summary>
    Private _floodPercent As Int16
    Private _floodShowPct As Boolean
    Private _floodType As Constants_FloodType


    ''' <summary>
    ''' Draws immediately, outside the paint cycle, on a Graphics that the Using block disposes. The
    ''' flood property setters call this overload; OnPaint calls the other one with the paint
    ''' Graphics.
    ''' </summary>
    Private Sub UpdatePercentage()
        Using gr As Graphics = CreateGraphics()
            UpdatePercentage(gr)
        End Using
    End Sub

    ''' <summary>
    ''' Paints the flood display over the base control's painting. It runs on every paint and after
    ''' each change to a flood property. It does nothing while FloodType is ssNoneFlood.
    ''' </summary>
    Private Sub UpdatePercentage(ByVal gr As Graphics)
        If Me.FloodType = Constants_FloodType.ssNoneFlood Then
            Return
        End If

        ' calcular o retângulo "cliente"
        Dim rc As Rectangle = Me.ClientRectangle
        ' Insets the client area by 3 pixels on each side, inside the border. For a 100x40 client,
        ' rc becomes (3,3) with size 94x34, so Right is 97 and Bottom is 37.
        rc = New Rectangle(3, 3, rc.Width - 6, rc.Height - 6)

        ' apagar o cliente retangular
        Using br As New SolidBrush(Me.BackColor)
            ' Clears the whole inset area before drawing. This removes a previous larger fill when
            ' the percentage drops, and it also paints over the caption drawn by the base control
            ' within that area.
            gr.FillRectangle(br, rc)
        End Using

        ' At 0 percent nothing is filled, so only the cleared background and the optional text
        ' remain.
        If Me.FloodType <> Constants_FloodType.ssNoneFlood AndAlso Me.FloodPercent > 0 Then
            Using br As New SolidBrush(Me.FloodColor)
                Dim v As Integer
                Select Case Me.FloodType
                    Case Constants_FloodType.ssLeftToRight
                        ' Integer division rounds the fill down. With rc.Width 94 at 37 percent,
                        ' 94*37 = 3478 and 3478 \ 100 = 34 pixels wide, starting at the left edge.
                        v = (rc.Width * Me.FloodPercent) \ 100
                        gr.FillRectangle(br, rc.Left, rc.Top, v, rc.Height)
                    Case Constants_FloodType.ssRightToLeft
                        v = (rc.Width * Me.FloodPercent) \ 100
                        ' The bar is anchored to the right edge. Using the same 34-pixel width, it
                        ' starts at x = 97 - 34 = 63 and ends at rc.Right.
                        gr.FillRectangle(br, rc.Right - v, rc.Top, v, rc.Height)
                    Case Constants_FloodType.ssTopToBottom
                        v = (rc.Height * Me.FloodPercent) \ 100
                        ' The vertical variants use rc.Height instead. A 34-pixel-high area at 50
                        ' percent gives 1700 \ 100 = 17 rows, taken from the top here.
                        gr.FillRectangle(br, rc.Left, rc.Top, rc.Width, v)
                    Case Constants_FloodType.ssBottomToTop
                        v = (rc.Height * Me.FloodPercent) \ 100
                        ' Anchored to the bottom edge: with Bottom 37 and v 17, the bar starts at
                        ' y = 20.
                        gr.FillRectangle(br, rc.Left, rc.Bottom - v, rc.Width, v)
                    Case Constants_FloodType.ssWideningCircle
                        ' The circle's center is the middle of the inset area. For rc (3,3,94,34)
                        ' that is (3+47, 3+17) = (50,20).
                        Dim pt As Point = New Point(rc.Left + rc.Width \ 2, rc.Top + rc.Height \ 2)
                        ' Dividing by 200 instead of 100 yields a radius, so at 100 percent the
                        ' diameter equals the shorter side. With a shorter side of 34 at 50
                        ' percent, 1700 \ 200 = 8, which draws a 16x16 circle from (42,12).
                        v = (Math.Min(rc.Height, rc.Width) * Me.FloodPercent) \ 200
                        gr.FillEllipse(br, pt.X - v, pt.Y - v, v * 2, v * 2)
                End Select
            End Using
        End If

        ' The text is drawn after the fill, so it stays visible on top of the bar or circle.
        If FloodShowPct Then
            ' A FloodPercent of 37 gives the text "37%".
            Dim s As String = String.Concat(Me.FloodPercent.ToString(), "%")
            ' qual o tamanho do texto?
            Dim cx As Integer = TextWidth(s, gr, Me.Font)
            Dim cy As Integer = TextHeight(s, gr, Me.Font)
            Dim pt As Point = New Point(rc.Left + rc.Width \ 2, rc.Top + rc.Height \ 2)
            Using br As New SolidBrush(Me.ForeColor)
                ' Uses floating division "/" so half pixels are kept. With center (50,20) and a
                ' 24x13 text, drawing starts at (38, 13.5), which centers the text.
                gr.DrawString(s, Me.Font, br, CSng(pt.X - cx / 2), CSng(pt.Y - cy / 2))
            End Using
        End If
    End Sub


#Region "Unsupported Properties"

    ''' <summary>
    ''' Unsupported properties follow one pattern: the getter reports a fixed value, and the setter
    ''' passes the new value, that same fixed value and the property's VB6 name to
    ''' CheckSupportedValue. The Obsolete text states that assigning any other value throws.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property ActiveColors() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            CheckSupportedValue(Me, value, False, "ActiveColors")
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer. Both accessors go entirely through the AlignGet and AlignSet
    ''' helpers, with no local state.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Align() As AlignConstants
        Get
            Return AlignGet(Me)
        End Get
        Set(ByVal value As AlignConstants)
            AlignSet(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' The nine panel alignments map one-to-one onto the nine ContentAlignment values, so a value
    ''' set here reads back unchanged. For example, ssRightBottom becomes BottomRight and reads back
    ''' as ssRightBottom.
    ''' </summary>
    Public Overloads Property Alignment() As Constants_Alignment
        Get
            Select Case Me.TextAlign
                Case ContentAlignment.TopLeft
                    Return Constants_Alignment.ssLeftTop
                Case ContentAlignment.MiddleLeft
                    Return Constants_Alignment.ssLeftMiddle
                Case ContentAlignment.BottomLeft
                    Return Constants_Alignment.ssLeftBottom
                Case ContentAlignment.TopRight
                    Return Constants_Alignment.ssRightTop
                Case ContentAlignment.MiddleRight
                    Return Constants_Alignment.ssRightMiddle
                Case ContentAlignment.BottomRight
                    Return Constants_Alignment.ssRightBottom
                Case ContentAlignment.TopCenter
                    Return Constants_Alignment.ssCenterTop
                Case ContentAlignment.MiddleCenter
                    Return Constants_Alignment.ssCenterMiddle
                Case ContentAlignment.BottomCenter
                    Return Constants_Alignment.ssCenterBottom
                ' TextAlign always holds one of the nine listed values, so this branch is only a
                ' fallback that reports ssLeftTop.
                Case Else
                    Return Constants_Alignment.ssLeftTop
            End Select
        End Get
        Set(ByVal value As Constants_Alignment)
            ' A value outside the nine listed cases matches nothing and leaves TextAlign as it
            ' was.
            Select Case value
                Case Constants_Alignment.ssLeftTop : Me.TextAlign = ContentAlignment.TopLeft
                Case Constants_Alignment.ssLeftMiddle : Me.TextAlign = ContentAlignment.MiddleLeft
                Case Constants_Alignment.ssLeftBottom : Me.TextAlign = ContentAlignment.BottomLeft
                Case Constants_Alignment.ssRightTop : Me.TextAlign = ContentAlignment.TopRight
                Case Constants_Alignment.ssRightMiddle : Me.TextAlign = ContentAlignment.MiddleRight
                Case Constants_Alignment.ssRightBottom : Me.TextAlign = ContentAlignment.BottomRight
                Case Constants_Alignment.ssCenterTop : Me.TextAlign = ContentAlignment.TopCenter
                Case Constants_Alignment.ssCenterMiddle : Me.TextAlign = ContentAlignment.MiddleCenter
                Case Constants_Alignment.ssCenterBottom : Me.TextAlign = ContentAlignment.BottomCenter
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property AutoSize6() As Constants_AutoSizeButton
        Get
            Return Constants_AutoSizeButton.ssNoneAutoSizeButton
        End Get
        Set(ByVal value As Constants_AutoSizeButton)
            ' Reports under "AutoSize", the VB6 name that the class attribute translates to
            ' AutoSize6.
            CheckSupportedValue(Me, value, Constants_AutoSizeButton.ssNoneAutoSizeButton, "AutoSize")
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base BackStyle with the panel's enum. Both directions keep the numeric value, so
    ''' the members of the two enums correspond by number.
    ''' </summary>
    <Category("Appearance"), DefaultValue(Constants_BackStyle.ssTransparent)> _
    Public Shadows Property BackStyle() As Constants_BackStyle
        Get
            Return DirectCast(MyBase.BackStyle, Constants_BackStyle)
        End Get
        Set(ByVal value As Constants_BackStyle)
            MyBase.BackStyle = DirectCast(value, VB6BackStyleConstants)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property BevelInner() As Constants_Bevel
        Get
            Return Constants_Bevel.ssNoneBevel
        End Get
        Set(ByVal value As Constants_Bevel)
            CheckSupportedValue(Me, value, Constants_Bevel.ssNoneBevel, "BevelInner")
        End Set
    End Property

    ''' <summary>
    ''' This two-state mapping onto BorderStyle is lossy. Any bevel other than ssNoneBevel sets
    ''' FixedSingle, and FixedSingle always reads back as ssInsetBevel, so a raised bevel that is
    ''' set reads back as inset.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property BevelOuter() As Constants_Bevel
        Get
            If Me.BorderStyle = VB6BorderStyleConstants.FixedSingle Then
                Return Constants_Bevel.ssInsetBevel
            Else
                Return Constants_Bevel.ssNoneBevel
            End If
        End Get
        Set(ByVal value As Constants_Bevel)
            If value = Constants_Bevel.ssNoneBevel Then
                Me.BorderStyle = VB6BorderStyleConstants.None
            Else
                Me.BorderStyle = VB6BorderStyleConstants.FixedSingle
            End If
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property BevelWidth() As Int16
        Get
            Return 2
        End Get
        Set(ByVal value As Int16)
            CheckSupportedValue(Me, value, 2, "BevelWidth")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property BorderWidth() As Int16
        Get
            Return 3
        End Get
        Set(ByVal value As Int16)
            CheckSupportedValue(Me, value, 3, "BorderWidth")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property CaptionStyle() As Constants_CaptionStyle
        Get
            Return Constants_CaptionStyle.ssWrapped
        End Get
        Set(ByVal value As Constants_CaptionStyle)
            CheckSupportedValue(Me, value, Constants_CaptionStyle.ssWrapped, "CaptionStyle")
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other unsupported properties, this setter calls no check. It stores whatever is
    ''' assigned, and the getter returns it.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property ClipControls() As Boolean
        Get
            Return Me._ClipControls
        End Get
        Set(ByVal value As Boolean)
            ' just ignore
            Me._ClipControls = value
        End Set
    End Property

    ''' <summary>
    ''' Always reads as Nothing. The setter checks the assigned value against Nothing.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
        Set(ByVal value As VB6DataBindings)
            CheckSupportedValue(Me, value, Nothing, "DataBindings")
        End Set
    End Property
    ''' <summary>
    ''' Shown in the designer's Appearance category, with Blue as its default.
    ''' </summary>
    <Category("Appearance")>
    <DefaultValue(GetType(Color), "Blue")>
    Public Property FloodColor As Color
        Get
            Return Me._floodColor
        End Get
        Set(value As Color)
            ' Color.Equals also compares the named-color state. An ARGB value with the same
            ' components as Color.Blue therefore counts as a change, so it is stored and the
            ' control is redrawn.
            If Not Me._floodColor.Equals(value) Then
                Me._floodColor = value
                UpdatePercentage()
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property FloodFillStyle() As Constants_FloodFillStyle
        Get
            Return Constants_FloodFillStyle.ssSolid
        End Get
        Set(ByVal value As Constants_FloodFillStyle)
            CheckSupportedValue(Me, value, Constants_FloodFillStyle.ssSolid, "FloodFillStyle")
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer and not serialized, so the percentage is only set from code at run
    ''' time.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FloodPercent() As Int16
        Get
            Return Me._floodPercent
        End Get
        Set(ByVal value As Int16)
            ' An out-of-range value such as 101 or -1 raises error 30006, and the stored
            ' percentage and the drawing stay unchanged. Setting the current value again skips the
            ' redraw.
            If value < 0 OrElse value > 100 Then
                Err.Raise(30006, , "Flood percent must be from 0 to 100")
            ElseIf Me._floodPercent <> value Then
                Me._floodPercent = value
                UpdatePercentage()
            End If
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(False)>
    Public Property FloodShowPct As Boolean
        Get
            Return Me._floodShowPct
        End Get
        Set(value As Boolean)
            ' Turning the text off redraws through UpdatePercentage, which clears the inset area
            ' before drawing the fill. The old text disappears unless FloodType is ssNoneFlood, in
            ' which case nothing is cleared.
            If Me._floodShowPct <> value Then
                Me._floodShowPct = value
                Me.UpdatePercentage()
            End If
        End Set
    End Property

    Public Property FloodType As Constants_FloodType
        Get
            Return Me._floodType
        End Get
        Set(value As Constants_FloodType)
            ' When switching between two fill types, no Refresh is needed: UpdatePercentage clears
            ' the inset area before it draws the new shape.
            If Not Me._floodType = value Then
                Me._floodType = value
                Me.UpdatePercentage()
                ' UpdatePercentage returns early for ssNoneFlood without erasing anything. Refresh
                ' is what repaints the control and removes the previous fill. Without it the old
                ' bar or circle stays on screen until the next paint.
                If value = Constants_FloodType.ssNoneFlood Then
                    Refresh()
                End If
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property Font3D() As Constants_Font3D
        Get
            Return Constants_Font3D.ssNoneFont3D
        End Get
        Set(ByVal value As Constants_Font3D)
            CheckSupportedValue(Me, value, Constants_Font3D.ssNoneFont3D, "Font3D")
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer. The handle comes from the GetControlHandle helper.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer
        Get
            Return GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' The marquee setters call UnsupportedMember on every assignment, including when the assigned
    ''' value equals the value the getter reports. This differs from the CheckSupportedValue
    ''' properties, which compare first.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property MarqueeDelay() As Short
        Get
            Return 120
        End Get
        Set(ByVal value As Short)
            UnsupportedMember(Me, "MarqueeDelay")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property MarqueeDirection() As Constants_MarqueeDirection
        Get
            Return Constants_MarqueeDirection.ssMDRightToLeft
        End Get
        Set(ByVal value As Constants_MarqueeDirection)
            UnsupportedMember(Me, "MarqueeDirection")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property MarqueeScrollAmount() As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            UnsupportedMember(Me, "MarqueeScrollAmount")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property MarqueeStyle() As Constants_MarqueeStyle
        Get
            Return Constants_MarqueeStyle.ssNoneMarquee
        End Get
        Set(ByVal value As Constants_MarqueeStyle)
            CheckSupportedValue(Me, value, Constants_MarqueeStyle.ssNoneMarquee, "MarqueeStyle")
        End Set
    End Property

    ''' <summary>
    ''' The brackets let the VB keyword Object serve as the property name. The getter returns the
    ''' panel itself, so code written as ctl.Object keeps working on the same instance.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")> _
    <VB6Annotation(WarningID:=VB6WarningID.[Object])> _
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property Outline() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            CheckSupportedValue(Me, value, True, "Outline")
        End Set
    End Property

    ''' <summary>
    ''' Overloads the base member named Picture. Like the other unsupported properties, it always
    ''' reads as Nothing and its setter checks the assigned value against Nothing.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Overloads Property Picture() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            CheckSupportedValue(Me, value, Nothing, "Picture")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureAlignment() As Constants_Alignment
        Get
            Return Constants_Alignment.ssLeftTop
        End Get
        Set(ByVal value As Constants_Alignment)
            CheckSupportedValue(Me, value, Constants_Alignment.ssLeftTop, "PictureAlignment")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureAnimationCount() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            CheckSupportedValue(Me, value, 0, "PictureAnimationCount")
        End Set
    End Property

    ''' <summary>
    ''' PictureAnimationDelay and PictureAnimationEnabled also send every assignment to
    ''' UnsupportedMember without comparing the value.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureAnimationDelay() As Short
        Get
            Return 60
        End Get
        Set(ByVal value As Short)
            UnsupportedMember(Me, "PictureAnimationDelay")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureAnimationEnabled() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            UnsupportedMember(Me, "PictureAnimationEnabled")
        End Set
    End Property

    ''' <summary>
    ''' Stores the image in the base BackgroundImage, so the base painting draws it before the flood
    ''' is drawn over it.
    ''' </summary>
    <Category("Appearance")> <DefaultValue(GetType(Image), Nothing)>
    Public Property PictureBackground As Image
        Get
            Return Me.BackgroundImage
        End Get
        Set(value As Image)
            Me.BackgroundImage = value
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValue of 0 is compared with the enum's numeric value.
    ''' </summary>
    <Category("Appearance")> <DefaultValue(0)>
    Public Property PictureBackgroundStyle As Constants_PictureBackgroundStyle
        Get
            Select Case Me.BackgroundImageLayout
                Case ImageLayout.Tile
                    Return Constants_PictureBackgroundStyle.ssTiled
                Case ImageLayout.Stretch
                    Return Constants_PictureBackgroundStyle.ssStretched
                ' Layouts with no panel equivalent, such as Zoom or None, read back as ssCentered.
                Case Else
                    Return Constants_PictureBackgroundStyle.ssCentered
            End Select
        End Get
        Set(value As Constants_PictureBackgroundStyle)
            Select Case value
                Case Constants_PictureBackgroundStyle.ssCentered
                    Me.BackgroundImageLayout = ImageLayout.Center
                ' The platform has no high-resolution stretch, so ssStretchedHiRes becomes Stretch
                ' and afterwards reads back as ssStretched.
                Case Constants_PictureBackgroundStyle.ssStretched, Constants_PictureBackgroundStyle.ssStretchedHiRes
                    Me.BackgroundImageLayout = ImageLayout.Stretch
                Case Constants_PictureBackgroundStyle.ssTiled
                    Me.BackgroundImageLayout = ImageLayout.Tile
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureBackgroundUseMask() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            CheckSupportedValue(Me, value, False, "PictureBackgroundUseMask")
        End Set
    End Property

    ''' <summary>
    ''' PictureFrame, PictureMaskColor and PictureMaskColorSource send every assignment to
    ''' UnsupportedMember without comparing the value.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureFrame() As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            UnsupportedMember(Me, "PictureFrame")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureFrames() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            CheckSupportedValue(Me, value, 0, "PictureFrames")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureMaskColor() As Color
        Get
            Return Color.Black
        End Get
        Set(ByVal value As Color)
            UnsupportedMember(Me, "PictureMaskColor")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureMaskColorSource() As Color
        Get
            Return Color.Black
        End Get
        Set(ByVal value As Color)
            UnsupportedMember(Me, "PictureMaskColorSource")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureUseMask() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            CheckSupportedValue(Me, value, False, "PictureUseMask")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property RoundedCorners() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            CheckSupportedValue(Me, value, True, "RoundedCorners")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property ShadowColor() As Constants_ShadowColor
        Get
            Return Constants_ShadowColor.ssDarkGrey
        End Get
        Set(ByVal value As Constants_ShadowColor)
            CheckSupportedValue(Me, value, 0, "ShadowColor")
        End Set
    End Property

    ''' <summary>
    ''' Shadows any base TagVariant. The StringConverter lets the designer edit the value as text,
    ''' and the DefaultValue of Nothing keeps an unset tag out of serialized code.
    ''' </summary>
    <TypeConverter(GetType(StringConverter)), Category("Misc"), DefaultValue(CType(Nothing, String))>
    Public Shadows Property TagVariant() As Object
        Get
            Return Me._TagVariant
        End Get
        Set(ByVal value As Object)
            Me._TagVariant = value
        End Set
    End Property

    ''' <summary>
    ''' Always reads as False. The setter checks the assigned value against False under the name
    ''' "Windowless".
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property Windowless() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            CheckSupportedValue(Me, value, False, "Windowless")
        End Set
    End Property

#End Region

End Class
