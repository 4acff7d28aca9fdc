Imports System.Reflection

Partial Public Class VB6Helpers

#Region " Special Methods "

#Region " InvokeMethod "

    ''' <summary>
    ''' Invokes an instance method (the concrete type is unknown until runtime).
    ''' </summary>
    ''' <param name="obj">The object whose method is invoked.</param>
    ''' <param name="methodName">Name of the method.</param>
    ''' <param name="arguments">Array of args for the call.</param>
    Public Shared Function InvokeMethod(ByVal obj As Object, ByVal methodName As String, ByVal ParamArray arguments() As Object) As Object
      Return VB6SpecialMethods.InvokeMethod6(obj, methodName, arguments)
    End Function

#End Region

#Region " CallByName "

    Public Shared Function CallByName(ByVal obj As Object, ByVal procName As String, ByVal callType As CallType, ByVal ParamArray args As Object()) As Object
      Return Interaction.CallByName(obj, procName, callType, args)
    End Function

#End Region

#Region " Invoke "

    Public Shared Function Invoke(ByVal obj As Object, ByVal memberName As String, ByVal ParamArray args As Object()) As Object
      Dim objType As Type = obj.GetType()
      ' Late-bound COM objects expose no members through reflection on their runtime type, so they
      ' are handled entirely by Invoke_COM.
      If IsLateBoundComObject(objType) Then
        Return Invoke_COM(obj, memberName, args)
      End If

      If args Is Nothing Then
        args = New Object(0) {}
      End If

      Dim member As MemberInfo = GetMemberInfo(objType, memberName, args)

      Dim prop As PropertyInfo = TryCast(member, PropertyInfo)
      If prop IsNot Nothing Then
        ' Index arguments are matched to the property's index parameters. For example,
        ' Invoke(list, "Item", "2") reads Item(2) after "2" is converted to Integer.
        Return prop.GetValue(obj, ConvertValuesToTypes(args, prop.GetIndexParameters()))
      End If

      Dim field As FieldInfo = TryCast(member, FieldInfo)
      If field IsNot Nothing Then
        Return field.GetValue(obj)
      End If

      Dim method As MethodInfo = TryCast(member, MethodInfo)
      If method IsNot Nothing Then
        ' Method arguments are converted and padded with optional defaults before the call.
        Return method.Invoke(obj, ConvertValuesToTypes(args, method.GetParameters()))
      End If

      If args.Length > 0 Then
        ' With arguments left over, a get_ accessor method of that name is tried; GetMember finds
        ' such accessors by their method name.
        method = TryCast(GetMemberInfo(objType, "get_" & memberName, args), MethodInfo)
        If method IsNot Nothing Then
          Return method.Invoke(obj, ConvertValuesToTypes(args, method.GetParameters()))
        End If
      End If
      Throw New Exception("Member not found: " & memberName)
    End Function

    Public Shared Function Invoke(Of T)(ByVal obj As Object, ByVal memberName As String, ByVal ParamArray args As Object()) As T
      Return ConvertValue(Of T)(Invoke(obj, memberName, args))
    End Function

    Private Shared Function Invoke_COM(ByVal obj As Object, ByVal memberName As String, ByVal ParamArray args As Object()) As Object
      Try
        ' The name is read as a property first. A MissingMemberException means there is no such
        ' property, so the name is retried as a method call; other exceptions from the COM object
        ' reach the caller.
        Return CallByName(obj, memberName, CallType.Get, args)
      Catch ex As MissingMemberException
        Return CallByName(obj, memberName, CallType.Method, args)
      End Try
    End Function

    Public Shared Function InvokeGetDefault(ByVal obj As Object, ByVal memberName As String, ByVal ParamArray args As Object()) As Object
      ' Two steps: the named member is invoked, then the default member of its result is read with
      ' no arguments.
      Return GetDefaultMember(Invoke(obj, memberName, args), New Object() {})
    End Function

    Public Shared Function InvokeGetDefault(Of T)(ByVal obj As Object, ByVal memberName As String, ByVal ParamArray args As Object()) As T
      Return GetDefaultMember(Of T)(Invoke(obj, memberName, args))
    End Function

#End Region

#Region " Set "

    Public Shared Sub [Set](ByVal obj As Object, ByVal memberName As String, ByVal ParamArray args As Object())
      Dim objType As Type = obj.GetType()
      If IsLateBoundComObject(objType) Then
        Set_COM(obj, memberName, args)
        Return
      End If

      If args Is Nothing Then
        args = New Object(0) {}
      End If

      Dim member As MemberInfo = GetMemberInfo(objType, memberName, args)

      Dim prop As PropertyInfo = TryCast(member, PropertyInfo)
      If prop IsNot Nothing Then
        ' The last argument is the value and any before it are indexes, so Set(obj, "Item", 3,
        ' "x") assigns "x" to Item(3).
        Dim value As Object = args(args.Length - 1)
        Dim indexes As Object() = Nothing
        If args.Length > 1 Then
          indexes = New Object(args.Length - 2) {}
          System.Array.Copy(args, 0, indexes, 0, indexes.Length)
        End If
        ' The value is coerced to PropertyType. For example, an Integer stored into a Color
        ' property goes through FromOleColor.
        prop.SetValue(obj, ConvertValueToType(value, prop.PropertyType, Nothing), ConvertValuesToTypes(indexes, prop.GetIndexParameters()))
        Return
      End If

      Dim field As FieldInfo = TryCast(member, FieldInfo)
      If field IsNot Nothing Then
        field.SetValue(obj, ConvertValueToType(args(0), field.FieldType, Nothing))
        Return
      End If

      ' When neither a property nor a field matches, a set_ method is looked up, and all args,
      ' value included, are passed to it.
      Dim method As MethodInfo = TryCast(GetMemberInfo(objType, "set_" & memberName, args), MethodInfo)
      If method Is Nothing Then
        Throw New Exception("Member not found: " & memberName)
      End If
      method.Invoke(obj, ConvertValuesToTypes(args, method.GetParameters()))
    End Sub

    Private Shared Sub Set_COM(ByVal obj As Object, ByVal memberName As String, ByVal ParamArray args As Object())
      ' VB6 uses Let for plain values and Set for object references; IsObject6 on the value
      ' decides which CallType the COM call uses.
      If Not VB6VariantMethods.IsObject6(args(args.Length - 1)) Then
        CallByName(obj, memberName, CallType.Let, args)
        Return
      End If
      CallByName(obj, memberName, CallType.Set, args)
    End Sub

#End Region

#Region " Default members "

    Public Shared Function GetDefaultMember(Of T)(ByVal value As Object) As T
      value = GetDefaultMember(value, New Object() {})
      Return ConvertValue(Of T)(value)
    End Function

    Public Shared Function GetDefaultMember(ByVal obj As Object, ByVal ParamArray args As Object()) As Object
      Return VB6SpecialMethods.GetDefaultMember6(obj, args)
    End Function

    Public Shared Function GetDefaultMember(Of T)(ByVal obj As Object, ByVal ParamArray args As Object()) As T
      Return ConvertValue(Of T)(VB6SpecialMethods.GetDefaultMember6(obj, args))
    End Function

    Public Shared Sub SetDefaultMember(ByRef obj As Object, ByVal ParamArray args As Object())
      VB6SpecialMethods.SetDefaultMember6(obj, args)
    End Sub

    Public Shared Sub SetDefaultMember(ByVal obj As Object, ByVal index As Object, ByVal value As Object)
      VB6SpecialMethods.SetDefaultMember6(obj, index, value)
    End Sub

    Public Shared Sub SetDefaultMember(ByVal obj As Object, ByVal index As Object, ByVal index2 As Object, ByVal value As Object)
      VB6SpecialMethods.SetDefaultMember6(obj, index, index2, value)
    End Sub

    Public Shared Sub SetDefaultMember(ByVal obj As Object, ByVal index As Object, ByVal index2 As Object, ByVal index3 As Object, ByVal value As Object)
      VB6SpecialMethods.SetDefaultMember6(obj, index, index2, index3, value)
    End Sub

#End Region

#Region " Supporting methods "

    Private Shared Function IsLateBoundComObject(ByVal type As Type) As Boolean
      ' Compares the runtime type name, because System.__ComObject is the type a COM object gets
      ' when no interop class wraps it.
      Return type.ToString() = "System.__ComObject"
    End Function

    Private Shared Function GetMemberInfo(ByVal ty As Type, ByVal memberName As String, ByVal args As Object()) As MemberInfo
      ' Fields are looked up only on the object's own type, outside the loop, so a public field
      ' declared in a base class is never found.
      Dim field As FieldInfo = ty.GetField(memberName, BindingFlags.IgnoreCase Or BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public)
      If field IsNot Nothing Then
        Return field
      End If

      Do
        ' GetProperty by name alone throws AmbiguousMatchException when a type declares several
        ' properties with that name, such as overloaded indexers.
        Dim prop As PropertyInfo = ty.GetProperty(memberName, BindingFlags.IgnoreCase Or BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public)
        If prop IsNot Nothing Then
          Return prop
        End If

        Dim members As MemberInfo() = ty.GetMember(memberName, BindingFlags.IgnoreCase Or BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public)
        If members IsNot Nothing AndAlso members.Length > 0 Then
          ' A lone method is returned whatever its parameter count. Among several, the first whose
          ' count equals args.Length wins, so argument types play no part in the choice.
          If members.Length = 1 AndAlso TypeOf members(0) Is MethodInfo Then
            Return members(0)
          End If
          For Each member As MemberInfo In members
            Dim method As MethodInfo = TryCast(member, MethodInfo)
            If method IsNot Nothing AndAlso method.GetParameters().Length = args.Length Then
              Return method
            End If
          Next
        End If
        ' The test runs after the body, so the starting type is always searched. The walk stops
        ' before System.Object, so members declared only on Object are never found.
        ty = ty.BaseType
      Loop While ty IsNot GetType(Object)
      Return Nothing
    End Function

    Private Shared Function ConvertValue(Of T)(ByVal value As Object) As T
      value = ConvertValueToType(value, GetType(T), Nothing)
      Return CType(value, T)
    End Function

    Private Shared Function ConvertValuesToTypes(ByVal values As Object(), ByVal parInfos As ParameterInfo()) As Object()
      If values Is Nothing OrElse parInfos Is Nothing Then
        Return values
      End If

      Dim result As New List(Of Object)
      Dim paramArrayValues As List(Of Object) = Nothing
      Dim parIndex As Integer = 0

      For i As Integer = 0 To values.Length - 1
        ' Values are consumed left to right. Each non-ParamArray parameter takes one converted
        ' value and advances parIndex; once the ParamArray parameter is reached, parIndex stops
        ' and every later value is kept raw. More values than parameters, with no ParamArray,
        ' index past parInfos and throw IndexOutOfRangeException.
        Dim parInfo As ParameterInfo = parInfos(parIndex)
        If Not Attribute.IsDefined(parInfo, GetType(ParamArrayAttribute)) Then
          result.Add(ConvertValueToType(values(i), parInfo.ParameterType, parInfo.DefaultValue))
          parIndex += 1
        Else
          If paramArrayValues Is Nothing Then
            paramArrayValues = New List(Of Object)
          End If
          paramArrayValues.Add(values(i))
        End If
      Next

      ' Parameters not covered by values are filled: optional ones with their DefaultValue, and a
      ' ParamArray with Nothing when it received no values. A required parameter gets nothing
      ' added.
      While parIndex < parInfos.Length
        Dim parInfo As ParameterInfo = parInfos(parIndex)
        parIndex += 1
        If Attribute.IsDefined(parInfo, GetType(ParamArrayAttribute)) Then
          If paramArrayValues Is Nothing Then
            result.Add(Nothing)
          End If
        ElseIf parInfo.IsOptional Then
          result.Add(parInfo.DefaultValue)
        End If
      End While

      If paramArrayValues IsNot Nothing Then
        ' Collected ParamArray values go last as one Object array. For M(a As Integer, Optional b
        ' As String = "x", ParamArray rest() As Object), values {"5"} give {5, "x", Nothing} and
        ' values {"5", "y", 1, 2} give {5, "y", {1, 2}}.
        result.Add(paramArrayValues.ToArray())
      End If

      If result.Count > 0 Then
        Return result.ToArray()
      End If
      Return Nothing
    End Function

    Private Shared Function ConvertValueToType(ByVal value As Object, ByVal type As Type, Optional ByVal defaultValue As Object = Nothing) As Object
      ' Nothing, and values already of exactly the target type, are returned untouched. A subclass
      ' of the target still goes through the conversions below.
      If value IsNot Nothing AndAlso value.GetType() IsNot type Then
        ' For Missing, defaultValue is returned: the parameter's declared default when called from
        ' ConvertValuesToTypes, and Nothing from the other callers.
        If value Is Missing Then
          Return defaultValue
        End If

        If type.IsEnum Then
          ' [CInt] is this class's CInt, so a Color becomes its OLE value. Enum.Parse on the
          ' number's text returns the enum value equal to it, even when no member has that value.
          value = [CInt](value)
          Return [Enum].Parse(type, value.ToString())
        End If

        If type Is GetType(Drawing.Color) AndAlso IsNumeric(value) Then
          ' Numbers bound for Color or Date, and a Color or Date bound for Integer or Double, go
          ' through FromOleColor, ToOleColor, DoubleToDate and DateToDouble instead of a plain
          ' cast.
          Return FromOleColor(CInt(value))
        End If

        If type Is GetType(Integer) AndAlso TypeOf value Is Drawing.Color Then
          Return ToOleColor(DirectCast(value, Drawing.Color))
        End If

        If type Is GetType(Date) AndAlso IsNumeric(value) Then
          Return DoubleToDate(value)
        End If

        If type Is GetType(Double) AndAlso TypeOf value Is Date Then
          Return DateToDouble(value)
        End If

        ' Matches on type.Name alone, and these cases use VB6Methods' conversions where they
        ' exist. Other IConvertible targets such as Int64 go through Convert.ChangeType, and
        ' anything else is returned unconverted for the caller's cast to handle.
        Select Case type.Name
          Case "Int16"
            Return CShort(value)
          Case "Int32"
            Return CInt(value)
          Case "Boolean"
            Return VB6Methods.CBool6(value)
          Case "Single"
            Return CSng(value)
          Case "Double"
            Return VB6Methods.CDbl6(value)
          Case "Byte"
            Return CByte(value)
          Case "Decimal"
            Return VB6Methods.CDec6(value)
          Case "String"
            Return VB6Methods.CStr6(value)
          Case "DateTime"
            Return VB6Methods.CDate6(value)
          Case "Object"
            Return value
          Case Else
            If GetType(IConvertible).IsAssignableFrom(type) Then
              value = Convert.ChangeType(value, type)
            End If
        End Select
      End If
      Return value
    End Function

#End Region

#End Region

  End Class
