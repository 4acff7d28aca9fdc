''' <summary>
''' Codifica o código fonte do script, de modo que o código não pode ser lido por um ser humano, mas pode ser interpretada
''' por um programa de computador.
''' </summary>
''' <remarks>O uso da codificação de script com a sua página da web apenas torna mais difícil para prying
''' olhos verem o código sob as circunstâncias normais. 
''' 
''' Usando criptografia de script permite que um host de script execute o código, mas ele 
''' deve descriptografá-la na memória antes de executá-la, o que pode depois tornam mais suscetível para algum
''' com a intenção de desmoronar as peças.
''' </remarks>
<VB6Object("Scripting.Encoder", DefaultMember:="Item")>
Public Class VB6ScriptEncoder

    ''' <summary>
    ''' This class keeps no state. It exists so the VB6Object mapping has a target type.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' [OBSOLETO] A criptografia dinâmica de scripts interativos não é suportada no .NET Framework.
    ''' </summary>
    ''' Sempre dispara uma exceção
    <Obsolete("O método EncodeScriptFile não é suportado e sempre dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.Encoder_EncodeScriptFile)>
    Public Function EncodeScriptFile(szExt As String, bstrStreamIn As String, cFlags As Integer, bstrDefaultLang As String) As String
        ' All arguments are ignored. The Return line runs only if UnsupportedMember returns
        ' without throwing.
        VB6Errors.UnsupportedMember("O método EncodeScriptFile não é suportado e sempre dispara uma exceção.")
        Return Nothing
    End Function

End Class
