' Builds on VB6OptionButton to add data binding through IVB6BoundControl and to re-expose click
' and mouse input as events with VB6-style handler signatures. Input reaches the overridden On*
' methods. Each one runs the base handler and then raises the shadowing event by its name string
' through VB6ByrefShortEventDispatcher or VB6SSCheck.DispatchMouseEvent, so those strings must
' match the declared events. For binding, the DataSource and DataMember setters both refresh
' _realDataSource through VB6Utils.SetRealDataSource, and the bound value is the OptionValue
' string, matched without regard to case on write. Threed-only appearance members are stubs whose
' getters return a fixed value and whose setters go to VB6Errors. The picture mask and alignment
' members are translated onto the base image properties.
Option Explicit On
Option Strict On

Imports VBLibrary.Events

''' <summary>
''' Emula o controle Threed.SSOption
''' </summary>
<System.ComponentModel.ToolboxItem(False)>
<System.ComponentModel.DefaultEvent("Click")>
<VB6Object("Threed.SSOption", IgnoreMembers:="MouseIcon|Picture.+|OptionBtnGraphics", DefaultMember:="Value", DefaultPropertyValues:="TabStop=True,BackColor=&H8000000F,ForeColor=&H80000012")>
Public Class VB6SSOption
    Inherits VB6OptionButton
    Implements IVB6BoundControl

    ''' <summary>
    ''' Shadows the base Click so that handlers take a ByRef Short. OnClickEvent raises it by
    ''' passing the string "Click" to VB6ByrefShortEventDispatcher.Raise, so the event name and that
    ''' string must stay in step.
    ''' </summary>
    Public Shadows Event Click As VB6ByrefShortEventHandler

    <System.Obsolete("The DblClick event isn't supported and never fires for this control.")>
    Public Event DblClick As VB6ByrefShortEventHandler

    ''' <summary>
    ''' The mouse events shadow the base declarations with VB6 handler types. The On* overrides
    ''' below pass these exact names to VB6SSCheck.DispatchMouseEvent, with WinForms MouseLeave
    ''' surfaced as MouseExit.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseEnter As VB6ByValMouseEventHandler
    ''' <summary>
    ''' Declared without Shadows, unlike its neighbours. It is the name that OnMouseLeave
    ''' dispatches.
    ''' </summary>
    Public Event MouseExit As VB6ByValMouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler

    ' dispara o evento Click e roteia o evento corretamente
    Protected Overrides Sub OnClickEvent()
        ' VB6 represents True as -1, so a selected button passes -1 and an unselected one passes
        ' 0. The value is converted to Short to fit the ByRef Short handler of the shadowing Click
        ' event.
        VB6ByrefShortEventDispatcher.Raise(Me, "Click", CShort(If(Value, -1, 0)))
    End Sub

    ' permite que OnMouse* no mapa pai para um evento Mouse* emulado
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The order is flag, then base handler, then dispatch: IgnoreThisEvent names the event
        ' before the base call handles the input, and the shadowing event is raised only after it.
        ' False is the flag passed for down, move and up, while True is passed for enter and exit,
        ' matching the two handler types declared above.
        VB6Utils.IgnoreThisEvent = "MouseDown"
        MyBase.OnMouseDown(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        ' Enter and leave do not set IgnoreThisEvent. They call the base first and then dispatch
        ' with True, the flag used with the ByVal handler type.
        MyBase.OnMouseEnter(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Same three-step order as OnMouseDown.
        VB6Utils.IgnoreThisEvent = "MouseMove"
        MyBase.OnMouseMove(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Same three-step order as OnMouseDown.
        VB6Utils.IgnoreThisEvent = "MouseUp"
        MyBase.OnMouseUp(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
    End Sub

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property ActiveColors() As Boolean
        Get
            ' The constant returned here must equal the one given to CheckSupportedValue, since
            ' False is both the reported value and the value each assignment is compared with.
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, NameOf(ActiveColors))
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Alignment() As Threed.Constants_AlignTo
        Get
            ' Both directions are plain enum casts, so a Threed alignment maps to whichever
            ' VBRUN.AlignmentConstants member has the same underlying number, and back again. No
            ' range check is made here.
            Return CType(MyBase.Alignment, Threed.Constants_AlignTo)
        End Get
        Set(value As Threed.Constants_AlignTo)
            MyBase.Alignment = CType(value, VBRUN.AlignmentConstants)
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property BackStyle() As Threed.Constants_BackStyle
        Get
            ' Same stub pattern: ssOpaque is both what is reported and the value assignments are
            ' checked against.
            Return Threed.Constants_BackStyle.ssOpaque
        End Get
        Set(ByVal value As Threed.Constants_BackStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_BackStyle.ssOpaque, NameOf(BackStyle))
        End Set
    End Property

    ''' <summary>
    ''' Reachable only through IVB6BoundControl, so only code holding the control as that interface
    ''' reads or writes the bound value. On write, the incoming value is normalized with
    ''' Functions.FixNullString and compared with OptionValue ignoring case. For example, with
    ''' OptionValue "Yes", writing "yes" selects the button (Compare returns 0) and writing "No"
    ''' clears it.
    ''' </summary>
    Private Property IVB6BoundControl_BoundValue() As Object _
    Implements IVB6BoundControl.BoundValue
        Get
            'verifica se está ativado
            If Value Then
                ' When selected, the bound value is OptionValue. Assigning to the property name
                ' has the same effect as returning it.
                IVB6BoundControl_BoundValue = OptionValue
            Else
                ' When not selected, the getter yields a new Exception object rather than a
                ' string, which no string OptionValue can equal, not even an empty one.
                Return New Exception
            End If
        End Get
        Set(ByVal value As Object)
            'atribui o valor ao campo
            Me.Value = String.Compare(Functions.FixNullString(value), OptionValue, True) = 0
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property CaptionStyle() As Threed.Constants_CaptionStyle
        Get
            Return Threed.Constants_CaptionStyle.ssStandard
        End Get
        Set(ByVal value As Threed.Constants_CaptionStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_CaptionStyle.ssStandard, NameOf(CaptionStyle))
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property DataBindings() As VB6DataBindings
        Get
            ' Reports Nothing, and Nothing is also the value assignments are compared against, so
            ' only assigning Nothing matches what is reported.
            Return Nothing
        End Get
        Set(ByVal value As VB6DataBindings)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, NameOf(DataBindings))
        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented flag required by IVB6BoundControl. Nothing in this class sets it, so it
    ''' changes only when another caller assigns it.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean _
    Implements IVB6BoundControl.DataChanged

    ''' <summary>
    ''' The name is stored before VB6Utils.SetDataField is called. That helper receives only the
    ''' control, so any field name it uses comes from the control's state, which must already hold
    ''' the new value.
    ''' </summary>
    <System.ComponentModel.Category("Data")> _
    <ComponentModel.DefaultValue("")> _
    Public Overloads Property DataField() As String _
    Implements IVB6BoundControl.DataField
        Get
            Return _dataField
        End Get
        Set(ByVal Value As String)
            _dataField = VB6Support.FixNullString0(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty string, matching the DefaultValue attribute, so the designer does not
    ''' serialize an unchanged field name.
    ''' </summary>
    Private _dataField As String = ""

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property DataFormat() As VB6StdDataFormat _
    Implements IVB6BoundControl.DataFormat
        Get
            ' Created lazily, so the getter never returns Nothing. Assigning Nothing just makes
            ' the next read build a fresh default format object.
            If _dataFormat Is Nothing Then _dataFormat = New VB6StdDataFormat
            Return _dataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            _dataFormat = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DefaultValue("")> _
    Public Overloads Property DataFormatValues() As String _
    Implements IVB6BoundControl.DataFormatValues
        Get
            Return _dataFormatValues
        End Get
        Set(ByVal Value As String)
            ' Stores what SetDataFormatValues returns rather than the raw argument, so the getter
            ' can return a different string from the one assigned.
            _dataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
        End Set
    End Property

    Private _dataFormatValues As String = ""
    ''' <summary>
    ''' Left as Nothing until DataFormat is first read or assigned.
    ''' </summary>
    Private _dataFormat As VB6StdDataFormat

    <System.ComponentModel.Category("Data")> _
    <ComponentModel.DefaultValue("")> _
    Public Overloads Property DataMember() As String _
    Implements IVB6BoundControl.DataMember
        Get
            Return _dataMember
        End Get
        Set(ByVal Value As String)
            'define o valor de DataMember
            _dataMember = VB6Support.FixNullString0(Value)
            'se necessário, configurar
            'RealDataSource para permitir ver se ocorreu alguma alteração
            VB6Utils.SetRealDataSource(Me, _realDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property

    Private _dataMember As String = ""

    <System.ComponentModel.Category("Data")> _
    <System.ComponentModel.DefaultValue(GetType(Object), Nothing)> _
    <System.ComponentModel.Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.TypeConverter(GetType(DataSourceConverter))> _
    Public Overloads Property DataSource() As Object _
    Implements IVB6BoundControl.DataSource
        Get
            Return _dataSource
        End Get
        Set(ByVal Value As Object)
            'define o valor de DataSource
            _dataSource = Value
            'se necessário, configurar
            'RealDataSource para permitir ver se ocorreu alguma alteração
            VB6Utils.SetRealDataSource(Me, _realDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property

    ''' <summary>
    ''' Holds whatever object was assigned, with no type check here. The editor and converter
    ''' attributes on DataSource only shape design-time editing.
    ''' </summary>
    Private _dataSource As Object

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property Font3D() As Threed.Constants_Font3D
        Get
            Return Threed.Constants_Font3D.ssNoneFont3D
        End Get
        Set(ByVal value As Threed.Constants_Font3D)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_Font3D.ssNoneFont3D, NameOf(Font3D))
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until OptionValue is first assigned, even though that property's DefaultValue
    ''' attribute is an empty string. The setter normalizes values through Functions.FixNullString.
    ''' </summary>
    Private _optionValue As String

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property MarqueeDelay() As Short
        Get
            ' Unlike the properties checked with CheckSupportedValue, every assignment here goes
            ' to VB6Errors.UnsupportedMember, even an assignment of 120. Only the getter's fixed
            ' value is usable.
            Return 120
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, NameOf(MarqueeDelay))
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property MarqueeDirection() As Threed.Constants_MarqueeDirection
        Get
            ' Same pattern as MarqueeDelay: a fixed getter and an unconditional UnsupportedMember
            ' call on set.
            Return Threed.Constants_MarqueeDirection.ssMDRightToLeft
        End Get
        Set(ByVal value As Threed.Constants_MarqueeDirection)
            VB6Errors.UnsupportedMember(Me, NameOf(MarqueeDirection))
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property MarqueeScrollAmount() As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, NameOf(MarqueeScrollAmount))
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property MarqueeStyle() As Threed.Constants_MarqueeStyle
        Get
            ' Uses CheckSupportedValue, so assigning ssNoneMarquee is compared as the permitted
            ' value. The other marquee setters send every assignment to UnsupportedMember.
            Return Threed.Constants_MarqueeStyle.ssNoneMarquee
        End Get
        Set(ByVal value As Threed.Constants_MarqueeStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_MarqueeStyle.ssNoneMarquee, NameOf(MarqueeStyle))
        End Set
    End Property

    ''' <summary>
    ''' Evento não suportado. Sua chamada nunca será disparada.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Obsolete("Evento não suportado. Sua chamada nunca será disparada.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Shadows Event MarqueeCycleBegin As VB6EventHandler


    ''' <summary>
    ''' Evento não suportado. Sua chamada nunca será disparada.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Obsolete("Evento não suportado. Sua chamada nunca será disparada.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Shadows Event MarqueeCycleEnd As VB6EventHandler

    ''' <summary>
    ''' Forwards the path unchanged to APIWrappers.PlayWaveFile, with no null or existence check at
    ''' this level.
    ''' </summary>
    Public Sub PlaySoundFile(ByVal soundFile As String)
        APIWrappers.PlayWaveFile(soundFile)
    End Sub

    ''' <summary>
    ''' Written through VB6Utils.SetRealDataSource from both the DataSource and DataMember setters,
    ''' and exposed to binding code through IVB6BoundControl_RealDataSource.
    ''' </summary>
    Private _realDataSource As IVB6DataSource
    ' a fonte de dados real é necessária para permitir a comparação (a tabela pode ficar desatualizada quando
    ' Propriedades DataSource ou DataMember são alteradas)

    ''' <summary>
    ''' Obtém um link para este objeto
    ''' </summary>
    ''' <remarks></remarks>
    <System.Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")>
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Shadows Property [Object]() As Object
        Get
            ' Returns the control itself, so code that used Object to reach the underlying control
            ' keeps talking to this same instance.
            Return Me
        End Get
    End Property


    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property OptionBtnGraphics() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, NameOf(OptionBtnGraphics))
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property OptionBtnMaskColor() As System.Drawing.Color
        Get
            ' The getter reads the live MaskColor that PictureMaskColor also uses, but the setter
            ' sends every assignment to UnsupportedMember. The colour can therefore change only
            ' through PictureMaskColor or PictureMaskColorSource.
            Return Me.MaskColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            VB6Errors.UnsupportedMember(Me, NameOf(OptionBtnMaskColor))
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property OptionBtnUseMask() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, NameOf(OptionBtnUseMask))
        End Set
    End Property

    <System.ComponentModel.Category("Data")> _
    <ComponentModel.DefaultValue("")> _
    Public Property OptionValue() As String
        Get
            ' Returns Nothing until first set. The bound-value getter returns this string, and the
            ' bound-value setter compares against it.
            Return _optionValue
        End Get
        Set(ByVal Value As String)
            ' implementa a propriedade OptionValue como String
            _optionValue = Functions.FixNullString(Value)
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(GetType(Drawing.Image), Nothing)> _
    <System.ComponentModel.Localizable(True)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Shadows Property Picture() As System.Drawing.Image
        Get
            ' Storage stays in MyBase.Picture. The shadowing property adds the designer,
            ' localization and VB6 binary-format attributes.
            Return MyBase.Picture
        End Get
        Set(ByVal value As System.Drawing.Image)
            MyBase.Picture = value
        End Set
    End Property
    ''' <summary>
    ''' Maps three Threed placements onto ImageAlign. The getter groups the nine ContentAlignment
    ''' values by column: any left one gives ssPALeftOfCaption, any right one gives
    ''' ssPARightOfCaption, and the centre column falls to ssPAJustify. For example, setting
    ''' ssPARightOfCaption stores MiddleRight, which reads back as ssPARightOfCaption.
    ''' </summary>
    Public Property PictureAlignment As Threed.Constants_PictureAlignment
        Set(value As Threed.Constants_PictureAlignment)
            ' A value other than the three listed matches no Case, so ImageAlign is left unchanged
            ' and no error is raised.
            Select Case value
                Case Threed.Constants_PictureAlignment.ssPALeftOfCaption
                    ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
                Case Threed.Constants_PictureAlignment.ssPARightOfCaption
                    ImageAlign = System.Drawing.ContentAlignment.MiddleRight
                Case Threed.Constants_PictureAlignment.ssPAJustify
                    ImageAlign = System.Drawing.ContentAlignment.TopCenter
            End Select
        End Set
        Get
            ' The mapping is many-to-one, so a read followed by a write can move the image.
            ' BottomLeft reads as ssPALeftOfCaption, and writing that back stores MiddleLeft.
            ' MiddleCenter reads as ssPAJustify, although writing ssPAJustify stores TopCenter.
            Select Case ImageAlign
                Case System.Drawing.ContentAlignment.TopLeft, System.Drawing.ContentAlignment.MiddleLeft,
                    System.Drawing.ContentAlignment.BottomLeft
                    Return Threed.Constants_PictureAlignment.ssPALeftOfCaption
                Case System.Drawing.ContentAlignment.TopRight, System.Drawing.ContentAlignment.MiddleRight,
                    System.Drawing.ContentAlignment.BottomRight
                    Return Threed.Constants_PictureAlignment.ssPARightOfCaption
                Case Else
                    Return Threed.Constants_PictureAlignment.ssPAJustify
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureAnimationCount() As Short
        Get
            ' Zero is both the reported count and the value CheckSupportedValue compares
            ' assignments with.
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, NameOf(PictureAnimationCount))
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureAnimationDelay() As Short
        Get
            ' Same pattern as the marquee members: a fixed getter and an unconditional
            ' UnsupportedMember call on set.
            Return 60
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, NameOf(PictureAnimationDelay))
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureAnimationEnabled() As Boolean
        Get
            ' Reports True, but as with the other animation members, every assignment goes to
            ' UnsupportedMember, even an assignment of True.
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.UnsupportedMember(Me, NameOf(PictureAnimationEnabled))
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureFrame() As Short
        Get
            ' Reports frame 1, while every assignment goes to UnsupportedMember.
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, NameOf(PictureFrame))
        End Set
    End Property

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureFrames() As Short
        Get
            ' Unlike PictureFrame, this setter uses CheckSupportedValue with 0, so assigning 0
            ' matches the reported value.
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, NameOf(PictureFrames))
        End Set
    End Property

    ''' <summary>
    ''' Evento não suportado. Sua chamada nunca será disparada.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Obsolete("Evento não suportado. Sua chamada nunca será disparada.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Event PictureFrameChanged As VB6EventHandler

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureMaskColor() As System.Drawing.Color
        Get
            ' PictureMaskColor and PictureMaskColorSource both read and write the same base
            ' MaskColor, so setting either one changes what both return.
            Return MaskColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MaskColor = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureMaskColorSource() As System.Drawing.Color
        Get
            Return MaskColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MaskColor = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureUseMask() As Boolean
        Get
            ' Forwards to the base UseMaskColor. OptionBtnUseMask, by contrast, is a stub fixed at
            ' False.
            Return UseMaskColor
        End Get
        Set(ByVal value As Boolean)
            UseMaskColor = value
        End Set
    End Property

    Private Property IVB6BoundControl_RealDataSource() As IVB6DataSource _
    Implements IVB6BoundControl.RealDataSource
        Get
            ' Plain storage for the interface member, backed by the same field that the data
            ' setters hand to SetRealDataSource.
            Return _realDataSource
        End Get
        Set(ByVal Value As IVB6DataSource)
            _realDataSource = Value
        End Set
    End Property

    ''' <summary>
    ''' Shadows a base member with an untyped store of its own. StringConverter lets the designer
    ''' edit it as text, so a value entered at design time is a string.
    ''' </summary>
    <System.ComponentModel.Category("Misc")> _
    <ComponentModel.DefaultValue(GetType(Object), Nothing)> _
    <System.ComponentModel.TypeConverter(GetType(ComponentModel.StringConverter))> _
    Public Shadows Property TagVariant() As Object
        Get
            Return _TagVariant
        End Get
        Set(ByVal Value As Object)
            _TagVariant = Value
        End Set
    End Property

    Private _TagVariant As Object

    ''' <summary>
    ''' Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property Windowless() As Boolean
        Get
            ' The reported False and the value passed to CheckSupportedValue are kept equal, as in
            ' the other checked stubs.
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, NameOf(Windowless))
        End Set
    End Property


    ''' <summary>
    ''' Widening operators make the conversion implicit in both directions even under Option Strict.
    ''' Both delegate to VB6Variant's generic helpers for this type.
    ''' </summary>
    Public Shared Widening Operator CType(obj As VB6SSOption) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SSOption)(obj)
    End Operator

    ''' <summary>
    ''' The reverse conversion. The result when the variant does not hold a VB6SSOption is decided
    ''' entirely by VB6Variant.ConvertToType.
    ''' </summary>
    Public Shared Widening Operator CType(var As VB6Variant) As VB6SSOption
        Return VB6Variant.ConvertToType(Of VB6SSOption)(var)
    End Operator
End Class
