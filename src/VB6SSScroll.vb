' A scrollable container control built from four parts: a viewport panel, a vertical and a
' horizontal scroll bar, and a corner panel that the constructor places directly on the control.
' The public Controls property returns the viewport's collection, so child controls go into the
' viewport and scroll with it. ArrangeControls sets the bars' bounds, visibility, Enabled state
' and Maximum from the scroll types and from how far the viewport overflows the client area.
' Moving a bar shifts the viewport to a negative offset and raises HChange or VChange. The size
' setters, the change setters, the scroll-type setters and Refresh (also called on resize) all run
' ArrangeControls again.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports VBLibrary.Constants

<DefaultEvent("Click")>
<ToolboxBitmap(GetType(System.Windows.Forms.VScrollBar))>
<ToolboxItem(True)>
<VB6Object("ActiveScroll.SSScroll", DefaultPropertyValues:="BackColor=&H8000000F", IgnoreMembers:="AutoSize|MouseIcon|Picture*.|Locked", DefaultMember:="Caption", TranslateMembers:="AutoSize=AutoSize6")>
Public Class VB6SSScroll
  Inherits VB6Control
  Implements IVB6CanContainControls, IVB6HasChildControls

  ''' <summary>
  ''' These events are raised by name through VB6EventDispatcher.Raise (HChange, VChange) or
  ''' VB6SSCheck.DispatchMouseEvent (mouse events); Shadows hides the base Control events with the
  ''' same names.
  ''' </summary>
  Public Event HChange As VBLibrary.Events.VB6EventHandler
  Public Shadows Event MouseDown As VBLibrary.Events.VB6MouseEventHandler
  Public Shadows Event MouseEnter As VB6ByValMouseEventHandler
  Public Event MouseExit As VB6ByValMouseEventHandler
  Public Shadows Event MouseMove As VBLibrary.Events.VB6MouseEventHandler
  Public Shadows Event MouseUp As VBLibrary.Events.VB6MouseEventHandler
  Public Event VChange As VBLibrary.Events.VB6EventHandler

  Private _TagVariant As Object

  ''' <summary>
  ''' The parts must be added before any property is set, because the setters below call
  ''' ArrangeControls, which reads the viewport and bar sizes.
  ''' </summary>
  Public Sub New()
    ' MyBase.Controls is used because Controls is shadowed to return the viewport's collection;
    ' without MyBase the bars would be nested inside the viewport and scroll away with it.
    MyBase.Controls.Add(pnlCorner)
    MyBase.Controls.Add(pnlViewport)
    MyBase.Controls.Add(vsbRight)
    MyBase.Controls.Add(hsbBottom)

    PictureBackgroundStyle = ActiveScroll.Constants_PictureBackgroundStyle.ssCentered
    ScrollingWidth = 30000
    ScrollingHeight = 30000
    HLargeChange = 750
    HSmallChange = 150
    VLargeChange = 750
    VSmallChange = 150

    BorderStyle = ActiveScroll.Constants_BorderStyle.ssBorderStyleFixedSingle

    ' Runs after BorderStyle is set, because the border changes ClientRectangle and therefore the
    ' space left for the bars.
    ArrangeControls()
  End Sub

  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedMethod)>
  <Obsolete("Método não suportado. Sua chamada dispara uma exceção.")>
  Public Sub AboutBox()
    ' Every call goes to VB6Errors.UnsupportedMember; the Obsolete text states that this raises an
    ' exception.
    VB6Errors.UnsupportedMember(Me, "AboutBox")
  End Sub

  Private Sub ArrangeControls()
    Dim usableRect As Rectangle = ClientRectangle
    Dim vertSBWidth As Integer = SystemInformation.VerticalScrollBarWidth
    Dim horzSBHeight As Integer = SystemInformation.HorizontalScrollBarHeight

    ' AndAlso binds tighter than OrElse, so the bar shows if its type is always-visible, or if it
    ' is when-needed and the viewport overflows; any other type hides it. For example, a 400 px
    ' client with a 17 px vertical bar leaves 383 px, so a 2000 px viewport overflows. The
    ' vertical bar's width is subtracted even when that bar ends up hidden.
    Dim showHSB As Boolean = (HScrollType = ActiveScroll.Constants_ScrollType.ssScrollTypeAlwaysVisible) _
      OrElse (HScrollType = ActiveScroll.Constants_ScrollType.ssScrollTypeWhenNeeded) _
      AndAlso (pnlViewport.Width > usableRect.Width - vertSBWidth)

    Dim showVSB As Boolean = (VScrollType = ActiveScroll.Constants_ScrollType.ssScrollTypeAlwaysVisible) _
      OrElse (VScrollType = ActiveScroll.Constants_ScrollType.ssScrollTypeWhenNeeded) _
      AndAlso (pnlViewport.Height > usableRect.Height - horzSBHeight)

    ' When both bars show, each is shortened by the other's thickness and the corner panel fills
    ' the square between them. When only one shows, it spans the full edge. When neither shows,
    ' the bounds are left as they were and only the visibility below changes.
    If showHSB AndAlso showVSB Then
      vsbRight.SetBounds(usableRect.Width - vertSBWidth, 0, vertSBWidth, usableRect.Height - horzSBHeight)
      hsbBottom.SetBounds(0, usableRect.Height - horzSBHeight, usableRect.Width - vertSBWidth, horzSBHeight)
      pnlCorner.SetBounds(usableRect.Width - vertSBWidth, usableRect.Height - horzSBHeight, vertSBWidth, horzSBHeight)
    ElseIf showVSB Then
      vsbRight.SetBounds(usableRect.Width - vertSBWidth, 0, vertSBWidth, usableRect.Height)
    ElseIf showHSB Then
      hsbBottom.SetBounds(0, usableRect.Height - horzSBHeight, usableRect.Width, horzSBHeight)
    End If

    If pnlViewport.Width > usableRect.Width - vertSBWidth Then
      ' A WinForms scroll bar can only reach Maximum - LargeChange + 1, so adding LargeChange - 1
      ' makes the overflow itself the top reachable value. For example, a 100 px overflow, a ratio
      ' of 2 and a LargeChange of 750 give Maximum 949 and a top value of 200.
      hsbBottom.Maximum = CInt((pnlViewport.Width - (usableRect.Width - vertSBWidth)) * VB6Utils.UnitToPixelRatio(1, True)) + hsbBottom.LargeChange - 1
      hsbBottom.Enabled = True
    Else
      hsbBottom.Enabled = False
    End If

    If pnlViewport.Height > usableRect.Height - horzSBHeight Then
      vsbRight.Maximum = CInt((pnlViewport.Height - (usableRect.Height - horzSBHeight)) * VB6Utils.UnitToPixelRatio(1, False)) + vsbRight.LargeChange - 1
      vsbRight.Enabled = True
    Else
      vsbRight.Enabled = False
    End If

    vsbRight.Visible = showVSB
    hsbBottom.Visible = showHSB
    pnlCorner.Visible = showHSB AndAlso showVSB
    ' The viewport reaches under the bars, so it is kept at the back of the z-order and the bars
    ' and corner draw on top of it.
    pnlViewport.SendToBack()
  End Sub

  ''' <summary>
  ''' Clicks on the viewport and the corner panel are reported as Click of this control; the
  ''' handlers below do the same for the other mouse events.
  ''' </summary>
  Public Sub Control_MouseClick(sender As Object, e As MouseEventArgs) Handles pnlCorner.MouseClick, pnlViewport.MouseClick
    VB6SSCheck.DispatchMouseEvent(Me, "Click", True)
  End Sub

  Public Sub Control_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles pnlCorner.MouseDoubleClick, pnlViewport.MouseDoubleClick
    VB6SSCheck.DispatchMouseEvent(Me, "DblClick", True)
  End Sub

  Public Sub Control_MouseDown(sender As Object, e As MouseEventArgs) Handles pnlCorner.MouseDown, pnlViewport.MouseDown
    VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", True)
  End Sub

  Private Sub Control_MouseEnter(sender As Object, e As EventArgs) Handles pnlViewport.MouseEnter
    VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
  End Sub

  Private Sub Control_MouseExit(sender As Object, e As EventArgs) Handles pnlViewport.MouseLeave
    VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
  End Sub

  ''' <summary>
  ''' MouseMove is the only mouse event also forwarded from the two scroll bars.
  ''' </summary>
  Public Sub Control_MouseMove(sender As Object, e As MouseEventArgs) Handles hsbBottom.MouseMove, pnlCorner.MouseMove, pnlViewport.MouseMove, vsbRight.MouseMove
    VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", True)
  End Sub

  Public Sub Control_MouseUp(sender As Object, e As MouseEventArgs) Handles pnlCorner.MouseUp, pnlViewport.MouseUp
    VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", True)
  End Sub

  ''' <summary>
  ''' Reads the shadowed Controls, so only the viewport's children are returned and never the four
  ''' internal parts; the copy into a new list gives callers a snapshot.
  ''' </summary>
  Private Function GetContainedControls() As IEnumerable(Of Object) Implements IVB6HasChildControls.GetContainedControls
    Dim result As New List(Of Object)()

    For Each ctl As Object In Controls
      result.Add(ctl)
    Next

    Return result
  End Function

  Private Sub hsbBottom_ValueChanged(sender As Object, e As EventArgs) Handles hsbBottom.ValueChanged
    ' Turns the bar value from scroll units back into pixels and moves the viewport left by that
    ' amount; for example, value 300 with a ratio of 2 gives Left = -150.
    pnlViewport.Left = 0 - CInt(hsbBottom.Value / VB6Utils.UnitToPixelRatio(1, True))
    VBLibrary.Events.VB6EventDispatcher.Raise(Me, "HChange")
  End Sub

  ''' <summary>
  ''' Returns False for any control.
  ''' </summary>
  Private Function IsConstituentControl(ctrl As Object) As Boolean Implements IVB6CanContainControls.IsConstituentControl
    Return False
  End Function

  Protected Overrides Sub OnResize(e As EventArgs)
    MyBase.OnResize(e)
    ' Refresh is overridden to run ArrangeControls, so each resize lays the bars out again for the
    ' new client size.
    Refresh()
  End Sub

  ''' <summary>
  ''' Wraps the control in a VB6Variant through the generic conversion helper; the operator below
  ''' unwraps it the same way.
  ''' </summary>
  Public Shared Widening Operator CType(obj As VB6SSScroll) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6SSScroll)(obj)
  End Operator

  Public Shared Widening Operator CType(var As VB6Variant) As VB6SSScroll
    Return VB6Variant.ConvertToType(Of VB6SSScroll)(var)
  End Operator

  Public Sub PlaySoundFile(soundFile As String)
    ' Passes the path straight to APIWrappers.PlayWaveFile.
    APIWrappers.PlayWaveFile(soundFile)
  End Sub

  Public Overrides Sub Refresh()
    MyBase.Refresh()
    ArrangeControls()
  End Sub

  Private Sub vsbRight_ValueChanged(sender As Object, e As EventArgs) Handles vsbRight.ValueChanged
    pnlViewport.Top = 0 - CInt(vsbRight.Value / VB6Utils.UnitToPixelRatio(1, False))
    VBLibrary.Events.VB6EventDispatcher.Raise(Me, "VChange")
  End Sub

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Shadows Property Align As VBRUN.AlignConstants
    Get
      ' Align reads and writes go through the VB6Utils helpers; the attributes hide the property
      ' from the designer and keep it out of serialized code.
      Return VB6Utils.AlignGet(Me)
    End Get
    Set(value As VBRUN.AlignConstants)
      VB6Utils.AlignSet(Me, value)
    End Set
  End Property

  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Property AutoSize6 As ActiveScroll.Constants_AutoSize
    Get
      ' Always reports ssAutoSizeNone; the setter checks the value against that default under the
      ' name AutoSize, which the VB6Object attribute maps to AutoSize6.
      Return ActiveScroll.Constants_AutoSize.ssAutoSizeNone
    End Get
    Set(value As ActiveScroll.Constants_AutoSize)
      VB6Errors.CheckSupportedValue(Me, value, ActiveScroll.Constants_AutoSize.ssAutoSizeNone, "AutoSize")
    End Set
  End Property

  Public Shadows Property BorderStyle As ActiveScroll.Constants_BorderStyle
    Get
      ' Maps the three WinForms border styles back; because both Inset and Raised are stored as
      ' Fixed3D, setting Raised reads back as Inset.
      Dim result As ActiveScroll.Constants_BorderStyle = Nothing

      Select Case MyBase.BorderStyle
        Case System.Windows.Forms.BorderStyle.None
          result = ActiveScroll.Constants_BorderStyle.ssBorderStyleNone
        Case System.Windows.Forms.BorderStyle.FixedSingle
          result = ActiveScroll.Constants_BorderStyle.ssBorderStyleFixedSingle
        Case System.Windows.Forms.BorderStyle.Fixed3D
          result = ActiveScroll.Constants_BorderStyle.ssBorderStyleInset
      End Select

      Return result
    End Get

    Set(value As ActiveScroll.Constants_BorderStyle)
      Dim newVal As ActiveScroll.Constants_BorderStyle = value

      Select Case newVal
        Case ActiveScroll.Constants_BorderStyle.ssBorderStyleNone
          MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None

        Case ActiveScroll.Constants_BorderStyle.ssBorderStyleFixedSingle
          MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle

        Case ActiveScroll.Constants_BorderStyle.ssBorderStyleInset, ActiveScroll.Constants_BorderStyle.ssBorderStyleRaised
          MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D

        Case Else
          ' Any value outside the listed styles is reported through
          ' VB6Errors.InvalidPropertyValue, and the border is left unchanged.
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  Public Shadows ReadOnly Property Controls As Control.ControlCollection
    Get
      ' Children added here live in the viewport, so they move with the scroll position.
      Return pnlViewport.Controls
    End Get
  End Property

  <Category("Behavior")>
  <DefaultValue(750)>
  Public Property HLargeChange As Integer
    Get
      Return hsbBottom.LargeChange
    End Get
    Set(value As Integer)
      ' Maximum includes LargeChange, so the layout must be recomputed after every change.
      hsbBottom.LargeChange = value
      ArrangeControls()
    End Set
  End Property

  <Category("Appearance")>
  <DefaultValue(0)>
  Public Property HPosition As Integer
    Get
      Return hsbBottom.Value
    End Get
    Set(value As Integer)
      ' Assigning a value fires ValueChanged, which moves the viewport and raises HChange; the bar
      ' rejects values outside its Minimum to Maximum range.
      hsbBottom.Value = value
    End Set
  End Property

  <Category("Behavior")>
  <DefaultValue(2)>
  Public Property HScrollType As ActiveScroll.Constants_ScrollType
    Get
      Return _hScrollType
    End Get
    Set(value As ActiveScroll.Constants_ScrollType)
      ' ArrangeControls is only run when the type actually changes.
      If _hScrollType <> value Then
        _hScrollType = value
        ArrangeControls()
      End If
    End Set
  End Property
  Private _hScrollType As ActiveScroll.Constants_ScrollType = ActiveScroll.Constants_ScrollType.ssScrollTypeWhenNeeded

  <Category("Behavior")>
  <DefaultValue(150)>
  Public Property HSmallChange As Integer
    Get
      Return hsbBottom.SmallChange
    End Get
    Set(value As Integer)
      ' No re-layout is needed here, since SmallChange does not enter the Maximum calculation.
      hsbBottom.SmallChange = value
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Property Locked As Boolean
    Get
      Return _locked
    End Get
    Set(value As Boolean)
      _locked = value

      ' The Enabled state of both bars is set to the opposite of the new value.
      hsbBottom.Enabled = Not value
      vsbRight.Enabled = Not value
    End Set
  End Property
  Private _locked As Boolean

  <Category("Appearance")>
  <DefaultValue(GetType(Image), Nothing)>
  Public Property PictureBackground As Image
    Get
      Return pnlViewport.BackgroundImage
    End Get
    Set(value As Image)
      ' The image is set on the viewport, so it scrolls with the content rather than staying
      ' fixed.
      pnlViewport.BackgroundImage = value
    End Set
  End Property

  <Category("Appearance")>
  <DefaultValue(0)>
  Public Property PictureBackgroundStyle As ActiveScroll.Constants_PictureBackgroundStyle
    Get
      Dim vbAnswer As ActiveScroll.Constants_PictureBackgroundStyle

      ' Tile and Stretch map back directly; any other layout, including Zoom and None, reads as
      ' ssCentered.
      Select Case pnlViewport.BackgroundImageLayout
        Case ImageLayout.Tile
          vbAnswer = ActiveScroll.Constants_PictureBackgroundStyle.ssTiled
        Case ImageLayout.Stretch
          vbAnswer = ActiveScroll.Constants_PictureBackgroundStyle.ssStretched
        Case Else
          vbAnswer = ActiveScroll.Constants_PictureBackgroundStyle.ssCentered
      End Select

      Return vbAnswer
    End Get

    Set(value As ActiveScroll.Constants_PictureBackgroundStyle)
      Dim newVal As ActiveScroll.Constants_PictureBackgroundStyle = value

      ' A value that matches none of the cases leaves the layout unchanged.
      Select Case newVal
        Case ActiveScroll.Constants_PictureBackgroundStyle.ssCentered
          pnlViewport.BackgroundImageLayout = ImageLayout.Center
        Case ActiveScroll.Constants_PictureBackgroundStyle.ssStretched
          pnlViewport.BackgroundImageLayout = ImageLayout.Stretch
        Case ActiveScroll.Constants_PictureBackgroundStyle.ssTiled
          pnlViewport.BackgroundImageLayout = ImageLayout.Tile
      End Select
    End Set
  End Property

  <Category("Misc")>
  <DefaultValue(30000)>
  Public Property ScrollingHeight As Integer
    Get
      ' The height is stored only as the viewport's pixel size, so CInt rounding can make the
      ' value read back differ slightly from the one written.
      Return CInt(pnlViewport.Height * VB6Utils.UnitToPixelRatio(1, True))
    End Get
    Set(value As Integer)
      ' Scroll units are turned into pixels; for example, 30000 with a ratio of 15 gives a 2000 px
      ' viewport.
      pnlViewport.Height = CInt(value / VB6Utils.UnitToPixelRatio(1, True))
      ArrangeControls()
    End Set
  End Property

  <Category("Misc")>
  <DefaultValue(30000)>
  Public Property ScrollingWidth As Integer
    Get
      Return CInt(pnlViewport.Width * VB6Utils.UnitToPixelRatio(1, False))
    End Get
    Set(value As Integer)
      pnlViewport.Width = CInt(value / VB6Utils.UnitToPixelRatio(1, False))
      ArrangeControls()
    End Set
  End Property

  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Property ScrollStyle As ActiveScroll.Constants_ScrollStyle
    Get
      ' Only ssScrollImmediate is supported; the setter checks any other value through
      ' VB6Errors.CheckSupportedValue.
      Return ActiveScroll.Constants_ScrollStyle.ssScrollImmediate
    End Get
    Set(value As ActiveScroll.Constants_ScrollStyle)
      VB6Errors.CheckSupportedValue(Me, value, ActiveScroll.Constants_ScrollStyle.ssScrollImmediate, "ScrollStyle")
    End Set
  End Property

  <Category("Misc")>
  <TypeConverter(GetType(StringConverter))>
  <DefaultValue(CStr(Nothing))>
  Public Property TagVariant As Object
    Get
      Return _TagVariant
    End Get
    Set(value As Object)
      _TagVariant = value
    End Set
  End Property

  <Category("Behavior")>
  <DefaultValue(750)>
  Public Property VLargeChange As Integer
    Get
      Return vsbRight.LargeChange
    End Get
    Set(value As Integer)
      ' Maximum includes LargeChange, so the layout must be recomputed after every change.
      vsbRight.LargeChange = value
      ArrangeControls()
    End Set
  End Property

  <Category("Appearance")>
  <DefaultValue(0)>
  Public Property VPosition As Integer
    Get
      Return vsbRight.Value
    End Get
    Set(value As Integer)
      ' Assigning a value fires ValueChanged, which moves the viewport and raises VChange.
      vsbRight.Value = value
    End Set
  End Property

  <Category("Behavior")>
  <DefaultValue(2)>
  Public Property VScrollType As ActiveScroll.Constants_ScrollType
    Get
      Return _vScrollType
    End Get
    Set(value As ActiveScroll.Constants_ScrollType)
      ' ArrangeControls is only run when the type actually changes.
      If _vScrollType <> value Then
        _vScrollType = value
        ArrangeControls()
      End If
    End Set
  End Property
  Private _vScrollType As ActiveScroll.Constants_ScrollType = ActiveScroll.Constants_ScrollType.ssScrollTypeWhenNeeded

  <Category("Behavior")>
  <DefaultValue(150)>
  Public Property VSmallChange As Integer
    Get
      Return vsbRight.SmallChange
    End Get
    Set(value As Integer)
      ' No re-layout is needed, since SmallChange does not enter the Maximum calculation.
      vsbRight.SmallChange = value
    End Set
  End Property

  ' Components.
  Protected WithEvents hsbBottom As HScrollBar = New System.Windows.Forms.HScrollBar()

  ''' <summary>
  ''' WithEvents is needed for the Handles clauses above; the corner panel fills the square where
  ''' the two bars meet.
  ''' </summary>
  Protected WithEvents pnlCorner As Panel = New System.Windows.Forms.Panel()

  ''' <summary>
  ''' The viewport's size is the scroll area, and its negative Left and Top give the current scroll
  ''' position.
  ''' </summary>
  Protected WithEvents pnlViewport As Panel = New System.Windows.Forms.Panel()

  Protected WithEvents vsbRight As VScrollBar = New System.Windows.Forms.VScrollBar()
End Class
