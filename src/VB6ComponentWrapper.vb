#If Not NO_VB6FRAMEWORK Then
''' ----------------------------------------------------------------------------
''' <summary>
''' Representa componentes VB6 que vem implementados no .NET mas são serializados como OLE no designer.
''' Propriedades atribuídas durante a inicialização são guardadas em CachedPropertiesDict
''' e aplicadas ao objeto em EndInit.
''' </summary>
''' ----------------------------------------------------------------------------
<System.ComponentModel.ToolboxItem(False)>
Public MustInherit Class VB6ComponentWrapper
    Inherits VB6Component
    Implements System.ComponentModel.ISupportInitialize

    ''' <summary> Propriedades atribuídas durante a inicialização, que devem ser aplicadas em EndInit.
    ''' O dicionário armazena os nomes das propriedades e seus valores. </summary>
    Dim CachedPropertiesDict As StringDictionary(Of Object)

    ''' <summary> Representa o objeto real que está sendo wrappeado. Deve ser definido pela classe derivada </summary>
    Protected InnerComponent As System.ComponentModel.Component

    ''' <summary> Indica se o objeto ainda está em inicialização. Enquanto for True, as propriedades
    ''' gravadas por WriteCacheProperty ficam no cache até o EndInit. </summary>
    Protected ObjectIsInitializing As Boolean = True

    ''' <summary>
    ''' Nothing to do here: ObjectIsInitializing already starts as True when the object is
    ''' constructed, so caching is active before BeginInit is called.
    ''' </summary>
    Public Overridable Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Overridable Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        ' Cleared before the replay so that setters called by SetProperty get False from
        ' WriteCacheProperty and apply the value directly instead of caching it again.
        Me.ObjectIsInitializing = False

        ' Aplica as propriedades guardadas no cache
        If Not Me.CachedPropertiesDict Is Nothing Then
            For Each i As KeyValuePair(Of String, Object) In Me.CachedPropertiesDict
                ' Values are applied by property name in the dictionary's enumeration order.
                Functions.SetProperty(Me, i.Key, i.Value)
            Next
            ' Released so that a second EndInit replays nothing.
            Me.CachedPropertiesDict = Nothing
        End If
    End Sub

    ''' <summary> Salva no dicionário uma propriedade que deve ser aplicada no EndInit() </summary>
    ''' <returns>True se adicionar ao cache, False se ObjectIsInitializing for falso.</returns>
    Protected Function WriteCacheProperty(ByVal propertyName As String, ByVal propertyValue As Object) As Boolean
        ' Once EndInit has run this returns False, and the caller has to apply the value itself.
        If Not Me.ObjectIsInitializing Then Return False
        If Me.CachedPropertiesDict Is Nothing Then
            ' Created on first use, so a component that caches nothing never allocates the
            ' dictionary.
            Me.CachedPropertiesDict = New StringDictionary(Of Object)
        End If
        Me.CachedPropertiesDict.Add(propertyName, propertyValue)
        Return True
    End Function

End Class
#End If
