Imports System.ComponentModel
Imports VBLibrary.Events
Imports scriptHost = MSScriptControl

''' <summary>
''' Representa um contêiner para um mecanismo de script ActiveX ( <see cref="CodeObject"/>).
''' <para>Para mais informações sobre o Mecanismo de script, visite:
''' <see href="https://msdn.microsoft.com/en-us/library/4fcbfx75(v=vs.84).aspx#IScriptControl_Language_js"/></para>
''' </summary>
<DefaultEvent("ErrorEvent6")>
<System.Drawing.ToolboxBitmap(GetType(System.Diagnostics.Process))>
<ToolboxItem(True)>
<VB6Object("MSScriptControlCtl.ScriptControl", _
    AlternateName:="MSScriptControl.ScriptControl.1", _
    DefaultMember:="_AboutBox", _
    DefaultPropertyValues:="Language=VBScript", _
    IgnoreMembers:="Left|Top", _
    TranslateEvents:="Error=ErrorEvent6,Timeout=TimeoutEvent6", _
    DependsOnAssemblies:="MSScriptControl.dll", _
    TypeLibrary:="MSScriptControl", _
    TypeLibraryNamespace:="MSScriptControl")>
Public Class VB6ScriptControl
    Inherits VB6Component

#Region "Events"

    ''' <summary>
    ''' Ocorre quando <see cref="CodeObject"/> deve notificar a você de um erro.
    ''' <para><see href="https://support.microsoft.com/en-us/kb/197607">Mais informações sobre o evento.</see></para>
    ''' </summary>
    Public Event ErrorEvent6 As VB6EventHandler

    ''' <summary>
    ''' Ocorre quando <see cref="CodeObject"/> deve notificar a você de uma exceção de expiração de tempo.
    ''' <para><see href="https://support.microsoft.com/en-us/kb/197607">Mais informações sobre o evento.</see></para>
    ''' </summary>
    Public Event TimeoutEvent6 As VB6EventHandler

#End Region

    ''' <summary>
    ''' Hospedeiro de script (Script Host) que contém as funcionalidade do <see cref="VB6ScriptControl"/>.
    ''' </summary>
    Private WithEvents _scriptControl As scriptHost.ScriptControl

    ''' <summary>
    ''' Cria uma nova instância do <see cref="VB6ScriptControl"/>.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' The COM object is created from its ProgID at run time, so the Script Control must be
        ' registered on the machine. The cast throws if the object does not match the interop
        ' type.
        Me._scriptControl = CType(CreateObject("MSScriptControl.ScriptControl"), scriptHost.ScriptControl)
        ' Timeout is also a property, so its event is reached through the events interface.
        AddHandler DirectCast(Me._scriptControl, scriptHost.DScriptControlSource_Event).Timeout, AddressOf Control_Timeout
    End Sub

    ''' <summary>
    ''' Monta e exibe a caixa de diálogo Sobre do objeto.
    ''' </summary>
    Public Sub _AboutBox()
        ' This is the default member named in the VB6Object attribute.
        Me._scriptControl._AboutBox()
    End Sub

    ''' <summary>
    ''' Adiciona um bloco de código ao código em script existente em <see cref="CodeObject"/>.
    ''' </summary>
    Public Sub AddCode(code As String)
        Me._scriptControl.AddCode(code)
    End Sub

    ''' <summary>
    ''' Disponibiliza um objeto gerenciado para uso no script.
    ''' <para>Para usar esse método, primeiro você deve atribuir um valor à propriedade <see cref="SitehWnd"/>
    ''' com o tempo de execução Visual Basic HWND para o aplicativo de contêiner.</para>
    ''' <paramref name="AddMembers"> Um valor booleano que determina se CodeObject analisa as propriedades,
    ''' métodos e eventos do objeto fornecido e expõem nomes simples de script para essas entidades.
    ''' Se <c>True</c>, as propriedades, métodos e os eventos são lançadas nomes simples de script.
    ''' Se <c>False</c> (padrão), você deve qualificar os nomes de objetos com o <paramref name="name"/> do objeto.
    ''' Esse parâmetro é opcional.</paramref>
    ''' </summary>
    Public Sub AddObject(name As String, obj As Object, Optional AddMembers As Boolean = False)
        ' name is the identifier the script uses to reach obj. The call goes through the
        ' IScriptControl interface.
        DirectCast(Me._scriptControl, scriptHost.IScriptControl).AddObject(name, obj, AddMembers)
    End Sub

    ' Evento nativo gerenciado do VB6 para VB.Net.
    Private Sub Control_Error() Handles _scriptControl.Error
        ' The event is raised as ErrorEvent6, the name TranslateEvents in the VB6Object attribute
        ' gives the classic "Error".
        VB6EventDispatcher.Raise(Me, "ErrorEvent6")
    End Sub

    ' Evento nativo gerenciado do VB6 para VB.Net.
    Private Sub Control_Timeout()
        ' The event is raised as TimeoutEvent6, the name TranslateEvents gives "Timeout".
        VB6EventDispatcher.Raise(Me, "TimeoutEvent6")
    End Sub

    ''' <summary>
    ''' Avalia um bloco de comando ou função e retorna o resultado.
    ''' </summary>
    Public Function Eval(Expression As String) As Object
        ' Unlike ExecuteStatement, this returns the value of the expression. Script errors
        ' reach the caller as exceptions from the COM host.
        Return Me._scriptControl.Eval(Expression)
    End Function

    ''' <summary>
    ''' Avalia um bloco de instrução.
    ''' </summary>
    Public Sub ExecuteStatement(Statement As String)
        Me._scriptControl.ExecuteStatement(Statement)
    End Sub

    ''' <summary>
    ''' Converte o objeto <see cref="VB6ScriptControl"/> em uma <see cref="VB6Variant"/>.
    ''' </summary>
    Public Shared Widening Operator CType(obj As VB6ScriptControl) As VB6Variant
        ' Lets the control be stored in a VB6Variant without an explicit conversion.
        Return VB6Variant.ConvertFromType(Of VB6ScriptControl)(obj)
    End Operator

    ''' <summary>
    ''' Converte o <see cref="VB6Variant"/> em um objeto <see cref="VB6ScriptControl"/>.
    ''' </summary>
    Public Shared Widening Operator CType(var As VB6Variant) As VB6ScriptControl
        ' Converting back from a VB6Variant goes through VB6Variant.ConvertToType.
        Return VB6Variant.ConvertToType(Of VB6ScriptControl)(var)
    End Operator

    ''' <summary>
    ''' Redefine <see cref="State"/> no controle de script. Após a chamada, <see cref="Language"/> está definido como "" e
    ''' <see cref="CodeObject"/> levará a uma exceção.
    ''' </summary>
    Public Sub Reset()
        Me._scriptControl.Reset()
    End Sub

    ''' <summary>
    ''' Executa os procedimentos nomeados.
    ''' </summary>
    ''' <param name="procedureName">O nome do método ou procedimento a ser executado <see cref="CodeObject"/>.</param>
    ''' <param name="parameters">Os parâmetros que devem ser passados para o procedimento</param>
    ''' <returns>Um valor que é retornado pelo procedimento chamado, se aplicável</returns>
    Public Function Run(procedureName As String, ParamArray parameters() As Object) As Object
        ' The ParamArray is handed over as one array. With no arguments it is an empty array,
        ' not Nothing.
        Return DirectCast(Me._scriptControl, scriptHost.IScriptControl).Run(procedureName, parameters)
    End Function


    ''' <summary>
    ''' Determina se o controle de script pode usar elementos da IU (Interface do Usuário). A configuração padrão é <c>True</c>.
    ''' </summary>
    <DefaultValue(True)>
    Public Property AllowUI As Boolean
        Get
            Return Me._scriptControl.AllowUI
        End Get
        Set(value As Boolean)
            Me._scriptControl.AllowUI = value
        End Set
    End Property

    ''' <summary>
    ''' Retorna um ponteiro não tipado para o objeto do script gerado.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property CodeObject As Object
        Get
            Return Me._scriptControl.CodeObject
        End Get
    End Property

    ''' <summary>
    ''' Retorna um objeto <seealso cref="scriptHost.Error"/> que contém os detalhes sobre erros de execução.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property [Error] As scriptHost.Error
        Get
            ' The value is read late-bound by member name. The cast throws
            ' InvalidCastException if the result is not a scriptHost.Error.
            Return CType(CallByName(Me._scriptControl, "Error", CallType.Get), scriptHost.Error)
        End Get
    End Property

    ''' <summary>
    ''' Retorna ou define o nome da linguagem de scripting padrão do motor.
    ''' </summary>
    Public Property Language As String
        Get
            Return Me._scriptControl.Language
        End Get
        Set(value As String)
            Me._scriptControl.Language = value
        End Set
    End Property

    ''' <summary>
    ''' Retorna a coleção de módulos dentro do objeto de script.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Modules As scriptHost.Modules
        Get
            Return Me._scriptControl.Modules
        End Get
    End Property

    ''' <summary>
    ''' Retorna uma coleção de todos os procedimentos definidos no mecanismo de script.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Procedures As scriptHost.Procedures
        Get
            Return Me._scriptControl.Procedures
        End Get
    End Property

    ''' <summary>
    ''' Define ou retorna o Windows API handle para a janela do host de autodebug. O valor padrão é 0.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SitehWnd As Integer
        Get
            Return Me._scriptControl.SitehWnd
        End Get
        Set(value As Integer)
            Me._scriptControl.SitehWnd = value
        End Set
    End Property

    ''' <summary>
    ''' Especifica o estado corrente do Mecanismo de Script. Os valores possíveis são
    ''' 0 para o estado inicializado e 1 para o estado conectado. Um mecanismo de estado conectado tem
    ''' um objeto de script válido.
    ''' <para><see cref="MSScriptControl.ScriptControlStates"/></para>
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property State As MSScriptControl.ScriptControlStates
        Get
            ' scriptHost is an alias of MSScriptControl, so both sides are the same enum type
            ' and the conversion changes no value.
            Return CType(Me._scriptControl.State, MSScriptControl.ScriptControlStates)
        End Get
        Set(value As MSScriptControl.ScriptControlStates)
            Me._scriptControl.State = CType(value, scriptHost.ScriptControlStates)
        End Set
    End Property

    ''' <summary>
    ''' Define ou retorna um limite de tempo para executar qualquer procedimento dentro do script,
    ''' em milissegundos. O valor padrão é 10000 (10 segundos).
    ''' </summary>
    <DefaultValue(10000)>
    Public Property Timeout As Integer
        Get
            ' The value is in milliseconds and is read and written through the IScriptControl
            ' interface.
            Return DirectCast(Me._scriptControl, scriptHost.IScriptControl).Timeout
        End Get
        Set(value As Integer)
            DirectCast(Me._scriptControl, scriptHost.IScriptControl).Timeout = value
        End Set
    End Property

    ''' <summary>
    ''' Retorna ou define um valor que é <c>True</c> se apenas a função "seguro" no mecanismo de script for
    ''' usado ou <c>False</c> se o mecanismo de scripting pode acessar qualquer função ou propriedade.
    ''' O valor padrão é <c>False</c>.
    ''' </summary>
    <DefaultValue(False)>
    Public Property UseSafeSubset As Boolean
        Get
            ' This is forwarded unchanged to the COM host, which decides what the subset
            ' allows.
            Return Me._scriptControl.UseSafeSubset
        End Get
        Set(value As Boolean)
            Me._scriptControl.UseSafeSubset = value
        End Set
    End Property

End Class
