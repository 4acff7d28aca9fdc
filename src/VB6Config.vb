Imports System.Drawing
Imports System.Windows.Forms

#If Not NO_VB6FRAMEWORK Then
''' ----------------------------------------------------------------------------
''' <summary>
''' Propriedades globais da biblioteca de compatibilidade VB6.
''' Centraliza num só local configurações que antes eram definidas em vários arquivos.
''' </summary>
''' ----------------------------------------------------------------------------
Public Class VB6Config
    ''' <summary>
    ''' Every setting is Shared, so there is one value per application domain, seen by all forms and
    ''' controls. Fields that Shared Sub New does not assign start as False or Nothing.
    ''' </summary>
    Private Shared _AccessibleAppName As String

    ''' <summary>
    ''' Indica se índices inteiros devem ser convertidos para a faixa de inteiros de 16 bits, como no VB6.
    ''' </summary>
    Private Shared _ConvertIndexIntegerToShortRange As Boolean

    ''' <summary> Indica se caracteres Unicode são convertidos no KeyPress. Padrão = True. </summary>
    Private Shared _ConvertUnicodeInKeyPress As Boolean

    ''' <summary> Indica o suporte a textos DBCS nos controles. </summary>
    Private Shared _DBCSSupport As Boolean

    ''' <summary> Indica se a comunicação DDE por LinkSend é permitida. </summary>
    Private Shared _DDEAllowLinkSend As Boolean

    ''' <summary>
    ''' Título da aplicação usado na comunicação DDE. O padrão é o título da aplicação (My.Application.Info.Title).
    ''' </summary>
    Private Shared _DDEAppTitle As String

    ''' <summary> Indica se eventos de foco (GotFocus, LostFocus) são disparados para compatibilidade com o VB6. </summary>
    Private Shared _FocusEventSupport As Boolean

    ''' <summary> Omite as indicações de teclas de atalho e de foco. </summary>
    Private Shared _HideFocusCues As Boolean

    ''' <summary>
    ''' Em uma aplicação com MDI, defina como True para ignorar os atalhos com a tecla Alt nos formulários filhos.
    ''' </summary>
    Private Shared _IgnoreAltKeyInMdiChildren As Boolean

    ''' <summary> Indica se exceções lançadas em destrutores de objetos devem ser ignoradas. </summary>
    Private Shared _IgnoreExceptionsInFinalizers As Boolean

    ''' <summary>
    ''' Em uma aplicação com MDI, defina como True para ignorar os atalhos com a tecla Alt no formulário pai.
    ''' </summary>
    Private Shared _IgnoreAltKeyInMDIParent As Boolean

    ''' <summary> Indica se erros fatais devem ser registrados no log. </summary>
    Private Shared _LogFatalErrors As Boolean

    ''' <summary> Indica o tratamento do erro do método Clear em controles gráficos. </summary>
    Private Shared _ManageGDIClearMethodError As Boolean

    ''' <summary> Indica se os assemblies são analisados na inicialização. Padrão = True. </summary>
    Private Shared _ParseAssembliesAtStartup As Boolean

    ''' <summary> Objeto retornado por funções com retorno nulo. O padrão é VB6VariantMethods.Null6. </summary>
    Private Shared _ReturnedNullValue As Object

    ''' <summary> Propriedades sem suporte podem lançar um erro, ao invés de retornar o valor padrão </summary>
    Private Shared _ThrowOnUnsupportedMembers As Boolean

    ''' <summary> Determina o estilo do VB6UserControl. </summary>
    Private Shared _UseExCompositeStyle As Boolean

    ''' <summary> Valor padrão inicial do VB6UserControl.AutoScaleMode. O padrão é "None". </summary>
    Private Shared _UserControlAutoScaleMode As AutoScaleMode

    ''' <summary> Indica o uso do VBPowerPack. </summary>
    Private Shared _UseVBPowerPack As Boolean

    ''' <summary>
    ''' Runs once, before the first access to any member of VB6Config. Only the values assigned here
    ''' differ from the field defaults.
    ''' </summary>
    Shared Sub New()
        ConvertUnicodeInKeyPress = True 'Usa ConvertUnicodeInKeyPress = False para compatibilidade estrita com VB6
        ' The title is read once, when the type initializes. Assign DDEAppTitle to use a different
        ' name.
        DDEAppTitle = My.Application.Info.Title
        ParseAssembliesAtStartup = True 'padrão=true; se seu código é antigo e está causando erros, altere para False
        ' Functions that return a null value hand back this object unless ReturnedNullValue is
        ' replaced.
        VB6Config.ReturnedNullValue = VB6VariantMethods.Null6
        ' Para não medir o AutoScaleDimensions em Pixels, e sim, Twips do VB6
        UserControlAutoScaleMode = AutoScaleMode.None
    End Sub

    ''' <summary>
    ''' There is no default, so this stays Nothing until it is assigned.
    ''' </summary>
    Shared Property AccessibleAppName As String
        Set(ByVal Value As String)
            _AccessibleAppName = Value
        End Set
        Get
            Return _AccessibleAppName
        End Get
    End Property

    ''' <summary>
    ''' False by default. This setter and the ones below store the value as given, without
    ''' validation.
    ''' </summary>
    Shared Property ConvertIndexIntegerToShortRange() As Boolean
        Set(ByVal Value As Boolean)
            _ConvertIndexIntegerToShortRange = Value
        End Set
        Get
            Return _ConvertIndexIntegerToShortRange
        End Get
    End Property

    Shared Property ConvertUnicodeInKeyPress() As Boolean
        Set(ByVal Value As Boolean)
            _ConvertUnicodeInKeyPress = Value
        End Set
        Get
            Return _ConvertUnicodeInKeyPress
        End Get
    End Property

    Shared Property DBCSSupport() As Boolean
        Set(ByVal Value As Boolean)
            _DBCSSupport = Value
        End Set
        Get
            Return _DBCSSupport
        End Get
    End Property
    Shared Property DDEAllowLinkSend() As Boolean
        Set(ByVal Value As Boolean)
            _DDEAllowLinkSend = Value
        End Set
        Get
            Return _DDEAllowLinkSend
        End Get
    End Property
    Shared Property DDEAppTitle() As String
        Set(ByVal Value As String)
            _DDEAppTitle = Value
        End Set
        Get
            Return _DDEAppTitle
        End Get
    End Property

    Shared Property DragIcon As Bitmap
        Get
            ' The default icon is loaded from resources on first read. Assigning Nothing does not
            ' clear it: the next read reloads the default.
            If s_dragIcon Is Nothing Then s_dragIcon = My.Resources.DefaultDragIcon
            Return s_dragIcon
        End Get
        Set(ByVal value As Bitmap)
            s_dragIcon = value
        End Set
    End Property
    Private Shared s_dragIcon As Bitmap

    Shared Property FocusEventSupport() As Boolean
        Set(ByVal Value As Boolean)
            _FocusEventSupport = Value
        End Set
        Get
            Return _FocusEventSupport
        End Get
    End Property

    Shared Property HideFocusCues() As Boolean
        Set(ByVal Value As Boolean)
            _HideFocusCues = Value
        End Set
        Get
            Return _HideFocusCues
        End Get
    End Property
    Shared Property IgnoreAltKeyInMdiChildren() As Boolean
        Set(ByVal Value As Boolean)
            _IgnoreAltKeyInMdiChildren = Value
        End Set
        Get
            Return _IgnoreAltKeyInMdiChildren
        End Get
    End Property
    Shared Property IgnoreExceptionsInFinalizers() As Boolean
        Set(ByVal Value As Boolean)
            _IgnoreExceptionsInFinalizers = Value
        End Set
        Get
            Return _IgnoreExceptionsInFinalizers
        End Get
    End Property
    Shared Property IgnoreAltKeyInMdiParent() As Boolean
        Set(ByVal Value As Boolean)
            _IgnoreAltKeyInMdiParent = Value
        End Set
        Get
            Return _IgnoreAltKeyInMdiParent
        End Get
    End Property
    Shared Property LogFatalErrors() As Boolean
        Set(ByVal Value As Boolean)
            _LogFatalErrors = Value
        End Set
        Get
            Return _LogFatalErrors
        End Get
    End Property

    Shared Property ManageGDIClearMethodError() As Boolean
        Set(ByVal Value As Boolean)
            _ManageGDIClearMethodError = Value
        End Set
        Get
            Return _ManageGDIClearMethodError
        End Get
    End Property

    ''' <summary>
    ''' One of only two Boolean settings that default to True, both set in Shared Sub New. The other
    ''' is ConvertUnicodeInKeyPress.
    ''' </summary>
    Shared Property ParseAssembliesAtStartup As Boolean
        Get
            Return _ParseAssembliesAtStartup
        End Get
        Set(ByVal value As Boolean)
            _ParseAssembliesAtStartup = value
        End Set
    End Property

    Shared Property ReturnedNullValue As Object
        Set(ByVal Value As Object)
            _ReturnedNullValue = Value
        End Set
        Get
            Return _ReturnedNullValue
        End Get
    End Property

    Shared Property ThrowOnUnsupportedMembers() As Boolean
        Set(ByVal Value As Boolean)
            _ThrowOnUnsupportedMembers = Value
        End Set
        Get
            Return _ThrowOnUnsupportedMembers
        End Get
    End Property

    Shared Property UseExCompositeStyle() As Boolean
        Set(ByVal Value As Boolean)
            _UseExCompositeStyle = Value
        End Set
        Get
            Return _UseExCompositeStyle
        End Get
    End Property

    Shared Property UserControlAutoScaleMode() As AutoScaleMode
        Set(ByVal Value As AutoScaleMode)
            _UserControlAutoScaleMode = Value
        End Set
        Get
            Return _UserControlAutoScaleMode
        End Get
    End Property

    Shared Property UseVBPowerPack() As Boolean
        Set(ByVal Value As Boolean)
            _UseVBPowerPack = Value
        End Set
        Get
            Return _UseVBPowerPack
        End Get
    End Property
End Class
#End If
