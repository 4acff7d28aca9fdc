Partial Public Class VB6Helpers

#Region " Option variants "

#Region " Variables Declarations "

    ''' <summary>
    ''' [v86]  Se asegure de crear el objeto (cuando hay que crearlo) y continúa
    ''' [v2-3, v4-5] Crea el objeto
    ''' </summary>
    Public Shared Function AutoNew(Of T As New)(ByRef obj As T) As T
      ' ByRef so AutoNew6 can store a new T in the caller's variable; the New constraint requires
      ' a public parameterless constructor.
      Return VB6SpecialMethods.AutoNew6(Of T)(obj)
    End Function

    ''' <summary>
    ''' T has no constraint, so value and reference types both bind; as a ByVal parameter, a
    ''' value-type argument is already copied on entry, while a reference-type argument copies only
    ''' the reference, so ByVal6 still sees the caller's object.
    ''' </summary>
    Public Shared Function [ByVal](Of T)(ByVal obj As T) As T
      ' The brackets are needed because ByVal is a keyword; any copying is done by ByVal6.
      Return VB6SpecialMethods.ByVal6(Of T)(obj)
    End Function

    ''' <summary>
    ''' Generic so T matches the caller's variable exactly; no conversion is needed going in, or
    ''' when whatever SetNothing6 writes comes back out, as there would be with a ByRef Object
    ''' parameter.
    ''' </summary>
    Public Shared Sub SetNothing(Of T)(ByRef obj As T)
      ' ByRef so the caller's own variable is cleared, not a copy of it.
      VB6SpecialMethods.SetNothing6(Of T)(obj)
    End Sub

    ''' <summary>
    ''' Called with no arguments, args is a zero-length T() rather than Nothing, so GetParamArray6
    ''' gets an array in that case.
    ''' </summary>
    Public Shared Function GetParamArray(Of T As Class)(ByVal ParamArray args As T()) As T()
      ' T As Class limits this to reference types. When the caller passes an existing array, the
      ' ParamArray is that same array, not a copy.
      Return VB6SpecialMethods.GetParamArray6(Of T)(args)
    End Function

    ''' <summary>
    ''' An instance method, unlike its neighbours, so it needs a VB6Helpers instance. Up to 20 ByRef
    ''' targets; omitted ones are temporaries, and values written to them are lost.
    ''' </summary>
    Public Sub SetParamArray(Of T)(ByVal args As T(),
                                   Optional ByRef arg0 As T = Nothing, Optional ByRef arg1 As T = Nothing,
                                   Optional ByRef arg2 As T = Nothing, Optional ByRef arg3 As T = Nothing,
                                   Optional ByRef arg4 As T = Nothing, Optional ByRef arg5 As T = Nothing,
                                   Optional ByRef arg6 As T = Nothing, Optional ByRef arg7 As T = Nothing,
                                   Optional ByRef arg8 As T = Nothing, Optional ByRef arg9 As T = Nothing,
                                   Optional ByRef arg10 As T = Nothing, Optional ByRef arg11 As T = Nothing,
                                   Optional ByRef arg12 As T = Nothing, Optional ByRef arg13 As T = Nothing,
                                   Optional ByRef arg14 As T = Nothing, Optional ByRef arg15 As T = Nothing,
                                   Optional ByRef arg16 As T = Nothing, Optional ByRef arg17 As T = Nothing,
                                   Optional ByRef arg18 As T = Nothing, Optional ByRef arg19 As T = Nothing)
      ' args may hold more or fewer items than the 20 targets; how that is handled is up to
      ' SetParamArray6.
      VB6SpecialMethods.SetParamArray6(Of T)(args, arg0, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9,
                                             arg10, arg11, arg12, arg13, arg14, arg15, arg16, arg17, arg18, arg19)
    End Sub

#End Region

#Region " Variant values "

    ''' <summary>
    ''' Shared and read-only with no backing field here, so every read returns whatever Empty6
    ''' yields at that moment; nothing is cached in VB6Helpers.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As Object
      Get
        ' Test with IsEmpty, IsMissing and IsNull below rather than comparing with Nothing; the
        ' values themselves come from VB6VariantMethods.
        Return VB6VariantMethods.Empty6
      End Get
    End Property

    ''' <summary>
    ''' Exposes the marker through VB6Helpers; the matching test is IsMissing below, and both read
    ''' from VB6VariantMethods, so the marker and the test come from one place.
    ''' </summary>
    Public Shared ReadOnly Property Missing() As Object
      Get
        ' ConvertValueToType compares against this value with Is to spot omitted arguments.
        Return VB6VariantMethods.Missing6
      End Get
    End Property

    ''' <summary>
    ''' The third marker beside Empty and Missing; how it relates to DBNull.Value or Nothing is
    ''' decided by Null6, so test it with IsNull rather than comparing it with either.
    ''' </summary>
    Public Shared ReadOnly Property Null() As Object
      Get
        ' No conversion happens here; Null6 is returned as an Object as it stands.
        Return VB6VariantMethods.Null6
      End Get
    End Property

    ''' <summary>
    ''' Because VB6Helpers declares its own IsDate, an unqualified IsDate inside this class binds
    ''' here rather than to the Microsoft.VisualBasic function; the same holds for IsNumeric,
    ''' IsNothing, TypeName and VarType below.
    ''' </summary>
    Public Shared Function IsDate(ByVal expression As Object) As Boolean
      ' Goes through IsDate6, not the library's Information.IsDate.
      Return VB6Methods.IsDate6(expression)
    End Function

    ''' <summary>
    ''' Microsoft.VisualBasic has no IsEmpty to clash with; the Object parameter accepts any value,
    ''' with a value type arriving boxed, and the answer comes wholly from IsEmpty6.
    ''' </summary>
    Public Shared Function IsEmpty(ByVal expression As Object) As Boolean
      Return VB6VariantMethods.IsEmpty6(expression)
    End Function

    ''' <summary>
    ''' As with IsEmpty, the answer comes entirely from the VB6VariantMethods call, so the rules for
    ''' Nothing or for a real value live there.
    ''' </summary>
    Public Shared Function IsMissing(ByVal expression As Object) As Boolean
      Return VB6VariantMethods.IsMissing6(expression)
    End Function

    ''' <summary>
    ''' A caller that writes Information.IsNothing explicitly still gets the library version; only
    ''' the unqualified name or VB6Helpers.IsNothing reaches IsNothing6.
    ''' </summary>
    Public Shared Function IsNothing(ByVal value As Object) As Boolean
      ' Not the library IsNothing; the rules come from IsNothing6.
      Return VB6Methods.IsNothing6(value)
    End Function

    ''' <summary>
    ''' Separate from the library's Information.IsDBNull; this one asks IsNull6, the test that
    ''' matches the Null property above.
    ''' </summary>
    Public Shared Function IsNull(ByVal Expression As Object) As Boolean
      Return VB6VariantMethods.IsNull6(Expression)
    End Function

    ''' <summary>
    ''' A string such as "12" and a boxed Integer 12 both arrive as Object through the same path;
    ''' how a string is judged is left to IsNumeric6.
    ''' </summary>
    Public Shared Function IsNumeric(ByVal value As Object) As Boolean
      ' ConvertValueToType uses this to decide whether a value can become a Color or a Date.
      Return VB6Methods.IsNumeric6(value)
    End Function

    ''' <summary>
    ''' Not the library's IsReference; IsObject6 alone decides what counts as an object here.
    ''' </summary>
    Public Shared Function IsObject(ByVal expression As Object) As Boolean
      ' Set_COM uses the same IsObject6 test to choose between Let and Set.
      Return VB6VariantMethods.IsObject6(expression)
    End Function

    ''' <summary>
    ''' This wrapper sits as one more call between the caller and IsRecursiveMethodCall6, which
    ''' matters if that method examines the call stack to find who is asking.
    ''' </summary>
    Public Shared Function IsRecursiveMethodCall() As Boolean
      ' Takes no arguments; the answer comes entirely from IsRecursiveMethodCall6.
      Return VB6Support.IsRecursiveMethodCall6()
    End Function

    ''' <summary>
    ''' Unlike the TypeOf ... Is operator, whose type is fixed at compile time, the type here can
    ''' come from a variable, for example IsTypeOf(x, t) where t = GetType(String).
    ''' </summary>
    Public Shared Function IsTypeOf(ByVal obj As Object, ByVal type As Type) As Boolean
      ' type is a Type object, so the check happens at run time.
      Return VB6SpecialMethods.IsTypeOf6(obj, type)
    End Function

    ''' <summary>
    ''' Returns the name as a String; what Nothing, an array or a boxed value gives is set by
    ''' TypeName6.
    ''' </summary>
    Public Shared Function TypeName(ByVal value As Object) As String
      Return VB6Methods.TypeName6(value)
    End Function

    ''' <summary>
    ''' The result compares with members such as VariantType.Integer; which member a given value
    ''' maps to is decided by VarType6.
    ''' </summary>
    Public Shared Function VarType(ByVal value As Object) As VariantType
      ' VariantType is the library enum from Microsoft.VisualBasic.
      Return VB6Methods.VarType6(value)
    End Function

#End Region

#Region " AssignVariantParameters "

    ''' <summary>
    ''' Where the compiler allows a variable typed other than Object as par1, VB passes a temporary
    ''' and copies it back after the call, converting it to the variable's type; a constant or
    ''' computed expression also goes through a temporary, and anything written to it is lost.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant)
      ' Arguments come in pairs: a ByRef target followed by the VB6Variant it receives.
      VB6VariantMethods.AssignVariantParameters6(par1, var1)
    End Sub

    ''' <summary>
    ''' Worked example: AssignVariantParameters(a, v1, b, v2) binds here; a is par1 and receives v1,
    ''' and b is par2 and receives v2.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant)
      ' One overload per pair count, 1 to 20, because a ParamArray can't pass ByRef arguments.
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2)
    End Sub

    ''' <summary>
    ''' Every overload repeats the same Object, VB6Variant pattern, so overload resolution picks by
    ''' argument count alone; an odd count matches no overload and fails to compile.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3)
    End Sub

    ''' <summary>
    ''' The var arguments are evaluated left to right before the call begins, so a var expression
    ''' cannot see a value written into an earlier par by this same call.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4)
    End Sub

    ''' <summary>
    ''' Targets are ByRef, so the same variable may be passed as two different pars; which of the
    ''' two writes it keeps is then up to AssignVariantParameters6.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5)
    End Sub

    ''' <summary>
    ''' From six pairs on, the list wraps after every fifth pair; the line breaks are layout only
    ''' and the signature is still one list.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6)
    End Sub

    ''' <summary>
    ''' A writable property passed as a par is read into a temporary and written back after the
    ''' call, so its setter runs after AssignVariantParameters6 returns.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7)
    End Sub

    ''' <summary>
    ''' Eight pairs means sixteen arguments, handed to AssignVariantParameters6 in the order they
    ''' were received.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8)
    End Sub

    ''' <summary>
    ''' As with the smaller overloads, nothing happens between receiving the pairs and forwarding
    ''' them, so any check on a VB6Variant takes place inside AssignVariantParameters6.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9)
    End Sub

    ''' <summary>
    ''' Ten pairs means twenty arguments; in the forwarding call each varN must follow its parN, or
    ''' a target would receive another pair's value.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant)
      ' Pairs are handed on in order, so par10 receives var10.
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10)
    End Sub

    ''' <summary>
    ''' Adding a pair to any overload means adding it to both the parameter list and the forwarding
    ''' call, keeping parN next to varN.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant,
                                              ByRef par11 As Object, ByVal var11 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11)
    End Sub

    ''' <summary>
    ''' For twelve targets, a call such as AssignVariantParameters(p1, v1, ..., p12, v12) must
    ''' supply exactly twenty-four arguments; none of them is optional.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant,
                                              ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12)
    End Sub

    ''' <summary>
    ''' Array elements can be pars too: arr(0) passed ByRef is written in place, unlike a property,
    ''' which goes through a copy.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant,
                                              ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13)
    End Sub

    ''' <summary>
    ''' The method is Shared and uses no fields, so each call depends only on its arguments and on
    ''' AssignVariantParameters6.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant,
                                              ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14)
    End Sub

    ''' <summary>
    ''' Calls of this size may be written with named arguments such as par15:=x, var15:=v15, which
    ''' VB accepts in any order.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant,
                                              ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15)
    End Sub

    ''' <summary>
    ''' Even with named arguments, every pair still has to be supplied, since no parameter here is
    ''' Optional.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant,
                                              ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant,
                                              ByRef par16 As Object, ByVal var16 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15, par16, var16)
    End Sub

    ''' <summary>
    ''' Seventeen pairs means thirty-four arguments; the forwarding call lists them in the same
    ''' order as the signature.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant,
                                              ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant,
                                              ByRef par16 As Object, ByVal var16 As VB6Variant, ByRef par17 As Object, ByVal var17 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15, par16, var16, par17, var17)
    End Sub

    ''' <summary>
    ''' The wrappers differ only in arity, so a change to how pairs are handled belongs in
    ''' AssignVariantParameters6, not in twenty separate copies here.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant,
                                              ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant,
                                              ByRef par16 As Object, ByVal var16 As VB6Variant, ByRef par17 As Object, ByVal var17 As VB6Variant, ByRef par18 As Object, ByVal var18 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15, par16, var16, par17, var17, par18, var18)
    End Sub

    ''' <summary>
    ''' Nineteen pairs is one short of the limit; a twentieth target fits in the overload below.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant,
                                              ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant,
                                              ByRef par16 As Object, ByVal var16 As VB6Variant, ByRef par17 As Object, ByVal var17 As VB6Variant, ByRef par18 As Object, ByVal var18 As VB6Variant, ByRef par19 As Object, ByVal var19 As VB6Variant)
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15, par16, var16, par17, var17, par18, var18, par19, var19)
    End Sub

    ''' <summary>
    ''' The largest overload takes forty arguments, par1 through par20, each followed by its var.
    ''' </summary>
    Public Shared Sub AssignVariantParameters(ByRef par1 As Object, ByVal var1 As VB6Variant, ByRef par2 As Object, ByVal var2 As VB6Variant, ByRef par3 As Object, ByVal var3 As VB6Variant, ByRef par4 As Object, ByVal var4 As VB6Variant, ByRef par5 As Object, ByVal var5 As VB6Variant,
                                              ByRef par6 As Object, ByVal var6 As VB6Variant, ByRef par7 As Object, ByVal var7 As VB6Variant, ByRef par8 As Object, ByVal var8 As VB6Variant, ByRef par9 As Object, ByVal var9 As VB6Variant, ByRef par10 As Object, ByVal var10 As VB6Variant,
                                              ByRef par11 As Object, ByVal var11 As VB6Variant, ByRef par12 As Object, ByVal var12 As VB6Variant, ByRef par13 As Object, ByVal var13 As VB6Variant, ByRef par14 As Object, ByVal var14 As VB6Variant, ByRef par15 As Object, ByVal var15 As VB6Variant,
                                              ByRef par16 As Object, ByVal var16 As VB6Variant, ByRef par17 As Object, ByVal var17 As VB6Variant, ByRef par18 As Object, ByVal var18 As VB6Variant, ByRef par19 As Object, ByVal var19 As VB6Variant, ByRef par20 As Object, ByVal var20 As VB6Variant)
      ' Twenty pairs is the maximum; more targets need several calls.
      VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15, par16, var16, par17, var17, par18, var18, par19, var19, par20, var20)
    End Sub

#End Region

#End Region

  End Class
