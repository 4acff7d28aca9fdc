Partial Public Class VB6Helpers

#Region " Forms "

#Region " Forms properties "

#Region " Forms () "

    Public Shared Function GetControlsCollection(ByVal parent As IVB6ComponentContainer) As VB6ControlCollection
      ' parent must implement IVB6ComponentContainer; the collection is built by
      ' VB6Support.GetControlsCollection.
      Return VB6Support.GetControlsCollection(parent)
    End Function

    ''' <summary>
    ''' Returns a Forms object.
    ''' </summary>
    Public Shared ReadOnly Property Forms() As VB6Forms
      Get
        ' Read from VB6Methods.Forms6 on every access.
        Return VB6Methods.Forms6
      End Get
    End Property

    Public Shared ReadOnly Property App() As VB6App
      Get
        Return VB6Methods.App6
      End Get
    End Property

    Public Shared ReadOnly Property Clipboard() As VB6Clipboard
      Get
        Return VB6Methods.Clipboard6
      End Get
    End Property

    Public Shared ReadOnly Property Licenses() As VB6Licenses
      Get
        Return VB6Methods.Licenses6
      End Get
    End Property

    Public Shared ReadOnly Property Screen() As VB6Screen
      Get
        Return VB6Methods.Screen6
      End Get
    End Property

#End Region

#End Region

#Region " Controls "

    Public Shared Sub ConvertSystemColors(ByVal container As System.Windows.Forms.Control)
      ' Works on the container passed in; what gets converted is decided by ConvertSystemColors6.
      VB6Support.ConvertSystemColors6(container)
    End Sub

    Public Shared Function CreateVBExtender(ByVal control As Object) As VB6VBControlExtender
      ' DirectCast throws InvalidCastException unless control is a
      ' System.ComponentModel.Component. The widening conversion hands back the control's own
      ' extender, so asking again attaches no further handlers; Nothing gives Nothing.
      Return DirectCast(control, System.ComponentModel.Component)
    End Function

    Public Shared Function FromStdDataFormat(ByVal comFormat As Object) As VB6StdDataFormat
      ' comFormat is Object because the StdDataFormat side is a COM object.
      Return VB6Support.FromStdDataFormat6(comFormat)
    End Function

    Public Shared Function ToStdDataFormat(ByVal netFormat As VB6StdDataFormat) As Object
      Return VB6Support.ToStdDataFormat6(netFormat)
    End Function

    Public Shared Sub SetRecordsetActiveConnection(ByVal rsObj As Object, ByVal connectionValue As Object)
      ' rsObj is late-bound; the recordset is changed in place and nothing is returned.
      VB6Support.SetRecordsetActiveConnection6(rsObj, connectionValue)
    End Sub

    Public Shared Sub SetRecordsetSource(ByVal rsObj As Object, ByVal sourceValue As Object)
      VB6Support.SetRecordsetSource6(rsObj, sourceValue)
    End Sub

    Public Shared Sub UpdateBoundControls(ByVal data As VB6Data, Optional ByVal raiseRepositionEvent As Boolean = False)
      ' raiseRepositionEvent defaults to False; pass True to have UpdateBoundControls6 raise it.
      VB6Support.UpdateBoundControls6(data, raiseRepositionEvent)
    End Sub

    Public Shared Sub UpdateBoundControls(ByVal data As VB6RemoteData, Optional ByVal raiseRepositionEvent As Boolean = False)
      VB6Support.UpdateBoundControls6(data, raiseRepositionEvent)
    End Sub

    Public Shared Sub UpdateBoundControls(ByVal data As Object, Optional ByVal raiseRepositionEvent As Boolean = False)
      ' Object overload for late-bound data sources; VB6Data and VB6RemoteData bind to the typed
      ' overloads above.
      VB6Support.UpdateBoundControls6(data, raiseRepositionEvent)
    End Sub

#End Region

#Region " Load "

    ''' <summary>
    ''' Loads an object but does not show it.
    ''' </summary>
    <Obsolete("As funções Load e Unload não são suportados para DataEnvironment. As funções Load6/Unload6 disparam exceções para este caso."),
    VB6Annotation(WarningID:=VB6WarningID.DataEnvironmentLoadUnload)>
    Public Shared Sub Load(ByVal dataEnv As IVB6DataEnvironment)
      ' Always reported through VB6Errors.UnsupportedMember; a DataEnvironment is never loaded.
      VB6Errors.UnsupportedMember("As funções Load e Unload não são suportados para DataEnvironment. As funções Load6/Unload6 disparam exceções para este caso.")
    End Sub

    ''' <summary>
    ''' Loads a form but does not show it.
    ''' </summary>
    Public Shared Sub Load(ByRef obj As Object)
      ' ByRef so Load6 can store a new instance in the caller's variable.
      VB6Methods.Load6(obj)
    End Sub

    ''' <summary>
    ''' Loads a form but does not show it.
    ''' </summary>
    ''' <param name="form">Newly loaded form.</param>
    Public Shared Sub Load(Of T As {System.Windows.Forms.Form, New})(ByRef form As T)
      ' The constraint requires a Form with a public parameterless constructor, so Load6 is able
      ' to create T.
      VB6Methods.Load6(Of T)(form)
    End Sub

    ''' <summary>
    ''' Loads a form but does not show it.
    ''' </summary>
    Public Shared Function LoadForm(Of T As {System.Windows.Forms.Form, New})(ByVal form As T) As T
      ' form is a local copy of the reference: if Load6 assigns a new form to it, that new form is
      ' returned and the caller's variable is not changed.
      VB6Methods.Load6(Of T)(form)
      Return form
    End Function

#End Region

#Region " Unload "

    ''' <summary>
    ''' Unloads an object and release it's resources.
    ''' </summary>
    <Obsolete("As funções Load e Unload não são suportados para DataEnvironment. As funções Load6/Unload6 disparam exceções para este caso."),
    VB6Annotation(WarningID:=VB6WarningID.DataEnvironmentLoadUnload)>
    Public Shared Sub Uunload(ByVal dataEnv As IVB6DataEnvironment)
      Unload(dataEnv)
    End Sub

    ''' <summary>
    ''' Unloads an object and release it's resources.
    ''' </summary>
    <Obsolete("As funções Load e Unload não são suportados para DataEnvironment. As funções Load6/Unload6 disparam exceções para este caso."),
    VB6Annotation(WarningID:=VB6WarningID.DataEnvironmentLoadUnload)>
    Public Shared Sub Unload(ByVal dataEnv As IVB6DataEnvironment)
      ' Always reported through VB6Errors.UnsupportedMember, like Load for a DataEnvironment.
      VB6Errors.UnsupportedMember("As funções Load e Unload não são suportados para DataEnvironment. As funções Load6/Unload6 disparam exceções para este caso.")
    End Sub

    ''' <summary>
    ''' Unloads an object and releases it's resources.
    ''' </summary>
    Public Shared Sub Unload(ByVal form As VB6Form)
      VB6Methods.Unload6(form)
    End Sub

    ''' <summary>
    ''' Unloads an object and releases it's resources.
    ''' </summary>
    Public Shared Sub Unload(ByVal obj As Object)
      ' Object overload for late-bound values; VB6Form arguments bind to the typed overloads.
      VB6Methods.Unload6(obj)
    End Sub

    ''' <summary>
    ''' Unloads a form unless justHideIt is set to true where in that case,
    ''' hides it keeping its resources avalaible; used to simulate singletons on forms.
    ''' </summary>
    Public Shared Sub Unload(ByVal form As VB6Form, ByVal justHideIt As Boolean)
      ' With justHideIt True the form keeps its resources, so the same instance can be shown
      ' again.
      VB6Methods.Unload6(form, justHideIt)
    End Sub

#End Region

#Region " FixOptionalParameter "

    ''' <summary>
    ''' Sets the optional value to Missing.Value if it's omited.
    ''' </summary>
    ''' <remarks>This method is meant for dates/times. For numbers and string wee need to check if the value is
    ''' VB6Missing or Missing or Type.Missing, and set them to the default value.</remarks>
    Public Shared Sub FixOptionalParameter(ByRef value As Object)
      ' ByRef so FixOptionalParameter6 can replace omitted values in the caller's variables.
      VB6VariantMethods.FixOptionalParameter6(value)
    End Sub

    ''' <summary>
    ''' Sets the optional value to Missing.Value if it's omited.
    ''' </summary>
    ''' <remarks>This method is meant for dates/times. For numbers and string wee need to check if the value is
    ''' VB6Missing or Missing or Type.Missing, and set them to the default value.</remarks>
    Public Shared Sub FixOptionalParameter(ByRef value As Object,
                                           ByRef value2 As Object)
      ' There is one overload per argument count because a ParamArray can't carry ByRef arguments.
      VB6VariantMethods.FixOptionalParameter6(value, value2)
    End Sub

    ''' <summary>
    ''' Sets the optional value to Missing.Value if it's omited.
    ''' </summary>
    Public Shared Sub FixOptionalParameter(ByRef value As Object,
                                           ByRef value2 As Object,
                                           ByRef value3 As Object)
      VB6VariantMethods.FixOptionalParameter6(value, value2, value3)
    End Sub

    ''' <summary>
    ''' Sets the optional value to Missing.Value if it's omited.
    ''' </summary>
    Public Shared Sub FixOptionalParameter(ByRef value As Object,
                                           ByRef value2 As Object,
                                           ByRef value3 As Object,
                                           ByRef value4 As Object)
      VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4)
    End Sub

    ''' <summary>
    ''' Sets the optional value to Missing.Value if it's omited.
    ''' </summary>
    Public Shared Sub FixOptionalParameter(ByRef value As Object,
                                           ByRef value2 As Object,
                                           ByRef value3 As Object,
                                           ByRef value4 As Object,
                                           ByRef value5 As Object)
      VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5)
    End Sub

    ''' <summary>
    ''' Sets the optional value to Missing.Value if it's omited.
    ''' </summary>
    Public Shared Sub FixOptionalParameter(ByRef value As Object,
                                           ByRef value2 As Object,
                                           ByRef value3 As Object,
                                           ByRef value4 As Object,
                                           ByRef value5 As Object,
                                           ByRef value6 As Object)
      VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5, value6)
    End Sub

    ''' <summary>
    ''' Sets the optional value to Missing.Value if it's omited.
    ''' </summary>
    Public Shared Sub FixOptionalParameter(ByRef value As Object,
                                           ByRef value2 As Object,
                                           ByRef value3 As Object,
                                           ByRef value4 As Object,
                                           ByRef value5 As Object,
                                           ByRef value6 As Object,
                                           ByRef value7 As Object)
      VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5, value6, value7)
    End Sub

    ''' <summary>
    ''' Sets the optional value to Missing.Value if it's omited.
    ''' </summary>
    Public Shared Sub FixOptionalParameter(ByRef value As Object,
                                           ByRef value2 As Object,
                                           ByRef value3 As Object,
                                           ByRef value4 As Object,
                                           ByRef value5 As Object,
                                           ByRef value6 As Object,
                                           ByRef value7 As Object,
                                           ByRef value8 As Object)
      VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5, value6, value7, value8)
    End Sub

    ''' <summary>
    ''' Sets the optional value to Missing.Value if it's omited.
    ''' </summary>
    Public Shared Sub FixOptionalParameter(ByRef value As Object,
                                           ByRef value2 As Object,
                                           ByRef value3 As Object,
                                           ByRef value4 As Object,
                                           ByRef value5 As Object,
                                           ByRef value6 As Object,
                                           ByRef value7 As Object,
                                           ByRef value8 As Object,
                                           ByRef value9 As Object)
      VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5, value6, value7, value8, value9)
    End Sub

    ''' <summary>
    ''' Sets the optional value to Missing.Value if it's omited.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Sub FixOptionalParameter(
    ByRef value As Object,
    ByRef value2 As Object,
    ByRef value3 As Object,
    ByRef value4 As Object,
    ByRef value5 As Object,
    ByRef value6 As Object,
    ByRef value7 As Object,
    ByRef value8 As Object,
    ByRef value9 As Object,
    ByRef value10 As Object,
    Optional ByRef value11 As Object = Nothing,
    Optional ByRef value12 As Object = Nothing,
    Optional ByRef value13 As Object = Nothing,
    Optional ByRef value14 As Object = Nothing,
    Optional ByRef value15 As Object = Nothing,
    Optional ByRef value16 As Object = Nothing,
    Optional ByRef value17 As Object = Nothing,
    Optional ByRef value18 As Object = Nothing,
    Optional ByRef value19 As Object = Nothing,
    Optional ByRef value20 As Object = Nothing,
    Optional ByRef value21 As Object = Nothing,
    Optional ByRef value22 As Object = Nothing,
    Optional ByRef value23 As Object = Nothing,
    Optional ByRef value24 As Object = Nothing,
    Optional ByRef value25 As Object = Nothing,
    Optional ByRef value26 As Object = Nothing,
    Optional ByRef value27 As Object = Nothing,
    Optional ByRef value28 As Object = Nothing,
    Optional ByRef value29 As Object = Nothing,
    Optional ByRef value30 As Object = Nothing,
    Optional ByRef value31 As Object = Nothing,
    Optional ByRef value32 As Object = Nothing,
    Optional ByRef value33 As Object = Nothing,
    Optional ByRef value34 As Object = Nothing,
    Optional ByRef value35 As Object = Nothing,
    Optional ByRef value36 As Object = Nothing,
    Optional ByRef value37 As Object = Nothing,
    Optional ByRef value38 As Object = Nothing,
    Optional ByRef value39 As Object = Nothing,
    Optional ByRef value40 As Object = Nothing,
    Optional ByRef value41 As Object = Nothing,
    Optional ByRef value42 As Object = Nothing,
    Optional ByRef value43 As Object = Nothing,
    Optional ByRef value44 As Object = Nothing,
    Optional ByRef value45 As Object = Nothing,
    Optional ByRef value46 As Object = Nothing,
    Optional ByRef value47 As Object = Nothing,
    Optional ByRef value48 As Object = Nothing,
    Optional ByRef value49 As Object = Nothing,
    Optional ByRef value50 As Object = Nothing)
      ' value11 to value50 are optional; omitted ones arrive as Nothing, so FixOptionalParameter6
      ' can't tell them from a real Nothing argument, and values written to them are lost.
      VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5, value6, value7, value8, value9, value10,
                                              value11, value12, value13, value14, value15, value16, value17, value18, value19, value20,
                                              value21, value22, value23, value24, value25, value26, value27, value28, value29, value30,
                                              value31, value32, value33, value34, value35, value36, value37, value38, value39, value40,
                                              value41, value42, value43, value44, value45, value46, value47, value48, value49, value50)
    End Sub

#End Region

#Region " SetTabIndex "

    ''' <summary>
    ''' Releases HDC on specified controls removing unnecesary calls.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2208")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Shared Sub ReleaseHdc(ByVal ParamArray controls() As Object)
      ' Every control in the ParamArray is handed to ReleaseHdc6; a call without controls passes
      ' an empty array.
      VB6Support.ReleaseHdc6(controls)
    End Sub

    ''' <summary>
    ''' Set the tabindex with specified value and set focus if indicated.
    ''' </summary>
    ''' <param name="control">Control used to set tabindex and set focus if setFocusNow is True.</param>
    ''' <param name="newTabIndex">New tabindex value.</param>
    ''' <param name="setFocusNow">
    ''' Execution of SetFocus() is delayed in VB6 due to some Windows starupbugs.
    ''' Set this value to True if you want to call SetFocus() immediately.
    ''' </param>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Shared Sub SetTabIndex(ByVal control As Object,
                                  ByVal newTabIndex As Integer,
                                  Optional ByVal setFocusNow As Boolean = False)
      ' setFocusNow defaults to False, so focus is left to SetTabIndex6's deferred handling unless
      ' True is passed.
      VB6Support.SetTabIndex6(control,
                              newTabIndex,
                              setFocusNow)
    End Sub

    ''' <summary>
    ''' Set the tabindex with specified value.
    ''' </summary>
    ''' <param name="control">Control used to set tabindex and set focus if setFocusNow is True.</param>
    ''' <param name="newTabIndex">New tabindex value.</param>
    ''' <param name="setFocusNow">
    ''' Execution of SetFocus() is delayed in VB6 due to some Windows starupbugs.
    ''' Set this value to True if you want to call SetFocus() immediately.
    ''' </param>
    Public Shared Sub SetTabIndex(ByVal control As System.Windows.Forms.Control,
                                  ByVal newTabIndex As Integer,
                                  Optional ByVal setFocusNow As Boolean = False)
      ' Typed Control overload; the Object overload above serves late-bound callers.
      VB6Support.SetTabIndex6(control,
                              newTabIndex,
                              setFocusNow)
    End Sub

#End Region

#End Region

  End Class
