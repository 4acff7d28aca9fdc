''' <summary>
''' Every message here is a Public Const, so its text is copied at compile time into each assembly
''' that references it. An edited message reaches a consumer only after that consumer is rebuilt.
''' Visual Basic compares names without regard to case, so a new constant must differ from every
''' other one by more than letter case; hDC and HasDC already sit side by side. Messages containing
''' {0} or {1} are composite-format templates. If one gains literal braces, they must be doubled as
''' {{ and }} before it goes through String.Format.
''' </summary>
Public Class VB6WarningMessages

    ''' <summary>
    ''' Has no placeholder and no braces, so String.Format would return this text unchanged and
    ''' ignore any arguments passed with it. The period ends it, so nothing is expected to be
    ''' appended.
    ''' </summary>
    Public Const AddinsNotSupported As String = _
        "Add-ins do Visual Basic 6 não podem ser convertidos porque objeto VBIDE não é suportado pelo .NET."

    ''' <summary>
    ''' Each message is built from line-continued fragments joined with &amp; into one compile-time
    ''' constant. The space before each closing quote is the only separator between words. For
    ''' example, "na janela " &amp; "através" gives "na janela através", while dropping that space
    ''' gives "na janelaatravés".
    ''' </summary>
    Public Const AddressOfUsedInStandardMethod As String = _
        "A palavra chave AddressOf não pode ser usada para chamar rotinas padrão. Você pode fazer subclass na janela " & _
        "através da sobrescrita do método WndProc."

    ''' <summary>
    ''' Uses {0} and {1}. Under String.Format, passing fewer than two arguments throws
    ''' FormatException, and extra arguments are ignored. Single quotes inside the literal need no
    ''' escaping; only the double quote does.
    ''' </summary>
    Public Const AliasedDeclare As String = _
        "Referências ao Declare '{0}' foi substituído por chamadas ao método '{1}'. Verifique se esses Declares " & _
        "se tornaram inúteis e exclua-os."

    ''' <summary>
    ''' {0} appears twice, in '{0}_Aliased' and in '{1}.{0}', and composite formatting puts the same
    ''' argument in both places. With {0} = Name and {1} = IFoo, the text reads 'Name_Aliased' and
    ''' 'IFoo.Name'.
    ''' </summary>
    Public Const AliasedPropertyAdded As String = _
        "A propriedade '{0}_Aliased' foi adicionada por que a versão original não corresponde a assinatura do membro " & _
        "da interface '{1}.{0}'."

    ''' <summary>
    ''' {0} again appears twice, as the property name and after the interface name, so one argument
    ''' fills both; {1} is the interface.
    ''' </summary>
    Public Const AliasedPropertyRequired As String = _
        "A propriedade '{0}' não corresponde a assinatura do membro da interface '{1}.{0}'. Por favor adicione " & _
        "ReadOnly ou WriteOnly privados da propriedade que implementem o membro da interface corretamente."

    ''' <summary>
    ''' This opens a group of six AmbientProperties messages that share one sentence pattern and
    ''' differ only in the property name and the fixed value returned. None of the six takes a
    ''' placeholder.
    ''' </summary>
    Public Const AmbientProperties_MessageReflect As String = _
        "A propriedade MessageReflect não é suportada e sempre retorna False."

    ''' <summary>
    ''' Of the six AmbientProperties messages, this is the one whose stated return is Nothing.
    ''' MessageReflect, ShowGrabHandles, ShowHatching and UIDead state False, and TextAlign states
    ''' 0-General.
    ''' </summary>
    Public Const AmbientProperties_Palette As String = _
        "A propriedade Palette não é suportada e sempre retorna Nothing."

    ''' <summary>
    ''' Apart from the property name, the wording matches MessageReflect, ShowHatching and UIDead.
    ''' Keep that shared phrasing parallel if one of them is edited.
    ''' </summary>
    Public Const AmbientProperties_ShowGrabHandles As String = _
        "A propriedade ShowGrabHandles não é suportada e sempre retorna False."

    ''' <summary>
    ''' Same pattern as ShowGrabHandles: one sentence, a stated return of False and no mention of
    ''' what assignment does.
    ''' </summary>
    Public Const AmbientProperties_ShowHatching As String = _
        "A propriedade ShowHatching não é suportada e sempre retorna False."

    ''' <summary>
    ''' The hyphen in 0-General is literal text joining a numeric value to its name. Formatting
    ''' leaves it as is, so the reader sees 0-General and not a minus sign.
    ''' </summary>
    Public Const AmbientProperties_TextAlign As String = _
        "A propriedade TextAlign não é suportada e sempre retorna 0-General."

    ''' <summary>
    ''' This is the last AmbientProperties message. Like the other five, it says nothing about
    ''' assignment, unlike the App_Ole messages that follow.
    ''' </summary>
    Public Const AmbientProperties_UIDead As String = _
        "A propriedade UIDead não é suportada e sempre retorna False."

    ''' <summary>
    ''' According to the text, {0} names the Windows API and {1} the function it is passed to.
    ''' Swapping the two arguments swaps them in the sentence.
    ''' </summary>
    Public Const ApiImproperlyUsed As String = _
        "Utilizar a API do Windows '{0}' como argumento para a função '{1}' pode resultar em uma string preenchida com " & _
        "espaços em branco. Por favor separe a próxima linha em duas instruções."

    ''' <summary>
    ''' The single-quoted '.NET Application' and 'VBRuntime' are plain characters, not placeholders,
    ''' so formatting leaves them as they are. Two fragments are joined, and the space before the
    ''' first closing quote separates them.
    ''' </summary>
    Public Const App_LogEvent As String = _
        "Ao utilizar o método LogEvent para registrar logs de eventos do Windows, o fonte da origem se chamará '.NET Application' " & _
        "ao invés de 'VBRuntime' como era no Visual Basic 6."

    ''' <summary>
    ''' This App_ message states a return of True, while the App_Ole messages below state False,
    ''' zero or an empty string.
    ''' </summary>
    Public Const App_NonModalAllowed As String = _
        "A propriedade NonModalAllowed não é suportada e sempre retorna True."

    ''' <summary>
    ''' This starts a group of seven App_Ole messages. Each pairs a fixed return value with a second
    ''' sentence saying that assigning a different value throws. By that wording, assigning the
    ''' value already returned is the one assignment described as not throwing.
    ''' </summary>
    Public Const App_OleRequestPendingMsgText As String = _
        "A propriedade OleRequestPendingMsgText não é suportada e sempre retorna uma string vazia. Atribuir um " & _
        "valor diferente dispara uma exceção."

    ''' <summary>
    ''' Matches OleRequestPendingMsgText word for word except for the property name. Both state an
    ''' empty-string return and an exception on a different assignment.
    ''' </summary>
    Public Const App_OleRequestPendingMsgTitle As String = _
        "A propriedade OleRequestPendingMsgTitle não é suportada e sempre retorna uma string vazia. Atribuir um " & _
        "valor diferente dispara uma exceção."

    ''' <summary>
    ''' The numeric member of the OleRequestPending trio: its stated return is zero, where the
    ''' MsgText and MsgTitle messages state an empty string.
    ''' </summary>
    Public Const App_OleRequestPendingTimeout As String = _
        "A propriedade OleRequestPendingTimeout não é suportada e sempre retorna zero. Atribuir um valor " & _
        "diferente dispara uma exceção."

    ''' <summary>
    ''' Starts the OleServerBusy messages. They mirror the OleRequestPending ones, so any change in
    ''' wording belongs in both sets if they are to stay parallel.
    ''' </summary>
    Public Const App_OleServerBusyMsgText As String = _
        "A propriedade OleServerBusyMsgText não é suportada e sempre retorna uma string vazia. Atribuir um " & _
        "valor diferente dispara uma exceção."

    ''' <summary>
    ''' Same two-sentence shape as OleServerBusyMsgText: an empty-string return, and an exception
    ''' for any other value.
    ''' </summary>
    Public Const App_OleServerBusyMsgTitle As String = _
        "A propriedade OleServerBusyMsgTitle não é suportada e sempre retorna uma string vazia. Atribuir um " & _
        "valor diferente dispara uma exceção."

    ''' <summary>
    ''' In the App_Ole group, this is the message whose stated return is a Boolean, False. The
    ''' others state strings or zero.
    ''' </summary>
    Public Const App_OleServerBusyRaiseError As String = _
        "A propriedade OleServerBusyRaiseError não é suportada e sempre retorna False. Atribuir um valor " & _
        "diferente dispara uma exceção."

    ''' <summary>
    ''' Numeric counterpart to OleRequestPendingTimeout: the text states a zero return and an
    ''' exception for any other value.
    ''' </summary>
    Public Const App_OleServerBusyTimeout As String = _
        "A propriedade OleServerBusyTimeout não é suportada e sempre retorna zero. Atribuir um valor " & _
        "diferente dispara uma exceção."

    ''' <summary>
    ''' A single sentence with no assignment clause, in the style of the AmbientProperties messages
    ''' rather than the App_Ole ones.
    ''' </summary>
    Public Const App_RetainedProject As String = _
        "A propriedade RetainedProject não é suportada e sempre retorna False."

    ''' <summary>
    ''' Both sentences fit on one source line, so there is no continuation. The stated accepted
    ''' value is True, since any different value is described as throwing.
    ''' </summary>
    Public Const App_TaskVisible As String = _
        "A propriedade TaskVisible não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção."

    ''' <summary>
    ''' Three fragments are joined, each ending in a space before its closing quote so the sentences
    ''' stay apart. The text says reads come from My.Application.Info.Title and writes have no
    ''' effect, so unlike the App_Ole messages it names no exception.
    ''' </summary>
    Public Const App_Title As String = _
        "A propriedade Title não é completamente suportada. Ler a propriedade retorna o valor de My.Application.Info.Title property. " & _
        "Atribuições não surtem qualquer efeito. Você pode mudar o texto exibido no Gerenciador de Tarefas do Windows " & _
        "atribuindo um valor a propriedade Text do Form."

    ''' <summary>
    ''' One sentence with a False return and no assignment clause, matching App_RetainedProject.
    ''' </summary>
    Public Const App_UnattendedApp As String = _
        "A propriedade UnattendedApp não é suportada e sempre retorna False."

    ''' <summary>
    ''' This is the generic Appearance text. It names zero as the value whose assignment throws,
    ''' whereas FlatScrollBar_Appearance and MonthView_Appearance instead name a fixed return and
    ''' reject any other value.
    ''' </summary>
    Public Const Appearance As String = _
        "A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção."

    ''' <summary>
    ''' {0} is the argument's current name and {1} the name it had in the Property Set block, so
    ''' their order matters.
    ''' </summary>
    Public Const ArgumentWithDifferentNameInPropertySet As String = _
        "O argumento '{0}' era originalmente nomeado como '{1}' no bloco Property Set."

    ''' <summary>
    ''' Takes one {0}, the ParamArray name, set in single quotes. With {0} = args, the text reads
    ''' "do ParamArray 'args' são modificados". FixParamArray is literal text.
    ''' </summary>
    Public Const AssignedParamArray As String = _
        "Um ou mais elementos do ParamArray '{0}' são modificados, mas as mudanças não são propagadas de volta " & _
        "ao chamador. Considere utilizar o pragma FixParamArray para gerar um novo método compatível."

    ''' <summary>
    ''' No placeholder. The two fragments form two sentences, and the space before the closing quote
    ''' of the first keeps them apart.
    ''' </summary>
    Public Const AssignmentToDefaultFormInstance As String = _
        "O VB.NET não suporta atribuir novos objetos para instâncias de form padrão. Atribuir Nothing implica " & _
        "na criação de uma nova instância com o mesmo efeito."

    ''' <summary>
    ''' First of three ByrefArgumentInProperty messages. Each takes one {0}, the argument name, and
    ''' they differ only in Get, Let or Set at the end. With {0} = Index, this one reads "O
    ''' argumento 'Index' foi passado por referência para Property Get."
    ''' </summary>
    Public Const ByrefArgumentInPropertyGet As String = _
        "O argumento '{0}' foi passado por referência para Property Get."

    ''' <summary>
    ''' Same single {0} as ByrefArgumentInPropertyGet. Only the closing word Let differs, so a
    ''' caller that picks among the three by block kind must pick this one for a Let block.
    ''' </summary>
    Public Const ByrefArgumentInPropertyLet As String = _
        "O argumento '{0}' foi passado por referência para Property Let."

    ''' <summary>
    ''' Completes the Get/Let/Set trio, with the same single {0} for the argument name.
    ''' </summary>
    Public Const ByrefArgumentInPropertySet As String = _
        "O argumento '{0}' foi passado por referência para Property Set."

    ''' <summary>
    ''' {0} is the ByRef parameter name.
    ''' </summary>
    Public Const ByrefVB6Variant As String = _
        "O valor do parameter ByRef '{0}' não será retornado de volta ao chamador se o método sair por causa de uma " & _
        "exceção não tratada."

    ''' <summary>
    ''' The text states that Calendar6 returns 0, labelled vbCalGreg, and that only a non-zero
    ''' assignment throws. Assigning 0, the returned value, is therefore the accepted case.
    ''' </summary>
    Public Const Calendar As String = _
        "A propriedade Calendar não é suportada. A propriedade Calendar6 sempre retorna 0 (vbCalGreg). " & _
        "Atribuir um valor diferente de zero dispara uma exceção."

    ''' <summary>
    ''' The slash in ref/out and the colon are literal characters, not format syntax. Only braces
    ''' matter to String.Format, so this text passes through unchanged.
    ''' </summary>
    Public Const CantUseRefParamsInLambdas As String = _
        "Não é possível garantir a semântica de On Error Resume Next: parâmetros ref/out são proibidos em expressões lambda."

    ''' <summary>
    ''' Only True is named as throwing here, which leaves False as the accepted assignment.
    ''' </summary>
    Public Const ClipControls As String = _
        "A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção."

    ''' <summary>
    ''' No placeholder. The text refers to the statement that follows it, so it reads correctly only
    ''' when placed just before that statement.
    ''' </summary>
    Public Const CommentedAsInvalid As String = _
        "A seguinte instrução foi comentada por que é inválida no .NET."

    ''' <summary>
    ''' Takes one {0}, the COM library name, in single quotes. With {0} = MSXML2, the text ends
    ''' "referencia a biblioteca COM 'MSXML2'."
    ''' </summary>
    Public Const ComTypeLib As String = _
        "O projeto atual referencia a biblioteca COM '{0}'."

    ''' <summary>
    ''' {0} is the variable that the text suggests declaring as AutoStringBuilder.
    ''' </summary>
    Public Const ConcatenationInLoop As String = _
        "Concatenação de string dentro de um loop. Considere declarar a variável '{0}' como um objeto AutoStringBuilder."

    ''' <summary>
    ''' A single sentence stating a Nothing return, with nothing said about calls throwing.
    ''' </summary>
    Public Const ContextInfo_GetTransaction As String = _
        "O método GetTransaction não é suportado e sempre retorna Nothing."

    ''' <summary>
    ''' {0} is inserted without quotes and {1} inside single quotes. Both placeholders are required,
    ''' so two arguments must be supplied, in that order.
    ''' </summary>
    Public Const ConversionPreventsByrefSemantics As String = _
        "Usar o método de conversão {0} no argumento '{1}' impede a semântica de por-referência."

    ''' <summary>
    ''' {0} is the generated method that this one overloads, in single quotes. One argument is
    ''' required.
    ''' </summary>
    Public Const CreatedAliasedMethod As String = _
        "Isto sobrecarrega o método '{0}' que foi gerado para suportar parâmetros ParamArray passados por referência."

    ''' <summary>
    ''' No placeholder. The text states that cursor resources are unsupported and asks for
    ''' conversion to bitmap or icon, followed by manual editing.
    ''' </summary>
    Public Const CursorsNotSupported As String = _
        "Resources de Cursor não são suportados. Converte o resource para bitmap ou icon e então edite este código manualmente."

    ''' <summary>
    ''' The same shape as the other "sempre retorna Nothing" messages, with no assignment clause.
    ''' </summary>
    Public Const DataBindings As String = _
        "A propriedade DataBindings não é suportada e sempre retorna Nothing."

    ''' <summary>
    ''' Load6/Unload6 is literal text. The slash has no meaning to composite formatting, so both
    ''' names appear as written.
    ''' </summary>
    Public Const DataEnvironmentLoadUnload As String = _
        "As funções Load e Unload não são suportados para DataEnvironment. As funções Load6/Unload6 disparam " & _
        "exceções para este caso."

    ''' <summary>
    ''' The text says the returned DataFormats objects come from the inner ActiveX control, which is
    ''' partial support rather than a fixed return.
    ''' </summary>
    Public Const DataGrid_DataFormats As String = _
        "A propriedade DataFormats não é completamente suportada. Ela retorna objetos DataFormats do controle " & _
        "ActiveX interno."

    ''' <summary>
    ''' A single sentence with no placeholder, about Declare statements aimed at the Visual Basic
    ''' runtime.
    ''' </summary>
    Public Const DeclareForVisualBasicRuntime As String = _
        "Instruções Declare usadas para acessar o runtime do Visual Basic não são suportadas."

    ''' <summary>
    ''' The text names the DeepCloning constant and the value True. Both are literal words here and
    ''' are not filled in by formatting.
    ''' </summary>
    Public Const DeepCloningMayBeRequired As String = _
        "Mude a constante DeepCloning para True se a structure contém arrays de arrays ou arrays de structures ICloneable."

    ''' <summary>
    ''' {0} is the form name whose default-instance reference became Me.
    ''' </summary>
    Public Const DefaultFormReferenceInSameForm As String = _
        "Referência a instância padrão do form '{0}' foi convertido para Me."

    ''' <summary>
    ''' {0} is the DataEnvironment name whose default-instance reference became Me.
    ''' </summary>
    Public Const DefaultDataEnvironmentReferenceInSameClass As String = _
        "Referência a instância padrão do DataEnvironment '{0}' foi convertido para Me."

    ''' <summary>
    ''' The parenthesised "nonoptional" is literal text, so the parentheses need no escaping. No
    ''' arguments are needed.
    ''' </summary>
    Public Const DefaultPropertyWithZeroArguments As String = _
        "Propriedades padrão com zero argumentos (nonoptional) não são suportadas."

    ''' <summary>
    ''' {0} is the optional parameter whose default value differs between the Property blocks, in
    ''' single quotes.
    ''' </summary>
    Public Const DifferentDefaultValuesInProperties As String = _
        "O bloco de Property tem diferentes valores para o parâmetro opcional '{0}'."

    ''' <summary>
    ''' No placeholder. The text states that the wider scope is assumed when Property Let and
    ''' Property Set disagree.
    ''' </summary>
    Public Const DifferentScopeInPropertyLetSet As String = _
        "Os blocos Property Let e Property Set tem escopos diferentes. Assumido o escopo maior."

    ''' <summary>
    ''' The text limits DrawMode support to the Line method and names no exception.
    ''' </summary>
    Public Const DrawMode As String = _
        "A propriedade DrawMode é parcialmente suportada e apenas funciona com o método Line."

    ''' <summary>
    ''' First of three DTPicker messages, each a single sentence naming an unsupported event with no
    ''' placeholder.
    ''' </summary>
    Public Const DTPicker_CallbackKeyDown As String = _
        "O evento CallbackKeyDown não é suportado."

    ''' <summary>
    ''' Differs from DTPicker_CallbackKeyDown only in the event name.
    ''' </summary>
    Public Const DTPicker_Format As String = _
        "O evento Format não é suportado."

    ''' <summary>
    ''' Last of the three DTPicker event messages.
    ''' </summary>
    Public Const DTPicker_FormatSize As String = _
        "O evento FormatSize não é suportado."

    ''' <summary>
    ''' Unlike the "sempre retorna" messages, the text states that every call throws.
    ''' </summary>
    Public Const Encoder_EncodeScriptFile As String = _
        "O método EncodeScriptFile não é suportado e sempre dispara uma exceção."

    ''' <summary>
    ''' {0} is the parameter name that may receive a static array.
    ''' </summary>
    Public Const EraseInsideMethod As String = _
        "Se um array estático for passado no parâmetro '{0}', então a função Erase6 deve ser substituída por ClearArray6."

    ''' <summary>
    ''' Two fragments. The text states a Nothing return and points console programs to
    ''' System.Console.
    ''' </summary>
    Public Const FileSystemObject_GetStandardStream As String = _
        "O método GetStandardStream não é suportado e sempre retorna Nothing. Use a classe System.Console se você " & _
        "está criando uma aplicação Console."

    ''' <summary>
    ''' States an empty-string return, with no assignment clause.
    ''' </summary>
    Public Const FileSystemObject_ShareName As String = _
        "A propriedade ShareName não é suportada e sempre retorna uma string vazia."

    ''' <summary>
    ''' No placeholder. The three cases empty, null and missing are listed as literal words.
    ''' </summary>
    Public Const FixOptionalParams As String = _
        "A próxima instrução é válida para parâmetros opcionais que são empty, null, ou missing."

    ''' <summary>
    ''' 0-fsb3D is the stated return, and any other value is described as throwing.
    ''' FlatScrollBar_Arrows below follows the same pattern.
    ''' </summary>
    Public Const FlatScrollBar_Appearance As String = _
        "A propriedade Appearance não é suportada e sempre retorna 0-fsb3D. Atribuir um valor diferente dispara uma exceção."

    ''' <summary>
    ''' 0-cc2Both is a literal value-and-name label. By the text, only assigning that value avoids
    ''' the exception.
    ''' </summary>
    Public Const FlatScrollBar_Arrows As String = _
        "A propriedade Arrows não é suportada e sempre retorna 0-cc2Both. Atribuir um valor diferente dispara uma exceção."

    ''' <summary>
    ''' No placeholder. This one-sentence text states that the FontChanged handler is not invoked.
    ''' </summary>
    Public Const FontChangedEventHandlerNotInvoked As String = _
        "Handler para o evento FontChanged não é invocado."

    ''' <summary>
    ''' The stated return is True, and any different value is described as throwing.
    ''' </summary>
    Public Const FontTransparent As String = _
        "A propriedade FontTransparent não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção."

    ''' <summary>
    ''' TransposeArray6 is named as literal text. The text applies only when the processing order of
    ''' the For Each loop matters.
    ''' </summary>
    Public Const ForEachOnMultidimArray As String = _
        "Insira uma chamada para a função TransposeArray6 se a ordem de processamento do seguinte loop For Each é significativa."

    ''' <summary>
    ''' The text warns of possible runtime errors on assignment rather than stating a fixed return.
    ''' </summary>
    Public Const Frame_BorderStyle As String = _
        "Atribuições a propriedade BorderStyle podem causar erros de execução."

    ''' <summary>
    ''' {0} is the variable or member whose type was inferred. "variável/membro" is literal. Unlike
    ''' most messages here, the text has no closing period.
    ''' </summary>
    Public Const GeneratedInferredType As String = _
        "O tipo de dado da variável/membro '{0}' foi inferido"

    ''' <summary>
    ''' No placeholder. ref/out is literal text, as in CantUseRefParamsInLambdas.
    ''' </summary>
    Public Const GeneratedOverloads As String = _
        "Esta sobrecarga foi criada para tratar parâmetros opcionais ou ref/out."

    ''' <summary>
    ''' The text ties weight 400 to regular fonts and 700 to bold ones; these are the only two
    ''' values it says are returned.
    ''' </summary>
    Public Const GetFontWeight As String = _
        "A propriedade Font.Weight não é suportada. Este método retorna 400 para fontes regulares ou " & _
        "700 para fontes em negrito."

    ''' <summary>
    ''' Two fragments. The text names For and For Each loops and offers a subroutine or a Do While
    ''' loop as alternatives.
    ''' </summary>
    Public Const GosubInsideFor As String = _
        "Instruções GoSub/On Gosub dentro de laços For ou For Each não são suportadas. Converte o código " & _
        "alvo para uma sub-rotina ou use o laço Do While."

    ''' <summary>
    ''' {0} is a label name that the text expects to follow the Goto/Gosub.
    ''' </summary>
    Public Const GosubInsideSingleLineIf As String = _
        "Converte a próxima instrução em bloco If...EndIf multilinha, e garante que o label '{0}' seguirá a instrução Goto/Gosub."

    ''' <summary>
    ''' Covers GoSub, On GoTo and On GoSub together in one message, with no placeholder.
    ''' </summary>
    Public Const GoSubKeyword As String = _
        "Instruções GoSub, On GoTo, e On GoSub produzem códigos difíceis de manter. Por favor edite o código " & _
        "VB6 original e tente eliminar tais instruções."

    ''' <summary>
    ''' States a False return and says nothing about assignment.
    ''' </summary>
    Public Const HasDC As String = _
        "A propriedade HasDC não é suportada e sempre retorna False."

    ''' <summary>
    ''' Names ReleaseHdc as literal text. This declaration is indented differently from its
    ''' neighbours, which has no effect on the value.
    ''' </summary>
    Public Const hDC As String = _
       "A propriedade hDC requer que o método ReleaseHdc quando um handle hDC não for mais usado."

    ''' <summary>
    ''' Icon.ToBitmap is literal text here, not a placeholder. The message takes no arguments.
    ''' </summary>
    Public Const IconsNeedConversion As String = _
        "Resouces do tipo Icon devem ser convertidos para bitmaps, chamando-se o método Icon.ToBitmap."

    ''' <summary>
    ''' The # signs and the comma before #ElseIf are plain characters, since composite formatting
    ''' treats only braces specially.
    ''' </summary>
    Public Const IgnoredIfBlock As String = _
        "Códigos que estão dentro de blocos #If ,#ElseIf, ou #Else não serão convertidos."

    ''' <summary>
    ''' The shortest "não é suportada" form: no return value and no assignment clause.
    ''' </summary>
    Public Const Image As String = _
        "A propriedade Image não é suportada."

    ''' <summary>
    ''' imlSelected and imlFocus are the two Style values the text names as unsupported.
    ''' </summary>
    Public Const ImageList_Draw As String = _
        "O método Draw method não suporta os valores imlSelected e imlFocus para o parâmetro Style."

    ''' <summary>
    ''' Three fragments. The text states that IMEStatus6 returns 0 and points to DefaultImeMode and
    ''' the ImeMode enumeration in System.Windows.Forms.
    ''' </summary>
    Public Const IMEStatus As String = _
        "A função IMEStatus não é suportada. A função IMEStatus6 sempre retorna 0. No .NET, esta funcionalidade " & _
        "é substituída pela propriedade DefaultImeMode na maioria dos controles e pela enumeração ImeMode, ambas " & _
        "no namespace System.Windows.Forms."

    ''' <summary>
    ''' {0} is the variable that lacks an explicit declaration, in single quotes.
    ''' </summary>
    Public Const ImplicitlyDeclared As String = _
        "A variável '{0}' não foi declarada explicitamente."

    ''' <summary>
    ''' No placeholder and no stated return, only that the method is unsupported.
    ''' </summary>
    Public Const IMTxAS_RecycleSurrogate As String = _
        "O método RecycleSurrogate não é suportado."

    ''' <summary>
    ''' The text says SafeRef returns its own argument, so the result is the value passed in rather
    ''' than a fixed constant.
    ''' </summary>
    Public Const IMTxAS_SafeRef As String = _
        "O método SafeRef não é suportado e sempre retorna o próprio argumento."

    ''' <summary>
    ''' {0} is the member name. VB6Variant in the parentheses is literal text.
    ''' </summary>
    Public Const InnerObjectArrayAssumed As String = _
        "O membro '{0}' assume que contém um array de elementos padrão (não VB6Variant)."

    ''' <summary>
    ''' As with LeftB, the length here is in bytes, not characters.
    ''' </summary>
    Public Const InputB As String = _
        "A função InputB não é suportada. A função InputB6 se comporta como InputString, exceto que considera " & _
        "o comprimento em bytes e não em caracteres."

    ''' <summary>
    ''' Same pattern as FontTransparent: a True return, and an exception for any other value.
    ''' </summary>
    Public Const Label_WordWrap As String = _
        "A propriedade WordWrap não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção."

    ''' <summary>
    ''' Counts in this message are in bytes. Using the doubling stated under LenB, 4 bytes span 2
    ''' characters.
    ''' </summary>
    Public Const LeftB As String = _
        "A função LeftB não é suportada. A função LeftB6 se comporta como Left, exceto que considera " & _
        "o comprimento em bytes e não em caracteres."

    ''' <summary>
    ''' By this text, a 5-character string gives LenB6 = 10, twice the character count. A Structure
    ''' gives the Marshal.SizeOf result instead.
    ''' </summary>
    Public Const LenB As String = _
        "A função LenB não é suportada. A função LenB6 retorna duas vezes o número de caracteres " & _
        "(se for utilizada uma string como argumento) ou o valor retornado pelo método " & _
        "System.Runtime.InteropServices.Marshal.SizeOf (se for utilizado Structures como argumento)."

    ''' <summary>
    ''' The text states that the event is never raised, which differs from messages that say a call
    ''' throws.
    ''' </summary>
    Public Const LinkError As String = _
        "O evento LinkError não é suportado e nunca é disparado."

    ''' <summary>
    ''' The text says the assigned value is kept but has no effect, so neither a read nor a write is
    ''' described as throwing.
    ''' </summary>
    Public Const LinkTimeout As String = _
        "A propriedade LinkTimeout não é suportada. Ela retém o valor atribuído mas não há efeito algum."

    ''' <summary>
    ''' By this text, reads give the parent VB6ListItem's Icon. Nothing is the one assignment
    ''' excluded from throwing.
    ''' </summary>
    Public Const ListSubItem_ReportIcon As String = _
        "A propriedade ReportIcon não é suportada e sempre retorna valor da propriedade Icon do objeto " & _
        "VB6ListItem parente. Atribuir um valor diferente, que não seja Nothing, dispara uma exceção."

    ''' <summary>
    ''' An empty-string return, and an exception for any different value.
    ''' </summary>
    Public Const ListSubItem_ToolTipText As String = _
        "A propriedade ToolTipText não é suportada e sempre retorna uma string vazia. Atribuir um valor " & _
        "diferente dispara uma exceção."

    ''' <summary>
    ''' The text states that any assignment throws, not only a different value, and that reads give
    ''' SmallImageList.
    ''' </summary>
    Public Const ListView_ColumnHeaderIcons As String = _
        "A propriedade ColumnHeaderIcons não é suportada e sempre retorna o valor da propriedade SmallImageList. " & _
        "Atribuir um valor dispara uma exceção."

    ''' <summary>
    ''' A False return and an exception for any other value, as in ListView_Ghosted.
    ''' </summary>
    Public Const ListView_FlatScrollBar As String = _
        "A propriedade FlatScrollBar não é suportada e sempre retorna False. Atribuir um valor diferente dispara uma exceção."

    ''' <summary>
    ''' Same wording as ListView_FlatScrollBar apart from the property name.
    ''' </summary>
    Public Const ListView_Ghosted As String = _
        "A propriedade Ghosted não é suportada e sempre retorna False. Atribuir um valor diferente dispara uma exceção."

    ''' <summary>
    ''' Two fragments. The parenthetical limits where the picture shows and names no exception.
    ''' </summary>
    Public Const ListView_Picture As String = _
        "A propriedade Picture do controle ListView não é completamente suportado pelo .NET " & _
        "(aparece apenas onde não há células presentes)."

    ''' <summary>
    ''' 1-Opaque is the stated return, so by the text 1 is the accepted assignment.
    ''' </summary>
    Public Const ListView_TextBackground As String = _
        "A propriedade TextBackground não é suportada e sempre retorna 1-Opaque. Atribuir um valor diferente " & _
        "dispara uma exceção."

    ''' <summary>
    ''' By the text, LoadPicture6 throws as soon as any argument other than FileName is given.
    ''' </summary>
    Public Const LoadPicture As String = _
        "A função LoadPicture não é completamente suportado. A função LoadPicture6 dispara uma exceção se algum " & _
        "argumento além de FileName for informado."

    ''' <summary>
    ''' No placeholder. My.Resources is named as literal text.
    ''' </summary>
    Public Const LoadResData As String = _
        "Se possível, troque a chamada a função LoadResData pela referência a membros do objeto My.Resources."

    ''' <summary>
    ''' Each doubled "" inside the literal becomes one quote character, and the space sits inside
    ''' the quotes. The rendered text is therefore " bmp", " cur" ou " ico". &lt;TYPE&gt; and
    ''' &lt;NNN&gt; are literal text, not placeholders, so formatting leaves them as they are.
    ''' </summary>
    Public Const LoadResPicture As String = _
        "Se possível, substitua a chamada a função LoadResPicture pela referência a um membro de My. Resources.<TYPE> <NNN>, " & _
        "onde TYPE pode ser "" bmp"", "" cur"" ou "" ico"" e NNN é o resource ID."

    ''' <summary>
    ''' str&lt;NNN&gt; is literal text. Per the text, a resource ID of 101 would correspond to
    ''' My.Resources.str101. No argument fills NNN.
    ''' </summary>
    Public Const LoadResString As String = _
        "Se possível, substitua a chamada a função LoadResString pela referência a um membro de My.Resources.str<NNN>, onde NNN é o resource ID."

    ''' <summary>
    ''' {0} stands without quotes, so the file name appears bare in the sentence.
    ''' </summary>
    Public Const LocalizedResourceFile As String = _
       "O arquivo de recurso localizado adicional {0} foi criado. Incluir este arquivo no projeto atual e escrever um código para usá-lo."

    ''' <summary>
    ''' No placeholder. The text says the copy is attempted but may cause errors.
    ''' </summary>
    Public Const LSet_Structures As String = _
        "A palavra-chave LSet não tem suporte para estruturas. A versão existente irá tentar fazer a cópia, mas pode provocar erros na aplicação."

    ''' <summary>
    ''' A semicolon separates the two clauses. Zero is returned, and only a non-zero assignment is
    ''' described as throwing.
    ''' </summary>
    Public Const MaskEditBox_MaxLength As String = _
        "A propriedade MaxLength não é suportada e sempre retorna 0; Atribuir um valor diferente de zero dispara uma exceção."

    ''' <summary>
    ''' Zero is the accepted assignment, by the same "diferente de zero" wording as
    ''' MaskEditBox_MaxLength.
    ''' </summary>
    Public Const Menu_NegotiatePosition As String = _
        "A propriedade NegotiatePosition não é suportada. Atribuir um valor diferente de zero dispara uma exceção."

    ''' <summary>
    ''' {0} starts the sentence and takes a count, not a name. With 3, the text reads "3 blocos
    ''' If...End If encadeados foram combinados."
    ''' </summary>
    Public Const MergedIfs As String = _
        "{0} blocos If...End If encadeados foram combinados."

    ''' <summary>
    ''' Only the start argument is stated to be in bytes here, unlike LeftB and RightB, which speak
    ''' of the length.
    ''' </summary>
    Public Const MidB As String = _
        "A função MidB não é suportada. A função MidB6 se comporta como a função Mid, exceto que o argumento " & _
        "de início é computado em bytes ao invés de caracteres."

    ''' <summary>
    ''' The doubled quotes render as "As" with the quotes around it; {0} is the symbol name in
    ''' single quotes.
    ''' </summary>
    Public Const MissingAs As String = _
        "O símbolo '{0}' foi definido sem o uso explícito da cláusula ""As""."

    ''' <summary>
    ''' {0} is the expression whose default member could not be read; the matching setter message is
    ''' MissingSetDefaultMember.
    ''' </summary>
    Public Const MissingGetDefaultMember As String = _
        "Não é possível ler o membro padrão de '{0}'. Considere utilizar a rotina GetDefaultMember6."

    ''' <summary>
    ''' Pairs with MissingGetDefaultMember and takes the same single {0}.
    ''' </summary>
    Public Const MissingSetDefaultMember As String = _
        "Não é possível atribuir ao membro padrão de '{0}'. Considere utilizar a rotina SetDefaultMember6."

    ''' <summary>
    ''' 1-cc23D is the stated return, and by the text any other assignment throws.
    ''' </summary>
    Public Const MonthView_Appearance As String = _
        "A propriedade Appearance não é suportada e sempre retorna 1-cc23D. Atribuir um valor diferente dispara uma exceção."

    ''' <summary>
    ''' A bare "não é suportada" with no return value stated.
    ''' </summary>
    Public Const MonthView_BackColor As String = _
        "A propriedade BackColor não é suportada."

    ''' <summary>
    ''' 0-cc2None is the stated return. The clause is split across two fragments, and the space
    ''' before the closing quote joins "diferente" and "dispara".
    ''' </summary>
    Public Const MonthView_BorderStyle As String = _
        "A propriedade BorderStyle não é suportada e sempre retorna 0-cc2None. Atribuir um valor diferente " & _
        "dispara uma exceção."

    ''' <summary>
    ''' Names VB6Helpers.IgnoreErrorExpr as literal text. Two fragments are joined after "método".
    ''' </summary>
    Public Const NextStatementMightThrow As String = _
        "Não é possível forçar a semântica de On Error Resume Next: insira manualmente uma chamada ao método " & _
        "VB6Helpers.IgnoreErrorExpr se necessário."

    ''' <summary>
    ''' Object is a reserved word, so this declaration needs the brackets. Qualified access after a
    ''' dot, as in VB6WarningMessages.Object, works without them.
    ''' </summary>
    Public Const [Object] As String = _
        "A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."

    ''' <summary>
    ''' No placeholder. The text points to the arguments of the Construct method for the
    ''' construction string.
    ''' </summary>
    Public Const ObjectConstruct_ConstructString As String = _
        "Você pode acessar a string de construção COM+ diretamente dos argumentos passados para o método Construct."

    ''' <summary>
    ''' States a zero return, with no assignment clause.
    ''' </summary>
    Public Const ObjectContext_Count As String = _
        "A propriedade Count não é suportada e sempre retorna zero."

    ''' <summary>
    ''' Like ObjectSerializationCode, this text has no closing period. The two differ only in
    ''' serializa and deserializa.
    ''' </summary>
    Public Const ObjectDeserializationCode As String = _
        "Insira o código que deserializa o objeto aqui"

    ''' <summary>
    ''' Two fragments. The text names the Enabled property of the ObjectPooling attribute and the
    ''' value True, along with the Activate and Deactivate methods.
    ''' </summary>
    Public Const ObjectPooling As String = _
        "Troque o valor da propriedade Enabled do atributo ObjectPooling para True se este objeto COM+ deve " & _
        "ser pooled ou se os métodos Activate e Deactivate são chamados."

    ''' <summary>
    ''' Counterpart of ObjectDeserializationCode, with the same structure and no placeholder.
    ''' </summary>
    Public Const ObjectSerializationCode As String = _
        "Insira o código que serializa o objeto aqui"

    ''' <summary>
    ''' ObjPtr6 is described as always throwing. StrPtr and VarPtr below use matching wording.
    ''' </summary>
    Public Const ObjPtr As String = _
        "A função ObjPtr não é suportada. A função ObjPtr6 sempre dispara uma exceção."

    ''' <summary>
    ''' VB6Helpers.OnErrorResumeNext=False is literal text. The equals sign has no meaning to
    ''' composite formatting.
    ''' </summary>
    Public Const OnErrorGotoZeroInsideLambda As String = _
        "As instruções On Error Goto 0/-1 não são suportadas. Defina VB6Helpers.OnErrorResumeNext=False para " & _
        "desabilitar temporariamente o tratamento de erros."

    ''' <summary>
    ''' Nothing is the accepted assignment. Any other value is described as throwing.
    ''' </summary>
    Public Const Palette As String = _
        "A propriedade Palette não é suportada. Atribuir um valor diferente de Nothing dispara uma exceção."

    ''' <summary>
    ''' Zero is the accepted assignment, as in Menu_NegotiatePosition.
    ''' </summary>
    Public Const PaletteMode As String = _
        "A propriedade PaletteMode não é suportada. Atribuir um valor diferente de zero dispara uma exceção."

    ''' <summary>
    ''' The accepted value here is 1, not 0. Assigning 0 is what throws, unlike the neighbouring
    ''' ProgressBar messages.
    ''' </summary>
    Public Const ProgressBar_BorderStyle As String = _
        "A propriedade BorderStyle não é suportada. Esta propriedade sempre retorna 1-FixedSingle. Atribuir um " & _
        "valor diferente de 1 dispara uma exceção."

    ''' <summary>
    ''' By the text, False is returned and True throws, so False is the one accepted value.
    ''' </summary>
    Public Const ProgressBar_Negotiate As String = _
        "A propriedade Negotiate não é suportada. Esta propriedade sempre retorna False. Atribuir True dispara " & _
        "uma exceção."

    ''' <summary>
    ''' 0-Horizontal is returned. By the text, assigning 0 is accepted and anything else throws.
    ''' </summary>
    Public Const ProgressBar_Orientation As String = _
        "A propriedade Orientation não é suportada. Esta propriedade sempre retorna 0-Horizontal. Atribuir um " & _
        "valor diferente de zero dispara uma exceção."

    ''' <summary>
    ''' {1} comes just before the closing period after "método(s) .NET:", so a whole list of method
    ''' names can fill it as one argument.
    ''' </summary>
    Public Const ReplaceableDeclare As String = _
        "Você pode substituir as chamadas à rotina '{0}' pelo(s) seguinte(s) método(s) .NET: {1}."

    ''' <summary>
    ''' No placeholder. This is a one-sentence notice about Resume becoming GoTo.
    ''' </summary>
    Public Const ResumeStatementConvertedToGoto As String = _
        "A instrução Resume foi convertida para a instrução GoTo."

    ''' <summary>
    ''' No placeholder. The text refers to the current method.
    ''' </summary>
    Public Const ReturnWithoutGoSubs As String = _
        "O código VB6 contém Return mas nenhum GoSub foi encontrado no método atual."

    ''' <summary>
    ''' A False return, and True is described as throwing.
    ''' </summary>
    Public Const RichTextBox_AutoVerbMenu As String = _
        "A propriedade AutoVerb não é suportada e sempre retorna False. Atribuir True dispara uma exceção."

    ''' <summary>
    ''' Same pattern as RichTextBox_AutoVerbMenu: False is returned and True throws.
    ''' </summary>
    Public Const RichTextBox_DisableNoScroll As String = _
        "A propriedade DisableNoScroll não é suportada e sempre retorna False. Atribuir True dispara uma exceção."

    ''' <summary>
    ''' The text states an empty collection of System.Object, not Nothing.
    ''' </summary>
    Public Const RichTextBox_OleObjects As String = _
        "A propriedade OLEObjects não é suportada e sempre retorna uma coleção vazia de objetos System.Object."

    ''' <summary>
    ''' States that every call throws, like Slider_ClearSel and the ToolBar method messages.
    ''' </summary>
    Public Const RichTextBox_SelPrint As String = _
        "O método SelPrint não é suportado e uma chamada a ele dispara uma exceção."

    ''' <summary>
    ''' Counts here are in bytes. Using the doubling stated under LenB, 6 bytes correspond to 3
    ''' characters.
    ''' </summary>
    Public Const RightB As String = _
        "A função RightB não é suportada. A função RightB6 se comporta como a função Right, exceto que retorna " & _
        "o comprimento em bytes ao inves de caracteres."

    ''' <summary>
    ''' The text says the BMP format is used regardless of other choices, with no exception named.
    ''' </summary>
    Public Const SavePicture As String = _
        "A função SavePicture não é completamente suportada. A função SavePicture6 sempre salva a imagem no formato BMP."

    ''' <summary>
    ''' Two fragments that parallel Screen_Fonts. Both name the FontFamily.Families collection to
    ''' suppress the warning.
    ''' </summary>
    Public Const Screen_FontCount As String = _
        "Este propriedade retorna o número de famílias de fontes e não inclui as versões dos conjuntos de caracteres " & _
        "dentro das famílias. Utilizar a coleção FontFamily.Families para suprimir esse aviso."

    ''' <summary>
    ''' Matches Screen_FontCount except that it speaks of a collection instead of a number.
    ''' </summary>
    Public Const Screen_Fonts As String = _
        "Essa propriedade retorna a coleção de famílias de fontes e não inclui as versões dos conjuntos de caracteres " & _
        "dentro das famílias. Utilizar a coleção FontFamily.Families para suprimir esse aviso."

    ''' <summary>
    ''' Any assignment is described as throwing, not only a different value.
    ''' </summary>
    Public Const Screen_MouseIcon As String = _
        "A propriedade MouseIcon sempre retorna Nothing. Atribuição a ela dispara uma exceção."

    ''' <summary>
    ''' The text limits the effect to a current form that is a VB6Form.
    ''' </summary>
    Public Const Screen_MousePointer As String = _
        "A propriedade Screen6.MousePointer retorna ou atribui a propriedade MousePointer do form atual, mas " & _
        "apenas se ele for um VB6Form."

    ''' <summary>
    ''' The text says the result equals GetDirectCallerName.
    ''' </summary>
    Public Const SecurityProperty_GetDirectCreatorName As String = _
        "O método GetDirectCreatorName não é suportado e sempre retorna o mesmo valor do método GetDirectCallerName."

    ''' <summary>
    ''' Parallel to the Direct pair above: the text says the result equals GetOriginalCallerName.
    ''' </summary>
    Public Const SecurityProperty_GetOriginalCreatorName As String = _
        "O método GetOriginalCreatorName não é suportado e sempre retorna o mesmo valor do método GetOriginalCallerName."

    ''' <summary>
    ''' By this text, a weight of 300 sets Bold to False and a weight of 800 sets it to True. The
    ''' thresholds are 400 or less and 700 or more.
    ''' </summary>
    Public Const SetFontWeight As String = _
        "A propriedade Font.Weight não é suportada. Este método atribui False na propriedade Bold se " & _
        "o valor for 400 ou menos, ou atribui True na propriedade Bold se o valor for 700 ou mais."

    ''' <summary>
    ''' First of six Slider messages. This one states that every call throws.
    ''' </summary>
    Public Const Slider_ClearSel As String = _
        "O método ClearSel não é suportado e uma chamada a ele dispara uma exceção."

    ''' <summary>
    ''' False is returned and True throws.
    ''' </summary>
    Public Const Slider_SelectRange As String = _
        "A propriedade SelectRange não é suportada e sempre retorna False. Atribuir True dispara uma exceção."

    ''' <summary>
    ''' Zero is returned, and only a non-zero assignment is described as throwing.
    ''' </summary>
    Public Const Slider_SelLength As String = _
        "A propriedade SelLength não é suportada e sempre retorna 0. Atribuir um valor diferente de zero dispara uma exceção."

    ''' <summary>
    ''' Same wording as Slider_SelLength apart from the property name.
    ''' </summary>
    Public Const Slider_SelStart As String = _
        "A propriedade SelStart não é suportada e sempre retorna 0. Atribuir um valor diferente de zero dispara uma exceção."

    ''' <summary>
    ''' An empty-string return, with any different value described as throwing.
    ''' </summary>
    Public Const Slider_Text As String = _
        "A propriedade Text não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente " & _
        "dispara uma exceção."

    ''' <summary>
    ''' 0-AboveLeft is the stated return, and zero is the accepted assignment.
    ''' </summary>
    Public Const Slider_TextPosition As String = _
        "A propriedade TextPosition não é suportada e sempre retorna 0-AboveLeft. Atribuir um valor diferente " & _
        "de zero dispara uma exceção."

    ''' <summary>
    ''' The text says the event is never raised on this control.
    ''' </summary>
    Public Const SSOption_DblClick As String = _
        "O evento DblClick não é suportado e nunca é disparado nesse controle."

    ''' <summary>
    ''' One message covers both BackColor and ForeColor, as the plural wording shows.
    ''' </summary>
    Public Const SSTab_BackColor As String = _
        "As propriedades BackColor e ForeColor não são suportadas."

    ''' <summary>
    ''' Nothing is returned, and any non-Nothing assignment is described as throwing.
    ''' </summary>
    Public Const SSTab_Picture As String = _
        "A propriedade Picture não é suportada e sempre retorna Nothing. Atribuir um valor diferente de Nothing " & _
        "dispara uma exceção."

    ''' <summary>
    ''' A semicolon joins the clauses. True is returned and False throws.
    ''' </summary>
    Public Const SSTab_ShowFocusRect As String = _
        "A propriedade ShowFocusRect não é suportada e sempre retorna True; atribuir False dispara uma exceção."

    ''' <summary>
    ''' The text describes approximation through TabControl.SizeMode rather than an exception.
    ''' </summary>
    Public Const SSTab_Style As String = _
        "A propriedade Style não é suportada mas se aproxima do comportamento esperado pela " & _
        "configuração da propriedade TabControl.SizeMode."

    ''' <summary>
    ''' Same shape as SSTab_Picture: Nothing is returned, and any non-Nothing value throws.
    ''' </summary>
    Public Const SSTab_TabPicture As String = _
        "A propriedade TabPicture não é suportada e sempre retorna Nothing. Atribuir um valor diferente de " & _
        "Nothing dispara uma exceção."

    ''' <summary>
    ''' The text describes approximation through TabControl.MultiLine, parallel to SSTab_Style.
    ''' </summary>
    Public Const SSTab_TabsPerRow As String = _
        "A propriedade TabsPerRows não é suportada mas se aproxima do comportamento esperado pela " & _
        "configuração da propriedade TabControl.MultiLine."

    ''' <summary>
    ''' False is returned and True throws, the reverse of Label_WordWrap.
    ''' </summary>
    Public Const SSTab_WordWrap As String = _
        "A propriedade WordWrap não é suportada e sempre retorna False. Atribuir True dispara uma exceção."

    ''' <summary>
    ''' Same wording as ObjPtr, with StrPtr6 in place of ObjPtr6.
    ''' </summary>
    Public Const StrPtr As String = _
        "A função StrPtr não é suportada. A função StrPtr6 sempre dispara uma exceção."

    ''' <summary>
    ''' {0} is the Font variable that lost its WithEvents clause, in single quotes.
    ''' </summary>
    Public Const SuppressWithEventsWithFonts As String = _
        "A cláusula WithEvents foi removida da variável '{0}', objetos Font do .NET não expões nenhum evento."

    ''' <summary>
    ''' First of six TabStrip messages. The text says the method has no effect, rather than
    ''' throwing.
    ''' </summary>
    Public Const TabStrip_DeselectAll As String = _
        "O método DeselectAll não é suportado e sua utilização não resulta em nenhum efeito."

    ''' <summary>
    ''' False is returned and True throws.
    ''' </summary>
    Public Const TabStrip_HighLighted As String = _
        "A propriedade HighLighted não é suportada e sempre retorna False. Atribuir True dispara uma exceção."

    ''' <summary>
    ''' Same wording as TabStrip_HighLighted apart from the property name.
    ''' </summary>
    Public Const TabStrip_MultiSelect As String = _
        "A propriedade MultiSelect não é suportada e sempre retorna False. Atribuir True dispara uma exceção."

    ''' <summary>
    ''' True is returned and False throws, the reverse of its TabStrip neighbours.
    ''' </summary>
    Public Const TabStrip_Separators As String = _
        "A propriedade Separators não é suportada e sempre retorna True. Atribuir False dispara uma exceção."

    ''' <summary>
    ''' Zero is returned, and only a non-zero assignment is described as throwing.
    ''' </summary>
    Public Const TabStrip_TabMinWidth As String = _
        "A propriedade TabMinWidth não é suportada e sempre retorna 0. Atribuir um valor diferente de zero dispara uma exceção."

    ''' <summary>
    ''' 0-Standard is the stated return, so zero is the accepted assignment.
    ''' </summary>
    Public Const TabStrip_TabStyle As String = _
        "A propriedade TabStyle não é suportada e sempre retorna 0-Standard. Atribuir um valor diferente de " & _
        "zero dispara uma exceção."

    ''' <summary>
    ''' Uses 0=None with an equals sign where other messages use a hyphen. By the text, any
    ''' assignment throws.
    ''' </summary>
    Public Const ToolBar_BorderStyle As String = _
        "A propriedade BorderStyle não é suportada e sempre retorna 0=None. Atribuir um valor a ela dispara uma exceção."

    ''' <summary>
    ''' No placeholder. The text ties the unsupported Change event to the .NET ToolBar.
    ''' </summary>
    Public Const ToolBar_Change As String = _
        "O evento Change não é suportado por que o objeto ToolBar do .NET não pode ser alterado."

    ''' <summary>
    ''' States an empty-collection return, with no assignment clause.
    ''' </summary>
    Public Const ToolBar_Controls As String = _
        "A propriedade Controls não é suportada e sempre retorna uma coleção vazia."

    ''' <summary>
    ''' States that every call throws, like ToolBar_RestoreToolbar and ToolBar_SaveToolbar.
    ''' </summary>
    Public Const ToolBar_Customize As String = _
        "O método Customize não é suportado e uma chamada a ele dispara uma exceção."

    ''' <summary>
    ''' Reads give the ImageList value, and any assignment is described as throwing.
    ''' ToolBar_HotImageList matches.
    ''' </summary>
    Public Const ToolBar_DisabledImageList As String = _
        "A propriedade DisabledImageList não é suportada e sempre retorna o valor da propriedade ImageList. " & _
        "Atribuir um valor dispara uma exceção."

    ''' <summary>
    ''' Same two sentences as ToolBar_DisabledImageList apart from the property name.
    ''' </summary>
    Public Const ToolBar_HotImageList As String = _
        "A propriedade HotImageList não é suportada e sempre retorna o valor da propriedade ImageList. " & _
        "Atribuir um valor dispara uma exceção."

    ''' <summary>
    ''' Matches ToolBar_Customize and ToolBar_SaveToolbar apart from the method name.
    ''' </summary>
    Public Const ToolBar_RestoreToolbar As String = _
        "O método RestoreToolbar não é suportado e uma chamada a ele dispara uma exceção."

    ''' <summary>
    ''' Last of the three ToolBar method messages that state every call throws.
    ''' </summary>
    Public Const ToolBar_SaveToolbar As String = _
        "O método SaveToolbar não é suportado e uma chamada a ele dispara uma exceção."

    ''' <summary>
    ''' 0=tbrStandard is the stated return. Any assignment is described as throwing.
    ''' </summary>
    Public Const ToolBar_Style As String = _
        "A propriedade Style não é suportada e sempre retorna 0=tbrStandard. Atribuir um valor dispara uma exceção."

    ''' <summary>
    ''' States that every call throws. It takes no placeholder.
    ''' </summary>
    Public Const TreeView_CreateDragImage As String = _
        "O método CreateDrawImage não é suportado e uma chamada a ele dispara uma exceção."

    ''' <summary>
    ''' The text names 0-tvwAutomatic as the LabelEdit value under which the method works.
    ''' </summary>
    Public Const TreeView_StartLabelEdit As String = _
        "O método StartLabelEdit só funciona se a propriedade LabelEdit estiver como 0-tvwAutomatic."

    ''' <summary>
    ''' No placeholder. The text contrasts On Error Goto with the try-catch block it became.
    ''' </summary>
    Public Const TryCatchNotFunctionallyEquivalent As String = _
        "A instrução On Error Goto foi convertido para o bloco try-catch do qual não possui a mesma funcionalidade."

    ''' <summary>
    ''' Takes no placeholder and passes through String.Format unchanged.
    ''' </summary>
    Public Const UdtAssignmentToVB6Variant As String = _
        "Fields in a user-defined type stored in a VB6Variant variable can't be written to."

    ''' <summary>
    ''' Two fragments. The text asks for the variable to be moved to module level and the conversion
    ''' rerun.
    ''' </summary>
    Public Const UnableToApplyThreadStatic As String = _
        "Não é possível aplicar o atributo ThreadStatic em variáveis local estáticas. Transforma a variável " & _
        "em uma variável de módulo e refaça a conversão."

    ''' <summary>
    ''' Names On Error and GoSub as the statements that prevent Try-Finally cleanup of IDisposable
    ''' locals.
    ''' </summary>
    Public Const UnableToAutoDispose As String = _
        "Instruções On Error ou GoSub previnem a a geração de blocos Try-Finally que limpam variáveis locais IDisposable."

    ''' <summary>
    ''' {0} is the binary property name, in single quotes.
    ''' </summary>
    Public Const UnableToExtractBinaryProperty As String = _
        "Não é possível extrair a propriedade binária '{0}'."

    ''' <summary>
    ''' The marker here is §0, not {0}. Composite formatting leaves §0 untouched, so changing it to
    ''' {0}, or the reverse, changes how this text has to be filled in.
    ''' </summary>
    Public Const UnableToInsertPostCallStatements As String = _
        "Não é possível inserir este código após a instrução anterior: §0"

    ''' <summary>
    ''' This uses the same §0 marker as UnableToInsertPostCallStatements; keep the two messages in
    ''' step.
    ''' </summary>
    Public Const UnableToInsertPreCallStatements As String = _
        "Não é possível inserir este código antes da próxima instrução: §0"

    ''' <summary>
    ''' No placeholder. The text refers to the statement that follows it.
    ''' </summary>
    Public Const UnableToTranslateCurrentStatement As String = _
       "Não foi possível traduzir a instrução a seguir. Por favor corrija o código manualmente."

    ''' <summary>
    ''' No placeholder. The text is scoped to the current method.
    ''' </summary>
    Public Const UnableToUseTryCatch As String = _
        "Não é possível utilizar Try-Catch no método atual."

    ''' <summary>
    ''' {0} is the parameter name. With {0} = count, the text reads "O parâmetro 'count' não foi
    ''' modificado".
    ''' </summary>
    Public Const UnassignedParameter As String = _
        "O parâmetro '{0}' não foi modificado ou passado para um método que o modifique. Considere remover o ByRef."

    ''' <summary>
    ''' {0} is the variable name. The text asks for a numeric literal or constant and excludes
    ''' arithmetic in the size.
    ''' </summary>
    Public Const UnknownFixedLengthStringSize As String = _
        "Tamanho desconhecido para a variável string de tamanho fixo '{0}': troque a declaração para utilizar um " & _
        "valor numérico ou uma constante que tenha um valor numérico (operações matemáticas não são permitidas)."

    ''' <summary>
    ''' {0} is the method name. The text explains why it is empty rather than naming a fault.
    ''' </summary>
    Public Const UnnecessaryInitializeMethod As String = _
        "O método '{0}' está vazio por que todas as instruções de inicialização foram substituídas por " & _
        "inicialização de campos de classe."

    ''' <summary>
    ''' {0} is the method name, in single quotes.
    ''' </summary>
    Public Const UnnecessaryTerminateMethod As String = _
        "O método '{0}' parece ser inútil. Por favor remova ele do projeto original e reinicie a conversão."

    ''' <summary>
    ''' Pairs with UnreachableCodeRemoved. The wording differs by detectado versus removido.
    ''' </summary>
    Public Const UnreachableCode As String = _
        "Código inacessível detectado."

    ''' <summary>
    ''' The past-tense counterpart of UnreachableCode.
    ''' </summary>
    Public Const UnreachableCodeRemoved As String = _
        "Código inacessível removido."

    ''' <summary>
    ''' {0} is the property name. Project Dumper is literal text.
    ''' </summary>
    Public Const UnreadableProperty As String = _
        "Não é possível ler a propriedade '{0}'. Por favor execute o addin Project Dumper dentro do Visual Basic 6."

    ''' <summary>
    ''' {0} is the type library name. The text suggests removing its reference in the VB6 project.
    ''' </summary>
    Public Const UnreferencedTypeLib As String = _
        "A biblioteca de tipos '{0}' nunca foi usada nesse projeto. Considere remover sua referência no projeto VB6."

    ''' <summary>
    ''' {0} is the expression in single quotes, followed by a period. Format arguments are inserted
    ''' as they are and not parsed again, so braces inside the expression do not break formatting.
    ''' </summary>
    Public Const UnsupportedCompileTimeExpression As String = _
        "Expressão de compilação não suportada: '{0}'."

    ''' <summary>
    ''' {0} is the control type name.
    ''' </summary>
    Public Const UnsupportedControl As String = _
        "Controles do tipo '{0}' não são suportados. Este controle foi substituído por uma variável falsa para " & _
        "deixar o compilador feliz."

    ''' <summary>
    ''' {0} is the designer and {1} the file, which appears inside parentheses. Two arguments are
    ''' needed.
    ''' </summary>
    Public Const UnsupportedDesigner As String = _
        "Designer '{0}' não pode ser convertido (arquivo '{1}')."

    ''' <summary>
    ''' First of the generic Unsupported messages for events, methods and properties. None of them
    ''' takes a placeholder.
    ''' </summary>
    Public Const UnsupportedEvent As String = _
        "Evento não suportado. Sua chamada nunca será disparada."

    ''' <summary>
    ''' The method counterpart of UnsupportedEvent: here a call is described as throwing.
    ''' </summary>
    Public Const UnsupportedMethod As String = _
        "Método não suportado. Sua chamada dispara uma exceção."

    ''' <summary>
    ''' No placeholder. 0/-1 is literal text.
    ''' </summary>
    Public Const UnsupportedOnErrorGotoZero As String = _
        "A instrução On Error Goto 0/-1 não é suportado."

    ''' <summary>
    ''' Only a non-default value is described as throwing, so assigning the default is accepted by
    ''' this text.
    ''' </summary>
    Public Const UnsupportedProperty As String = _
        "Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."

    ''' <summary>
    ''' Same sentence shape as UnsupportedUserDocument, with PropertyPage in place of UserDocument.
    ''' </summary>
    Public Const UnsupportedPropertyPage As String = _
        "Itens de uma PropertyPage são convertidos para um UserControls."

    ''' <summary>
    ''' No placeholder. Covers both Resume and Resume Next.
    ''' </summary>
    Public Const UnsupportedResumeNext As String = _
        "As instruções Resume e Resume Next não podem ser convertidas."

    ''' <summary>
    ''' Parallel to UnsupportedPropertyPage.
    ''' </summary>
    Public Const UnsupportedUserDocument As String = _
        "Itens de um UserDocument são convertidos para um UserControls."

    ''' <summary>
    ''' The four UnusedMember messages each take one {0}, the member name. The Removed variants use
    ''' the past tense, and the Recursive ones speak of members referenced only by unused members.
    ''' </summary>
    Public Const UnusedMember As String = _
        "O membro '{0}' não é usado em nenhum lugar nessa aplicação."

    ''' <summary>
    ''' With {0} = Helper, the text reads "O membro 'Helper' é referenciado apenas por membros que
    ''' não são usados nessa aplicação."
    ''' </summary>
    Public Const UnusedMemberRecursive As String = _
        "O membro '{0}' é referenciado apenas por membros que não são usados nessa aplicação."

    ''' <summary>
    ''' The Removed form of UnusedMemberRecursive, with the same single {0}.
    ''' </summary>
    Public Const UnusedMemberRecursiveRemoved As String = _
        "O membro '{0}' foi removido por que era referenciado apenas por membros que não eram usados nessa aplicação."

    ''' <summary>
    ''' The Removed form of UnusedMember.
    ''' </summary>
    Public Const UnusedMemberRemoved As String = _
        "O membro '{0}' foi removido por que não era usado em nenhum lugar nessa aplicação."

    ''' <summary>
    ''' Three fragments. False is returned and True is described as throwing.
    ''' </summary>
    Public Const UpDown_AutoBuddy As String = _
        "A propriedade AutoBuddy não é suportada e sempre retorna False. You must manually set the buddy control " & _
        "at design time. Atribuir True dispara uma exceção."

    ''' <summary>
    ''' First of the UserControl messages. This one is a bare statement that the event is
    ''' unsupported.
    ''' </summary>
    Public Const UserControl_AccessKeyPress As String = _
        "O evento AccessKeyPress não é suportado."

    ''' <summary>
    ''' The text says the property does not affect how shortcut keys are handled, and it names no
    ''' exception.
    ''' </summary>
    Public Const UserControl_AccessKeys As String = _
        "A propriedade AccessKeys não é suportada. Esta propriedade não afeta o como as teclas de atalhos são tratadas."

    ''' <summary>
    ''' The text says reads happen synchronously. UserControl_AsyncReadComplete relies on that
    ''' behaviour.
    ''' </summary>
    Public Const UserControl_AsyncRead As String = _
        "O método AsyncRead não é completamente suportado e sempre lê a propriedade de forma síncrona."

    ''' <summary>
    ''' Because AsyncRead completes synchronously per the message above, the text says this event
    ''' fires right after the call.
    ''' </summary>
    Public Const UserControl_AsyncReadComplete As String = _
        "O evento AsyncReadComplete não é completamente suportado. Este evento dispara imediatamente após " & _
        "invocar o método AsyncRead."

    ''' <summary>
    ''' No placeholder. AsyncReadProgress is simply stated as unsupported.
    ''' </summary>
    Public Const UserControl_AsyncReadProgress As String = _
        "O evento AsyncReadProgress não é suportado."

    ''' <summary>
    ''' The text says the method does nothing, and names no exception.
    ''' </summary>
    Public Const UserControl_CancelAsyncRead As String = _
        "O método CancelAsyncRead não é suportado e não faz nada."

    ''' <summary>
    ''' 0-None is returned, so by the text zero is the accepted assignment.
    ''' </summary>
    Public Const UserControl_ClipBehavior As String = _
        "A propriedade ClipBehavior não é suportada e sempre retorna 0-None. Atribuir um valor diferente de " & _
        "zero dispara uma exceção."

    ''' <summary>
    ''' Reads give the controls in Controls6, by the text.
    ''' </summary>
    Public Const UserControl_ContainedControls As String = _
        "A propriedade ContainedControls não é suportada e sempre retorna os controles na coleção Controls6."

    ''' <summary>
    ''' States a Nothing return, with no assignment clause.
    ''' </summary>
    Public Const UserControl_DataMembers As String = _
        "A propriedade DataMembers não é suportada e sempre retorna Nothing."

    ''' <summary>
    ''' Same self-reference return as the Object message.
    ''' </summary>
    Public Const UserControl_Extender As String = _
        "A propriedade Extender não é suportada e sempre retorna uma referência para o próprio controle."

    ''' <summary>
    ''' No placeholder. GetDataMember is stated as unsupported.
    ''' </summary>
    Public Const UserControl_GetDataMember As String = _
        "O evento GetDataMember não é suportado."

    ''' <summary>
    ''' 1-UseRegion is returned, and any different value is described as throwing.
    ''' </summary>
    Public Const UserControl_HitBehavior As String = _
        "A propriedade HitBehavior não é suportada e sempre retorna 1-UseRegion. Atribuir um valor diferente dispara uma exceção."

    ''' <summary>
    ''' No placeholder, parallel to UserControl_GetDataMember.
    ''' </summary>
    Public Const UserControl_HitTest As String = _
        "O evento HitTest não é suportado."

    ''' <summary>
    ''' States a Nothing return, with no assignment clause.
    ''' </summary>
    Public Const UserControl_HyperLink As String = _
        "A propriedade HyperLink não é suportada e sempre retorna Nothing."

    ''' <summary>
    ''' Names the three events InitProperties, ReadProperties and WriteProperties, which are never
    ''' raised.
    ''' </summary>
    Public Const UserControl_IgnoredEvent As String = _
        "Os eventos InitProperties, ReadProperties, e WriteProperties nunca são disparados."

    ''' <summary>
    ''' 0-Black is the stated return, and any other value throws.
    ''' </summary>
    Public Const UserControl_MaskColor As String = _
        "A propriedade MaskColor não é suportada e sempre retorna 0-Black. Atribuir um valor diferente dispara uma exceção."

    ''' <summary>
    ''' Nothing is returned, and any other value throws.
    ''' </summary>
    Public Const UserControl_MaskPicture As String = _
        "A propriedade MaskPicture não é suportada e sempre retorna Nothing. Atribuir um valor diferente dispara uma exceção."

    ''' <summary>
    ''' The text says the property does nothing.
    ''' </summary>
    Public Const UserControl_PropertyPages As String = _
        "A propriedade PropertyPages não é suportada e não faz nada."

    ''' <summary>
    ''' Lists five properties as literal text. The text says assigned values are kept without
    ''' effect.
    ''' </summary>
    Public Const UserDocument_ObsoleteProperties As String = _
        "As propriedades ContinuousScroll, HScrollSmallChange, ScrollBars, VScrollSmallChange, e MinWidth não são " & _
        "suportadas. Esta propriedade retem o valor atribuído mas não tem efeito algum."

    ''' <summary>
    ''' Like ObjectSerializationCode, this text has no closing period.
    ''' </summary>
    Public Const UserDocument_Scroll As String = _
        "O evento Scroll não é suportado"

    ''' <summary>
    ''' The text says the method does nothing, parallel to UserControl_CancelAsyncRead.
    ''' </summary>
    Public Const UserDocument_SetViewport As String = _
        "O método SetViewport não é suportado e não faz nada."

    ''' <summary>
    ''' "respectivamente" pairs the lists by position: ViewportHeight with Height, ViewportLeft with
    ''' Left, ViewportTop with Top and ViewportWidth with Width.
    ''' </summary>
    Public Const UserDocument_ViewportProperties As String = _
        "As propriedades ViewportHeight, ViewportLeft, ViewportTop, e ViewportWidth não são suportadas e sempre " & _
        "retornam os valores de Height, Left, Top, and Width, respectivamente."

    ''' <summary>
    ''' {0} is the variable turned into a property.
    ''' </summary>
    Public Const VariableTransformedIntoProperty As String = _
        "A variável '{0}' foi transformada em uma propriedade por que deve implementar um membro de uma interface."

    ''' <summary>
    ''' Closes the ObjPtr, StrPtr and VarPtr group, all described as throwing when called.
    ''' </summary>
    Public Const VarPtr As String = _
        "A função VarPtr não é suportada e sua chamada dispara uma exceção."

    ''' <summary>
    ''' First of nine WebBrowser property messages that say the assigned value is kept without
    ''' effect. The others are FullScreen, MenuBar, Offline, RegisterAsBrowser, Resizable,
    ''' StatusBar, TheaterMode and Toolbar.
    ''' </summary>
    Public Const WebBrowser_AddressBar As String = _
        "A propriedade AddressBar não é suportada. Ela retém o valor atribuído, mas não há efeito algum."

    ''' <summary>
    ''' States a Nothing return, unlike the retained-value WebBrowser properties.
    ''' </summary>
    Public Const WebBrowser_Application As String = _
        "A propriedade Application não é suportada e sempre retorna Nothing."

    ''' <summary>
    ''' Names four parameters of BeforeNavigate2 that are stated to be zero or Nothing.
    ''' </summary>
    Public Const WebBrowser_BeforeNavigate2 As String = _
        "Os parâmetros pDisp, Flags, PostData, e Headers do evento BeforeNavigate2 não são suportados e sempre " & _
        "são zero ou Nothing."

    ''' <summary>
    ''' States that pDisp is Nothing, as do NavigateComplete2 and NewWindow2.
    ''' </summary>
    Public Const WebBrowser_DocumentComplete As String = _
        "O parâmetro pDisp do evento DocumentComplete não é suportado e sempre é Nothing."

    ''' <summary>
    ''' Points to FileDownload as the replacement event, as does WebBrowser_DownloadComplete.
    ''' </summary>
    Public Const WebBrowser_DownloadBegin As String = _
        "O evento DownloadBegin não é suportado. Você deve usar o evento FileDownload em seu lugar."

    ''' <summary>
    ''' Same wording as WebBrowser_DownloadBegin apart from the event name.
    ''' </summary>
    Public Const WebBrowser_DownloadComplete As String = _
        "O evento DownloadComplete não é suportado. Você deve usar o evento FileDownload em seu lugar."

    ''' <summary>
    ''' Names the ActiveDocument and Cancel parameters as unsupported.
    ''' </summary>
    Public Const WebBrowser_FileDownload As String = _
        "Os parâmetros ActiveDocument e Cancel do evento FileDownload não são suportados."

    ''' <summary>
    ''' Part of the retained-value group: the assigned value is kept without effect.
    ''' </summary>
    Public Const WebBrowser_FullScreen As String = _
        "A propriedade FullScreen não é suportada. Ela retém o valor atribuído, mas não há efeito algum."

    ''' <summary>
    ''' Same wording as WebBrowser_FullScreen apart from the property name.
    ''' </summary>
    Public Const WebBrowser_MenuBar As String = _
        "A propriedade MenuBar não é suportada. Ela retém o valor atribuído, mas não há efeito algum."

    ''' <summary>
    ''' States that pDisp is Nothing, matching WebBrowser_DocumentComplete.
    ''' </summary>
    Public Const WebBrowser_NavigateComplete2 As String = _
        "O parâmetro pDisp do evento NavigateComplete2 não é suportado e sempre será Nothing."

    ''' <summary>
    ''' No placeholder. NavigateError is stated as unsupported.
    ''' </summary>
    Public Const WebBrowser_NavigateError As String = _
        "O evento NavigateError não é suportado."

    ''' <summary>
    ''' The third of the pDisp-is-Nothing messages.
    ''' </summary>
    Public Const WebBrowser_NewWindow2 As String = _
        "O parâmetro pDisp do evento NewWindow2 não é suportado e sempre será Nothing."

    ''' <summary>
    ''' Lists seven events, which are never raised when the control sits inside a .NET form.
    ''' </summary>
    Public Const WebBrowser_ObsoleteEvents As String = _
        "Os eventos ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, " & _
        "e WindowSetResizable nunca são disparados se o controle estiver dentro de um form .NET."

    ''' <summary>
    ''' Retained-value wording, as in WebBrowser_AddressBar.
    ''' </summary>
    Public Const WebBrowser_Offline As String = _
        "A propriedade Offline não é suportada. Ela retém o valor atribuído, mas não há efeito algum."

    ''' <summary>
    ''' Pairs with WebBrowser_PrintTemplateTeardown.
    ''' </summary>
    Public Const WebBrowser_PrintTemplateInstantiation As String = _
        "O evento PrintTemplateInstantiation não é suportado."

    ''' <summary>
    ''' Same wording as WebBrowser_PrintTemplateInstantiation apart from the event name.
    ''' </summary>
    Public Const WebBrowser_PrintTemplateTeardown As String = _
        "O evento PrintTemplateTeardown não é suportado."

    ''' <summary>
    ''' No placeholder. PrivacyImpactedStateChange is stated as unsupported.
    ''' </summary>
    Public Const WebBrowser_PrivacyImpactedStateChange As String = _
        "O evento PrivacyImpactedStateChange não é suportado."

    ''' <summary>
    ''' No placeholder. PropertyChange is stated as unsupported.
    ''' </summary>
    Public Const WebBrowser_PropertyChange As String = _
        "O evento PropertyChange não é suportado."

    ''' <summary>
    ''' Retained-value wording.
    ''' </summary>
    Public Const WebBrowser_RegisterAsBrowser As String = _
        "A propriedade RegisterAsBrowser não é suportada. Ela retém o valor atribuído, mas não há efeito algum."

    ''' <summary>
    ''' Retained-value wording.
    ''' </summary>
    Public Const WebBrowser_Resizable As String = _
        "A propriedade Resizable não é suportada. Ela retém o valor atribuído, mas não há efeito algum."

    ''' <summary>
    ''' Pairs with WebBrowser_SetSecureLockIcon.
    ''' </summary>
    Public Const WebBrowser_SetPhishingFilterStatus As String = _
        "O evento SetPhishingFilterStatus não é suportado."

    ''' <summary>
    ''' Same wording as WebBrowser_SetPhishingFilterStatus apart from the event name.
    ''' </summary>
    Public Const WebBrowser_SetSecureLockIcon As String = _
        "O evento SetSecureLockIcon não é suportado."

    ''' <summary>
    ''' Retained-value wording.
    ''' </summary>
    Public Const WebBrowser_StatusBar As String = _
        "A propriedade StatusBar não é suportada. Ela retém o valor atribuído, mas não há efeito algum."

    ''' <summary>
    ''' States that the Text parameter is Nothing.
    ''' </summary>
    Public Const WebBrowser_StatusTextChange As String = _
        "O parâmetro Text do evento StatusTextChanged não é suportado e sempre será Nothing."

    ''' <summary>
    ''' Retained-value wording.
    ''' </summary>
    Public Const WebBrowser_TheaterMode As String = _
        "A propriedade TheaterMode não é suportada. Ela retém o valor atribuído, mas não há efeito algum."

    ''' <summary>
    ''' No placeholder. TitleChange is stated as unsupported.
    ''' </summary>
    Public Const WebBrowser_TitleChange As String = _
        "O evento TitleChange não é suportado."

    ''' <summary>
    ''' The last of the nine retained-value WebBrowser properties.
    ''' </summary>
    Public Const WebBrowser_Toolbar As String = _
        "A propriedade Toolbar não é suportada. Ela retém o valor atribuído, mas não há efeito algum."

    ''' <summary>
    ''' No placeholder. UpdatePageStatus is stated as unsupported.
    ''' </summary>
    Public Const WebBrowser_UpdatePageStatus As String = _
        "O evento UpdatePageStatus não é suportado."

    ''' <summary>
    ''' The last constant in the class. Like the other single-event WebBrowser messages, it takes no
    ''' placeholder.
    ''' </summary>
    Public Const WebBrowser_WindowClosing As String = _
        "O evento WindowClosing não é suportado."

End Class
