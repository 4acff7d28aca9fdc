Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports VBLibrary.Events
Imports VBLibrary.VB6Utils
Imports System.Drawing.Drawing2D

<DefaultEvent("Load")> _
<VB6Object("VB.Form", DefaultMember:="Controls", IgnoreMembers:="NegotiateMenus|LockControls", InheritedMembers:="ControlBox|Controls|Enabled|Font|Hide|Icon|KeyPreview|Name|ShowInTaskbar|Tag|Refresh", TranslateProperties:="Controls=Controls6")> _
Public Class VB6Form
    Inherits System.Windows.Forms.Form
    Implements IVB6ControlContainer
    Implements IVB6ComponentContainer
    Implements IVB6GraphicsSupport

#Region "Campos de Instância"
    Friend ChildrenMustIgnoreEraseBackground As Boolean
    Friend DisableActivateEvent As Boolean
    Friend FormCloseStatus As FormClosingStatus
    Friend FormIsHiding As Boolean
    Friend FormIsUnloaded As Boolean
    Friend FormIsUnloading As Boolean
    Friend OnFormClosingExecuted As Boolean

    Protected Friend HasBeenLoaded As Boolean      ' set to True after Form_Load is called the first time
    Protected AltKeyHasBeenProcessed As Boolean    ' set to True after one Alt+KeyDown event has been processed
    Protected AutoRedrawContext As BufferedGraphicsContext
    Protected AutoRedrawGraphics As BufferedGraphics
    Protected AutoRedrawRect As Rectangle
    Protected HasBeenActivated As Boolean          ' set to True after the form is activated at least once
    Protected HasBeenClosed As Boolean
    Protected HasBeenDisposed As Boolean
    Protected IgnoreNextPaintEvent As Boolean      ' if True, the next Paint event is ignored
    Protected IgnoreUntilThisMsg As Integer        ' if non-zero, it represent a Windows message being intercepted
    Protected IgnoreUntilThisMsgTimeOut As Date    ' when to abandon the search for message IgnoreUntilThisMsg

    Private _borderStyle As VBRUN.FormBorderStyleConstants = VBRUN.FormBorderStyleConstants.vbSizable
    Private ReadOnly _components6 As New List(Of Component)
    Private _controlBox As Boolean
    Private _ddeHelper As DDEHelper
    Private _doubleBufferContext As BufferedGraphicsContext
    Private _doubleBufferGraphics As BufferedGraphics
    Private _doubleBufferRect As Rectangle
    Private _drawWidth As Short = 1
    Private _foreColor As Color = MyBase.ForeColor
    Private _formIsClosing As Boolean
    Private _hDC As Int32
    Private _hDCGraphics As Graphics
    Private _ignoreActivate As Boolean
    Private _ignoreActivateAndDeactivate As Boolean
    Private _ignoreDeactivate As Boolean
    Private _ignoreInvalidate As Boolean
    Private _isFirstActivateEvent As Boolean = True
    Private _isWindowStatePending As Boolean
    Private _lightweightControls As List(Of VB6LightweightControl)
    Private _maxButton As Boolean = True
    Private _mdiChild As Boolean
    Private _minButton As Boolean = True
    Private _mouseIcon As System.Drawing.Icon
    Private _mousePointer As VBRUN.MousePointerConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _paintEventFired As Boolean
    Private _printFont As System.Drawing.Font
    Private _ratioX As Single = SupportMethods.TwipsPerPixelX
    Private _ratioY As Single = SupportMethods.TwipsPerPixelY
    Private _saveScaleHeight As Single
    Private _saveScaleWidth As Single
    Private _scaleLeft As Single
    Private _scaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbTwips
    Private _scaleTop As Single
    Private _startUpPosition As VBRUN.StartUpPositionConstants = VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
    Private _transparentControls As List(Of IVB6TransparentControl)
    Private _useDoubleBufferGraphics As Boolean
    Private _whatsThisHelp As Boolean
    Private _windowState As System.Windows.Forms.FormWindowState

    Private Shared s_AcceleratorsNeedRefresh As Boolean
    ''' <summary>
    ''' A single pending deactivated form is shared by all instances; it is set and consumed in
    ''' WndProc.
    ''' </summary>
    Private Shared s_DeactivatedFormPending As VB6Form
    Private Shared s_ShowAccelerators As Boolean
#End Region

#Region "Propriedades de Classe"
    Private Shared _ApplicationIsExiting As Boolean
    Friend Shared Property ApplicationIsExiting() As Boolean
        Get
            Return _ApplicationIsExiting
        End Get
        Set(ByVal value As Boolean)
            _ApplicationIsExiting = value
        End Set
    End Property

    Private Shared _ArrangeLightweightControls As Boolean
    ''' <summary>
    ''' Gets or sets a value indicating whether there are lightweight controls in this form that
    ''' may overlap. When this flag is True, the forms manages the possible overlapping so that
    ''' Lightweight controls that come first on the list are properly overlapped by controls that follow.
    ''' </summary>
    Public Shared Property ArrangeLightweightControls() As Boolean
        Get
            Return _ArrangeLightweightControls
        End Get
        Set(ByVal value As Boolean)
            _ArrangeLightweightControls = value
        End Set
    End Property

    Private Shared _AutoDisposeModalForms As Boolean = True
    ''' <summary>
    ''' Gets or sets a value indicating whether modal forms are automatically unloaded
    ''' when they are closed. The default value is True, but many legacy applications expect
    ''' to be able to reshow a modal form after ShowDialog returns. 
    ''' </summary>
    Public Shared Property AutoDisposeModalForms() As Boolean
        Get
            Return _AutoDisposeModalForms
        End Get
        Set(ByVal value As Boolean)
            _AutoDisposeModalForms = value
        End Set
    End Property

    Private Shared _ResetForegroundParentForms As Boolean
    ''' <summary>
    ''' Gets or sets a value indicating whether, in the form is shown as a modal form, 
    ''' all the windows of the owner form must be restored to the normal front-and-center position,
    ''' typically to prevent Windows from bringing the main form to front after closing the modal form.
    ''' </summary>
    Public Shared Property ResetForegroundParentForms() As Boolean
        Get
            Return _ResetForegroundParentForms
        End Get
        Set(ByVal value As Boolean)
            _ResetForegroundParentForms = value
        End Set
    End Property

#End Region

#Region "Propriedades de Instância"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ActiveControl() As Object
        Get
            Return MyBase.ActiveControl
        End Get
    End Property

    ' APPEARANCE PROPERTY
    ' According to the MSDN docs, the Appearance property is:
    ' Reserved for future use. You cannot set the Appearance property for forms to an image you create using 
    ' the Paint event of the form and drawing methods. See Display graphics using Paint events for details 
    ' on how to create images when the user interface requires different appearances in different situations.
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.", False), VB6Annotation(WarningID:=VB6WarningID.Appearance)> _
    Public Property Appearance() As VB6AppearanceConstants
        Get
            Return VB6AppearanceConstants.ThreeD
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            If value <> VB6AppearanceConstants.ThreeD Then VB6Errors.UnsupportedMember(Me, "A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.")
        End Set
    End Property

    ' AUTODISPOSEMODALFORM PROPERTY
    ' defines whether a modal form is automatically unloaded when it is closed
    ' (default for VB6 application: True)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property AutoDisposeModalForm() As Boolean
        Get
            Return _AutoDisposeModalForm
        End Get
        Set(ByVal value As Boolean)
            _AutoDisposeModalForm = value
        End Set
    End Property
    Private _AutoDisposeModalForm As Boolean

    ' AUTOREDRAW PROPERTY
    <Category("Behavior"), DefaultValue(False)> _
    Public Property AutoRedraw() As Boolean
        Get
            Return _AutoRedraw
        End Get
        Set(ByVal value As Boolean)
            _AutoRedraw = value
        End Set
    End Property
    Private _AutoRedraw As Boolean

    ' BACKCOLOR PROPERTY
    Public Overrides Property BackColor() As Color Implements IVB6GraphicsSupport.BackColor
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
            ' At run time this clears the surface and resets CurrentX/Y to the scale origin;
            ' designer assignments skip it.
            If Not IsDesignMode AndAlso Not ObjectIsInitializing Then
                ' cls the form when the background color is changed at run-time
                Cls()
            End If
        End Set
    End Property

    ' BACKGROUNDIMAGELAYOUT PROPERTY
    <DefaultValue(ImageLayout.None)> _
    Public Property BackgroundImageLayout() As ImageLayout
        Get
            Return _backgroundImageLayout
        End Get
        Set(ByVal value As ImageLayout)
            _backgroundImageLayout = value
            RenderPicture()
        End Set
    End Property
    Private _backgroundImageLayout As System.Windows.Forms.ImageLayout

    ' BORDERSTYLE PROPERTY
    Public Property BorderStyle() As VBRUN.FormBorderStyleConstants
        Get
            Return _borderStyle
        End Get
        Set(ByVal Value As VBRUN.FormBorderStyleConstants)
            ' change the NET form border property
            UpdateFormBorder(Value)
            ' UpdateFormBorder runs before the new value is stored, so an unmapped value is
            ' reported while the old style is still in place.
            _borderStyle = Value
        End Set
    End Property

    ' CAPTION PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Caption() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = VB6Support.FixNullString0(Value)
        End Set
    End Property

    ' CLIPCONTROLS PROPERTY
    ' According to the MSDN docs, the ClipControls property is:
    ' Not used by Visual Basic. Used in DDE or the Paint event by C and C++ programmers.
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção.", False), VB6Annotation(WarningID:=VB6WarningID.ClipControls)> _
    Public Property ClipControls() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then VB6Errors.UnsupportedMember(Me, "A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção.")
        End Set
    End Property

    ' COMPONENTS6 PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Components6() As List(Of System.ComponentModel.Component) Implements IVB6ComponentContainer.Components6
        Get
            Return _components6
        End Get
    End Property

    ' COMPONENTSNET PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ComponentsNET() As System.ComponentModel.IContainer Implements IVB6ComponentContainer.ComponentsNET
        Get
            Return components
        End Get
    End Property

    ' CONTROLBOX PROPERTY
    <Browsable(True), Category("Appearance"), DefaultValue(True), Localizable(True), RefreshProperties(RefreshProperties.All)> _
    Public Property ControlBox() As Boolean
        Get
            Return _controlBox
        End Get
        Set(ByVal value As Boolean)
            _controlBox = value
            ' change the NET form border property
            UpdateFormBorder(BorderStyle)
        End Set
    End Property

    ' CONTROLS6 PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Controls6() As VB6ControlCollection Implements IVB6ComponentContainer.Controls6
        Get
            ' A new collection is built on every read, so Count and each loop over Controls6 pay
            ' that cost.
            Return New VB6ControlCollection(Me)
        End Get
    End Property

    ' COUNT PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Count() As Short
        Get
            Return CShort(Controls6.Count)
        End Get
    End Property

    ' CREATEPARAMS PROPERTY
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim baseParams As CreateParams = MyBase.CreateParams
            ' The extra extended style bit is added only at run time, and only when
            ' VB6Config.UseExCompositeStyle is set.
            If VB6Config.UseExCompositeStyle AndAlso Not IsDesignMode Then baseParams.ExStyle = baseParams.ExStyle Or &H2000000
            Return baseParams
        End Get
    End Property

    ' CURRENTX PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CurrentX() As Single Implements IVB6GraphicsSupport.CurrentX
        Get
            Return _CurrentX
        End Get
        Set(ByVal value As Single)
            _CurrentX = value
        End Set
    End Property
    Private _CurrentX As Single

    ' CURRENTY PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CurrentY() As Single Implements IVB6GraphicsSupport.CurrentY
        Get
            Return _CurrentY
        End Get
        Set(ByVal value As Single)
            _CurrentY = value
        End Set
    End Property
    Private _CurrentY As Single

    ' DDEHELPER PROPERTY
    Friend ReadOnly Property DDEHelper() As DDEHelper
        Get
            If _ddeHelper Is Nothing Then
                _ddeHelper = New DDEHelper(Me)
            End If
            Return _ddeHelper
        End Get
    End Property

    ' DOUBLEBUFFERED PROPERTY
    <Category("Behavior"), DefaultValue(False)> _
    Public Property DoubleBuffered() As Boolean
        Get
            Return MyBase.DoubleBuffered
        End Get
        Set(ByVal value As Boolean)
            MyBase.DoubleBuffered = value
        End Set
    End Property

    ' DRAWMODE PROPERTY
    <DefaultValue(VBRUN.DrawModeConstants.vbCopyPen), VB6Annotation(WarningID:=VB6WarningID.DrawMode)> _
    Public Property DrawMode() As VBRUN.DrawModeConstants Implements IVB6GraphicsSupport.DrawMode
        Get
            Return _DrawMode
        End Get
        Set(ByVal value As VBRUN.DrawModeConstants)
            _DrawMode = value
        End Set
    End Property
    Private _DrawMode As VBRUN.DrawModeConstants

    ' DRAWSTYLE PROPERTY
    <Category("Behavior"), DefaultValue(VBRUN.DrawStyleConstants.vbSolid), Localizable(True)> _
    Public Property DrawStyle() As VBRUN.DrawStyleConstants Implements IVB6GraphicsSupport.DrawStyle
        Get
            Return _DrawStyle
        End Get
        Set(ByVal value As VBRUN.DrawStyleConstants)
            _DrawStyle = value
        End Set
    End Property
    Private _DrawStyle As VBRUN.DrawStyleConstants

    ' DRAWWIDTH PROPERTY
    <Category("Behavior"), DefaultValue(CShort(1)), Localizable(True)> _
    Public Property DrawWidth() As Short Implements IVB6GraphicsSupport.DrawWidth
        Get
            Return _drawWidth
        End Get
        Set(ByVal value As Short)
            ' Values below 1 are rejected before storing.
            If value < 1 Then VB6Errors.InvalidPropertyValue(Nothing)
            _drawWidth = value
        End Set
    End Property

    ' FILLCOLOR PROPERTY
    <Category("Behavior"), DefaultValue(GetType(Color), "Black"), Localizable(True)> _
    Public Property FillColor() As Color Implements IVB6GraphicsSupport.FillColor
        Get
            Return _FillColor
        End Get
        Set(ByVal value As Color)
            _FillColor = value
        End Set
    End Property
    Private _FillColor As Color

    ' FILLSTYLE PROPERTY
    <Category("Behavior"), DefaultValue(VBRUN.FillStyleConstants.vbFSTransparent)> _
    Public Property FillStyle() As VBRUN.FillStyleConstants Implements IVB6GraphicsSupport.FillStyle
        Get
            Return _FillStyle
        End Get
        Set(ByVal value As VBRUN.FillStyleConstants)
            _FillStyle = value
        End Set
    End Property
    Private _FillStyle As VBRUN.FillStyleConstants

    ' FONT PROPERTY
    Public Overrides Property Font() As System.Drawing.Font Implements IVB6GraphicsSupport.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            MyBase.Font = value
        End Set
    End Property

    ' FONTBOLD PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    ' FONTITALIC PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    ' FONTNAME PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return Font.Name
        End Get
        Set(ByVal value As String)
            If value <> Me.FontName Then
                Me.Font = New Font(value, Me.Font.Size, Me.Font.Style)
            End If
        End Set
    End Property

    ' FONTSIZE PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize() As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal value As Single)
            If value <> Me.FontSize Then
                Me.Font = New Font(Me.Font.Name, value, Me.Font.Style)
            End If
        End Set
    End Property

    ' FONTSTRIKETHRU PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    ' FONTTRANSPARENT PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade FontTransparent não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção.", False), VB6Annotation(WarningID:=VB6WarningID.FontTransparent)> _
    Public Property FontTransparent() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            If Not value Then VB6Errors.UnsupportedMember(Me, "A propriedade FontTransparent não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção.")
        End Set
    End Property

    ' FONTUNDERLINE PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    ' FORECOLOR PROPERTY
    Public Overrides Property ForeColor() As Color Implements IVB6GraphicsSupport.ForeColor
        Get
            Return _foreColor
        End Get
        Set(ByVal value As Color)
            _foreColor = value
        End Set
    End Property

    ' FORMBORDERSTYLE PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FormBorderStyle() As System.Windows.Forms.FormBorderStyle
        Get
            Return MyBase.FormBorderStyle
        End Get
        Set(ByVal value As System.Windows.Forms.FormBorderStyle)
            MyBase.FormBorderStyle = value
        End Set
    End Property

    ' FORMISUNAVAILABLE PROPERTY
    Protected ReadOnly Property FormIsUnavailable() As Boolean
        Get
            ' True from the moment closing completes. WM_ACTIVATE, OnResize and OnLoad return
            ' early on it.
            Return HasBeenClosed OrElse HasBeenDisposed OrElse FormIsUnloaded OrElse IsDisposed
        End Get
    End Property

    ' HASDC PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade HasDC não é suportada e sempre retorna False.", False), VB6Annotation(WarningID:=VB6WarningID.HasDC)> _
    Public ReadOnly Property HasDC() As Boolean
        Get
            Return False
        End Get
    End Property

    ' HDC PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.hDC)> _
    Public ReadOnly Property hDC() As Int32
        Get
            ' Zero means no DC is held. The first read takes the DC from a Graphics returned by
            ' AllocateGraphics, and it stays held until ReleaseHdc or Dispose. Point and
            ' AutoRedraw rendering may replace the value, so callers should read it again rather
            ' than keep it.
            If _hDC = 0 Then
                _hDCGraphics = AllocateGraphics()
                _hDC = _hDCGraphics.GetHdc().ToInt32
            End If
            Return _hDC
        End Get
    End Property

    ' HEIGHT PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            ' Left, Top, Width and Height always use twips whatever ScaleMode is. Setting rounds
            ' to whole pixels, so a read after a write can differ slightly.
            Return ScaleY(MyBase.Height, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = CInt(ScaleY(value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    ' HELPCONTEXTID PROPERTY
    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property HelpContextID() As Integer
        Get
            Return _HelpContextID
        End Get
        Set(ByVal value As Integer)
            _HelpContextID = value
        End Set
    End Property
    Private _HelpContextID As Integer

    ' HWND PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Int32
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ' ICON PROPERTY
    <Category("Appearance"), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Overloads Property Icon() As System.Drawing.Icon

        Get
            Return MyBase.Icon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            MyBase.Icon = value
        End Set
    End Property

    ' IMAGE PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Image() As System.Drawing.Image Implements IVB6GraphicsSupport.Image
        Get
            If IsDesignMode Then
                Return Nothing
            Else
                ' Switching AutoRedraw on makes AllocateGraphics return the persistent buffer,
                ' creating it if absent; the buffer remains after the old value is restored. The
                ' bitmap covers AutoRedrawRect, which for a sizable form is the whole primary
                ' screen. The caller owns the bitmap.
                Dim oldAutoRedraw As Boolean = AutoRedraw
                AutoRedraw = True
                Dim gr As Graphics = AllocateGraphics()
                Dim bmp As New Bitmap(AutoRedrawRect.Width, AutoRedrawRect.Height, gr)
                Using grImage As Graphics = Graphics.FromImage(bmp)
                    APIWrappers.CopyGraphics(gr, grImage, AutoRedrawRect)
                End Using
                AutoRedraw = oldAutoRedraw
                Return bmp
            End If
        End Get
    End Property

    ' ISFIRSTACTIVATEEVENT PROPERTY
    Protected ReadOnly Property IsFirstActivateEvent() As Boolean
        Get
            Return _isFirstActivateEvent
        End Get
    End Property

    ' ISSPLASHSCREEN PROPERTY
    ' when true, this form is a splash screen
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property IsSplashScreen() As Boolean
        Get
            Return _IsSplashScreen
        End Get
        Set(ByVal value As Boolean)
            _IsSplashScreen = value
        End Set
    End Property
    Private _IsSplashScreen As Boolean

    ' LEFT PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            Return ScaleX(MyBase.Left, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = CInt(ScaleX(value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    ' LIGHTWEIGHTCONTROLS PROPERTY
    Friend Property LightweightControls() As List(Of VB6LightweightControl) Implements IVB6ComponentContainer.LightweightControls
        Get
            If _lightweightControls Is Nothing Then _lightweightControls = GetLightweightControls(Me)
            Return _lightweightControls
        End Get
        Set(ByVal value As List(Of VB6LightweightControl))
            _lightweightControls = value
        End Set
    End Property

    ' LINKMODE PROPERTY
    <Category("DDE"), DefaultValue(CShort(0))> _
    Public Property LinkMode() As Short
        Get
            Return CShort(DDEHelper.LinkMode)
        End Get
        Set(ByVal value As Short)
            DDEHelper.LinkMode = CType(value, VBRUN.LinkModeConstants)
        End Set
    End Property

    ' LINKTOPIC PROPERTY
    <Category("DDE"), DefaultValue("")> _
    Public Property LinkTopic() As String
        Get
            Return DDEHelper.LinkTopic
        End Get
        Set(ByVal value As String)
            DDEHelper.LinkTopic = value
        End Set
    End Property

    ' MAXBUTTON PROPERTY
    <DefaultValue(True)> _
    Public Property MaxButton() As Boolean
        Get
            Return _maxButton
        End Get
        Set(ByVal value As Boolean)
            ' Stored even for dialogs; UpdateFormBorder applies it once another style is set.
            _maxButton = value
            If Me.BorderStyle <> VBRUN.FormBorderStyleConstants.vbFixedDialog Then
                ' control the NET form max button with the style value, but only
                ' when the form is not set as a dialog (which ignore the value)
                MyBase.MaximizeBox = value
            End If
        End Set
    End Property

    ' MAXIMIZEBOX PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property MaximizeBox() As Boolean
        Get
            Return MyBase.MaximizeBox
        End Get
        Set(ByVal value As Boolean)
            MyBase.MaximizeBox = value
        End Set
    End Property

    ' MDICHILD PROPERTY
    <Category("Behavior"), DefaultValue(False)> _
    Public Property MDIChild() As Boolean
        Get
            ' At run time this reports the real MDI state rather than the stored flag.
            If IsDesignMode Then
                Return _mdiChild
            Else
                Return IsMdiChild
            End If
        End Get
        Set(ByVal value As Boolean)
            _mdiChild = value
            If Not IsDesignMode Then
                If value Then
                    MdiParent = VB6MdiForm.Instance
                Else
                    ' DisableActivateEvent is True only while the form is detached from its MDI
                    ' parent.
                    DisableActivateEvent = True
                    MdiParent = Nothing
                    DisableActivateEvent = False
                End If
            End If
        End Set
    End Property

    ' MINBUTTON PROPERTY
    <DefaultValue(True)> _
    Public Property MinButton() As Boolean
        Get
            Return _minButton
        End Get
        Set(ByVal value As Boolean)
            _minButton = value
            If Me.BorderStyle <> VBRUN.FormBorderStyleConstants.vbFixedDialog Then
                ' control the NET form min button with the style value, but only
                ' when the form is not set as a dialog (which ignore the value)
                MinimizeBox = value
            End If
        End Set
    End Property

    ' MINIMZEBOX PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MinimzeBox() As Boolean
        Get
            Return Me.MinimizeBox
        End Get
        Set(ByVal value As Boolean)
            Me.MinimizeBox = value
        End Set
    End Property

    ' MOUSEICON PROPERTY
    <Browsable(False), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property MouseIcon() As System.Drawing.Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    ' MOUSEPOINTER PROPERTY
    <Browsable(False), DefaultValue(VBRUN.MousePointerConstants.vbDefault)> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            ' The cursor is built from the new value plus the other stored property, before the
            ' new value is stored.
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    ' MOVEABLE PROPERTY
    <Category("Behavior"), DefaultValue(True)> _
    Public Property Moveable() As Boolean
        Get
            Return _Moveable
        End Get
        Set(ByVal value As Boolean)
            _Moveable = value
        End Set
    End Property
    Private _Moveable As Boolean

    ' NETOBJECT PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As System.Windows.Forms.Form
        Get
            Return Me
        End Get
    End Property

    ' OBJECTISINITIALIZING PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ObjectIsInitializing() As Boolean
        Get
            Return _ObjectIsInitializing
        End Get
        Set(ByVal value As Boolean)
            _ObjectIsInitializing = value
        End Set
    End Property
    Private _ObjectIsInitializing As Boolean

    ' OLEDROPMODE PROPERTY
    <Category("Behavior"), DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            If Not IsDesignMode Then
                ' control the NET form allowdrop property with the style value 
                Me.AllowDrop = (value <> 0)
            End If
        End Set
    End Property

    ' OWNERWINDOWHANDLE PROPERTY
    ' the handle of the system dialog that owns this form
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property OwnerWindowHandle() As Integer
        Get
            Return _OwnerWindowHandle
        End Get
        Set(ByVal value As Integer)
            _OwnerWindowHandle = value
        End Set
    End Property
    Private _OwnerWindowHandle As Integer

    ' PALETTE PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade Palette não é suportada. Atribuir um valor diferente de Nothing dispara uma exceção.", False), VB6Annotation(WarningID:=VB6WarningID.Palette)> _
    Public Property Palette() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            If Value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "A propriedade Palette não é suportada. Atribuir um valor diferente de Nothing dispara uma exceção.")
        End Set
    End Property

    ' PALETTEMODE PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade PaletteMode não é suportada. Atribuir um valor diferente de zero dispara uma exceção.", False), VB6Annotation(WarningID:=VB6WarningID.PaletteMode)> _
    Public Property PaletteMode() As VBRUN.PaletteModeConstants
        Get
            Return VBRUN.PaletteModeConstants.vbPaletteModeHalftone
        End Get
        Set(ByVal Value As VBRUN.PaletteModeConstants)
            If Value <> VBRUN.PaletteModeConstants.vbPaletteModeHalftone Then VB6Errors.UnsupportedMember(Me, "A propriedade PaletteMode não é suportada. Atribuir um valor diferente de zero dispara uma exceção.")
        End Set
    End Property

    ' PICTURE PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property Picture() As System.Drawing.Image Implements IVB6GraphicsSupport.Picture
        Get
            Return MyBase.BackgroundImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' ClearGraphics ends with a synchronous Refresh. If that raised Paint,
            ' _paintEventFired is True and no extra Invalidate is queued. During
            ' InitializeComponent the surface is not cleared.
            _paintEventFired = False
            MyBase.BackgroundImage = value
            If Not ObjectIsInitializing Then
                ClearGraphics(preserveSavedGraphics:=False)
            End If
            If Not _paintEventFired Then InvalidateMe()
        End Set
    End Property

    ' PRINTFONT PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PrintFont() As System.Drawing.Font
        Get
            If _printFont Is Nothing Then
                Return Me.Font()
            Else
                Return _printFont
            End If
        End Get
        Set(ByVal value As System.Drawing.Font)
            If _printFont Is value Then Return
            ' always set PrintFont to Nothing when the font is the same of this.Font
            VB6SpecialMethods.SetNothing6(_printFont)
            ' Nothing is stored when the value is the form font itself, so the getter keeps
            ' following later Font changes. Assigning the same object returns before the old font
            ' is touched.
            _printFont = If(value IsNot Me.Font, value, Nothing)
        End Set
    End Property

    ' RESETFOREGROUNDPARENTFORM PROPERTY
    ' when True, when this form is closed the form that owned this form
    ' is restored to the normal front-and-center position; usually prevents Windows 
    ' from bringing the main form to front after closing the modal form
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ResetForegroundParentForm() As Boolean
        Get
            Return _ResetForegroundParentForm
        End Get
        Set(ByVal value As Boolean)
            _ResetForegroundParentForm = value
        End Set
    End Property
    Private _ResetForegroundParentForm As Boolean

    ' RIGHTTOLEFT PROPERTY
    <Browsable(True), Category("Appearance"), DefaultValue(False), Localizable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    ' SCALEHEIGHT PROPERTY
    <Category("Scale")> _
    Public Property ScaleHeight() As Single
        Get
            ' Measured below the main menu. With a 300 px client, a 20 px menu and a ratio of 15,
            ' ScaleHeight is 280 * 15 = 4200.
            Return (Me.ClientRectangle.Height - VB6Utils.GetMainMenuHeight(Me)) * _ratioY
        End Get
        Set(ByVal value As Single)
            If value <> Me.ScaleHeight Then
                SetUserScaleMode()
                _ratioY = value / (Me.ClientRectangle.Height - VB6Utils.GetMainMenuHeight(Me))
                _saveScaleHeight = value
            End If
        End Set
    End Property

    Private Sub SetUserScaleMode(Optional ByVal newScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbUser)
        ' vbHimetric is rejected.
        If newScaleMode = VBRUN.ScaleModeConstants.vbHimetric Then VB6Errors.InvalidPropertyValue(Nothing)
        Dim oldScaleMode As Integer = ScaleMode
        _scaleMode = newScaleMode
        ' In design mode, or when the mode is unchanged, only the stored mode changes.
        If Not IsDesignMode AndAlso oldScaleMode <> newScaleMode Then
            ' While InitializeComponent runs, the origins are kept. Designer values for
            ' ScaleLeft/ScaleTop therefore survive a ScaleMode assignment that follows them.
            If Not ObjectIsInitializing Then
                _scaleLeft = 0
                _scaleTop = 0
            End If
            ' For mode 0 the ratios are left as they are; ScaleWidth and ScaleHeight compute them
            ' right after calling here.
            If newScaleMode <> 0 Then
                _ratioX = VB6Utils.UnitToPixelRatio(newScaleMode, True)
                _ratioY = VB6Utils.UnitToPixelRatio(newScaleMode, False)
            End If
        End If
    End Sub

    ' SHOWACCELERATORS PROPERTY
    Public Shared Property ShowAccelerators() As Boolean
        Get
            Return s_ShowAccelerators
        End Get
        Set(ByVal value As Boolean)
            s_ShowAccelerators = value
            ' Applied later, on the next background paint of a form.
            s_AcceleratorsNeedRefresh = True
        End Set
    End Property

    ' SCALELEFT PROPERTY
    <Category("Scale"), DefaultValue(0.0!)> _
    Public Property ScaleLeft() As Single
        Get
            Return _scaleLeft
        End Get
        Set(ByVal value As Single)
            If value <> Me.ScaleLeft Then
                SetUserScaleMode()
                _scaleLeft = value
            End If
        End Set
    End Property

    ' SCALEMODE PROPERTY
    <Category("Scale"), DefaultValue(VBRUN.ScaleModeConstants.vbTwips)> _
    Public Property ScaleMode() As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return _scaleMode
        End Get
        Set(ByVal value As VBRUN.ScaleModeConstants)
            SetUserScaleMode(value)
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleHeight() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleLeft() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser AndAlso ScaleLeft <> 0
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleTop() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser AndAlso ScaleTop <> 0
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleWidth() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser
    End Function

    ' SCALETOP PROPERTY
    <Category("Scale"), DefaultValue(0.0!)> _
    Public Property ScaleTop() As Single
        Get
            Return _scaleTop
        End Get
        Set(ByVal value As Single)
            If value <> Me.ScaleTop Then
                SetUserScaleMode()
                _scaleTop = value
            End If
        End Set
    End Property

    ' SCALEWIDTH PROPERTY
    <Category("Scale")> _
    Public Property ScaleWidth() As Single
        Get
            Return Me.ClientRectangle.Width * _ratioX
        End Get
        Set(ByVal value As Single)
            If value <> Me.ScaleWidth Then
                SetUserScaleMode()
                ' Example: ScaleWidth 100 on a 400 px client gives 0.25 units per pixel. The saved
                ' value lets OnResize restore it while the form is still initializing.
                _ratioX = value / Me.ClientRectangle.Width
                _saveScaleWidth = value
            End If
        End Set
    End Property

    ' STARTUPPOSITION PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property StartUpPosition() As VBRUN.StartUpPositionConstants
        Get
            Return _startUpPosition
        End Get
        Set(ByVal value As VBRUN.StartUpPositionConstants)
            Dim startPos As FormStartPosition = FormStartPosition.Manual
            Select Case value
                Case VBRUN.StartUpPositionConstants.vbStartUpManual
                    startPos = FormStartPosition.Manual
                Case VBRUN.StartUpPositionConstants.vbStartUpOwner
                    startPos = FormStartPosition.CenterParent
                Case VBRUN.StartUpPositionConstants.vbStartUpScreen
                    startPos = FormStartPosition.CenterScreen
                Case VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
                    startPos = FormStartPosition.WindowsDefaultLocation
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            _startUpPosition = value
            StartPosition = startPos
        End Set
    End Property

    ' SYSTEM.WINDOWS.FORMS.FORM TEXT PROPERTY
    Public Overrides Property [Text]() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            ' make sure the VB control border is updated
            UpdateFormBorder(BorderStyle)
        End Set
    End Property

    ' TOOLTIPCONTROL PROPERTY
    Private ReadOnly Property TooltipControl() As System.Windows.Forms.ToolTip Implements IVB6ComponentContainer.TooltipControl
        Get
            Return ToolTip1
        End Get
    End Property

    ' TOP PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            Return ScaleY(MyBase.Top, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = CInt(ScaleY(value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    ' TRANSPARENTCONTROLS PROPERTY
    Protected Friend Property TransparentControls() As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Get
            Return VB6Utils.GetTransparentControls(_transparentControls, Me.Controls)
        End Get
        Set(ByVal value As List(Of IVB6TransparentControl))
            _transparentControls = value
        End Set
    End Property

    ' VISIBLE PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            ' Before any message loop runs, setting Visible to True goes through Show so the form
            ' can start Application.Run.
            If value AndAlso Not System.Windows.Forms.Application.MessageLoop Then
                Show(0, Nothing)
            Else
                MyBase.Visible = value
            End If
        End Set
    End Property

    ' WHATSTHISBUTTON PROPERTY
    <Category("Help"), DefaultValue(False), Localizable(True)> _
    Public Property WhatsThisButton() As Boolean
        Get
            Return HelpButton
        End Get
        Set(ByVal value As Boolean)
            HelpButton = value
            ' WhatsThisButton can be True only while WhatsThisHelp is True. Each setter calls the
            ' other only when the two disagree, so they cannot loop.
            If value AndAlso Not WhatsThisHelp Then
                ' setting this to True puts WhatsThisHelp to True
                WhatsThisHelp = True
            End If
        End Set
    End Property

    ' WHATSTHISHELP PROPERTY
    <Category("Help"), DefaultValue(False), Localizable(True)> _
    Public Property WhatsThisHelp() As Boolean
        Get
            Return _whatsThisHelp
        End Get
        Set(ByVal value As Boolean)
            _whatsThisHelp = value
            If Not value AndAlso WhatsThisButton Then
                ' setting this to False puts WhatsThisButton to False too
                WhatsThisButton = False
            End If
        End Set
    End Property

    ' WIDTH PROPERTY
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return ScaleX(MyBase.Width, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = CInt(ScaleX(value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    ' WINDOWSTATE PROPERTY
    <DefaultValue(FormWindowState.Normal)> _
    Public Shadows Property WindowState() As System.Windows.Forms.FormWindowState
        Get
            ' Before the form is visible, or in design mode, the stored value is returned. This
            ' includes a Maximized state still waiting for OnVisibleChanged.
            If Not IsDesignMode AndAlso Visible Then Return MyBase.WindowState
            Return _windowState
        End Get
        Set(ByVal value As System.Windows.Forms.FormWindowState)
            _windowState = value
            If Not IsDesignMode Then
                ' at run time, setting WindowState = Maximized before the form is shown
                ' may cause displaying it in another coordinate system, the reason
                ' why we prevent doing it in the ObjectIsInitializing phase 
                ' (Note: this is simulating different behavior in VB6)
                If ObjectIsInitializing AndAlso value = FormWindowState.Maximized Then
                    ' we will set the windows state again on visible = True
                    _isWindowStatePending = True
                    Return
                End If

                MyBase.WindowState = value
            End If
        End Set
    End Property

#End Region

#Region "Events and EventHandlers"
    Public Event Activate As VB6EventHandler
    Public Event Click As VB6EventHandler
    Public Event DblClick As VB6EventHandler
    Public Event Deactivate As VB6EventHandler
    Public Event DragDrop As VB6DragDropEventHandler
    Public Event DragOver As VB6DragOverEventHandler
    Public Event GotFocus As VB6EventHandler
    Public Event KeyDown As VB6KeyEventHandler
    Public Event KeyPress As VB6KeyPressEventHandler
    Public Event KeyUp As VB6KeyEventHandler
    Public Event LinkClose As VB6EventHandler
    <Obsolete("O evento LinkError não é suportado e nunca é disparado.", False), VB6Annotation(WarningID:=VB6WarningID.LinkError)> _
    Public Event LinkError As VB6ByrefShortEventHandler
    Public Event LinkExecute As VB6LinkExecuteEventHandler
    Public Event LinkOpen As VB6ByrefShortEventHandler
    Public Event Load As VB6EventHandler
    Public Event LostFocus As VB6EventHandler
    Public Event MouseDown As VB6MouseEventHandler
    Public Event MouseMove As VB6MouseEventHandler
    Public Event MouseUp As VB6MouseEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event Paint As VB6EventHandler
    Public Event QueryUnload As VB6QueryUnloadEventHandler
    Public Event Resize As VB6EventHandler
    Public Event Unload As VB6ByrefShortEventHandler
#End Region

#Region "Construtor Estático"
    ' initialize static variables (that are implicitly initialized with defaults)
    Shared Sub New()
    End Sub

#End Region

#Region "Construtor"
    Public Sub New()
        ' initialize properties
        DrawMode = VBRUN.DrawModeConstants.vbCopyPen
        FillColor = System.Drawing.Color.Black
        FillStyle = VBRUN.FillStyleConstants.vbFSTransparent
        ' Copied from the shared defaults at construction; later changes to the shared properties
        ' do not reach existing forms.
        AutoDisposeModalForm = AutoDisposeModalForms
        ResetForegroundParentForm = ResetForegroundParentForms

        ' initialize instance variables
        ResetVariables()

        ' initialize child controls with VB6 defaults
        If Not VB6Utils.IsDesignMode Then
            ' Runs before ObjectIsInitializing is set and before InitializeComponent. Property
            ' setters called from it therefore apply their run-time side effects.
            Form_Initialize_VB6()
            ' avoid resetting AutoScaleMode after entering 
            ' Form_Initialize event (to avoid lost images in pictureboxes)
            MyBase.BackgroundImageLayout = ImageLayout.None
        End If

        ' mark that initialization is in progress
        ObjectIsInitializing = True

        ' call user-defined constructor
        Me.InitializeComponent()

        ' initialization is complete
        ObjectIsInitializing = False
    End Sub
#End Region

#Region "Métodos"

#Region "Métodos - Graphics"
    ''' <summary>
    ''' Sources in priority order: the AutoRedraw buffer, the caller's Graphics, the Paint-time
    ''' double buffer, then a new CreateGraphics. ReleaseGraphics disposes the result unless
    ''' AutoRedraw or double buffering is on.
    ''' </summary>
    Protected Function AllocateGraphics(Optional ByVal defaultGraphics As System.Drawing.Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        Dim gr As Graphics

        If Not IsDesignMode AndAlso AutoRedraw Then
            If AutoRedrawContext Is Nothing Then AutoRedrawContext = New BufferedGraphicsContext
            ' The buffer is made once and never resized. Sizable forms get the whole primary
            ' screen so later growth stays covered; fixed forms get the outer size minus borders.
            ' It starts as BackColor with the Picture at 0,0, unscaled.
            If AutoRedrawGraphics Is Nothing Then
                Dim borderSize As Size = VB6Utils.GetBorderSize(Me)
                AutoRedrawRect = New Rectangle(0, 0, MyBase.Width - borderSize.Width, MyBase.Height - borderSize.Height)
                If Me.BorderStyle = VBRUN.FormBorderStyleConstants.vbSizable OrElse Me.BorderStyle = VBRUN.FormBorderStyleConstants.vbSizableToolWindow Then
                    ' the area of the client rect can grow after AutoRedrawGraphics was initialized 
                    AutoRedrawRect = Screen.PrimaryScreen.Bounds
                End If
                AutoRedrawGraphics = AutoRedrawContext.Allocate(Me.CreateGraphics, AutoRedrawRect)
                ' eventually render the picture
                AutoRedrawGraphics.Graphics.Clear(MyBase.BackColor)
                If Me.Picture IsNot Nothing Then AutoRedrawGraphics.Graphics.DrawImage(Me.Picture, 0, 0)
            End If
            gr = AutoRedrawGraphics.Graphics

        ElseIf defaultGraphics IsNot Nothing Then
            ' simply use the passed default graphics
            gr = defaultGraphics

        ElseIf _useDoubleBufferGraphics Then
            gr = GetDoubleBufferGraphics()

        Else
            ' in last instance just allocate a new one
            gr = Me.CreateGraphics()
        End If

        Return gr
    End Function

    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Circle(ByVal options As VBRUN.GraphicsOptions, ByVal x As Single, ByVal y As Single, ByVal radius As Single, _
        Optional ByVal color As Object = Nothing, _
        Optional ByVal arcStart As Double = 0.0, Optional ByVal arcEnd As Double = 2 * Math.PI, _
        Optional ByVal aspect As Single = 1) Implements IVB6GraphicsSupport.Circle

        If color Is Nothing Then color = Me.ForeColor
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            ' this flag means that (x, y) are deltas and not absolute coordinates
            x += Me.CurrentX
            y += Me.CurrentY
        End If

        ' compute the ellipse that bound the circle
        Dim rx As Single = radius
        Dim ry As Single = radius
        ' The radius applies to the longer axis. With radius 100, aspect 0.5 gives rx 100 and ry
        ' 50; aspect 2 gives rx 50 and ry 100.
        If aspect < 1 Then
            ry *= aspect
        ElseIf aspect > 1 Then
            rx /= aspect
        End If
        Dim x1 As Single = x - rx
        Dim y1 As Single = y - ry
        Dim x2 As Single = x + rx
        Dim y2 As Single = y + ry

        ' get all the coordinates in their pixel equivalent
        Dim ptCenter As Point = ScaleCoordsToPixels(x, y)
        Dim ptXY1 As Point = ScaleCoordsToPixels(x1, y1)
        Dim ptXY2 As Point = ScaleCoordsToPixels(x2, y2)

        ' get the bounding rectangle, normalizing in case values are reverted or negative
        ' (do not forget that drawing.ellipse(brush, rect) requires the sides must be > 0)
        Dim rectX As Integer = Math.Min(ptXY1.X, ptXY2.X)
        Dim rectY As Integer = Math.Min(ptXY1.Y, ptXY2.Y)
        ' At least 1 px each way, so a zero radius still yields a valid rectangle.
        Dim rectW As Integer = Math.Max(Math.Abs(ptXY2.X - ptXY1.X), 1)
        Dim rectH As Integer = Math.Max(Math.Abs(ptXY2.Y - ptXY1.Y), 1)
        Dim rect As New Rectangle(rectX, rectY, rectW, rectH)
        ' With aspect 1, unequal X and Y scale ratios can still give a non-square box. It is
        ' squared to its width and centred vertically; for example, 40x60 becomes 40x40 moved down
        ' by 10.
        If aspect = 1 AndAlso rect.Width <> rect.Height Then
            ' make sure width and height are always the same, to prevent clipping
            ' when an arc is drawn over an ellipse
            rect = New Rectangle(rect.X, rect.Y + (rect.Height - rect.Width) \ 2, rect.Width, rect.Width)
        End If

        ' acquire a valid Graphics object and draw the shape
        Dim gr As Graphics = AllocateGraphics()

        ' Only the exact default range, 0 to 2*PI, counts as a full circle. Any other pair,
        ' including negative values, takes the arc path.
        If arcStart = 0 AndAlso arcEnd = 2 * Math.PI Then
            ' special case of complete circle (no fill)
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    gr.FillEllipse(br, rect)
                End Using
            End If
            ' draw the border
            Using p As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, DrawMode, FillColor, FillStyle, LineCap.Flat)
                gr.DrawEllipse(p, rect)
            End Using

        Else
            ' save sign of start and end coords and normalize them to values 0-2pi
            Dim arcStartNeg As Boolean = arcStart < 0
            Dim arcEndNeg As Boolean = arcEnd < 0
            ' VB angles run counterclockwise and GDI+ angles clockwise; 2*PI - |a| converts one to
            ' the other. Example: start 0 and end PI/2 give start' 2*PI, end' 3*PI/2 and a sweep
            ' of PI/2. DrawArc then starts at 270 degrees and sweeps 90 clockwise, drawing the
            ' upper-right quarter. A negative sign only asks for a radius line; the magnitude is
            ' the angle.
            arcStart = 2 * Math.PI - Math.Abs(arcStart)
            arcEnd = 2 * Math.PI - Math.Abs(arcEnd)
            ' normalize the angle (sweep goes always clockwise)
            Dim sweep As Double = arcStart - arcEnd
            If sweep < 0 Then sweep += 2 * Math.PI

            ' The pie is filled only when both ends are negative. A single negative end draws its
            ' radius but no fill.
            If arcStartNeg AndAlso arcEndNeg AndAlso FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                ' fill the pie if both start and end are negative
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    gr.FillPie(br, rect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(sweep))
                End Using
            End If

            ' draw the border
            Using p As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, DrawMode, FillColor, FillStyle, LineCap.Flat)
                gr.DrawArc(p, rect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(sweep))
                ' draw lines to center if the appropriate start or end is negative
                If arcStartNeg Then gr.DrawLine(p, ptCenter, EvalLineEndPoint(x, y, radius, aspect, arcStart))
                If arcEndNeg Then gr.DrawLine(p, ptCenter, EvalLineEndPoint(x, y, radius, aspect, arcEnd))
            End Using
        End If

        ' release the Graphics object (but check that we haven't already released the HDC)
        ReleaseGraphics(gr)

        ' remember the CurrentX, CurrentY values
        Me.CurrentX = x
        ' CurrentX/Y become the centre, after any Step offset.
        Me.CurrentY = y
    End Sub

    ''' <summary>
    ''' Redraw is switched off around the clear so the blank intermediate surface is not shown.
    ''' SetRedrawFlag does nothing while the form is hidden.
    ''' </summary>
    Private Sub ClearGraphics(ByVal preserveSavedGraphics As Boolean)
        ' setting ChildrenMustIgnoreEraseBackground to True 
        ' is a trick to avoid resetting the PictureBox.BackgroundImage
        ChildrenMustIgnoreEraseBackground = True
        ' disable painting
        SetRedrawFlag(False)

        ' clear the surface 
        Dim gr As Graphics
        ' During a Paint event the shared double buffer is cleared instead of the screen. It must
        ' not be disposed here, since OnPaint renders and frees it.
        If _useDoubleBufferGraphics Then
            gr = GetDoubleBufferGraphics()
        Else
            gr = CreateGraphics()
        End If
        VB6Utils.ClearGraphics(gr, Me.BackColor, Me.DisplayRectangle)

        If AutoRedrawGraphics IsNot Nothing Then
            ' True for Cls when AutoRedraw is off, so drawing persisted while AutoRedraw was on is
            ' put back. With AutoRedraw on, Cls wipes the buffer and redraws only the Picture.
            If preserveSavedGraphics Then
                ' render the unchanged surface
                RenderAutoRedrawGraphics(gr)
            Else
                ' typically after setting the Picture property
                AutoRedrawGraphics.Graphics.Clear(Me.BackColor)
                RenderPicture()
            End If
        Else
            RenderPicture()
        End If

        ' this is important so that lightweight controls are preserved after cls
        VB6Utils.RefreshLightweightControls(Me, gr)

        If _useDoubleBufferGraphics Then
            ' draw the image and avoid disposing the gr instance
            DrawPicture(gr)
        Else
            gr.Dispose()
        End If

        ' re-enable painting
        SetRedrawFlag(True)
        ' cause the form to be repainted with new graphics
        RefreshMe()
        ' we're done
        ChildrenMustIgnoreEraseBackground = False
    End Sub

    Friend Sub ExecuteOnFormClosing(ByVal e As FormClosingEventArgs)
        OnFormClosing(e)
    End Sub

    Private Sub DrawPicture(ByVal gr As Graphics)
        If Me.Picture IsNot Nothing Then
            ' render the picture
            Select Case Me.BackgroundImageLayout
                Case ImageLayout.None
                    gr.DrawImage(Me.Picture, 0, 0, Me.Picture.Width, Me.Picture.Height)
                Case ImageLayout.Tile
                    Using imageAttr As New ImageAttributes
                        imageAttr.SetWrapMode(WrapMode.Tile)
                        gr.DrawImage(Me.Picture, Me.DisplayRectangle, 0, 0, Me.DisplayRectangle.Width, Me.DisplayRectangle.Height, GraphicsUnit.Pixel, imageAttr)
                    End Using
                Case ImageLayout.Center
                    ' Offsets go negative when the picture is larger than the area, so it is
                    ' cropped evenly on both sides.
                    Dim xx As Integer = (Me.DisplayRectangle.Width - Me.Picture.Width) \ 2
                    Dim yy As Integer = (Me.DisplayRectangle.Height - Me.Picture.Height) \ 2
                    gr.DrawImage(Me.Picture, xx, yy, Me.Picture.Width, Me.Picture.Height)
                Case ImageLayout.Stretch
                    gr.DrawImage(Me.Picture, 0, 0, Me.DisplayRectangle.Width, Me.DisplayRectangle.Height)
                Case ImageLayout.Zoom
                    ' Example: a 200x100 picture in a 300x300 area. ww = 200 * 300 \ 100 = 600
                    ' exceeds 300, so ww = 300 and hh = 100 * 300 \ 200 = 150, drawn at (0, 75).
                    Dim ww As Integer = Me.Picture.Width * Me.DisplayRectangle.Height \ Me.Picture.Height
                    Dim hh As Integer = Me.DisplayRectangle.Height
                    If ww > Me.DisplayRectangle.Width Then
                        ww = Me.DisplayRectangle.Width
                        hh = Me.Picture.Height * Me.DisplayRectangle.Width \ Me.Picture.Width
                    End If
                    Dim xx As Integer = (Me.DisplayRectangle.Width - ww) \ 2
                    Dim yy As Integer = (Me.DisplayRectangle.Height - hh) \ 2
                    gr.DrawImage(Me.Picture, xx, yy, ww, hh)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Receives the converted angle, so dy is the negated sine of the caller's angle and points up
    ''' on screen. The flips keep the end point on the arc when ScaleWidth or ScaleHeight is
    ''' negative. Aspect shortens the same axis as in Circle.
    ''' </summary>
    Private Function EvalLineEndPoint(ByVal x As Single, ByVal y As Single, ByVal length As Single, ByVal aspect As Single, ByVal radians As Double) As Point
        Dim dx As Single = length * Math.Cos(radians)
        Dim dy As Single = length * Math.Sin(radians)

        ' flip when scaleWidth and/or scaleHeight are negative
        If Me.ScaleWidth < 0 Then dx = -dx
        If Me.ScaleHeight < 0 Then dy = -dy

        If aspect < 1 Then
            dy *= aspect
        ElseIf aspect > 1 Then
            dx /= aspect
        End If
        Return ScaleCoordsToPixels(x + dx, y + dy)
    End Function

    ''' <summary>
    ''' Sized by the same rule as the AutoRedraw buffer. It exists only while OnPaint dispatches
    ''' Paint on a DoubleBuffered form.
    ''' </summary>
    Private Function GetDoubleBufferGraphics() As Graphics
        If _doubleBufferGraphics Is Nothing Then
            If _doubleBufferContext Is Nothing Then
                _doubleBufferContext = New BufferedGraphicsContext
            End If
            Dim borderSize As Size = VB6Utils.GetBorderSize(Me)
            _doubleBufferRect = New Rectangle(0, 0, MyBase.Width - borderSize.Width, MyBase.Height - borderSize.Height)
            If Me.BorderStyle = VBRUN.FormBorderStyleConstants.vbSizable _
                OrElse Me.BorderStyle = VBRUN.FormBorderStyleConstants.vbSizableToolWindow Then
                ' the area of the client rect can grow after the buffer was initialized 
                _doubleBufferRect = Screen.PrimaryScreen.Bounds
            End If
            _doubleBufferGraphics = _doubleBufferContext.Allocate(Me.CreateGraphics, _doubleBufferRect)
            ' eventually, render the picture
            _doubleBufferGraphics.Graphics.Clear(Me.BackColor)
            If Me.Picture IsNot Nothing Then DrawPicture(_doubleBufferGraphics.Graphics)
        End If
        Return _doubleBufferGraphics.Graphics
    End Function

    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Line(ByVal options As VBRUN.GraphicsOptions, ByVal x2 As Single, ByVal y2 As Single, _
        Optional ByVal color As Int32 = &H80000000) Implements IVB6GraphicsSupport.Line

        ' The short form draws from CurrentX/Y. Step becomes Step2, so (x2, y2) is an offset from
        ' that start point.
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            ' Drawing relative to the CurrentX/Y coordinates?
            ' simply fix flags so that we can use the "options" variable in the next method call
            options = (options And Not VBRUN.GraphicsOptions.Step) Or VBRUN.GraphicsOptions.Step2
        End If
        ' The default &H80000000 stands for an omitted colour: the ForeColor.
        Line(options, Me.CurrentX, Me.CurrentY, x2, y2, If(color = &H80000000, Nothing, CObj(color)))
    End Sub

    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Line(ByVal options As VBRUN.GraphicsOptions, ByVal x1 As Single, ByVal y1 As Single, _
        ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Object = Nothing) Implements IVB6GraphicsSupport.Line

        If color Is Nothing Then color = Me.ForeColor
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            ' this flag means that (x1, y1) are deltas and not absolute coordinates
            x1 += Me.CurrentX
            y1 += Me.CurrentY
        End If
        ' Step2 offsets are taken from (x1, y1) after Step was applied. With CurrentX 100, Line
        ' Step(10, 0)-Step(50, 0) draws from 110 to 160.
        If (options And VBRUN.GraphicsOptions.Step2) <> 0 Then
            ' Step2 flag means that (x2, y2) are deltas and not absolute coordinates
            x2 += x1
            y2 += y1
        End If
        Dim pt1 As Point = ScaleCoordsToPixels(x1, y1)
        Dim pt2 As Point = ScaleCoordsToPixels(x2, y2)

        ' For any DrawMode other than vbCopyPen, drawing goes through GDI and returns here, before
        ' CurrentX/Y are assigned.
        If Me.DrawMode <> VBRUN.DrawModeConstants.vbCopyPen Then
            ' if DrawMode is not Copy, we don't have guarantee that all parameters
            ' are implemented in a way that we can implement in GDI+ so we call 
            ' the GDI API more directly
            If Me.FillStyle = 0 Then
                options = options Or VBRUN.GraphicsOptions.BoxFilled
            End If
            Dim color2 As Color = VB6Support.FromOleColor6(color)
            If AutoRedraw Then
                Dim gr As Graphics = AllocateGraphics()
                APIWrappers.DrawLine(gr, pt1, pt2, color2, DrawMode, DrawStyle, options, DrawWidth)
                ReleaseGraphics(gr)
            Else
                APIWrappers.DrawLine(Me.Handle, pt1, pt2, color2, DrawMode, DrawStyle, options, DrawWidth)
            End If
            Return
        End If

        ' acquire a valid Graphics object and draw the shape
        Dim gr2 As Graphics = AllocateGraphics()

        ' Box is tested before BoxFilled. With both flags set, the outline is drawn and the inside
        ' follows FillStyle rather than the line colour.
        If (options And VBRUN.GraphicsOptions.Box) <> 0 Then
            ' simply draw a rectangle
            Dim left As Integer = Math.Min(pt1.X, pt2.X)
            Dim top As Integer = Math.Min(pt1.Y, pt2.Y)
            Dim width As Integer = Math.Abs(pt2.X - pt1.X)
            Dim height As Integer = Math.Abs(pt2.Y - pt1.Y)
            Dim rect As New Rectangle(left, top, width, height)
            If Me.FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                Using br As Brush = VB6Utils.CreateBrush(Me.FillColor, Me.FillStyle)
                    gr2.FillRectangle(br, rect)
                End Using
            End If
            Using p As Pen = VB6Utils.CreatePen(color, Me.DrawWidth, Me.DrawStyle, Me.DrawMode, Me.FillColor, Me.FillStyle, LineCap.Flat)
                gr2.DrawRectangle(p, rect)
            End Using

        ElseIf (options And VBRUN.GraphicsOptions.BoxFilled) <> 0 Then
            ' simply draw a filled rectangle
            Dim left As Integer = Math.Min(pt1.X, pt2.X)
            Dim top As Integer = Math.Min(pt1.Y, pt2.Y)
            Dim width As Integer = Math.Abs(pt2.X - pt1.X)
            Dim height As Integer = Math.Abs(pt2.Y - pt1.Y)
            Dim rect As New Rectangle(left, top, width, height)
            Using br As Brush = VB6Utils.CreateBrush(color, VBRUN.FillStyleConstants.vbFSSolid)
                gr2.FillRectangle(br, rect)
            End Using

        Else
            ' simply draw a line
            Using p As Pen = VB6Utils.CreatePen(color, Me.DrawWidth, Me.DrawStyle, Me.DrawMode, Me.FillColor, Me.FillStyle, LineCap.Round)
                gr2.DrawLine(p, pt1, pt2)
            End Using
        End If

        ' release the Graphics object (but check that we haven't already released the HDC)
        ReleaseGraphics(gr2)

        ' remember the CurrentX, CurrentY values
        Me.CurrentX = x2
        ' CurrentX/Y move to the end point, after Step offsets.
        Me.CurrentY = y2
    End Sub

    Public Sub PaintPicture(ByVal picture As Image, ByVal x1 As Single, ByVal y1 As Single, _
        Optional ByVal width1 As Single = Single.MinValue, Optional ByVal height1 As Single = Single.MinValue, _
        Optional ByVal x2 As Single = 0, Optional ByVal y2 As Single = 0, _
        Optional ByVal width2 As Single = -1, Optional ByVal height2 As Single = -1, _
        Optional ByVal opcode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbNop) Implements IVB6GraphicsSupport.PaintPicture

        If picture Is Nothing Then Return
        Dim gr As Graphics = AllocateGraphics()

        ' get the two points in pixels
        Dim pt1 As Point = ScaleCoordsToPixels(x1, y1)
        ' The source origin is converted as a size. It is in scale units from the picture's own
        ' corner, without ScaleLeft/ScaleTop or the menu offset.
        Dim pt2 As Point = ScaleCoordsToPixels(x2, y2, True)

        Dim size1 As Point
        Dim size2 As Point

        ' get the dimensions of the source 
        If width2 < 0 Then
            ' A negative source size means up to the picture's edge. A picture 200 px wide with x2
            ' at 50 px gives 150 px.
            size2.X = picture.Width - pt2.X
        Else
            size2.X = ToPixelsX(width2, True)
        End If
        If height2 < 0 Then
            size2.Y = picture.Height - pt2.Y
        Else
            size2.Y = ToPixelsY(height2, True)
        End If

        ' get the dimensions of the destination 
        If width1 = Single.MinValue Then
            ' Single.MinValue marks an omitted destination size, which copies the source size
            ' unscaled.
            size1.X = size2.X
        Else
            size1.X = ToPixelsX(width1, True)
        End If
        If height1 = Single.MinValue Then
            size1.Y = size2.Y
        Else
            size1.Y = ToPixelsY(height1, True)
        End If

        ' finally get the two rectangles
        Dim rect1 As New RectangleF(pt1.X, pt1.Y, size1.X, size1.Y)
        Dim rect2 As New RectangleF(pt2.X, pt2.Y, size2.X, size2.Y)

        gr.DrawImage(picture, rect1, rect2, GraphicsUnit.Pixel)
        ReleaseGraphics(gr)
    End Sub

    ''' <summary>
    ''' Converts a point from pixels to scalecoords
    ''' </summary>
    Friend Function PixelsToScaleCoords(ByVal x As Integer, ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As PointF
        Dim x2 As Single = FromPixelsX(x, isSize)
        Dim y2 As Single = FromPixelsY(y, isSize, ignoreMenu)
        Return New PointF(x2, y2)
    End Function

    Public Function Point(ByVal x As Single, ByVal y As Single) As Int32 Implements IVB6GraphicsSupport.Point
        Dim pt As Point = ScaleCoordsToPixels(x, y)
        Dim gr As Graphics = AllocateGraphics()
        ' A Graphics with an outstanding GetHdc cannot be used until ReleaseHdc. With AutoRedraw
        ' on, gr is the same Graphics that backs hDC. The held DC is released for the read and
        ' fetched again, so hDC may have a new value afterwards.
        If _hDC Then _hDCGraphics.ReleaseHdc()
        Dim color As Integer = APIWrappers.GetPixelColor(gr.GetHdc(), pt.X, pt.Y)
        gr.ReleaseHdc()
        If _hDC <> 0 Then _hDC = _hDCGraphics.GetHdc().ToInt32
        ReleaseGraphics(gr)

        Return color
    End Function

    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Print(ByVal ParamArray arguments() As Object) Implements IVB6GraphicsSupport.Print
        VB6Utils.DrawText(Me, Me, arguments)
    End Sub

    Private Function RenderAutoRedrawGraphics(ByVal gr As System.Drawing.Graphics) As Boolean
        If AutoRedrawGraphics Is Nothing Then Return False
        ' Same release and refetch as in Point, because Render may use the Graphics that backs
        ' hDC.
        If _hDC Then _hDCGraphics.ReleaseHdc()
        AutoRedrawGraphics.Render(gr)
        If _hDC <> 0 Then _hDC = _hDCGraphics.GetHdc().ToInt32
        Return True
    End Function

    Private Sub RenderPicture()
        If Me.Picture IsNot Nothing Then
            ' sync the NET BackgroundImageLayout property with Picture
            If Me.BackgroundImageLayout = ImageLayout.None Then
                ' if the image is a metafile, always stretch it
                Dim newValue As ImageLayout = If(TypeOf Me.Picture Is Metafile, ImageLayout.Stretch, ImageLayout.None)
                ' check if anything has changed (to avoid disposing/recreating interal buffer in NET)
                If newValue <> MyBase.BackgroundImageLayout Then MyBase.BackgroundImageLayout = newValue
            Else
                ' optimization to avoid BackgroundImage be set needlessly
                If MyBase.BackgroundImageLayout <> Me.BackgroundImageLayout Then MyBase.BackgroundImageLayout = Me.BackgroundImageLayout
            End If

            ' redraw this form surface with the picture
            Dim borderSize As Size = VB6Utils.GetBorderSize(Me)
            Dim gr As Graphics = AllocateGraphics()
            ' With AutoRedraw on, the Picture is stretched into the buffer to the outer size minus
            ' borders. Otherwise any saved buffer is drawn back over the screen.
            If AutoRedraw Then
                ' draw the picture inside the form borders
                gr.DrawImage(Me.Picture, 0, 0, MyBase.Width - borderSize.Width, MyBase.Height - borderSize.Height)
                ' this is important so that lightweight controls are preserved after changing Picture
                VB6Utils.RefreshLightweightControls(Me, gr)
            Else
                RenderAutoRedrawGraphics(gr)
            End If
            ReleaseGraphics(gr)
            InvalidateMe()
        End If
    End Sub

    Protected Sub ReleaseGraphics(ByVal gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        ' Must see the same AutoRedraw and double-buffer state as the AllocateGraphics call that
        ' produced gr. Otherwise a shared buffer Graphics would be disposed, or a CreateGraphics
        ' object would be kept undisposed. The Invalidate makes OnPaint copy the buffer to the
        ' screen.
        If AutoRedraw OrElse _useDoubleBufferGraphics Then
            ' simply invalidate the form
            InvalidateMe()
        Else
            gr.Dispose()
        End If
    End Sub

    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Scale(ByVal ParamArray args() As Single) Implements IVB6GraphicsSupport.Scale
        ' No arguments restores twips; four arguments are two corners, (x1, y1)-(x2, y2); any
        ' other count throws.
        If args.Length = 0 Then
            ' restore the default twips scale
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbTwips)
        ElseIf args.Length = 4 Then
            With Me
                ' ScaleLeft goes first. Its switch to user mode resets both origins to 0 before
                ' the new values are stored.
                .ScaleLeft = args(0)
                .ScaleTop = args(1)
                ' Sizes are corner differences and may be negative to flip an axis. With a 300 px
                ' high client, Scale(0, 100, 100, 0) gives ScaleHeight -100 and a Y ratio of
                ' -100/300, so y = 100 maps to the top edge and y = 0 to the bottom.
                .ScaleWidth = args(2) - args(0)
                .ScaleHeight = args(3) - args(1)
            End With
        Else
            Throw New ArgumentException("Invalid number of arguments")
        End If
    End Sub

    ''' <summary>
    ''' Translates a point defined in ScaleCoords to a point in pixels
    ''' </summary>
    Friend Function ScaleCoordsToPixels(ByVal x As Single, ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Point
        Dim intX As Integer = ToPixelsX(x, isSize)
        Dim intY As Integer = ToPixelsY(y, isSize, ignoreMenu)
        Return New Point(intX, intY)
    End Function

    Public Function ScaleX(ByVal width As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        Return ScaleXY(width, fromScale, toScale, True)
    End Function

    Private Function ScaleXY(ByVal value As Single, ByVal fromScale As Integer, ByVal toScale As Integer, ByVal xAxis As Boolean) As Single
        Return VB6Utils.ScaleXY(Me, Me.DesignMode, ScaleMode, value, fromScale, toScale, xAxis)
    End Function

    Public Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        Return ScaleXY(height, fromScale, toScale, False)
    End Function

    Private Sub SetOwnerAsForegroundIfModal()
        ' this method is called by Hide and OnClosed
        If Not Modal Then Return
        ' restore the owner form's activation
        If ResetForegroundParentForm Then
            ' An explicit OwnerWindowHandle takes precedence. Otherwise the Win32 owner of this
            ' window is used, and zero means there is none.
            If OwnerWindowHandle Then
                VB6SpecialMethods.SetAsForegroundWindow(OwnerWindowHandle)
            Else
                Dim hOwner As Integer = APIWrappers.GetOwnerWindowHandle(Me.hWnd)
                If hOwner Then VB6SpecialMethods.SetAsForegroundWindow(hOwner)
            End If
        End If
    End Sub

    Private Sub SetRedrawFlag(ByVal enabled As Boolean)
        ' avoid useless messages when form isn't visible
        If Not Visible Then Return
        ' enable/disable painting
        Dim wparam As IntPtr = If(enabled, New IntPtr(1), IntPtr.Zero)
        Dim msg As Message = Message.Create(Me.Handle, &HB, wparam, IntPtr.Zero) ' WM_SETREDRAW
        ' Goes straight to the base WndProc, so this class's Alt filter and activation handling
        ' never see it.
        MyBase.WndProc(msg)
    End Sub

#End Region

#Region "Métodos - Form/Control"

    Public Overloads Sub Close()

        ' Re-entrant calls, for example from a QueryUnload or Unload handler, return at once.
        If _formIsClosing Then Exit Sub

        Try
            _formIsClosing = True
            ' Must be set before MyBase.Close. WM_CLOSE keeps an existing status, so QueryUnload
            ' reports vbFormCode.
            FormCloseStatus = FormClosingStatus.ClosingByCode
            ' when a user-form is closed programmatically before being shown
            ' we must enable OnFormClosing event
            If Not Me.Created AndAlso HasBeenLoaded Then
                ' For a form whose window was never created, the VB closing logic runs here first
                ' with CloseReason.None, which maps to vbFormCode. A cancel leaves the form
                ' loaded.
                Dim e As New System.Windows.Forms.FormClosingEventArgs(CloseReason.None, False)
                ExecuteOnFormClosing(e)
                If e.Cancel Then Exit Sub
            End If
            MyBase.Close()
            ' Only a completed unload drops the form from the loaded-forms list here; Dispose also
            ' removes it.
            If FormIsUnloaded Then VB6Forms.RemoveLoadedForm(Me)
        Finally
            _formIsClosing = False
        End Try

    End Sub

    Public Sub Cls()
        ClearGraphics(preserveSavedGraphics:=Not AutoRedraw)
        ' reset CurrentX and CurrentY
        CurrentX = ScaleLeft
        CurrentY = ScaleTop
    End Sub

    Private Sub ControlAdded_Handler(ByVal sender As Object, ByVal e As ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
        ' the list of transparent controls must be rebuilt
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
            ' Only image and label controls are tracked here. Clearing the cache makes
            ' TransparentControls rebuild it on the next read.
            _transparentControls = Nothing
        End If
    End Sub

    Private Sub DispatchActivateDeactivate(ByVal eventname As String)
        Try
            ' While an Activate or Deactivate handler runs, activation changes it causes, such as
            ' showing a form or a message box, do not re-enter these events on this form. The
            ' Finally block clears the flag even if the handler throws.
            _ignoreActivateAndDeactivate = True
            VB6Utils.DispatchEvent(Me, eventname)
        Finally
            _ignoreActivateAndDeactivate = False
        End Try
    End Sub

    Public Function EventsAreDisabled() As Boolean Implements IVB6ComponentContainer.EventsAreDisabled
        Return IsDesignMode OrElse ObjectIsInitializing OrElse ApplicationIsExiting OrElse FormIsUnloaded
    End Function

    Protected Overridable Sub Form_Initialize_VB6()
    End Sub

    Protected Overridable Sub Form_Terminate_VB6()
    End Sub

    Public Overloads Sub Hide()
        ' Set before MyBase.Hide so a closing request raised by hiding is cancelled in
        ' OnFormClosing.
        FormIsHiding = True
        SetOwnerAsForegroundIfModal()
        MyBase.Hide()
    End Sub

    Protected Overridable Sub InitializeComponents()
    End Sub

    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
        Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)

        ' Single.MinValue marks an omitted argument, which keeps the current value. All four
        ' values are twips and are rounded to pixels when passed to SetBounds.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        Me.SetBounds(ScaleX(left, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels), _
            ScaleY(top, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels), _
            ScaleX(width, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels), _
            ScaleY(height, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
    End Sub

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Friend Sub PerformLoad()
        ' the Load event fires only once
        If Not IsDesignMode AndAlso Not HasBeenLoaded Then
            ' Set before anything else so a re-entrant call, for example through OnActivated from
            ' a Load handler, does not raise Load twice.
            HasBeenLoaded = True
            If IsMdiChild AndAlso VB6Config.IgnoreAltKeyInMdiChildren AndAlso (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then
                AltKeyHasBeenProcessed = True
            End If

            Dim menuStrip6 As VB6MainMenu = TryCast(MainMenuStrip, VB6MainMenu)
            If menuStrip6 IsNot Nothing AndAlso Not IsDesignMode Then
                menuStrip6.UpdateVisible()
            End If

            ' refresh the pictures of image controls
            For Each obj As Object In Controls6
                Dim img As VB6Image = TryCast(obj, VB6Image)
                If img IsNot Nothing Then
                    img.Picture = img.Picture
                End If
            Next

            If ArrangeLightweightControls Then
                VB6Utils.ArrangeLightweightControls(Me)
            End If

            ' The form is listed as loaded before Load fires, so the handler can find it. The
            ' border is recomputed after Load because the handler may change the caption or the
            ' menu.
            VB6Forms.AddLoadedForm(Me)
            VB6Utils.DispatchEvent(Me, "Load")
            UpdateFormBorder(BorderStyle)
            VB6Utils.InitializeBoundControls(Me)

            If IsMdiChild AndAlso VB6MdiForm.Instance.AutoShowChildren Then
                Show(0, Nothing)
            End If

            ' reapply the DDE link mode
            If LinkMode <> 0 Then
                ' Reading LinkMode creates the DDE helper for every loaded form. Assigning the
                ' value back applies it now that the form is loaded.
                LinkMode = LinkMode
            End If
        End If
    End Sub

    Public Overloads Sub PopupMenu(ByVal menu As VB6Menu, Optional ByVal flags As VBRUN.MenuControlConstants = VBRUN.MenuControlConstants.vbPopupMenuLeftAlign, Optional ByVal x As Single = Single.MinValue, Optional ByVal y As Single = Single.MinValue, Optional ByVal boldCommand As Object = Nothing)
        ' The mouse position is used unless both x and y are given.
        Dim pt As Point = Me.PointToClient(MousePosition)
        ' get the point where the popup menu is displayed
        If x <> Single.MinValue AndAlso y <> Single.MinValue Then pt = ScaleCoordsToPixels(x, y)

        VB6Utils.ShowPopupMenu(Me, menu, flags, pt, boldCommand)
    End Sub

    Public Sub PrintForm()
        ' sometimes more functional than PrintForm2
        Dim width1 As Integer = MyBase.Width
        Dim height1 As Integer = MyBase.Height
        Using bmp As New Bitmap(width1, height1)
            Dim rect As New Rectangle(0, 0, width1, height1)
            Me.DrawToBitmap(bmp, rect)

            ' extract the client area into a smaller bitmap
            width1 = Me.ClientSize.Width
            height1 = Me.ClientSize.Height
            Dim bmp2 As New Bitmap(width1, height1)
            Dim pt As New Point(0, 0)
            pt = Me.PointToScreen(pt)
            ' Offset of the client origin inside the window. A window at 100,100 with its client
            ' origin at screen 108,131 crops from 8,31.
            Dim left As Integer = pt.X - MyBase.Left
            Dim top As Integer = pt.Y - MyBase.Top
            Using gr As Graphics = Graphics.FromImage(bmp2)
                rect = New Rectangle(left, top, width1, height1)
                gr.DrawImage(bmp, 0, 0, rect, GraphicsUnit.Pixel)
            End Using
            ' now print bmp2
            VB6Utils.ProcessPrintForm(bmp2)
        End Using
    End Sub

    Public Sub PrintForm2()
        ' sometimes more functional than PrintForm
        Using bmp As Bitmap = APIWrappers.GetFormImage(Me)
            VB6Utils.ProcessPrintForm(bmp)
        End Using
    End Sub

    Public Sub PrintLine(ByVal ParamArray arguments() As Object)
        ' The array is passed on as the ParamArray itself; a separate call then ends the line.
        Print(arguments)
        Print(vbCrLf)
    End Sub

    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub PSet(ByVal options As VBRUN.GraphicsOptions, ByVal x As Single, ByVal y As Single, _
        Optional ByVal color As Object = Nothing) Implements IVB6GraphicsSupport.PSet

        ' a point is drawn as a line as long as DrawWidth pixels
        Dim lx As Single = FromPixelsX(Me.DrawWidth, True)
        ' A point is drawn as a horizontal Step2 line DrawWidth pixels long. DrawWidth 3 at 15
        ' units per pixel gives lx 45, a line from x to x + 45, and Line then leaves CurrentX at x
        ' + 45.
        Me.Line(options Or VBRUN.GraphicsOptions.Step2, x, y, lx, 0, color)
    End Sub

    Public Sub RefreshChildControls(Optional ByVal includeNestedControls As Boolean = False)
        If Not includeNestedControls Then
            For Each ctrl As Control In Me.Controls
                ctrl.Refresh()
            Next
        Else
            For Each obj As Object In Controls6
                Dim ctrl As Control = TryCast(obj, Control)
                If ctrl IsNot Nothing Then ctrl.Refresh()
            Next
        End If
    End Sub

    Private Sub RefreshMe()
        If _ignoreInvalidate Then
            Return
        Else
            Me.Refresh()
        End If
    End Sub

    Public Sub ReleaseHdc()
        If _hDC Then
            Try
                ' release the DC 
                Dim ptr As New IntPtr(_hDC)
                _hDCGraphics.ReleaseHdc(ptr)
                ' Through ReleaseGraphics, the Graphics is disposed only when neither AutoRedraw
                ' nor double buffering is on; a shared buffer Graphics is kept. Failures are
                ' traced and ignored, and _hDC is zeroed regardless.
                ReleaseGraphics(_hDCGraphics)
            Catch ex As Exception
                Trace.WriteLine(String.Format("Error in {0}.ReleaseHdc method: {1}", Me.Name, ex.Message))
            End Try
            _hDC = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs from the constructor, from Show when a closed form is reshown, and at the end of
    ''' Dispose.
    ''' </summary>
    Protected Sub ResetVariables()
        _borderStyle = VBRUN.FormBorderStyleConstants.vbSizable
        _components6.Clear()
        _controlBox = True
        _ddeHelper = Nothing
        _drawWidth = 1
        _hDC = 0
        _hDCGraphics = Nothing
        _ignoreActivate = False
        _ignoreDeactivate = False
        _isFirstActivateEvent = True
        _lightweightControls = Nothing
        _mdiChild = False
        _mouseIcon = Nothing
        _mousePointer = VBRUN.MousePointerConstants.vbDefault
        _oleDropMode = VBRUN.OLEDropConstants.vbOLEDropNone
        _scaleLeft = 0
        _scaleMode = VBRUN.ScaleModeConstants.vbTwips
        _scaleTop = 0
        _startUpPosition = VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
        _transparentControls = Nothing
        _whatsThisHelp = False
        _windowState = FormWindowState.Normal
        '
        AltKeyHasBeenProcessed = False
        AutoRedraw = False
        AutoRedrawContext = Nothing
        AutoRedrawGraphics = Nothing
        AutoRedrawRect = Rectangle.Empty
        CurrentX = 0
        CurrentY = 0
        DrawMode = VBRUN.DrawModeConstants.vbCopyPen
        DrawStyle = VBRUN.DrawStyleConstants.vbSolid
        FillColor = Color.Black
        FillStyle = VBRUN.FillStyleConstants.vbFSTransparent
        ForeColor = SystemColors.ControlText
        FormIsUnloaded = False
        FormIsUnloading = False
        HasBeenActivated = False
        HasBeenClosed = False
        HasBeenLoaded = False
        HelpContextID = 0
        IgnoreUntilThisMsg = 0
        Moveable = True
        ObjectIsInitializing = False
        PrintFont = Nothing
    End Sub

    Public Sub SetFocus()
        MyBase.Activate()
    End Sub

    Public Sub Show(Optional ByVal modal As Integer = 0, Optional ByVal owner As System.Windows.Forms.Control = Nothing)
        Dim ownerForm As System.Windows.Forms.Form = TryCast(owner, System.Windows.Forms.Form)
        ' A control owner is resolved to its containing form. An owner with no form is reported as
        ' an invalid call.
        If owner IsNot Nothing AndAlso ownerForm Is Nothing Then
            ' try with the control's parent form
            ownerForm = owner.FindForm()
            If ownerForm Is Nothing Then
                VB6Errors.InvalidProcedureCall("Form owner must be either a form or a UserControl")
            End If
        End If

        ' A visible form is not shown again and the modal argument is ignored. Only a modeless
        ' owner link is added.
        If Me.Visible Then
            ' just add this form to the owned forms of the owner form, if any
            If modal = 0 AndAlso ownerForm IsNot Nothing Then
                ownerForm.AddOwnedForm(Me)
            End If
            Exit Sub
        End If

        ' HasBeenClosed is set in OnFormClosed and cleared by ResetVariables. Reshowing a closed
        ' form disposes every object in Controls6, clears Controls and resets state, then calls
        ' InitializeComponents. The base InitializeComponents is empty, so a subclass that wants
        ' its controls back must override it.
        If HasBeenClosed Then
            ' recreate the form if we're reshowing it after closing
            For Each obj As Object In Controls6
                Dim disp As IDisposable = TryCast(obj, IDisposable)
                If disp IsNot Nothing Then disp.Dispose()
            Next
            Me.Controls.Clear()
            ResetVariables()
            InitializeComponents()
        Else
            ' A form that was only hidden keeps its state. Clearing FormIsHiding here stops a
            ' stale Hide from cancelling a later close.
            FormIsUnloaded = False
            FormIsHiding = False
        End If

        ' pend the show of this mdi child form if MDI form is not visible yet
        If IsMdiChild AndAlso Not VB6MdiForm.Instance.Visible Then
            ' cause this form to be show after MDI form has been shown
            VB6MdiForm.PendingMdiChildForm = Me
            ' make sure the MDI form is visible and loaded
            VB6MdiForm.Instance.Show(0, Nothing)
            Exit Sub
        End If

        ' setting the owner is very important for internal resource handling
        If ownerForm IsNot Nothing Then
            ownerForm.AddOwnedForm(Me)
        End If
        ' this is necessary to avoid childform position being set relative to MDI container
        If StartPosition = FormStartPosition.CenterScreen Then
            CenterToScreen()
        ElseIf StartPosition = FormStartPosition.CenterParent AndAlso Me.Owner IsNot Nothing Then
            CenterToParent()
        End If

        ' The first form shown while no message loop runs becomes the main form, unless it is an
        ' MDI child or a splash screen. Application.Run blocks until that form closes, and the
        ' modal argument is ignored.
        If Not System.Windows.Forms.Application.MessageLoop AndAlso Not VB6HiddenStartupForm.Running AndAlso Not IsMdiChild AndAlso Not IsSplashScreen Then
            ' this is the main form: start the message loop
            System.Windows.Forms.Application.Run(Me)
        ElseIf modal = 0 OrElse Me.Modal Then
            ' A form already inside ShowDialog is shown modelessly rather than nested in a second
            ' dialog.
            MyBase.Show()
        Else
            ' show the form as a modal dialog
            ShowDialog()
        End If

    End Sub

    Public Function TextHeight(ByVal [text] As String) As Single Implements IVB6GraphicsSupport.TextHeight
        Dim gr As Graphics = AllocateGraphics()
        Dim realFont As System.Drawing.Font = If(PrintFont, Me.Font)
        Dim pixHeight As Integer = VB6Utils.TextHeight([text], gr, realFont)
        ReleaseGraphics(gr)
        ' Returned as a size in the current scale, with no origin or menu offset. For example, 16
        ' px at ratio 15 gives 240.
        Return FromPixelsY(pixHeight, True)
    End Function

    Public Function TextWidth(ByVal [text] As String) As Single Implements IVB6GraphicsSupport.TextWidth
        Dim gr As Graphics = AllocateGraphics()
        Dim realFont As System.Drawing.Font = If(PrintFont, Me.Font)
        Dim pixWidth As Integer = VB6Utils.TextWidth([text], gr, realFont)
        ReleaseGraphics(gr)
        Return FromPixelsX(pixWidth, True)
    End Function

    Public Sub UpdateDataSource()
        For Each obj As Object In Controls6
            UpdateDataSource(obj)
        Next
    End Sub

    Public Sub UpdateDataSource(ByVal ctrl As Object)
        Dim isBoundObject As IVB6BoundControl = TryCast(ctrl, IVB6BoundControl)
        If isBoundObject IsNot Nothing AndAlso isBoundObject.RealDataSource IsNot Nothing Then
            ' this call ensures that all listeners will update after a CurrencyManager has updated
            isBoundObject.RealDataSource.UpdateDataSource(isBoundObject)
        End If
    End Sub

    Private Sub UpdateFormBorder(ByVal vb6Style As VBRUN.FormBorderStyleConstants)
        Dim hasMenu As Boolean = MainMenuStrip IsNot Nothing
        If Not IsDesignMode Then
            ' Caption and ControlBox feed these rules, which is why the Text and ControlBox
            ' setters call here again. Sizable styles are never changed by them.
            If vb6Style = VBRUN.FormBorderStyleConstants.vbBSNone AndAlso hasMenu AndAlso (ControlBox OrElse Caption.Length > 0) Then
                ' a form with a menu and a caption or a control box needs a border
                vb6Style = VBRUN.FormBorderStyleConstants.vbFixedSingle
            ElseIf Not ControlBox AndAlso Caption.Length = 0 Then
                ' fixed forms without caption and control box have no border
                If vb6Style = VBRUN.FormBorderStyleConstants.vbFixedToolWindow OrElse vb6Style = VBRUN.FormBorderStyleConstants.vbFixedSingle Then
                    vb6Style = VBRUN.FormBorderStyleConstants.vbBSNone
                End If
            End If
        End If

        ' map the VB6 style to the NET border style
        Dim netStyle As System.Windows.Forms.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Select Case vb6Style
            Case VBRUN.FormBorderStyleConstants.vbBSNone
                netStyle = System.Windows.Forms.FormBorderStyle.None
            Case VBRUN.FormBorderStyleConstants.vbFixedSingle
                netStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Case VBRUN.FormBorderStyleConstants.vbSizable
                netStyle = System.Windows.Forms.FormBorderStyle.Sizable
            Case VBRUN.FormBorderStyleConstants.vbFixedDialog
                netStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
                ' A fixed dialog turns the base min and max buttons off. MinButton and MaxButton
                ' keep their stored values, which are restored when another style is applied.
                MinimizeBox = False
                MyBase.MaximizeBox = False
            Case VBRUN.FormBorderStyleConstants.vbFixedToolWindow
                netStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            Case VBRUN.FormBorderStyleConstants.vbSizableToolWindow
                netStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
            Case Else
                VB6Errors.InvalidPropertyValue(Nothing)
        End Select

        ' The base style, control box and min/max buttons are written only when the style or the
        ' control box differs. A call with nothing changed leaves them alone.
        If MyBase.FormBorderStyle <> netStyle OrElse MyBase.ControlBox <> ControlBox Then
            MyBase.FormBorderStyle = netStyle
            ' For borderless forms the base ControlBox is left as it was.
            If netStyle <> System.Windows.Forms.FormBorderStyle.None Then
                MyBase.ControlBox = ControlBox
            End If
            If vb6Style <> VBRUN.FormBorderStyleConstants.vbFixedDialog Then
                ' dialogs ignore the min and max buttons
                If MinimizeBox <> MinButton Then MinimizeBox = MinButton
                If MyBase.MaximizeBox <> MaxButton Then MyBase.MaximizeBox = MaxButton
            End If
        End If
    End Sub

    Public Sub ValidateControls()
        Dim result As Boolean = Me.Validate()
        If Not result Then VB6Errors.InvalidPropertyValue(Nothing)
    End Sub

    Public Sub WhatsThisMode()
        APIWrappers.WhatsThisMode(Me.Handle)
    End Sub

    <DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If IsDesignMode Then
            MyBase.WndProc(m)
            Return
        End If

        ' when Alt is pressed, ignore the following messages until the next WM_ERASEBKGND (or a timeout)
        If Not AltKeyHasBeenProcessed AndAlso m.Msg = &H128 AndAlso Control.ModifierKeys = Keys.Alt Then ' WM_UPDATEUISTATE
            IgnoreUntilThisMsg = &H14 ' WM_ERASEBKGND
            IgnoreUntilThisMsgTimeOut = Date.Now.AddSeconds(3)
            AltKeyHasBeenProcessed = True
        ElseIf IgnoreUntilThisMsg Then
            If m.Msg <> IgnoreUntilThisMsg AndAlso Date.Now <= IgnoreUntilThisMsgTimeOut Then
                ' ignore this message, unless we have reached a timeout
                Exit Sub
            Else
                ' this is the message we were waiting for (or the timeout has expired): reset the flag
                IgnoreUntilThisMsg = 0
                Exit Sub
            End If
        End If

        Select Case m.Msg
            Case &H6 ' WM_ACTIVATE
                ' ignore message if it arrives too early or after form unloading has begun
                If FormIsUnavailable Then Exit Sub

                ' A zero lParam means WM_ACTIVATE does not name the other window. This form's
                ' deactivation is not reported now. The form is parked in the shared
                ' s_DeactivatedFormPending, and _ignoreDeactivate skips its OnDeactivate. Its
                ' LostFocus and Deactivate are raised only when some form later gets an activating
                ' message of the same kind.
                If m.LParam = IntPtr.Zero Then
                    ' we get here when a new form (which is activated) is created
                    If m.WParam = IntPtr.Zero Then
                        ' this form is being deactivated
                        _ignoreDeactivate = True
                        ' remember this state
                        s_DeactivatedFormPending = Me

                    ElseIf s_DeactivatedFormPending IsNot Nothing Then
                        ' When the parked form itself comes back, the reference stays on it and
                        ' its next Activate is suppressed, so a deactivate/reactivate pair raises
                        ' neither event.
                        If s_DeactivatedFormPending Is Me Then
                            ' this is the form being reactivated
                            ' suppress the next Activate event
                            _ignoreActivate = True
                        Else
                            If Not FormIsUnavailable Then
                                ' fire the pending events of the form that was deactivated
                                If Not VB6Utils.HasFocusableChildControls(s_DeactivatedFormPending) Then _
                                    VB6Utils.DispatchEvent(s_DeactivatedFormPending, "LostFocus")
                                ' The parked form's events are raised from another form's message.
                                ' LostFocus goes first, and only when the parked form has no
                                ' focusable child. The slot is cleared afterwards in either case.
                                VB6Utils.DispatchEvent(s_DeactivatedFormPending, "Deactivate")
                            End If
                            s_DeactivatedFormPending = Nothing
                        End If
                    End If
                End If

            ' WM_CLOSE sets ClosingByUI only when no status is set yet. A Close call that already
            ' set ClosingByCode keeps it, so QueryUnload reports vbFormCode. An MDI parent passes
            ' the same mark to every VB6Form child.
            Case &H10 ' WM_CLOSE
                ' this eventually set the FormCloseStatus value but only when it was zero
                If FormCloseStatus = FormClosingStatus.NonClosing Then
                    FormCloseStatus = FormClosingStatus.ClosingByUI
                    ' ensure that all MDIChildren are also flagged, if needed
                    If TypeOf Me Is VB6MdiForm Then
                        For Each frm As Form In Me.MdiChildren
                            Dim vb6Child As VB6Form = TryCast(frm, VB6Form)
                            If vb6Child IsNot Nothing Then vb6Child.FormCloseStatus = FormClosingStatus.ClosingByUI
                        Next
                    End If
                End If

                ' Deactivation caused by closing is swallowed. OnDeactivate consumes this flag
                ' once instead of raising LostFocus and Deactivate.
                _ignoreDeactivate = True

            Case &H112 ' WM_SYSCOMMAND
                ' When Moveable is False, both a move from the system menu and a caption drag (the
                ' WM_NCLBUTTONDOWN case below) are dropped. Other system commands pass through.
                If Not Moveable AndAlso m.WParam.ToInt32 = &HF010 Then ' SC_MOVE
                    ' don't let the user move the form when Moveable = False
                    Exit Sub
                End If

            Case &HA1 ' WM_NCLBUTTONDOWN
                If Not Moveable AndAlso m.WParam.ToInt32 = 2 Then Exit Sub ' HTCAPTION
        End Select

        MyBase.WndProc(m)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    Public Shared Widening Operator CType(ByVal obj As VB6Form) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Form)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Form
        Return VB6Variant.ConvertToType(Of VB6Form)(var)
    End Operator
#End Region

#Region "IVB6ControlContainer Events"
    ''' <summary>
    ''' Invalidates the control container unless _ignoreInvalidate is True
    ''' </summary>
    Private Sub InvalidateMe() Implements IVB6ControlContainer.Invalidate
        If Not _ignoreInvalidate Then Me.Invalidate()
    End Sub

    Friend Function FromPixelsX(ByVal x As Int32, Optional ByVal isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Dim result As Single = x * _ratioX
        If Not isSize Then result += ScaleLeft
        Return result
    End Function

    Friend Function FromPixelsY(ByVal y As Int32, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        If Not isSize And Not ignoreMenu Then
            y -= VB6Utils.GetMainMenuHeight(Me)
        End If
        Dim result As Single = y * _ratioY
        If Not isSize Then result += ScaleTop
        Return result
    End Function

    ''' <summary>
    ''' Example: with ScaleLeft 100 and ratio 15, x = 1600 gives (1600 - 100) / 15 = 100 px, and
    ''' FromPixelsX(100) gives 1600 back. isSize skips the origin so widths convert without it. CInt
    ''' rounds to the nearest integer, halves to even.
    ''' </summary>
    Friend Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Int32 Implements IVB6ControlContainer.ToPixelsX
        If Not isSize Then x -= ScaleLeft
        Return CInt(x / _ratioX)
    End Function

    ''' <summary>
    ''' Y also adds the menu height unless isSize or ignoreMenu is set. With ScaleTop 0, ratio 15
    ''' and a 20 px menu, y = 300 gives 20 + 20 = 40 px. FromPixelsY removes the menu first, so the
    ''' round trip holds.
    ''' </summary>
    Friend Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Int32 Implements IVB6ControlContainer.ToPixelsY
        If Not isSize Then y -= ScaleTop
        Dim result As Int32 = CInt(y / _ratioY)
        If Not isSize AndAlso Not ignoreMenu Then result += VB6Utils.GetMainMenuHeight(Me)
        Return result
    End Function

#End Region


#Region "OnXxxx events"
    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        MyBase.OnActivated(e)
        ' Nothing is raised during initialization, while a VB message box is up, or for
        ' activations caused by this form's own Activate/Deactivate handlers.
        If Not IsDesignMode AndAlso Not ObjectIsInitializing AndAlso Not VB6Support.IsMsgBoxActive _
            AndAlso Not _ignoreActivateAndDeactivate Then
            ' HasBeenActivated and the Load call happen even when the Activate event is suppressed
            ' below, so Load always precedes the first Activate.
            HasBeenActivated = True
            ' make sure the Load event has fired
            PerformLoad()
            ' A suppression set by WM_ACTIVATE for a form that was reactivated is consumed by
            ' exactly one activation.
            If _ignoreActivate Then
                _ignoreActivate = False
                Exit Sub
            End If
            DispatchActivateDeactivate("Activate")
            ' Stays True until an Activate event really fires; suppressed activations leave it
            ' unchanged.
            _isFirstActivateEvent = False
            ' fire GotFocus only after Activate
            If Not VB6Utils.HasFocusableChildControls(Me) Then
                VB6Utils.DispatchEvent(Me, "GotFocus")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overrides the MyBase.OnClosed method to dispose of modal forms so that all the
    ''' resources are released correctly. This method also resets the foreground of 
    ''' the owner form if it is a modal child and ResetForegroundParentForm is True
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As EventArgs)
        MyBase.OnClosed(e)

        ' dispose the form only if modal or MDI child
        If Not Me.IsDisposed Then
            ' The framework does not dispose a form shown with ShowDialog when it closes. This
            ' disposes such forms, and MDI children, unless AutoDisposeModalForm is False. In that
            ' case Show can reshow the form, rebuilding it through HasBeenClosed.
            If Me.Modal OrElse Me.IsMdiChild Then
                SetOwnerAsForegroundIfModal()
                If AutoDisposeModalForm Then MyBase.Dispose()
            End If
        End If

        ' notify the VB6HiddenStartupForm that a disposable form was closed
        ' (the hidden form should Application.Exit() if it is the only disposable form open)
        VB6HiddenStartupForm.NotifyFormClosed(Me)
    End Sub

    Protected Overrides Sub OnDeactivate(ByVal e As EventArgs)
        MyBase.OnDeactivate(e)
        If Not IsDesignMode AndAlso Not VB6Support.IsMsgBoxActive _
            AndAlso Not _ignoreActivateAndDeactivate Then
            ' Set by WM_CLOSE and by a zero-lParam WM_ACTIVATE. It swallows exactly one Deactivate
            ' together with its LostFocus.
            If _ignoreDeactivate Then
                _ignoreDeactivate = False
                Exit Sub
            End If
            ' fire LostFocus only before Deactivate
            If Not VB6Utils.HasFocusableChildControls(Me) Then
                VB6Utils.DispatchEvent(Me, "LostFocus")
            End If
            DispatchActivateDeactivate("Deactivate")
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, VB6Utils.CreateDragEventArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' The form is removed from its owner before the base raises FormClosed, so handlers
        ' already see it detached.
        If Owner IsNot Nothing Then Owner.RemoveOwnedForm(Me)
        MyBase.OnFormClosed(e)
        HasBeenClosed = True
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Set on every path, including the Hide and Alt+F4 cancellations below.
        OnFormClosingExecuted = True
        ' special case, for internal use only
        If FormIsHiding Then
            ' Hide sets FormIsHiding before hiding. A closing request produced while it is set is
            ' cancelled once here, so the form is only hidden and neither QueryUnload nor Unload
            ' fires. Only this line or Show clears the flag.
            FormIsHiding = False
            e.Cancel = True
            Exit Sub
        End If

        ' the user pressed ALT+F4
        If e.CloseReason = CloseReason.UserClosing AndAlso _
            Control.ModifierKeys = Keys.Alt AndAlso APIWrappers.GetF4KeyState() AndAlso _
            (Not ControlBox OrElse MyBase.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None) Then
            ' do not unload the form if it has no control box or no border
            e.Cancel = True
            ' Alt+F4 on a form with no control box or no border is cancelled. The base handler
            ' still runs, so FormClosing subscribers see the cancelled args. FormIsUnloading is
            ' not touched.
            MyBase.OnFormClosing(e)
            Exit Sub
        End If


        Dim Reason As VBRUN.QueryUnloadConstants
        ' An MDI child closed because its parent is closing gets no events here. The parent's own
        ' pass further below sends children QueryUnload and Unload. FormIsUnloading likewise turns
        ' a nested entry, such as Close called from an Unload handler, into a no-op that leaves
        ' e.Cancel as it arrived.
        If IsMdiChild AndAlso (e.CloseReason = CloseReason.MdiFormClosing _
            OrElse (VB6MdiForm.Instance IsNot Nothing AndAlso VB6MdiForm.Instance.FormIsUnloading)) Then
            ' we must break all possible endless loops (typically when application is being closed)
        ElseIf FormIsUnloading Then
            ' do nothing.
        Else
            ' remember that this form is being unloaded
            FormIsUnloading = True

            Select Case e.CloseReason
                Case CloseReason.None
                    Reason = VBRUN.QueryUnloadConstants.vbFormCode
                Case CloseReason.WindowsShutDown
                    Reason = VBRUN.QueryUnloadConstants.vbAppWindows
                Case CloseReason.MdiFormClosing
                    Reason = VBRUN.QueryUnloadConstants.vbFormMDIForm
                Case CloseReason.UserClosing
                    Reason = VBRUN.QueryUnloadConstants.vbFormControlMenu
                Case CloseReason.TaskManagerClosing
                    Reason = VBRUN.QueryUnloadConstants.vbAppTaskManager
                Case CloseReason.FormOwnerClosing
                    ' this actually means that the parent form is closing
                    Reason = VBRUN.QueryUnloadConstants.vbFormOwner
                Case CloseReason.ApplicationExitCall
                    ' Application.Exit is reported as vbFormControlMenu. It also sets the shared
                    ' ApplicationIsExiting, which skips QueryUnload and Unload below and makes
                    ' EventsAreDisabled True. The Finally block clears it, so it holds only while
                    ' this one form closes.
                    Reason = VBRUN.QueryUnloadConstants.vbFormControlMenu
                    ' remember that the app is exiting (an MDI child sees this state)
                    ApplicationIsExiting = True
            End Select

            ' unload the form when a previous call set FormClosingStatus property to ClosingByCode
            If FormCloseStatus = FormClosingStatus.ClosingByCode Then Reason = VBRUN.QueryUnloadConstants.vbFormCode

            ' Reset before any handler runs, so a later WM_CLOSE or Close can mark the form again.
            FormCloseStatus = FormClosingStatus.NonClosing

            ' Follows the VB convention. The value is -1 when a FormClosing subscriber cancelled,
            ' and any non-zero value a handler writes back into args(0) cancels.
            Dim cancelFlag As Short = 0

            Try
                MyBase.OnFormClosing(e)

                ' check whether the form's Closing event has been cancelled or not
                cancelFlag = CShort(If(e.Cancel, -1, 0))

                If Not ApplicationIsExiting Then
                    ' fire QueryUnload event and exit if it was cancelled
                    Dim args() As Object = {cancelFlag, CShort(Reason)}
                    VB6Utils.DispatchEvent(Me, "QueryUnload", args)
                    ' A QueryUnload handler that sets Cancel to 0 cannot undo a cancellation made
                    ' by FormClosing subscribers. e.Cancel stays True, and the Finally block
                    ' leaves FormIsUnloaded False.
                    cancelFlag = CType(args(0), Short)

                    If cancelFlag = 0 Then
                        ' QueryUnload has not been canceled
                        If TypeOf Me Is VB6MdiForm Then
                            ' MDI children receive vbFormMDIForm;
                            ' first fire the QueryUnload event for children; it halts at first blocker
                            For Each frm As Form In MdiChildren
                                ' Children get QueryUnload in list order with vbFormMDIForm. The
                                ' first one that cancels stops the loop, and the Exit Sub still
                                ' runs the Finally block, which cancels the parent's close.
                                ' Children earlier in the list have seen QueryUnload but not
                                ' Unload.
                                Dim vb6Child As VB6Form = TryCast(frm, VB6Form)
                                If vb6Child IsNot Nothing Then
                                    args = {cancelFlag, CShort(VBRUN.QueryUnloadConstants.vbFormMDIForm)}
                                    VB6Utils.DispatchEvent(vb6Child, "QueryUnload", args)
                                    cancelFlag = CType(args(0), Short)
                                    If cancelFlag <> 0 Then Exit Sub
                                End If
                            Next

                            ' if we're here there are no blocking MDIChildren but we still need 
                            ' to fire the Unload event for children
                            For Each frm As Form In MdiChildren
                                ' Each child gets Unload and is closed right after it. If a later
                                ' child cancels, the ones already closed stay closed while the
                                ' parent stays open.
                                Dim vb6Child As VB6Form = TryCast(frm, VB6Form)
                                If vb6Child IsNot Nothing Then
                                    args = {cancelFlag}
                                    VB6Utils.DispatchEvent(vb6Child, "Unload", args)
                                    cancelFlag = CType(args(0), Short)
                                    If cancelFlag <> 0 Then Exit Sub
                                    ' close the form once the Unload event has fired
                                    vb6Child.Close()
                                End If
                            Next
                        End If

                        ' fire the Unload event for this form
                        args = {cancelFlag}
                        ' The parent's own Unload fires last, after all its children have been
                        ' closed.
                        VB6Utils.DispatchEvent(Me, "Unload", args)
                        cancelFlag = CType(args(0), Short)
                    End If
                End If
            Finally
                ' Any non-zero Short counts as True. FormIsUnloaded is set only when nothing
                ' cancelled. FormIsUnloading and ApplicationIsExiting are cleared on every exit,
                ' including an exception thrown by a handler.
                If cancelFlag Then
                    ' in both situations ensure that the Closing event is honored
                    e.Cancel = True
                Else
                    FormIsUnloaded = Not e.Cancel
                End If

                FormIsUnloading = False
                ApplicationIsExiting = False
            End Try
        End If
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, 0) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        PerformLoad()
        ' A Load handler may unload the form; centring is then skipped.
        If FormIsUnavailable Then Exit Sub

        If Me.StartPosition = FormStartPosition.CenterScreen Then
            CenterToScreen()
        ElseIf MyBase.StartPosition = FormStartPosition.CenterParent AndAlso Owner IsNot Nothing Then
            CenterToParent()
        End If
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6Utils.DispatchEvent(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6Utils.DispatchEvent(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        VB6Utils.NotifyMouseLeave(Me)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If IgnoreNextPaintEvent Then
            ' this is necessary when an explorer window has gotten the focus
            IgnoreNextPaintEvent = False
            Exit Sub
        End If

        ' When an AutoRedraw buffer exists, its content becomes the surface. Otherwise the Picture
        ' is drawn by hand only for layout None, placed below the main menu; other layouts are
        ' painted by the base background.
        If AutoRedrawGraphics IsNot Nothing Then
            ' copy the internal surface and consider it as painted
            RenderAutoRedrawGraphics(e.Graphics)

        ElseIf Me.Picture IsNot Nothing AndAlso MyBase.BackgroundImageLayout = ImageLayout.None Then
            ' redraw this form surface with the picture, below the main menu
            e.Graphics.DrawImage(Me.Picture, 0, VB6Utils.GetMainMenuHeight(Me), Picture.Width, Picture.Height)
        End If

        ' AutoRedraw forms never raise Paint; their drawing lives in the buffer.
        If Not AutoRedraw Then
            ' Drawing methods called from the Paint handler end in InvalidateMe. Without
            ' _ignoreInvalidate, each of them would queue another Paint and the form would repaint
            ' endlessly.
            Try
                ' give programmer the opportunity to draw on the surface
                _ignoreInvalidate = True
                ' use the double buffer when the form is double buffered
                _useDoubleBufferGraphics = Me.DoubleBuffered

                VB6Utils.DispatchEvent(Me, "Paint")
                ' Read by the Picture setter to skip an extra Invalidate when a Paint already ran
                ' during the change.
                _paintEventFired = True
            Finally
                ' A double buffer exists only if the Paint handler drew on a DoubleBuffered form.
                ' It is rendered and dropped every time, so each Paint starts again from BackColor
                ' and Picture.
                If _doubleBufferGraphics IsNot Nothing Then
                    ' render the internal surface
                    _doubleBufferGraphics.Render(e.Graphics)
                    If _doubleBufferGraphics.Graphics IsNot Nothing Then _doubleBufferGraphics.Graphics.Dispose()
                    Functions.DisposeClear(_doubleBufferGraphics)
                End If
                _useDoubleBufferGraphics = False
                _ignoreInvalidate = False
            End Try

        End If
        ' this is necessary to render lightweight controls after a cls
        VB6Utils.RefreshLightweightControls(Me, e.Graphics)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
        ' The shared flag is cleared by the first form whose accelerator state differs from
        ' ShowAccelerators. Forms that already match leave it set.
        If s_AcceleratorsNeedRefresh AndAlso (ShowAccelerators Xor APIWrappers.AcceleratorsAreVisible(Me.Handle)) Then
            ' ShowAccelerators has been modified
            ' so we must reset system keyboard state accordingly
            s_AcceleratorsNeedRefresh = False
            APIWrappers.ShowAccelerators(Me.Handle, ShowAccelerators)
            s_AcceleratorsNeedRefresh = False
        End If
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        If FormIsUnavailable Then Exit Sub

        If ObjectIsInitializing AndAlso ScaleMode = VBRUN.ScaleModeConstants.vbUser Then
            ' restore correct scale values (the underlying framework can sometimes
            ' change them, see bug #1329)
            ScaleWidth = _saveScaleWidth
            ScaleHeight = _saveScaleHeight
        End If
        ' Resize is raised only while the form is visible; OnShown raises it once more on first
        ' display.
        If Me.Visible Then VB6Utils.DispatchEvent(Me, "Resize")

        ' Runs on every resize, so the Picture and any saved drawing are redrawn at the new size.
        RenderPicture()
    End Sub

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        VB6Utils.DispatchEvent(Me, "Resize")
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        ' only set in runtime mode
        If Not IsDesignMode AndAlso _isWindowStatePending Then
            _isWindowStatePending = False
            ' Applied on the first VisibleChanged. ObjectIsInitializing is False by then, so the
            ' base window state is set.
            WindowState = _windowState
        End If
    End Sub
#End Region

#End Region

End Class
