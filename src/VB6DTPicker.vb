Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.EnterpriseServices
Imports VBLibrary.Events

''' <summary>
''' This wraps DateTimePicker and shadows its events with classic signatures. The Format event
''' is exposed as FormatEvent6 because the class already has a Format property, and
''' TranslateEvents maps the classic name to it.
''' </summary>
<System.ComponentModel.DefaultEvent("CallbackKeyDown"), System.Drawing.ToolboxBitmap(GetType(DateTimePicker)), _
VB6Object("MSComCtl2.DTPicker", DefaultMember:="Value", DefaultPropertyValues:="Format=1", IgnoreMembers:="Appearance|BorderStyle|CurrentDate|Negotiate", TranslateEvents:="Format=FormatEvent6")> _
Public Class VB6DTPicker
    Inherits System.Windows.Forms.DateTimePicker
    Implements IVB6Control
    Implements IVB6BoundControl
    Implements IClassicDragDrop

#Region "Variáveis locais"
    Private _DataChanged As Boolean
    Private _RealDataSource As IVB6DataSource
    Private _dataField As String = "" ' Indica o nome da fonte de dados
    Private _dataFormat As VB6StdDataFormat ' Não suportado
    Private _dataFormatValues As String = "" ' o formato das cadeias de caracteres de Data/Hora 
    Private _dataMember As String = ""
    Private _dataSource As Object ' Indica a tabela a partir da qual os controles obtêm dados
    Private _disableMouseDown As Boolean ' Usado para impedir o acionamento do evento MouseDown
    Private _dragMode As VBRUN.DragModeConstants
    Private _ignoreChangeEvent As Boolean ' determina se o evento Change deve ser ignorado
    Private _mouseIcon As System.Drawing.Icon
    Private _mousePointer As MSComCtl2.MousePointerConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _isDoubleClick As Boolean ' indica uma seqüência de dois cliques
    Private _lastClickTime As DateTime ' último horário de clique
#End Region

#Region "Eventos personalizados"
    ''' <summary>
    ''' O evento de teclas de direção ocorre quando o usuário pressiona
    ''' TAB, SHIFT+TAB, SETA ESQUERDA, SETA DIREITA, SETA PARA CIMA ou SETA PARA BAIXO.
    ''' </summary>
    ''' <remarks>
    ''' Syntax: Sub DTPicker_CallbackKeyDown(KeyCode As Integer, Shift As Integer, KeyString As String, EndDialog As Boolean)
    ''' </remarks>
    <System.Obsolete("O evento CallbackKeyDown não é suportado."), VB6Annotation(WarningID:=VB6WarningID.DTPicker_CallbackKeyDown)> _
    Public Event CallbackKeyDown As VB6CallbackKeyDownEventHandler

    ''' <summary>
    ''' O evento Change ocorre quando o valor do DTPicker é alterado, exemplo, 
    ''' quando o usuário muda a data ou seleciona uma data na barra de calendário.
    ''' </summary>
    Public Shadows Event Change As VB6EventHandler

    ''' <summary>
    ''' O evento Click ocorre quando o usuário pressiona e solta um botão do mouse sobre um objeto.
    ''' </summary>
    ''' <remarks>
    ''' Syntax: [Private] Sub DTPicker_Click()
    ''' </remarks>
    Public Shadows Event Click As VB6EventHandler

    ''' <summary>
    ''' O evento CloseUp ocorre quando o calendário suspenso é fechado
    ''' </summary>
    ''' <remarks>
    ''' Syntax: [Private] Sub DTPicker_CloseUp()
    ''' </remarks>
    Public Event CloseUp As VB6EventHandler

    ''' <summary>
    ''' O evento DblClick ocorre quando o usuário pressiona e solta um botão do mouse e 
    ''' em seguida o pressiona e solta de novo, sobre um objeto.
    ''' </summary>
    ''' <remarks>
    ''' Syntax: [Private] Sub DTPicker_DblClick()
    ''' </remarks>
    Public Shadows Event DblClick As VB6EventHandler

    ''' <summary>
    ''' O evento DragDrop ocorre quando um objeto é arrastado e o botão do mouse é liberado.
    ''' </summary>
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    ''' <summary>
    '''Occurs when a drag-and-drop operation is in progress.
    ''' </summary>
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ''' <summary>
    ''' O evento DropDown ocorre quando o calendário suspenso é exibido
    ''' </summary>
    Public Event DropDown As VB6EventHandler

    ''' <summary>
    ''' Não suportado
    ''' </summary>
    <System.Obsolete("O evento Format não é suportado."), VB6Annotation(WarningID:=VB6WarningID.DTPicker_Format)> _
    Public Event FormatEvent6 As VB6DTPickerFormatEventHandler

    ''' <summary>
    ''' Não suportado
    ''' </summary>
    <System.Obsolete("O evento FormatSize não é suportado."), VB6Annotation(WarningID:=VB6WarningID.DTPicker_FormatSize)> _
    Public Event FormatSize As VB6FormatSizeEventHandler

    ''' <summary>
    ''' Ocorre quando o controle recebe o foco.
    ''' </summary>
    Public Shadows Event GotFocus As VB6EventHandler

    ''' <summary>
    ''' O evento KeyDown ocorre quando o usuário pressiona uma tecla enquanto um objeto tem o foco.
    ''' </summary>
    Public Shadows Event KeyDown As VB6KeyEventHandler

    ''' <summary>
    ''' O evento KeyPress ocorre, ao usuário pressionar e soltar uma tecla ANSI
    ''' enquanto um objeto estiver com o foco.
    ''' </summary>
    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    ''' <summary>
    '''  O evento KeyUp ocorre quando o usuário libera uma tecla enquanto um objeto está com o foco.
    ''' </summary>
    Public Shadows Event KeyUp As VB6KeyEventHandler

    ''' <summary>
    ''' Ocorre quando o controle perde o foco.
    ''' </summary>
    Public Shadows Event LostFocus As VB6EventHandler

    ''' <summary>
    '''  Ocorre quando o usuário pressiona o botão do mouse enquanto um objeto está com o foco.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler

    ''' <summary>
    '''   Ocorre quando o usuário move o mouse.
    ''' </summary>
    Public Shadows Event MouseMove As VB6MouseEventHandler

    ''' <summary>
    '''   Ocorre quando o usuário libera o botão do mouse enquanto um objeto está com o foco.
    ''' </summary>
    Public Shadows Event MouseUp As VB6MouseEventHandler

    ''' <summary>
    '''   Ocorre quando a operação de arrastar-e-soltar é concluída.
    ''' </summary>
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ''' <summary>
    '''   Ocorre quando alguma coisa é arrastada sobre esse controle
    '''    e o botão do mouse é liberado.
    ''' </summary>
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler

    ''' <summary>
    '''   Ocorre quando dados são arrastados sobre o controle.
    ''' </summary>
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler

    ''' <summary>
    '''   Ocorre durante o processamento de uma operação OLEDrag.
    ''' </summary>
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ''' <summary>
    '''   Ocorre sempre que um componente OLE alvo faz uma solicitação de dados que não existem.
    ''' </summary>
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    '''  Ocorre quando uma operação OLEDrag é iniciada em um componente.
    ''' </summary>
    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler

    ''' <summary>
    '''   Ocorre antes de um componente perder o foco.
    ''' </summary>
    Public Shadows Event Validate As VB6CancelEventHandler
#End Region

#Region "Implementação da interface IVB6BoundControl"
    ' BoundValue
    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            ' The bound value follows Checked, so an unchecked box is written back as Nothing.
            If Me.Checked Then
                BoundValue = Me.Value
            Else
                BoundValue = Nothing
            End If
        End Get
        Set(ByVal Value As Object)
            If VB6VariantMethods.IsNull6(Value) Then
                ' A null from the data source only clears Checked. The date already shown
                ' stays.
                Checked = False
            Else
                ' The date is written to the base value directly. As in the Value setter,
                ' _ignoreChangeEvent is set on this path, and DataChanged keeps its prior state.
                Dim wasChanged As Boolean = DataChanged
                Try
                    _ignoreChangeEvent = True
                    Checked = True
                    MyBase.Value = VB6Utils.ValueToBoundProperty(Of DateTime)(Value)
                Finally
                    _ignoreChangeEvent = False
                End Try
                DataChanged = wasChanged
            End If
        End Set
    End Property
#End Region

#Region "Manipuladores de eventos"
    ' BoundPropertyChanged
    Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' This runs on Leave. The bound source is only updated when a real data source has
        ' been resolved, so an unbound picker does nothing here.
        If Not RealDataSource Is Nothing Then
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub


    ' Control_MouseMoveDD
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' This is attached through SetDragMode and hands every mouse move to
        ' CheckAutomaticDrag.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub
#End Region

#Region "Métodos sobrescritos"
    Protected Overrides Sub OnCloseUp(ByVal e As System.EventArgs)
        MyBase.OnCloseUp(e)
        Try
            VB6EventDispatcher.Raise(Me, "CloseUp")
        Finally
            ' This is set in the Finally so it still holds when a CloseUp handler throws.
            ' OnMouseDown swallows the next press once when InvertMouseEventOrder is on,
            ' because OnDropDown has already raised MouseDown in that mode.
            _disableMouseDown = True
        End Try
    End Sub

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
        ' DragLeave carries no DragEventArgs, so a new one is made to send the vbLeave state
        ' through the same OLEDragOver path.
        Dim args As System.Windows.Forms.DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
        MyBase.OnDropDown(e)
        ' With InvertMouseEventOrder on and a button held, MouseDown is raised ahead of
        ' DropDown. It is built from the current buttons and the cursor position in client
        ' coordinates with a click count of 1, matching the args in OnMouseDown.
        If InvertMouseEventOrder AndAlso Control.MouseButtons <> System.Windows.Forms.MouseButtons.None Then
            Dim pt As System.Drawing.Point = Me.PointToClient(Control.MousePosition)
            Dim args As New System.Windows.Forms.MouseEventArgs(Control.MouseButtons, 1, pt.X, pt.Y, 0)
            VB6Utils.DispatchMouseEvent(Me, args, "MouseDown")
        End If
        VB6EventDispatcher.Raise(Me, "DropDown")
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base HelpRequested is only raised when ShowHelp returns False, so a shown help
        ' topic replaces the standard event.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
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

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The flag is only consumed in this mode. With InvertMouseEventOrder off it stays set.
        ' The early return also skips the double-click check below.
        If _disableMouseDown AndAlso InvertMouseEventOrder Then
            _disableMouseDown = False
            Return
        End If
        ' When the press counts as the second click of a double click, MouseDown is not
        ' raised. OnMouseUp then raises DblClick instead of MouseUp and Click.
        _isDoubleClick = VB6Utils.CheckDoubleClick(_lastClickTime)
        If Not _isDoubleClick Then
            VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' For a single click the order is always MouseUp, then Click.
        If Not _isDoubleClick Then
            VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
            VB6Utils.DispatchEvent(Me, "Click")
        Else
            VB6Utils.DispatchEvent(Me, "DblClick")
            ' This is cleared so the next release is treated as a single click unless
            ' OnMouseDown flags another double click.
            _isDoubleClick = False
        End If
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Protected Overrides Sub OnValueChanged(ByVal e As System.EventArgs)
        MyBase.OnValueChanged(e)
        If Not _ignoreChangeEvent Then
            VB6EventDispatcher.Raise(Me, "Change")
        End If
        ' DataChanged is set for every value change, including those from the Value setter
        ' where Change is suppressed, so the data source still sees them as modified.
        DataChanged = True
    End Sub
#End Region

#Region "Operadores de conversão"
    ''' <summary>
    ''' These conversions let the control be stored in and read back from a VB6Variant.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6DTPicker) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DTPicker)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DTPicker
        Return VB6Variant.ConvertToType(Of VB6DTPicker)(var)
    End Operator
#End Region

#Region "Métodos auxiliares"
    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        ' Mapeie o evento DragDrop padrão para o evento clássico OLEDragDrop( )
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        ' Mapeie o evento DragOver padrão para o evento clássico OLEDragOver( )
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub
#End Region

    ' *************************************************************************
    ' Métodos
    ' **************************************************************************
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Public Sub SetFocus()
        Me.Focus()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

    ' *************************************************************************
    ' Propriedades
    ' **************************************************************************

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Value() As Object
        Get
            ' Reading gives Nothing for a shown, unchecked box. Without a checkbox it always
            ' gives the base date.
            If (CheckBox AndAlso Not Checked) Then
                Value = Nothing
            Else
                Value = MyBase.Value
            End If
        End Get
        Set(ByVal Value As Object)
            If VB6VariantMethods.IsNull6(Value) Then
                ' Nothing is only accepted when the checkbox is shown. Otherwise error 35787
                ' is raised and the date is left as it is.
                If Not CheckBox Then _
                    Err.Raise(35787, , "Can't set Value to NULL when CheckBox property = FALSE. ") : Exit Property
                If Checked Then
                    ' Não acione DTP_Change, mas marque DataChanged como True
                    ' para forçar a atualização da fonte de dados
                    Checked = False
                    DataChanged = True
                End If
            Else
                ' Non-null input is converted with CDate6 first, so the MinDate/MaxDate check
                ' and the comparison below use the converted date.
                Dim newDate As Date = VB6Methods.CDate6(Value)
                ' Gere um erro se a data não estiver dentro da faixa especificada
                If newDate < MinDate OrElse newDate > MaxDate Then
                    Err.Raise(35773, , "A date was specified that was doesn't fall within the MinDate and MaxDate properties.")
                    Exit Property
                End If
                ' The base value is written only when the date differs or the box is
                ' unchecked, so assigning the current checked date again changes nothing and
                ' leaves DataChanged as it was.
                If (newDate <> MyBase.Value OrElse Not Checked) Then
                    Try
                        ' This flag keeps assignments made from code from raising Change,
                        ' while OnValueChanged still sets DataChanged. The Finally clears it
                        ' even when the base setter throws, so later user edits raise Change
                        ' again.
                        _ignoreChangeEvent = True
                        MyBase.Value = newDate
                        ' Checked is set while the flag is still on, so any value change it
                        ' causes is also kept from raising Change.
                        Checked = True
                    Finally
                        _ignoreChangeEvent = False
                    End Try
                End If
            End If
        End Set
    End Property

    <Browsable(False), _
    Obsolete("A propriedade DataBindings não é suportada e sempre retorna Nothing."), _
    VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property CalendarBackColor() As System.Drawing.Color
        Get
            Return CalendarMonthBackground
        End Get
        Set(ByVal Value As System.Drawing.Color)
            CalendarMonthBackground = Value
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property CheckBox() As Boolean
        Get
            CheckBox = ShowCheckBox
        End Get
        Set(ByVal Value As Boolean)
            ShowCheckBox = Value
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    ' Indica se o conteúdo foi modificado
    ''' <summary>
    ''' Gets or sets a value indicating if the control's content was modified
    ''' and needs to be saved.
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            DataChanged = _DataChanged
        End Get
        Set(ByVal Value As Boolean)
            _DataChanged = Value
        End Set
    End Property

    <Category("Data"), DefaultValue("")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            DataField = _dataField
        End Get
        Set(ByVal Value As String)
            ' The field is updated before SetDataField is called with the control.
            _dataField = VB6Support.FixNullString0(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    ' Não suportada
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' The format object is created on first read, so the getter does not return
            ' Nothing even after Nothing was assigned.
            If _dataFormat Is Nothing Then _dataFormat = New VB6StdDataFormat
            Return _dataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            _dataFormat = Value
        End Set
    End Property

    <Browsable(False), _
    DefaultValue("")> _
    Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return _dataFormatValues
        End Get
        Set(ByVal Value As String)
            ' The string returned by SetDataFormatValues is stored, not the one passed in.
            _dataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
        End Set
    End Property


    <Category("Data"), DefaultValue("")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return _dataMember
        End Get
        Set(ByVal Value As String)
            _dataMember = VB6Support.FixNullString0(Value)
            ' Both DataMember and DataSource pass the current pair to SetRealDataSource, so
            ' whichever is set second runs the lookup with the other already in place.
            VB6Utils.SetRealDataSource(Me, _RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property

    <Category("Data"), _
    DefaultValue(GetType(Object), Nothing), _
    Editor(GetType(DataSourceEditor), GetType(UITypeEditor)), _
    TypeConverter(GetType(DataSourceConverter))> _
    Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return _dataSource
        End Get
        Set(ByVal Value As Object)
            _dataSource = Value
            VB6Utils.SetRealDataSource(Me, _RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Day() As Short
        Get
            Return MyBase.Value.Day
        End Get
        Set(ByVal Value As Short)
            ' Obtenha o mês e o ano
            Dim Month As Integer = MyBase.Value.Month
            ' The day is checked against the current month and year. For February 2024,
            ' DaysInMonth gives 29, so 30 is rejected. The new date keeps hour, minute and
            ' second but drops milliseconds. It is written to MyBase.Value, so Change can be
            ' raised and the Value setter's null and range handling is bypassed.
            Dim Year As Integer = MyBase.Value.Year
            ' Ajuste o valor se necessário
            If (Value <= 0 OrElse _
                Value > Date.DaysInMonth(Year, Month)) Then
                ' O valor não é válido
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            ' Define a nova propriedade
            MyBase.Value = New Date(Year, Month, Value, MyBase.Value.Hour, MyBase.Value.Minute, MyBase.Value.Second)
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DayOfWeek() As Short
        Get
            ' System.DayOfWeek counts Sunday as 0, so 1 is added: Sunday is 1 and Saturday is
            ' 7.
            Return MyBase.Value.DayOfWeek + 1
        End Get
        Set(ByVal Value As Short)
            If Value < 1 OrElse Value > 7 Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            ' Nothing is changed when the checkbox is shown and unchecked.
            If Not (Me.CheckBox) OrElse CBool(Me.Checked) Then
                ' This moves within the same Sunday-to-Saturday week. From a Wednesday (4),
                ' setting 6 adds 2 days and gives the Friday. It goes through Me.Value, so the
                ' MinDate/MaxDate check applies and Change is not raised.
                Me.Value = MyBase.Value.AddDays(Value - Me.DayOfWeek)
            End If
        End Set
    End Property


    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            DragIcon = _DragIcon
        End Get
        Set(ByVal Value As System.Drawing.Bitmap)
            _DragIcon = Value
        End Set
    End Property
    Dim _DragIcon As System.Drawing.Bitmap

    <System.ComponentModel.DefaultValue(0)> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal Value As VBRUN.DragModeConstants)
            ' The mouse-move handler is passed in so SetDragMode can hook it for automatic
            ' dragging and store the new mode.
            VB6Utils.SetDragMode(Me, Value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the display of the date/time value of the DTPicker.
    ''' </summary>
    <Category("Behavior"), System.ComponentModel.DefaultValue(1), VB6BinaryProperty(VB6BinaryFormat.RequiresDump, -1, -1)> _
    Public Shadows Property Format() As MSComCtl2.FormatConstant
        Get
            ' This maps the base format to the classic constants. Any other base value is
            ' reported as dtpCustom.
            Select Case MyBase.Format
                Case DateTimePickerFormat.Long : Return MSComCtl2.FormatConstant.dtpLongDate
                Case DateTimePickerFormat.Short : Return MSComCtl2.FormatConstant.dtpShortDate
                Case DateTimePickerFormat.Time : Return MSComCtl2.FormatConstant.dtpTime
                Case DateTimePickerFormat.Custom : Return MSComCtl2.FormatConstant.dtpCustom
                Case Else
                    ' Isso nunca deve acontecer
                    Return MSComCtl2.FormatConstant.dtpCustom
            End Select
        End Get
        Set(ByVal Value As MSComCtl2.FormatConstant)
            ' coloque dentro de um bloco Select Case para validar o argumento
            Select Case Value
                ' A value outside the four constants matches no Case and leaves the format
                ' unchanged, with no error.
                Case MSComCtl2.FormatConstant.dtpLongDate : MyBase.Format = DateTimePickerFormat.Long
                Case MSComCtl2.FormatConstant.dtpShortDate : MyBase.Format = DateTimePickerFormat.Short
                Case MSComCtl2.FormatConstant.dtpTime : MyBase.Format = DateTimePickerFormat.Time
                Case MSComCtl2.FormatConstant.dtpCustom : MyBase.Format = DateTimePickerFormat.Custom
            End Select
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetHeight(Me, Value)
        End Set
    End Property

    <Category("Help"), _
    System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Localizable(True)> _
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            HelpContextID = _HelpContextID
        End Get
        Set(ByVal Value As Integer)
            _HelpContextID = Value
        End Set
    End Property
    Dim _HelpContextID As Integer

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Hour() As Short
        Get
            Return MyBase.Value.Hour
        End Get
        Set(ByVal Value As Short)
            ' Hour must be 0 to 23, or the Date constructor throws. Milliseconds are dropped.
            MyBase.Value = New Date(MyBase.Value.Year, MyBase.Value.Month, MyBase.Value.Day, Value, MyBase.Value.Minute, MyBase.Value.Second)
        End Set
    End Property

    ' Identificador de janela nativa
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ' índice da coleção de controles
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' The property is Shared, so it switches the mouse event order for every VB6DTPicker at
    ''' once, not per control.
    ''' </summary>
    Public Shared Property InvertMouseEventOrder() As Boolean
        Get
            Return _InvertMouseEventOrder
        End Get
        Set(ByVal Value As Boolean)
            _InvertMouseEventOrder = Value
        End Set
    End Property
    Private Shared _InvertMouseEventOrder As Boolean

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetLeft(Me, Value)
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Minute() As Short
        Get
            Return MyBase.Value.Minute
        End Get
        Set(ByVal Value As Short)
            ' Minute must be 0 to 59, or the Date constructor throws. Milliseconds are
            ' dropped.
            MyBase.Value = New Date(MyBase.Value.Year, MyBase.Value.Month, MyBase.Value.Day, MyBase.Value.Hour, Value, MyBase.Value.Second)
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Month() As Short
        Get
            Return MyBase.Value.Month
        End Get
        Set(ByVal Value As Short)
            ' The day is kept, so moving 31 January to month 2 makes the Date constructor
            ' throw. Values outside 1 to 12 throw as well. Milliseconds are dropped.
            MyBase.Value = New Date(MyBase.Value.Year, Value, MyBase.Value.Day, MyBase.Value.Hour, MyBase.Value.Minute, MyBase.Value.Second)
        End Set
    End Property

    ' Mouse Cursor personalizado
    <Browsable(False), _
    System.ComponentModel.DefaultValue(GetType(System.Drawing.Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Property MouseIcon() As System.Drawing.Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            ' The cursor is built from the stored pointer and the new icon before the icon is
            ' stored. MousePointer does the same the other way round, so each setter uses the
            ' other's current value.
            VB6Utils.SetMouseCursor(Me, CInt(_mousePointer), Value)
            _mouseIcon = Value
        End Set
    End Property

    ' Ponteiro predefinido do mouse
    ''' <summary>
    '''   Retorna ou defina um valor que indica o tipo de ponteiro exibido
    '''    quando o mouse está sobre o controle.
    ''' </summary>
    <Browsable(False), _
    System.ComponentModel.DefaultValue(0)> _
    Public Property MousePointer() As MSComCtl2.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal Value As MSComCtl2.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, CInt(Value), _mouseIcon)
            _mousePointer = Value
        End Set
    End Property

    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets the internal .NET object that this control is based on.
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As DateTimePicker
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Refers to the control itself
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."), _
    VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    <Category("Behavior"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            _oleDropMode = Value
            ' Any nonzero drop mode turns on AllowDrop, and 0 turns it off.
            Me.AllowDrop = CBool(Value)
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ' Usada por IVB6BoundControl para manter o objeto de fonte de dados 
    ' vinculado a este objeto
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            RealDataSource = _RealDataSource
        End Get
        Set(ByVal Value As IVB6DataSource)
            _RealDataSource = Value
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Second() As Short
        Get
            Return MyBase.Value.Second
        End Get
        Set(ByVal Value As Short)
            ' Second must be 0 to 59, or the Date constructor throws. Milliseconds are
            ' dropped.
            MyBase.Value = New Date(MyBase.Value.Year, MyBase.Value.Month, MyBase.Value.Day, MyBase.Value.Hour, MyBase.Value.Minute, Value)
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            ToolTipText = VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetTop(Me, Value)
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property UpDown() As Boolean
        Get
            UpDown = ShowUpDown
        End Get
        Set(ByVal Value As Boolean)
            ShowUpDown = Value
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetWidth(Me, Value)
        End Set
    End Property

    <Category("Help"), _
    System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            _WhatsThisHelpID = Value
        End Set
    End Property
    Dim _WhatsThisHelpID As Integer

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Year() As Short
        Get
            Return MyBase.Value.Year
        End Get
        Set(ByVal Value As Short)
            ' The month and day are kept, so 29 February moved to a year that is not a leap
            ' year makes the Date constructor throw.
            MyBase.Value = New Date(Value, MyBase.Value.Month, MyBase.Value.Day, MyBase.Value.Hour, MyBase.Value.Minute, MyBase.Value.Second)
        End Set
    End Property
End Class
