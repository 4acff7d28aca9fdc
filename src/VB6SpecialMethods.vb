' Runtime helpers that let converted VB6-style code read and assign default members, index arrays
' and variants, convert values, release objects and resolve assemblies embedded as resources. The
' module's shared constructor runs before any member is first used: it always hooks
' AssemblyResolve, and outside design mode it records the client assembly and open forms, parses
' the client assembly and hooks unhandled exceptions. GetDefaultMember6 and SetDefaultMember6
' recurse through variants, arrays and member values, using GetIndicesArray to split the array
' indices they consume from the ones passed on to the element. Default-member lookups are cached
' per runtime type, and resolved assemblies are cached per simple name, in module-level
' dictionaries.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Public Module VB6SpecialMethods

    ''' <summary>
    ''' Set only by the shared constructor outside design mode; the calling assembly is the fallback
    ''' when there is no entry assembly. Otherwise it stays Nothing.
    ''' </summary>
    Friend ReadOnly ClientAssembly As Assembly
    ''' <summary>
    ''' Assigned only outside design mode, so it is Nothing in the designer.
    ''' </summary>
    Friend ReadOnly ClientOpenForms As FormCollection

    ''' <summary>
    ''' Keyed by the simple assembly name. Failed lookups are stored as Nothing too, so a name that
    ''' could not be resolved is not scanned for again.
    ''' </summary>
    Private ReadOnly _resolvedAssemblies As New StringDictionary(Of Assembly)
    ''' <summary>
    ''' Created lazily by GetDefaultMemberInfo. Maps each runtime type to its default member, or to
    ''' Nothing when it has none, so reflection runs once per type.
    ''' </summary>
    Private _defaultMemberInfos As Dictionary(Of Type, MemberInfo)
    ''' <summary>
    ''' Threshold for ConditionalBreak, taken from DebugHelpers when the module initializes.
    ''' </summary>
    Private _warningLevel As Integer = DebugHelpers.ConditionalBreakLevel
    ''' <summary>
    ''' Each thread gets its own list. It is created lazily in KeepAliveObjects6 because an
    ''' initializer on a ThreadStatic field would run only for the first thread.
    ''' </summary>
    <ThreadStatic>
    Private t_keepAliveObjects6 As List(Of Object)

    Sub New()
        ' Registered before the design-mode check, so embedded assemblies also resolve inside the
        ' designer.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf AppDomain_AssemblyResolve

        If Not VB6Utils.IsDesignMode Then

            ClientAssembly = Assembly.GetEntryAssembly
            If ClientAssembly Is Nothing Then
                ClientAssembly = Assembly.GetCallingAssembly
            End If

            ' Store off all open forms
            ClientOpenForms = Application.OpenForms

            ' Runs only after ClientAssembly and ClientOpenForms have been assigned.
            VB6Utils.ParseClientAssembly()

            ' Hooked only at run time, so the designer process keeps its own exception handling.
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf VB6Errors.UnhandledExceptionHandler
        End If
    End Sub

    ''' <summary>
    ''' Resolves a request by its simple name, the part before the first comma. Candidates are
    ''' embedded resources accepted by IsDllFile whose second-to-last dot-separated segment equals
    ''' that name. For example, a resource "App.Lib.dll" splits into App, Lib, dll and matches a
    ''' request for "Lib".
    ''' </summary>
    Private Function AppDomain_AssemblyResolve(sender As Object, e As ResolveEventArgs) As Assembly
        ' Manually resolve DLL references embedded as resources
        Dim requestedAssemblyName As String = e.Name.Split(","c)(0)
        Dim result As Assembly = Nothing
        ' A cache hit, including a cached Nothing, returns immediately with no scan.
        If _resolvedAssemblies.TryGetValue(requestedAssemblyName, result) Then
        Else
            For Each resolvingAssembly In AppDomain.CurrentDomain.GetAssemblies
                ' Skips framework and temporary assemblies. "System" is unanchored and matching
                ' ignores case, so any full name that contains it anywhere is skipped;
                ' "Microsoft." must be at the start.
                If Not Regex.IsMatch(resolvingAssembly.GetName().FullName, "(mscorlib|System|^System\.|^Microsoft\.|__TempAsm\d)", RegexOptions.IgnoreCase) Then
                    ' Any failure while listing or loading an assembly's resources is swallowed,
                    ' and the scan moves on to the next assembly.
                    Try
                        For Each resourceName In resolvingAssembly.GetManifestResourceNames
                            If IsDllFile(resourceName) Then
                                Dim parts As String() = resourceName.Split("."c)
                                If parts.Length >= 2 AndAlso EqualStrings(parts(parts.Length - 2), requestedAssemblyName) Then
                                    ' The loop keeps going after a match, so when several
                                    ' resources match, the last one loaded wins.
                                    result = AssemblyLoader.LoadFromManifestResources(resolvingAssembly, resourceName)
                                    DebugHelpers.Trace(1, "AssemblyResolve: " + e.Name + " -> " + resourceName)
                                End If
                            End If
                        Next
                    Catch
                    End Try
                End If
            Next
            If result Is Nothing Then
                DebugHelpers.Trace(1, "AssemblyResolve: " + e.Name + " ->  (failed)")
            End If
            ' Stores the result even when it is Nothing; see the cache field.
            _resolvedAssemblies.Add(requestedAssemblyName, result)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Lazy "As New" behavior: the first call creates a T and writes it back to the caller's
    ''' variable through ByRef. Later calls return the same instance.
    ''' </summary>
    Public Function AutoNew6(Of T As {New})(ByRef obj As T) As T
        If obj Is Nothing Then obj = New T
        Return obj
    End Function

    ''' <summary>
    ''' Returns its argument unchanged. Because the result is a temporary, passing it to a ByRef
    ''' parameter keeps the callee from writing back to the caller's variable.
    ''' </summary>
    Public Function ByVal6(Of T)(ByVal obj As T) As T
        Return obj
    End Function

    ''' <summary>
    ''' Strict comparison: with a threshold of 2, levels 0 and 1 return True and level 2 returns
    ''' False.
    ''' </summary>
    Public Function ConditionalBreak(level As Integer) As Boolean
        Return level < _warningLevel
    End Function

    ''' <summary>
    ''' The special pairs are tested before the IConvertible fallback on purpose. Integer, Date,
    ''' Double and String are all IConvertible, and Convert.ChangeType cannot turn them into Color,
    ''' Byte() or the VB6 date-as-double form. Nothing, and any value that is not IConvertible,
    ''' comes back unchanged.
    ''' </summary>
    Private Function ConvertValue(value As Object, targetType As Type) As Object
        If TypeOf value Is Integer AndAlso targetType Is GetType(Color) Then
            Return FromOleColor6(value)
        ElseIf TypeOf value Is Date AndAlso targetType Is GetType(Double) Then
            Return DateToDouble6(value)
        ElseIf TypeOf value Is Double AndAlso targetType Is GetType(Date) Then
            Return DoubleToDate6(value)
        ElseIf TypeOf value Is String AndAlso targetType Is GetType(Byte()) Then
            Return StringToByteArray6(value)
        ElseIf TypeOf value Is Byte() AndAlso targetType Is GetType(String) Then
            Return ByteArrayToString6(value)
        ElseIf TypeOf value Is IConvertible Then
            ' ChangeType throws when the value cannot be converted to the target type, and that
            ' exception reaches the caller.
            Return Convert.ChangeType(value, targetType)
        Else
            Return value
        End If
    End Function

    ''' <summary>
    ''' Reads the VB6 default value of obj. Primitives and missing values are returned as they are.
    ''' Variants are unwrapped. Fixed strings yield their text, and images yield their picture
    ''' handle. Arrays are indexed by args or cloned when there are no args. Any other object goes
    ''' through its reflected default member.
    ''' </summary>
    Public Function GetDefaultMember6(obj As Object, ParamArray args As Object()) As Object
        If IsPrimitiveType(obj) OrElse IsMissing6(obj) Then
            Return obj
        ElseIf TypeOf obj Is VB6Variant Then
            Return GetDefaultMember6(DirectCast(obj, VB6Variant).Value, args)
        ElseIf TypeOf obj Is IVB6FixedString Then
            Return DirectCast(obj, IVB6FixedString).Value
        ElseIf obj.GetType.Name.StartsWith("VB6FixedString_") AndAlso obj.GetType.GetProperty("Value") IsNot Nothing Then
            ' Covers fixed-string types that expose a Value property but do not implement
            ' IVB6FixedString; the property is read through late binding.
            Return obj.GetType.InvokeMember("Value", BindingFlags.GetProperty, Nothing, obj, Nothing)
        ElseIf TypeOf obj Is Image Then
            Return GetPictureHandle6(DirectCast(obj, Image))
        ElseIf TypeOf obj Is Array Then
            ' With no indices, the array is returned as a copy, not as the same instance.
            If args Is Nothing OrElse args.Length = 0 Then
                Return CloneArray6(obj)
            Else
                Dim arr As Array = DirectCast(obj, Array)
                Dim otherIndices As Object() = Nothing
                ' The first Rank arguments become indices and the rest go to the element. For a
                ' 2-D array with args (1, 2, "x"), the indices are {1, 2}, and "x" is passed to
                ' the default member of element (1, 2).
                Dim indices As Integer() = GetIndicesArray(args, arr.Rank, otherIndices)
                Return GetDefaultMember6(arr.GetValue(indices), otherIndices)
            End If
        ElseIf TypeOf obj Is IVB6Array Then
            If args Is Nothing OrElse args.Length = 0 Then
                Return CloneArray6(obj)
            Else
                Dim vb6Array As IVB6Array = DirectCast(obj, IVB6Array)
                Dim otherIndices As Object() = Nothing
                Dim indices As Integer() = GetIndicesArray(args, vb6Array.Rank, otherIndices)
                Return GetDefaultMember6(vb6Array.GetValue(indices), otherIndices)
            End If
        Else
            ' Objects without a recognizable default member are returned as they are. An indexed
            ' property or a method with parameters, called with no args, also returns the object
            ' itself, bypassing the Color and array post-processing.
            Dim result As Object
            Dim defaultMemberInfo As MemberInfo = GetDefaultMemberInfo(obj)
            If defaultMemberInfo Is Nothing Then
                result = obj
            ElseIf TypeOf defaultMemberInfo Is FieldInfo Then
                result = DirectCast(defaultMemberInfo, FieldInfo).GetValue(obj)
            ElseIf TypeOf defaultMemberInfo Is PropertyInfo Then
                Dim [property] As PropertyInfo = DirectCast(defaultMemberInfo, PropertyInfo)
                If args Is Nothing OrElse args.Length = 0 Then
                    If [property].GetIndexParameters.Length > 0 Then
                        Return obj
                    End If
                End If
                result = [property].GetValue(obj, args)
            ElseIf TypeOf defaultMemberInfo Is MethodInfo Then
                Dim method As MethodInfo = DirectCast(defaultMemberInfo, MethodInfo)
                If args Is Nothing OrElse args.Length = 0 Then
                    If method.GetParameters.Length > 0 Then
                        Return obj
                    End If
                End If
                result = method.Invoke(obj, args)
            Else
                Return obj
            End If
            ' Color results become OLE color integers and array results are cloned, matching the
            ' handling of values taken directly from arrays and images.
            If TypeOf result Is Color Then
                Return ToOleColor6(DirectCast(result, Color))
            ElseIf TypeOf result Is Array Then
                Return CloneArray6(result)
            Else
                Return result
            End If
        End If
    End Function

    ''' <summary>
    ''' Handles only Empty variants: it returns the zero value for the requested type. Every numeric
    ''' case returns a literal 0 boxed as Integer, whatever numeric T is asked for. Types not
    ''' listed, and every other input, fall through to the non-generic overload.
    ''' </summary>
    Public Function GetDefaultMember6(Of T)(obj As Object, ParamArray args As Object()) As Object
        If obj IsNot Nothing AndAlso TypeOf obj Is VB6Variant Then
            If DirectCast(obj, VB6Variant).IsEmpty Then
                Dim requestedType As Type = GetType(T)
                If requestedType Is GetType(String) OrElse requestedType Is GetType(AutoStringBuilder) Then
                    Return ""
                ElseIf requestedType Is GetType(Byte) Then
                    Return 0
                ElseIf requestedType Is GetType(SByte) Then
                    Return 0
                ElseIf requestedType Is GetType(Short) Then
                    Return 0
                ElseIf requestedType Is GetType(Integer) Then
                    Return 0
                ElseIf requestedType Is GetType(Long) Then
                    Return 0
                ElseIf requestedType Is GetType(UShort) Then
                    Return 0
                ElseIf requestedType Is GetType(UInteger) Then
                    Return 0
                ElseIf requestedType Is GetType(ULong) Then
                    Return 0
                ElseIf requestedType Is GetType(Single) Then
                    Return 0
                ElseIf requestedType Is GetType(Double) Then
                    Return 0
                ElseIf requestedType Is GetType(Decimal) Then
                    Return 0
                ElseIf requestedType Is GetType(Char) Then
                    Return ChrW(0)
                ElseIf requestedType Is GetType(Boolean) Then
                    Return False
                ElseIf requestedType Is GetType(Date) Then
                    ' Empty converted to Date gives this fixed Date literal, not the default value
                    ' of Date.
                    Return #12/30/1899#
                End If
            End If
        End If
        Return GetDefaultMember6(obj, args)
    End Function

    ''' <summary>
    ''' Unwraps a variant first. Only non-array objects are replaced by their default value;
    ''' Nothing, primitives and arrays pass through unchanged.
    ''' </summary>
    Friend Function GetDefaultMemberIfObject(value As Object) As Object
        value = GetVB6VariantValue(value)
        If value IsNot Nothing AndAlso IsObject6(value) AndAlso Not IsArray6(value) Then
            value = GetDefaultMember6(value)
        End If
        Return value
    End Function

    ''' <summary>
    ''' Throws on Nothing, because obj.GetType is called without a check. The cache is keyed by the
    ''' runtime type, so subclasses get their own entries.
    ''' </summary>
    Friend Function GetDefaultMemberInfo(obj As Object) As MemberInfo
        If _defaultMemberInfos Is Nothing Then
            _defaultMemberInfos = New Dictionary(Of Type, MemberInfo)
        End If
        Dim objType As Type = obj.GetType
        Dim result As MemberInfo = Nothing
        If Not _defaultMemberInfos.TryGetValue(objType, result) Then
            result = GetDefaultMemberInfo(objType)
            _defaultMemberInfos.Add(objType, result)
        ElseIf objType.FullName = "System.__ComObject" Then
            Throw New ArgumentException("Default member discovery for System.__ComObject objects isn't supported.")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Search order, first hit wins: the name in VB6ObjectAttribute.DefaultMember, then the type's
    ''' DefaultMemberAttribute members, then DefaultPropertyAttribute, then a public property with
    ''' DispId 0, then a public method with DispId 0. No hit returns Nothing.
    ''' </summary>
    Private Function GetDefaultMemberInfo(objType As Type) As MemberInfo
        Dim vb6Object As VB6ObjectAttribute = Functions.GetCustomAttribute(Of VB6ObjectAttribute)(objType)
        If vb6Object IsNot Nothing AndAlso Not String.IsNullOrEmpty(vb6Object.DefaultMember) Then
            ' If no public member has that name, GetMember returns an empty array and indexing it
            ' throws.
            Return objType.GetMember(vb6Object.DefaultMember)(0)
        End If
        Dim defaultMembers As MemberInfo() = objType.GetDefaultMembers
        If defaultMembers IsNot Nothing AndAlso defaultMembers.Length > 0 Then
            Return defaultMembers(0)
        End If
        Dim defaultProperty As DefaultPropertyAttribute = Functions.GetCustomAttribute(Of DefaultPropertyAttribute)(objType)
        If defaultProperty IsNot Nothing Then
            ' Returns Nothing when no public property has that name, so the type is treated as
            ' having no default member.
            Return objType.GetProperty(defaultProperty.Name)
        End If
        Dim dispId As DispIdAttribute = Nothing
        Dim properties As PropertyInfo() = objType.GetProperties
        Dim methods As MethodInfo()
        For ii As Integer = 0 To properties.Length - 1
            Dim prop As PropertyInfo = properties(ii)
            If Functions.TryGetCustomAttribute(Of DispIdAttribute)(prop, dispId) AndAlso dispId.Value = 0 Then
                Return prop
            End If
        Next
        methods = objType.GetMethods
        For ii As Integer = 0 To methods.Length - 1
            Dim method As MethodInfo = methods(ii)
            If Functions.TryGetCustomAttribute(Of DispIdAttribute)(method, dispId) AndAlso dispId.Value = 0 Then
                Return method
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Splits args into integer indices for a rank-numargs target and the leftover arguments. For
    ''' args (2, 3, "a", "b") and rank 2, the result is {2, 3} and otherIndices is {"a", "b"}. If
    ''' fewer args are given than the rank, the missing indices stay 0, and CInt throws on a
    ''' non-numeric index.
    ''' </summary>
    Private Function GetIndicesArray(args As Object(), numargs As Integer, ByRef otherIndices As Object()) As Integer()
        Dim result(numargs - 1) As Integer
        If args.Length > numargs Then
            otherIndices = New Object(args.Length - numargs - 1) {}
        Else
            otherIndices = New Object() {}
        End If
        For ii As Integer = 0 To args.Length - 1
            If ii < numargs Then
                result(ii) = CInt(args(ii))
            Else
                otherIndices(ii - numargs) = args(ii)
            End If
        Next
        Return result
    End Function


    ''' <summary>
    ''' Trims trailing Nothing entries: (a, b, Nothing, Nothing) returns a two-element array. If
    ''' every entry is Nothing, no element triggers the ReDim and the array is returned at its full
    ''' length.
    ''' </summary>
    Public Function GetParamArray6(Of T As Class)(ByVal ParamArray args As T()) As T()
        Dim def As T = Nothing
        For ii As Integer = args.Length - 1 To 0 Step -1
            If Not Object.Equals(args(ii), def) Then
                ' ReDim Preserve keeps indices 0 through ii, so the last non-Nothing element is
                ' the new final element.
                ReDim Preserve args(ii)
                Exit For
            End If
        Next
        Return args
    End Function

    <MethodImpl(MethodImplOptions.NoOptimization Or MethodImplOptions.NoInlining)>
    Public Function GetReturnLabel6(returnStack As Stack(Of Integer)) As Integer
        If returnStack.Count = 0 Then
            ' Err.Raise throws error 3, so Pop is never reached on an empty stack.
            Err.Raise(3, Nothing, "Return without Gosub")
        End If
        Return returnStack.Pop
    End Function

    Public Function InitializeFormChaining6(ParamArray arguments As String()) As Boolean
        Return VB6HiddenStartupForm.Run(arguments)
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    <Description("Force execute static contructor of this class.")>
    Public Sub InitializeLibrary()
    End Sub

    ''' <summary>
    ''' Finds an instance method by name, public or non-public. Static methods are not found. If no
    ''' method matches, it returns Nothing, as it also does for a Sub. An overloaded name makes
    ''' GetMethod throw an ambiguity error.
    ''' </summary>
    Public Function InvokeMethod6(obj As Object, methodName As String, ParamArray arguments As Object()) As Object
        Dim method = obj.GetType.GetMethod(methodName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        If method IsNot Nothing Then
            Return method.Invoke(obj, arguments)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Variants are tested by their contained value. Testing against Object accepts any reference
    ''' type except String. Control, Form, VB6Form, VB6MdiForm and interfaces use assignability, so
    ''' a TextBox is a Control. Every other type needs an exact match, so a derived class is not its
    ''' base class. Passing Nothing throws on GetType.
    ''' </summary>
    Public Function IsTypeOf6(obj As Object, type As Type) As Boolean
        ' include the special "Object" type which means "any object"
        Dim objType As Type = obj.GetType
        If objType Is GetType(VB6Variant) Then
            Return IsTypeOf6(CType(obj, VB6Variant).Value, type)
        ElseIf type Is GetType(Object) Then
            Return objType IsNot GetType(String) AndAlso Not objType.IsValueType
        ElseIf type IsNot GetType(Control) AndAlso type IsNot GetType(Form) AndAlso type IsNot GetType(VB6Form) AndAlso type IsNot GetType(VB6MdiForm) AndAlso Not type.IsInterface Then
            ' No inherited types are supported by VB6; they do not get picked up by IsTypeOf
            Return objType Is type
        Else
            Return type.IsAssignableFrom(objType)
        End If
    End Function

    Public Sub SetAsForegroundWindow(hWnd As Integer)
        APIWrappers.ForceForegroundWindow(hWnd)
    End Sub

    Public Sub SetAsForegroundWindow(form As Form)
        APIWrappers.ForceForegroundWindow(form.Handle.ToInt32)
    End Sub

    ''' <summary>
    ''' The last argument is the value and the ones before it are indices. When obj is Nothing or an
    ''' array and there are several args, the arguments may instead be taken as a new array: the
    ''' scan stops, still treating them as an array, at the first non-final argument that is Nothing
    ''' or non-numeric. Any argument whose type differs from the first one cancels this. ("a", "b")
    ''' becomes a new array; (1, "x") sets index 1 to "x".
    ''' </summary>
    Public Sub SetDefaultMember6(ByRef obj As Object, ParamArray args As Object())
        Dim isArrayValue As Boolean
        If obj Is Nothing OrElse IsArray(obj) Then
            If args.Length > 1 Then
                isArrayValue = True
                For ii As Integer = 0 To args.Length - 1
                    If ii < args.Length - 1 AndAlso (args(ii) Is Nothing OrElse Not IsNumeric(args(ii))) Then Exit For
                    If args(ii).GetType IsNot args(0).GetType Then
                        isArrayValue = False
                        Exit For
                    End If
                Next
                If isArrayValue Then
                    obj = CloneArray6(Of Object)(args, False)
                    Return
                End If
            End If
        End If
        ' A single argument is a plain assignment with no indices. Otherwise the last element is
        ' taken as the value and args shrinks by one, leaving only the indices.
        If args.Length = 1 Then
            SetDefaultMember6_Core(obj, Nothing, args(0))
        Else
            Dim value As Object = args(args.Length - 1)
            ReDim Preserve args(args.Length - 2)
            SetDefaultMember6_Core(obj, args, value)
        End If
    End Sub

    ''' <summary>
    ''' obj is ByVal in these fixed-arity overloads. Core branches that replace obj itself do not
    ''' reach the caller; only changes made inside the object or array do.
    ''' </summary>
    Public Sub SetDefaultMember6(obj As Object, index As Object, value As Object)
        SetDefaultMember6_Core(obj, New Object() {index}, value)
    End Sub

    Public Sub SetDefaultMember6(obj As Object, index As Object, index2 As Object, value As Object)
        SetDefaultMember6_Core(obj, New Object() {index, index2}, value)
    End Sub

    Public Sub SetDefaultMember6(obj As Object, index As Object, index2 As Object, index3 As Object, value As Object)
        SetDefaultMember6_Core(obj, New Object() {index, index2, index3}, value)
    End Sub

    ''' <summary>
    ''' The value goes through CloneArray6 before any branch, so array values are cloned before they
    ''' are stored. Branches: primitives and unindexed arrays are replaced outright. Variants that
    ''' hold objects, array elements and default members receive the value. Extra indices are
    ''' forwarded by recursion with the value appended as the last argument.
    ''' </summary>
    Private Sub SetDefaultMember6_Core(ByRef obj As Object, args As Object(), value As Object)
        value = CloneArray6(value)
        If IsPrimitiveType(obj) Then
            obj = value
        ElseIf TypeOf obj Is VB6Variant Then
            Dim variantObj As VB6Variant = DirectCast(obj, VB6Variant)
            If IsPrimitiveType(variantObj.Value) Then
                obj = New VB6Variant(value)
            Else
                ' Grows args by one slot, or creates a one-element array when args is Nothing, so
                ' the value can travel as the last argument. For example, {2} becomes {2, value}.
                ReDim Preserve args(If(args Is Nothing, 0, args.Length))
                args(args.Length - 1) = value
                Dim variantValue As Object = variantObj.Value
                SetDefaultMember6(variantValue, args)
            End If
        ElseIf TypeOf obj Is Array Then
            If args Is Nothing OrElse args.Length = 0 Then
                obj = value
            Else
                Dim arr As Array = DirectCast(obj, Array)
                Dim otherIndices As Object() = Nothing
                Dim indices As Integer() = GetIndicesArray(args, arr.Rank, otherIndices)
                ' Indices that exactly consume the arguments mean the element itself is the
                ' target. The value is first converted to the array's element type.
                If otherIndices.Length = 0 Then
                    value = ConvertValue(value, arr.GetType.GetElementType)
                    Dim existingValue As Object = arr.GetValue(indices)
                    ' An element that already holds an object receives the value through its own
                    ' default member instead of being replaced.
                    If existingValue IsNot Nothing AndAlso IsObject6(existingValue) Then
                        Dim arrayElementValue As Object = arr.GetValue(indices)
                        SetDefaultMember6(arrayElementValue, value)
                    Else
                        arr.SetValue(value, indices)
                    End If
                Else
                    ' Leftover indices belong to the element. The value is appended after them,
                    ' and the element is handled by a recursive call.
                    ReDim Preserve otherIndices(otherIndices.Length)
                    otherIndices(otherIndices.Length - 1) = value
                    Dim arrayElementValue As Object = arr.GetValue(indices)
                    SetDefaultMember6(arrayElementValue, otherIndices)
                End If
            End If
        ElseIf TypeOf obj Is IVB6Array Then
            If args Is Nothing OrElse args.Length = 0 Then
                obj = value
            Else
                Dim vb6Array As IVB6Array = DirectCast(obj, IVB6Array)
                Dim otherIndices As Object() = Nothing
                Dim indices As Integer() = GetIndicesArray(args, vb6Array.Rank, otherIndices)
                If otherIndices.Length = 0 Then
                    value = ConvertValue(value, vb6Array.GetType.GetElementType)
                    ' Same rules as the Array branch, applied to IVB6Array through its own Rank,
                    ' GetValue and SetValue.
                    If IsObject6(vb6Array.GetValue(indices)) Then
                        Dim arrayElementValue As Object = vb6Array.GetValue(indices)
                        SetDefaultMember6(arrayElementValue, value)
                    Else
                        vb6Array.SetValue(value, indices)
                    End If
                Else
                    ReDim Preserve otherIndices(otherIndices.Length)
                    otherIndices(otherIndices.Length - 1) = value
                    Dim arrayElementValue As Object = vb6Array.GetValue(indices)
                    SetDefaultMember6(arrayElementValue, otherIndices)
                End If
            End If
        Else

            ' No default member means obj itself is replaced. Fields and writable properties get
            ' the value converted to their declared type. A method as the default member cannot be
            ' assigned and throws.
            Dim defaultMemberInfo As MemberInfo = GetDefaultMemberInfo(obj)
            If defaultMemberInfo Is Nothing Then
                obj = value
            ElseIf TypeOf defaultMemberInfo Is FieldInfo Then
                Dim field As FieldInfo = DirectCast(defaultMemberInfo, FieldInfo)
                value = ConvertValue(value, field.FieldType)
                field.SetValue(obj, value)
            ElseIf TypeOf defaultMemberInfo Is PropertyInfo Then
                Dim [property] As PropertyInfo = DirectCast(defaultMemberInfo, PropertyInfo)
                Dim indexParameterCount As Integer = [property].GetIndexParameters.Length
                If indexParameterCount <> If(args Is Nothing, 0, args.Length) Then
                    ' Only a non-indexed property can take surplus indices. They are applied to
                    ' the property's current value, as in obj.Items(3) = x when Items returns an
                    ' array. An indexed property called with the wrong number of indices throws.
                    If indexParameterCount = 0 Then

                        ' Default property is not an indexed property but array indices have been passed.
                        Dim propertyValue As Object = [property].GetValue(obj, Nothing)

                        ' args is non-empty here, because the index counts differ while the
                        ' property takes none.
                        ReDim Preserve args(args.Length)
                        args(args.Length - 1) = value
                        SetDefaultMember6(propertyValue, args)
                    Else
                        Throw New ArgumentException("Unsupported syntax")
                    End If
                Else
                    ' A read-only property's value receives the assignment through its own default
                    ' member.
                    If [property].CanWrite Then
                        value = ConvertValue(value, [property].PropertyType)
                        [property].SetValue(obj, value, args)
                    Else

                        ' We are setting items within a property, and the property is a reference type, like an array.
                        ' The get accessor "constitutes" the property for the validity checks, so setting item is 
                        ' only supported if get returns an array.
                        Dim propertyValue As Object = [property].GetValue(obj, args)
                        SetDefaultMember6(propertyValue, value)
                    End If
                End If
            ElseIf TypeOf defaultMemberInfo Is MethodInfo Then
                Throw New ArgumentException("Default member for type " & obj.GetType.FullName & " is a method and can't be assigned")
            Else
                obj = value
            End If
        End If
    End Sub

    ' Sets a local variable to Nothing
    Public Sub SetNothing6(Of T)(ByRef obj As T)
        ' Disposes first, then releases the COM wrapper, because a fully released wrapper can no
        ' longer be called. ReleaseComObject returns the remaining count, so the loop runs until
        ' the count reaches zero. A variable that is already Nothing is left as it is.
        If obj IsNot Nothing Then
            Dim d As IDisposable = TryCast(obj, IDisposable)
            If d IsNot Nothing Then
                d.Dispose()
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(obj) Then
                Do While System.Runtime.InteropServices.Marshal.ReleaseComObject(obj) > 0
                Loop
            End If
            obj = Nothing
        End If
    End Sub

    Public Sub SetNothing6(ByRef o1 As Object, ByRef o2 As Object)
        SetNothing6(Of Object)(o1)
        SetNothing6(Of Object)(o2)
    End Sub

    Public Sub SetNothing6(ByRef o1 As Object, ByRef o2 As Object, ByRef o3 As Object)
        SetNothing6(Of Object)(o1)
        SetNothing6(Of Object)(o2)
        SetNothing6(Of Object)(o3)
    End Sub

    Public Sub SetNothing6(ByRef o1 As Object, ByRef o2 As Object, ByRef o3 As Object, ByRef o4 As Object)
        SetNothing6(Of Object)(o1)
        SetNothing6(Of Object)(o2)
        SetNothing6(Of Object)(o3)
        SetNothing6(Of Object)(o4)
    End Sub

    Public Sub SetNothing6(ByRef o1 As Object, ByRef o2 As Object, ByRef o3 As Object, ByRef o4 As Object, ByRef o5 As Object)
        SetNothing6(Of Object)(o1)
        SetNothing6(Of Object)(o2)
        SetNothing6(Of Object)(o3)
        SetNothing6(Of Object)(o4)
        SetNothing6(Of Object)(o5)
    End Sub

    ''' <summary>
    ''' o7 through o20 are optional. Omitted ones default to Nothing, for which SetNothing6 does
    ''' nothing.
    ''' </summary>
    Public Sub SetNothing6(
        ByRef o1 As Object,
        ByRef o2 As Object,
        ByRef o3 As Object,
        ByRef o4 As Object,
        ByRef o5 As Object,
        ByRef o6 As Object,
        Optional ByRef o7 As Object = Nothing,
        Optional ByRef o8 As Object = Nothing,
        Optional ByRef o9 As Object = Nothing,
        Optional ByRef o10 As Object = Nothing,
        Optional ByRef o11 As Object = Nothing,
        Optional ByRef o12 As Object = Nothing,
        Optional ByRef o13 As Object = Nothing,
        Optional ByRef o14 As Object = Nothing,
        Optional ByRef o15 As Object = Nothing,
        Optional ByRef o16 As Object = Nothing,
        Optional ByRef o17 As Object = Nothing,
        Optional ByRef o18 As Object = Nothing,
        Optional ByRef o19 As Object = Nothing,
        Optional ByRef o20 As Object = Nothing
    )
        SetNothing6(Of Object)(o1)
        SetNothing6(Of Object)(o2)
        SetNothing6(Of Object)(o3)
        SetNothing6(Of Object)(o4)
        SetNothing6(Of Object)(o5)
        SetNothing6(Of Object)(o6)
        SetNothing6(Of Object)(o7)
        SetNothing6(Of Object)(o8)
        SetNothing6(Of Object)(o9)
        SetNothing6(Of Object)(o10)
        SetNothing6(Of Object)(o11)
        SetNothing6(Of Object)(o12)
        SetNothing6(Of Object)(o13)
        SetNothing6(Of Object)(o14)
        SetNothing6(Of Object)(o15)
        SetNothing6(Of Object)(o16)
        SetNothing6(Of Object)(o17)
        SetNothing6(Of Object)(o18)
        SetNothing6(Of Object)(o19)
        SetNothing6(Of Object)(o20)
    End Sub

    ''' <summary>
    ''' Copies args back into the caller's ByRef variables by position: with three elements, a0
    ''' through a2 are assigned and the rest are left untouched. Elements past index 19 fall into
    ''' Case Else and are ignored.
    ''' </summary>
    Public Sub SetParamArray6(Of T)(ByVal args As T(), <[Optional]> ByRef a0 As T, <[Optional]> ByRef a1 As T, <[Optional]> ByRef a2 As T, <[Optional]> ByRef a3 As T, <[Optional]> ByRef a4 As T, <[Optional]> ByRef a5 As T, <[Optional]> ByRef a6 As T, <[Optional]> ByRef a7 As T, <[Optional]> ByRef a8 As T, <[Optional]> ByRef a9 As T, <[Optional]> ByRef a10 As T, <[Optional]> ByRef a11 As T, <[Optional]> ByRef a12 As T, <[Optional]> ByRef a13 As T, <[Optional]> ByRef a14 As T, <[Optional]> ByRef a15 As T, <[Optional]> ByRef a16 As T, <[Optional]> ByRef a17 As T, <[Optional]> ByRef a18 As T, <[Optional]> ByRef a19 As T)
        For ii As Integer = 0 To args.Length - 1
            Select Case ii
                Case 0 : a0 = args(ii)
                Case 1 : a1 = args(ii)
                Case 2 : a2 = args(ii)
                Case 3 : a3 = args(ii)
                Case 4 : a4 = args(ii)
                Case 5 : a5 = args(ii)
                Case 6 : a6 = args(ii)
                Case 7 : a7 = args(ii)
                Case 8 : a8 = args(ii)
                Case 9 : a9 = args(ii)
                Case 10 : a10 = args(ii)
                Case 11 : a11 = args(ii)
                Case 12 : a12 = args(ii)
                Case 13 : a13 = args(ii)
                Case 14 : a14 = args(ii)
                Case 15 : a15 = args(ii)
                Case 16 : a16 = args(ii)
                Case 17 : a17 = args(ii)
                Case 18 : a18 = args(ii)
                Case 19 : a19 = args(ii)
                Case Else
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Returns the current thread's list, creating it on first access on each thread. Objects added
    ''' to it stay reachable while the list holds them.
    ''' </summary>
    Public ReadOnly Property KeepAliveObjects6 As List(Of Object)
        Get
            If t_keepAliveObjects6 Is Nothing Then
                t_keepAliveObjects6 = New List(Of Object)
            End If
            Return t_keepAliveObjects6
        End Get
    End Property

End Module
