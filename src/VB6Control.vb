Imports System.ComponentModel
Imports System.Windows.Forms

Imports VBLibrary.Events
Imports VBLibrary.VBRUN

''' <summary>Classe base para todos os controles migrados do VB6.</summary>
<ToolboxItem(False)>
Public Class VB6Control
    Inherits UserControl
    Implements IVB6Control, IClassicDragDrop

    Public Sub New()
        ' The overridden ForeColor reads only the private field, which would otherwise start as
        ' Color.Empty. Copying the base value here seeds it with the inherited colour.
        ForeColor = MyBase.ForeColor
    End Sub

#Region "Eventos"
    ''' <summary>
    ''' These events shadow the .NET ones with legacy signatures. Handlers attached through a
    ''' Control or UserControl reference still get the standard events, not these.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler
    Public Event DblClick As VB6EventHandler
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event Validate As VB6CancelEventHandler
#End Region

#Region "Propriedades não suportadas"
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property [Object] As Object
        Get
            ' Always returns the control itself. No separate underlying object exists behind it.
            Return Me
        End Get
    End Property
#End Region

#Region "Propriedades"
    ''' <summary>Retorna/define a propriedade Container de um controle.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            ' Shadows Component.Container. Code that sees this object as a Component or IComponent
            ' still gets the designer container.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>Retorna/define a imagem mostrada como ícone quando o controle é arrastado. O valor é um objeto Picture.</summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    <Category("DragDrop")>
    <DefaultValue(GetType(Drawing.Icon), Nothing)>
    Public Property DragIcon As Drawing.Bitmap Implements IClassicDragDrop.DragIcon

    ''' <summary>Retorna/define um valor que determina se o controle inicia automaticamente uma operação de arrastar e soltar.</summary>
    <Category("DragDrop")>
    <DefaultValue(DragModeConstants.vbManual)>
    Public Property DragMode As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(value As DragModeConstants)
            ' This setter never assigns _dragMode itself. The current field and the MouseMove
            ' handler for automatic dragging are both handed to the helper.
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    ''' <summary>
    ''' The initial value matches the DefaultValue attribute, so the designer does not serialize the
    ''' manual mode.
    ''' </summary>
    Private _dragMode As DragModeConstants = DragModeConstants.vbManual

    ''' <summary>Retorna/define o estilo negrito de um objeto Font.</summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontBold As Boolean
        Get
            Return Font.Bold
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Bold, value)
        End Set
    End Property

    ''' <summary>Retorna/define o estilo itálico de um objeto Font.</summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontItalic As Boolean
        Get
            Return Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Italic, value)
        End Set
    End Property

    ''' <summary>Retorna/define o estilo tachado de um objeto Font.</summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontStrikethru As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Strikeout, value)
        End Set
    End Property

    ''' <summary>Retorna/define um objeto Font.</summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontName As String
        Get
            Return Font.Name
        End Get
        Set(value As String)
            ' Skipping an equal value avoids replacing Font with a new instance. Each replacement
            ' raises FontChanged and can trigger relayout.
            If value <> FontName Then
                Font = New Drawing.Font(value, Font.Size, Font.Style)
            End If
        End Set
    End Property

    ''' <summary>Retorna/define um objeto Font.</summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontSize As Single
        Get
            Return Font.Size
        End Get
        Set(value As Single)
            ' Single comparison, so a size that differs only by rounding still creates a new Font.
            ' Size and style are copied from the current font.
            If value <> FontSize Then
                Font = New Drawing.Font(Font.Name, value, Font.Style)
            End If
        End Set
    End Property

    ''' <summary>Retorna/define o estilo sublinhado de um objeto Font.</summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontUnderline As Boolean
        Get
            Return Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Underline, value)
        End Set
    End Property

    ''' <summary>Retorna/define a cor de primeiro plano usada para exibir saídas gráficas e texto em um objeto.</summary>
    Public Overrides Property ForeColor As Drawing.Color
        Get
            Return _ForeColor
        End Get
        Set(value As Drawing.Color)
            _ForeColor = value
            MyBase.ForeColor = value
        End Set
    End Property
    Private _ForeColor As Drawing.Color

    ''' <summary>Retorna ou define um número de identificação de contexto para um <see cref="VB6Control"/> ou <see cref="VB6Form"/> utilizado com um arquivo de ajuda.</summary>
    <Localizable(True)>
    <Category("Help")>
    <DefaultValue(0)>
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(value As Integer)
            _HelpContextID = value
        End Set
    End Property
    Private _HelpContextID As Integer

    ''' <summary>Retorna o handle de uma janela.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>Retorna/define a altura de um formulário ou controle.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Height As Single Implements IVB6Control.Height
        Get
            ' Height, Left, Top and Width shadow the base pixel properties instead of overriding
            ' them. Code holding this object as a Control reads and writes the base values, not
            ' the ones the helpers return.
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    ''' <summary>Retorna/Define a coordenada X de um <see cref="VB6Control"/> ou <see cref="VB6Form"/>.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Left As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    ''' <summary>Retorna o índice de um controle no conjunto de controles que compartilham o mesmo nome na coleção <see cref="Controls"/>.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            ' The index comes from the helper, not from a stored field. It reflects the control's
            ' current place among controls with the same name.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>Retorna/define um ícone personalizado para o mouse, quando o valor da propriedade MousePointer for 99.
    ''' Para definir um ícone a partir do código, use a função <see cref="VB6.LoadPicture(String)"/>.</summary>
    ''' <remarks>Apesar de VB.NET suportar apenas imagens BMP, GIF, JPEG e PNG para curssores, essa propriedade também trata formatos ICO e WMF.</remarks>
    <Browsable(False)>
    <DefaultValue(GetType(Drawing.Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    Public Shadows Property MouseIcon As Drawing.Icon
        Get
            Return _mouseIcon
        End Get
        Set(value As Drawing.Icon)
            ' Atualiza o cursor antes de atribuir a variável _mouseIcon
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            ' The field is set only after SetMouseCursor returns. If that call throws, the field
            ' still holds the icon the current cursor was built from.
            _mouseIcon = value
        End Set
    End Property
    Private _mouseIcon As Drawing.Icon

    ''' <summary>Retorna/define o tipo de ponteiro do mouse que é exibido quando o mouse move sobre a área gráfica de um objeto em tempo de execução.</summary>
    <Browsable(False)>
    <DefaultValue(MousePointerConstants.vbDefault)>
    Public Shadows Property MousePointer As MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(value As MousePointerConstants)
            ' Atualiza o cursor antes de atribuir a variável _mousePointer
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            ' The field is set only after SetMouseCursor returns. If that call throws, the field
            ' still matches the cursor that is actually shown.
            _mousePointer = value
        End Set
    End Property
    Private _mousePointer As MousePointerConstants

    ''' <summary>Retorna ou define um valor que determina se um controle também reconhece ou não um evento <see cref="DragDrop"/>, e como.</summary>
    ''' <remarks>O valor de retorno indica o estado do controle e, ao mesmo tempo, a origem do objeto arrastado ou a origem de dados.
    ''' O estado pode ser um dos valores .NET <see cref="DragEventArgs"/> conforme mostrado no 
    ''' <seealso href="http://msdn.microsoft.com/pt-br/library/system.windows.forms.controlstates(VS.80).aspx">System.Windows.Forms.DragEventArgs</seealso>.
    ''' A origem é indicada por um dos valores <see cref="DataFormats"/>.</remarks>
    <Category("Behavior")>
    <DefaultValue(OLEDropConstants.vbOLEDropNone)>
    <Localizable(True)>
    Public Property OLEDropMode As OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(value As OLEDropConstants)
            _oleDropMode = value
            ' Windows Forms raises drag events only while AllowDrop is True. Any mode other than
            ' vbOLEDropNone therefore turns on the OnDrag overrides below.
            Me.AllowDrop = value <> OLEDropConstants.vbOLEDropNone
        End Set
    End Property
    Private _oleDropMode As OLEDropConstants

    '<summary>Retorna o pai de um controle.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>Retorna ou define o texto que aparece como descrição em um controle, quando o usuário posiciona o ponteiro do mouse sobre o controle por um tempo curto.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    ''' <summary>Retorna/Define a coordenada Y de um <see cref="VB6Control"/> ou <see cref="VB6Form"/>.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Top As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    ''' <summary>Retorna ou define um número de identificação de contexto para um <see cref="VB6Control"/> ou <see cref="VB6Form"/> utilizado para a Ajuda O Que É Isso?</summary>
    <Category("Help")>
    <Localizable(True)>
    <DefaultValue(0)>
    Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property
    Private _WhatsThisHelpID As Integer

    '<summary>Retorna/define a largura de um formulário ou controle.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Width As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

    ''' <summary>Obtém ou define o nome do controle.</summary>
    Public Shadows Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property
#End Region

#Region "Métodos"
    ''' <summary>
    ''' Hooked up through SetDragMode only for automatic drag mode. No drag source data is passed.
    ''' </summary>
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>Inicia, termina ou cancela uma operação de arrastar.</summary>
    Public Sub Drag(Optional action As DragConstants = DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>Move e redimensiona o controle.</summary>
    Public Shadows Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue) Implements IVB6Control.Move
        ' Single.MinValue marks an omitted argument. A caller passing that value explicitly cannot
        ' be told apart from one that left the argument out.
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    ''' <summary>Inicia uma operação OLE de arrastar e soltar.</summary>
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        ' The base call comes first, so handlers of the .NET event run before the legacy event is
        ' dispatched. The other On overrides here keep the same order.
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries only EventArgs, with no data or effect. A fresh DragEventArgs is built
        ' so the leave notification goes through the same OLEDragOver path as enter and over.
        Dim args As DragEventArgs = VB6Utils.CreateDragEventArgs()
        VB6Utils.DispatchOLEDragOverEvent(Me, args, DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' The base handler, and so the .NET HelpRequested event, runs only when ShowHelp returns
        ' False. When legacy help was shown, the standard event is suppressed.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' The event is raised by name rather than with RaiseEvent, so this string must stay in
        ' step with the Click declaration. DblClick, MouseDown, MouseMove, MouseUp, KeyDown and
        ' KeyUp below follow the same rule.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>Define o foco no controle especificado.</summary>
    Public Sub SetFocus()
        ' Focus returns whether focus was taken, but that result is dropped. Callers get no
        ' failure signal when the control cannot receive focus.
        Focus()
    End Sub

    ''' <summary>Exibe o tópico Help (.chm ou .hlp) de ajuda O que é isso? ao longo de um item específico.</summary>
    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>Exibe um controle na frente ou atrás em um nível etapa de aparência de superposição bidimensional.</summary>
    ''' <param name="position">Um valor ou constante que determina a posição ordenada do objeto em relação à
    ''' linha impaginada e os outros objetos no mesmo contêiner.</param>
    Public Sub ZOrder(Optional position As Integer = 0) Implements IVB6Control.ZOrder
        ' Position 0 is the default. The value is passed through to the helper unchanged.
        VB6Utils.ZOrder(Me, position)
    End Sub
#End Region
End Class
