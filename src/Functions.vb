Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Drawing

Friend Module Functions

  ''' <summary>
  ''' Each thread gets its own table, because a ThreadStatic field is initialized only on the first
  ''' thread that touches it; the getter below creates it lazily on every other thread.
  ''' </summary>
  <ThreadStatic()>
  Private t_vb6ObjectAttributes As Dictionary(Of Type, VB6ObjectAttribute)

  ''' <summary>
  ''' The match is anchored and case-insensitive, with an optional "VBPowerPack." or "VBPowerPack2."
  ''' prefix.
  ''' </summary>
  Private ReadOnly _powerPackRegex As New Regex("^(VBPowerPack2?\.)?(VB6LinePP|VB6ShapePP|VB6ShapeOvalPP|VB6CommonDialogPP|VB6PrinterPP|VB6PrintersPP|VB6WinsockPP)$",
    RegexOptions.IgnoreCase Or RegexOptions.Compiled)

  ''' <summary>
  ''' This array is shared by every call. Its single True selects the (Boolean) constructor, so it
  ''' must not be modified.
  ''' </summary>
  Private ReadOnly _udtConstructorArgs As Object() = {True}

#Region "String tests"

  ''' <summary>
  ''' Returns a Boolean value indicating whether a text string has certain start and end substrings.
  ''' </summary>
  Public Function StartsEndsWith(ByVal text As String, ByVal startText As String, Optional ByVal endText As String = Nothing) As Boolean
    If (endText Is Nothing) Then
      endText = startText
    End If
    ' Unlike the helpers below, this comparison is culture-sensitive and case-sensitive. When
    ' endText is omitted, the same text must open and close the string.
    Return (text.StartsWith(startText) AndAlso text.EndsWith(endText))
  End Function

  ''' <summary>
  ''' Compares two strings in a case-insensitive manner.
  ''' </summary>
  Public Function EqualStrings(ByVal s1 As String, ByVal s2 As String) As Boolean
    Return String.Equals(s1, s2, StringComparison.OrdinalIgnoreCase)
  End Function

  ''' <summary>
  ''' Retrieves a Boolean value indicating whether a string matches any of several specified strings.
  ''' </summary>
  Public Function IsAnyOf(ByVal search As String, ByVal ParamArray values As String()) As Boolean
    ' An empty list returns False. A Nothing entry matches only a Nothing search.
    For i As Integer = 0 To values.Length - 1
      If EqualStrings(search, values(i)) Then
        Return True
      End If
    Next
    Return False
  End Function

  ''' <summary>
  ''' Retrieves a Boolean value indicating whether the specified
  ''' string ends with at least one of the specified set of strings.
  ''' </summary>
  Public Function EndsWithAnyOf(ByVal text As String,
                                ByVal ParamArray values As String()) As Boolean
    For Each value As String In values
      ' An empty string among the values always matches.
      If text.EndsWith(value, StringComparison.OrdinalIgnoreCase) Then
        Return True
      End If
    Next
    Return False
  End Function

  ''' <summary>
  ''' Retrieves a Boolean value indicating whether the specified
  ''' string starts with at least one of the specified set of strings.
  ''' </summary>
  Public Function StartsWithAnyOf(ByVal text As String,
                                  ByVal ParamArray values As String()) As Boolean
    For Each value As String In values
      If text.StartsWith(value, StringComparison.OrdinalIgnoreCase) Then
        Return True
      End If
    Next
    Return False
  End Function

#End Region

  Public Function ToDegrees(ByVal radians As Double) As Single
    ' For example, Math.PI gives 180. The result is narrowed to Single.
    Return CSng(radians * 180.0# / Math.PI)
  End Function


  Public Function ToInteger(ByVal value As UInteger) As Integer
    ' This reinterprets the 32 bits rather than converting the value, so &HFFFFFFFFUI gives -1
    ' instead of overflowing as CInt would.
    Return BitConverter.ToInt32(BitConverter.GetBytes(value), 0)
  End Function

#Region "Array and text"

  Public Function ArrayToCodeString(ByVal array As String()) As String
    ' The entries are joined with CR and then escaped, so the result fits on one line: {"a","b"}
    ' gives "a\rb". An entry must not itself contain a CR, or CodeStringToArray will return extra
    ' entries.
    Return Regex.Escape(String.Join(ControlChars.Cr, array))
  End Function


  Public Function CodeStringToArray(ByVal code As String) As String()
    ' An empty code string gives an array with one empty entry.
    Return Regex.Unescape(code).Split(ControlChars.Cr)
  End Function


  Public Function ProperCase(ByVal text As String) As String
    ' For example, "hELLO world" becomes "Hello World".
    Return StrConv(text, VbStrConv.ProperCase)
  End Function


  Public Function StripRedundantWhiteSpaces(ByVal text As String) As String
    ' This trims, then collapses runs of two or more whitespace characters into one space: "  a \t
    ' b " gives "a b". A single tab between words stays.
    Return Regex.Replace(text.Trim(), "\s{2,}", " ")
  End Function


  ''' <summary>
  ''' Rimuove i caratteri '&' che non sono definiti come accelerator nei
  ''' menu e nella Toolbar e e funge anche da FixNullString.
  ''' </summary>
  Public Function FilterAmpersands(ByVal text As String) As String
    ' This removes each & that is not followed by another &. So "&File" becomes "File", and "&&"
    ' becomes "&".
    Return Regex.Replace(FixNullString(text), "&(?!&)", "")
  End Function


  ''' <summary>
  ''' Splits the input string comprising multiple lines into an array, where each entry contains a line
  ''' of the original text, without the CR-LF characters.
  ''' A null string is treated as an empty string.
  ''' </summary>
  Public Function SplitLines(ByVal text As String) As String()
    ' Only CRLF splits. A lone CR or LF stays inside its entry, and Nothing or "" gives one empty
    ' entry.
    Return FixNullString(text) _
        .Split(New String() {ControlChars.CrLf}, _
            StringSplitOptions.None)
  End Function

#End Region

#Region "String modifications"

  ''' <summary>
  ''' Deletes all characters before the specified substring (included).
  ''' </summary>
  Public Function DeleteBeforeSubstring(ByVal text As String, ByVal substring As String) As String
    ' When the substring is not found, the text is returned unchanged.
    Dim index As Integer = text.IndexOf(substring, StringComparison.CurrentCulture)
    If (index >= 0) Then
      text = text.Substring(index + substring.Length)
    End If
    Return text
  End Function

  ''' <summary>
  ''' Deletes the last numChars characters.
  ''' </summary>
  Public Function DeleteFromEnd(ByVal text As String, ByVal numChars As Integer) As String
    ' When numChars exceeds the length, the text is returned unchanged rather than emptied.
    If (text.Length >= numChars) Then
      text = text.Substring(0, text.Length - numChars)
    End If
    Return text
  End Function

  ''' <summary>
  ''' Deletes the last suffix.
  ''' </summary>
  Public Function DeleteSuffix(ByVal text As String, ByVal ParamArray suffixes As String()) As String
    ' The first suffix in argument order that matches wins, so list longer suffixes before the
    ' shorter ones they end with. The match is case-sensitive.
    For Each str As String In suffixes
      If text.EndsWith(str) Then
        Return DeleteFromEnd(text, str.Length)
      End If
    Next
    Return text
  End Function

  ''' <summary>
  ''' Deletes the first and last characters of the specified string, only if they are paired delimiters
  ''' or certain specified delimiters.
  ''' </summary>
  Public Function DeleteDelimiters(ByVal text As String,
                                   Optional ByVal leftDelimiter As String = Nothing,
                                   Optional ByVal rightDelimiter As String = Nothing) As String
    ' Without delimiters, the first and last characters are always stripped. An empty delimiter
    ' skips its own check.
    If (leftDelimiter IsNot Nothing) Then
      If (rightDelimiter Is Nothing) Then
        rightDelimiter = leftDelimiter
      End If
      If ((leftDelimiter.Length > 0) AndAlso _
          (Not text.StartsWith(leftDelimiter, StringComparison.Ordinal))) Then
        Return text
      End If
      If ((rightDelimiter.Length > 0) AndAlso _
          (Not text.EndsWith(rightDelimiter, StringComparison.Ordinal))) Then
        Return text
      End If
    End If
    ' Exactly one character is removed from each end: ("'abc'", "'") gives "abc". Text shorter
    ' than 2 is returned unchanged.
    If (text.Length >= 2) Then
      text = text.Substring(1, text.Length - 2)
    End If
    Return text
  End Function

  ''' <summary>
  ''' Encloses the input string between two parentheses.
  ''' </summary>
  Public Function EmbedInParenthesis(ByVal text As String) As String
    Return "(" & text & ")"
  End Function

  ''' <summary>
  ''' Returns a Boolean value indicating whether the input string is
  ''' enclosed between double quotes.
  ''' </summary>
  Public Function IsQuoteDelimited(ByVal text As String) As Boolean
    ' Both quotes are required, so a lone " fails. Text that spans lines fails because . does not
    ' match a newline.
    Return Regex.IsMatch(text, "^"".*""$")
  End Function

  ''' <summary>
  ''' Converts an string which contains null characters into an empty string
  ''' </summary>
  Public Function FixNullString(ByVal value As Object) As String
    ' The variant is unwrapped first. Byte arrays are decoded as text, because ToString on them
    ' would return "System.Byte[]".
    value = VB6VariantMethods.GetVB6VariantValue(value)

    ' Distingue il caso in cui contiene caratteri null.
    Dim bytes As Byte() = TryCast(value, Byte())
    If (bytes IsNot Nothing) Then
      Return VB6Support.ByteArrayToString6(bytes)
    End If

    Return If(value Is Nothing, "", value.ToString())
  End Function

  ''' <summary>
  ''' If param is null set defalut to ""
  ''' </summary>
  Public Function FixNullString(ByVal value As String) As String
    ' Arguments typed as String bind to this overload, which skips the variant and byte-array
    ' handling.
    If value Is Nothing Then value = ""
    Return value
  End Function

#End Region

#Region "Enumerables"

  ''' <summary>
  ''' Retrieves the value within a list of arguments chosen by a numeric index.
  ''' </summary>
  Public Function Choose(Of T)(ByVal index As Integer, ByVal ParamArray values As T()) As T
    ' The index is zero-based. An index out of range throws IndexOutOfRangeException.
    Return values(index)
  End Function

  ''' <summary>
  ''' Removes the first entry of a dictionary that holds the specified value.
  ''' </summary>
  Public Function RemoveDictionaryValue(Of K, V)(ByVal dict As Dictionary(Of K, V), ByVal value As V) As Boolean
    ' The key is found first and removed after the loop, because removing an entry while a For
    ' Each is enumerating the dictionary breaks the enumerator. Only the first match in
    ' enumeration order is removed.
    Dim key As K = Nothing
    Dim found As Boolean = False
    For Each kvp As KeyValuePair(Of K, V) In dict
      If (kvp.Value.Equals(value)) Then
        key = kvp.Key
        found = True
        Exit For
      End If
    Next
    If (found) Then
      dict.Remove(key)
    End If
    Return found
  End Function

#End Region

#Region "Conversion"

  ''' <summary>
  ''' Returns the equivalent .NET data type for the given VB 6 type name.
  ''' </summary>
  Public Function ConvertTypeNameToNetType(ByVal typeName As String,
                                           Optional ByVal defaultResultType As Type = Nothing,
                                           Optional ByVal resolveInterfaceToClass As Boolean = False) As Type
    Dim isArray As Boolean = False ' Indica se il tipo è un array
    Dim type As Type = Nothing ' Tipo .NET convertito
    ' Every later lookup gets the lowercased name, including the TypesWithProgID map.
    typeName = typeName.ToLower()

    ' Se l'ultimo tipo è un array rimuove la parentesi.
    If typeName.EndsWith("()") Then
      isArray = True
      ' Only one trailing "()" is removed, and MakeArrayType below makes a one-dimensional array:
      ' "long()" gives Integer().
      typeName = DeleteFromEnd(typeName, 2)
    End If

    ' Esegue confronto sul tipo.
    '
    Select Case typeName

      ' VB > .NET
      Case "boolean" : type = GetType(Boolean)
      Case "byte" : type = GetType(Byte)
      ' VB6 Integer is 16-bit and Long is 32-bit, so they map to Short and Integer.
      Case "integer" : type = GetType(Short)
      Case "long" : type = GetType(Integer)
      Case "single" : type = GetType(Single)
      Case "double" : type = GetType(Double)
      Case "date" : type = GetType(Date)
      Case "currency" : type = GetType(Decimal)
      Case "string" : type = GetType(String)
      Case "object", "variant" : type = GetType(Object)

        ' OLE Automation
      Case "ole_color" : type = GetType(Color)
      Case "ole_tristate" : type = GetType(Integer)
      Case "ole_optexclusive" : type = GetType(Boolean)
    End Select

    ' Se non ha trovato compatibilità prova con immagini e font.
    '
    If (type Is Nothing) Then
      If (IsPictureTypeName(typeName)) Then
        type = GetType(Image)

      ElseIf (IsFontTypeName(typeName)) Then
        type = GetType(Font)
      End If
    End If

    ' Try to find a VB6 ActiveX object with both the VB6Class/VB6Object attribute name
    ' and the type name containing the VB6 type name
    If (type Is Nothing) Then
      ' Passing True returns the attribute's MappingType in place of the attributed type when one
      ' is set.
      FindVB6ObjectAttribute(typeName, type, True)
    End If

    ' Look for the registered component in the VB6Utils.TypesWithProgID Map.
    If (type Is Nothing) Then
      VB6Utils.TypesWithProgID.TryGetValue(typeName, type)
    End If

    If (type IsNot Nothing) Then
      ' .NET defines also rank so a recursive function is not needed..
      If (isArray) Then
        type = type.MakeArrayType()
      End If
    End If

    ' The default is applied after the array step, so defaultResultType is never turned into an
    ' array type.
    If (type Is Nothing) Then
      type = defaultResultType
    End If

    ' This also applies when the type came from defaultResultType.
    If (type IsNot Nothing AndAlso type.IsInterface) Then
      ' the AnnotationAttribute tells whether the interface stands for a class
      If (resolveInterfaceToClass) Then
        Dim annotAtt = GetCustomAttribute(Of VB6AnnotationAttribute)(type)

        If (annotAtt IsNot Nothing AndAlso annotAtt.UseClassSuffix) Then
          ' If the interface type comes from a class module,
          ' the class is named as the interface plus the suffix 'Class'.
          Dim classType As Type = type.Assembly.GetType(type.FullName & "Class")

          If (classType IsNot Nothing) Then
            type = classType
          End If
        End If
      End If
    End If

    Return type
  End Function

  ''' <summary>
  ''' Invokes the Activator.CreateInstance method to create an instance of a UDT type.
  ''' If the UDT type requires initialization, its constructor is passed a True argument.
  ''' </summary>
  Public Sub CreateInitializeUDT(Of T)(ByRef udt As T, ByVal requiresInitialization As Boolean)
    If (requiresInitialization) Then
      udt = CType(Activator.CreateInstance(GetType(T), _
          BindingFlags.CreateInstance, Nothing, _udtConstructorArgs, Nothing), T)
    Else
      udt = CType(Activator.CreateInstance(GetType(T), _
          BindingFlags.CreateInstance, Nothing, Nothing, Nothing), T)
    End If
  End Sub

#End Region

#Region "Type"

#Region "Types"

  Public Function IsUdtType(ByVal type As Type) As Boolean
    ' Enums declared outside System also pass this test. GetDefaultValue therefore checks IsEnum
    ' before IsUdtType.
    Return type.IsValueType AndAlso _
      (Not type.IsPrimitive) AndAlso _
      (Not type.FullName.StartsWith("System."))
  End Function

  Public Function IsFixedStringType(ByVal type As Type) As Boolean
    Return GetType(IVB6FixedString).IsAssignableFrom(type)
  End Function

  Public Function IsUdtTypeRequiringInitialization(ByVal type As Type) As Boolean
    ' A constructor taking a single Boolean is the signal that the structure needs initialization.
    Return IsUdtType(type) AndAlso (type.GetConstructor(New Type() {GetType(Boolean)}) IsNot Nothing)
  End Function

  Public Function IsUdtTypeRequiringGetPut(ByVal type As Type) As Boolean
    Return GetType(IVB6FileGetPut).IsAssignableFrom(type)
  End Function

#End Region

#Region "Default values"

  ''' <summary>
  ''' Returns the default value of a given type.
  ''' </summary>
  Public Function GetDefaultValue(ByVal type As Type, Optional ByVal defValue As Object = Nothing) As Object
    If (type.IsArray) Then
      Return defValue

    End If

    ' VB6 Primitive types default values.
    Select Case type.Name.ToLower
      Case "integer", "long", "single", "double", "byte", "decimal", "short"
        ' For every numeric name the zero is boxed as a Byte, so callers that need the exact
        ' numeric type must convert it.
        Return CByte(0)

      Case "boolean"
        Return False

      Case "date"
        ' This is the OLE Automation zero date, the same value as DateTime.FromOADate(0).
        Return #12/30/1899#

      Case "string", "autostringbuilder"
        Return ""

    End Select


    If (type Is GetType(VB6FixedString)) Then
      If (defValue Is Nothing) Then
        Throw New Exception("Unable to determine default value")
      End If
      ' Strings with fixed length take the length of the default value.
      Return New VB6FixedString(DirectCast(defValue, VB6FixedString).Value.Length)

      ' A custom fixed string type
    ElseIf (GetType(IVB6FixedString).IsAssignableFrom(type)) Then
      Return Activator.CreateInstance(type)

      ' Enum
    ElseIf (type.IsEnum) Then
      ' The result is an Integer 0, not a value typed as the enum.
      Return 0

      ' UDT (struct)
    ElseIf (IsUdtType(type)) Then
      If (IsUdtTypeRequiringInitialization(type)) Then
        ' The True argument selects the same (Boolean) constructor that CreateInitializeUDT uses.
        Return type.InvokeMember(Nothing, BindingFlags.CreateInstance, Nothing, Nothing, New Object() {True})
      End If
      Return Activator.CreateInstance(type)

      ' Qualsiasi altro tipo
    Else
      Return defValue
    End If
  End Function

#End Region

#End Region

#Region "Misc conversions"

#Region "List"

  ''' <summary>
  ''' Retrieves an array of filenames for DLLs in a directory, with optional file search criteria.
  ''' </summary>
  Public Function GetDllList(ByVal dirName As String,
                             Optional ByVal searchoption As SearchOption = SearchOption.TopDirectoryOnly,
                             Optional ByVal searchPattern As String = Nothing) As String()
    ' Files whose name starts with the library assembly's name are moved to the front. Because
    ' each one is inserted at index 0, they end up in reverse discovery order: A then B gives B,
    ' A, others.
    Dim assemblyName As String = ExternalObjectsHelpers.LibraryAssembly.GetName().Name
    Dim filenames As New List(Of String)
    Dim found As Boolean

    ' On Windows a "*.dll" pattern can also match longer extensions such as ".dllx", so IsDllFile
    ' checks each name again. Directory errors are not caught here.
    For Each fname As String In Directory.EnumerateFiles(dirName, "*.dll", searchoption)
      If (IsDllFile(fname)) Then

        If (searchPattern IsNot Nothing) Then
          found = Regex.IsMatch(Path.GetFileNameWithoutExtension(fname), _
                                searchPattern, RegexOptions.IgnoreCase)
        Else
          found = True
        End If
        If (found) Then

          If (Path.GetFileName(fname).StartsWith(assemblyName, _
                                                                         StringComparison.OrdinalIgnoreCase)) Then
            filenames.Insert(0, fname)
          Else
            filenames.Add(fname)
          End If
        End If
      End If
    Next

    Return filenames.ToArray()
  End Function

  ''' <summary>
  ''' Returns a Boolean value indicating whether the file name has the DLL extension.
  ''' </summary>
  Public Function IsDllFile(ByVal fileName As String) As Boolean
    Return fileName.EndsWith(".dll", StringComparison.OrdinalIgnoreCase)
  End Function

#End Region

  ''' <summary>
  ''' Returns a Boolean value indicating whether the specified type name has been defined in
  ''' any of the PowerPack Components.
  ''' </summary>
  Public Function IsDefinedInGalneRex(ByVal typeName As String) As Boolean
    Return _powerPackRegex.IsMatch(typeName)
  End Function

#End Region

  Public Function GetImageFormat(ByVal bytes() As Byte) As ImgFormat
    ' The ASCII letters "BM" encode as 42 4D in any ANSI code page.
    Dim bmp As Byte() = System.Text.Encoding.Default.GetBytes("BM")     ' 42 4D

    ' Input that is Nothing or shorter than 3 bytes is reported as Unknown.
    If (bytes IsNot Nothing AndAlso bytes.Length >= 3) Then

      If bmp(0) = bytes(0) AndAlso bmp(1) = bytes(1) Then
        Return ImgFormat.Bitmap

      ElseIf bytes(2) = 1 Then  ' 00 00 01 00
        Return ImgFormat.Icon

      ElseIf bytes(2) = 2 Then  ' 00 00 02 00
        Return ImgFormat.Cursor

      End If
    End If

    Return ImgFormat.Unknown
  End Function

  ''' <summary>
  ''' Returns a Boolean value indicating whether the VB6 type name
  ''' denotes a picture type.
  ''' </summary>
  Public Function IsPictureTypeName(ByVal text As String) As Boolean
    Return Regex.IsMatch(text, _
        "^(stdole\.)?(StdPicture|Picture|IPicture|PictureDisp|IPictureDisp|Image|Bitmap)$", _
        RegexOptions.IgnoreCase)
  End Function

  ''' <summary>
  ''' Returns a Boolean value indicating whether the VB6 type name
  ''' denotes a font type.
  ''' </summary>
  Public Function IsFontTypeName(ByVal text As String) As Boolean
    Return Regex.IsMatch(text, "^(stdole\.)?(StdFont|Font|IFont)$", RegexOptions.IgnoreCase)
  End Function

  ''' <summary>
  ''' Parses a text into a member of the enum type, ignoring case.
  ''' </summary>
  Public Function ParseEnum(Of T)(ByVal text As String) As T
    ' Numeric strings and comma-separated names are also accepted. Unknown text throws
    ' ArgumentException.
    Return CType([Enum].Parse(GetType(T), text, True), T)
  End Function

  Public Function IsPrimitiveType(ByVal value As Object) As Boolean
    ' Nothing and String count as primitive. Decimal and Date do not.
    If (value IsNot Nothing) AndAlso (Not TypeOf value Is String) AndAlso (Not value.GetType.IsPrimitive) Then
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Retrieves a Boolean value indicating whether the control is a PowerPacks ShapeContainer.
  ''' </summary>
  Public Function IsPPShapeContainer(ByVal ctrl As Object) As Boolean
    ' The type is compared by full name, so no reference to the PowerPacks assembly is needed.
    Return TypeOf ctrl Is UserControl AndAlso ctrl.GetType().FullName = "Microsoft.VisualBasic.PowerPacks.ShapeContainer"
  End Function

  Public Function FixMissing(ByVal value As Object) As Object
    ' Missing.Value makes late-bound and COM calls treat the argument as omitted.
    Return If(value Is Nothing, Missing.Value, value)
  End Function

  ''' <summary>
  ''' Disposes the object, if any, and sets the variable to Nothing.
  ''' </summary>
  Public Sub DisposeClear(Of T As IDisposable)(ByRef obj As T)
    ' If Dispose throws, the exception is swallowed and obj keeps its reference.
    Try
      If (obj IsNot Nothing) Then
        obj.Dispose()
      End If
      obj = Nothing
    Catch ex As Exception
    End Try
  End Sub

#Region "Properties and methods by name"

  ''' <summary>
  ''' Retrieves the value of a public property by name, or the default value if not available.
  ''' </summary>
  Public Function GetProperty(ByVal obj As Object, ByVal propertyName As String, Optional ByVal defaultValue As Object = Nothing) As Object
    If (obj Is Nothing) Then
      Return defaultValue
    End If
    Dim result As Object
    Try
      ' A name declared at several inheritance levels throws AmbiguousMatchException, which the
      ' Catch turns into defaultValue.
      Dim pi As PropertyInfo = obj.GetType().GetProperty(propertyName)
      If (pi Is Nothing) Then
        Return defaultValue
      End If
      ' Indexed properties and getters that throw also return defaultValue.
      result = pi.GetValue(obj, Nothing)
    Catch ex As Exception
      result = defaultValue
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Sets the value of a public property by name, converting the value to the property type.
  ''' </summary>
  Public Function SetProperty(ByVal obj As Object, ByVal propertyName As String, ByVal val As Object) As Boolean
    If (obj Is Nothing) Then
      Return False
    End If
    Try
      Dim pi As PropertyInfo = Nothing
      Dim t As Type = obj.GetType()
      Do While (pi Is Nothing AndAlso t IsNot Nothing)
        ' The search walks up from the most derived type with DeclaredOnly, so a property
        ' redeclared with Shadows resolves to the most derived version. It does not throw
        ' AmbiguousMatchException.
        pi = t.GetProperty(propertyName, BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public)
        t = t.BaseType
      Loop
      If (pi Is Nothing) Then
        Return False
      End If
      If (pi.PropertyType Is GetType(Boolean)) Then
        val = CBool(val)
      ElseIf (pi.PropertyType.IsEnum) Then
        val = CInt(val)
      ElseIf (GetType(IConvertible).IsAssignableFrom(pi.PropertyType)) Then
        ' Any failed conversion, such as Nothing into a value type, lands in the Catch, and the
        ' method returns False without setting anything.
        val = Convert.ChangeType(val, pi.PropertyType)
      End If
      pi.SetValue(obj, val, Nothing)
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Invokes a method by name.
  ''' </summary>
  Public Function InvokeMethod(ByVal obj As Object, ByVal methodName As String, ByVal ParamArray args As Object()) As Object
    Return obj.GetType().InvokeMember(methodName, BindingFlags.InvokeMethod, Nothing, obj, args)
  End Function

#End Region

#Region "Type definition using Attributes"

  ''' <summary>
  ''' Retrieves a table with all VB6 standard library types for the current .NET type.
  ''' </summary>
  Public ReadOnly Property VB6ObjectAttributes() As Dictionary(Of Type, VB6ObjectAttribute)
    Get
      ' The table is per thread, so entries added on one thread are not seen by lookups on
      ' another.
      If (t_vb6ObjectAttributes Is Nothing) Then
        t_vb6ObjectAttributes = New Dictionary(Of Type, VB6ObjectAttribute)()
      End If
      Return t_vb6ObjectAttributes
    End Get
  End Property

  ''' <summary>
  ''' Given the VB6 component name (type name or its alternate name), finds the associated
  ''' VB6ObjectAttribute.
  ''' </summary>
  Public Function FindVB6ObjectAttribute(ByVal typeName As String, Optional ByRef type As Type = Nothing, Optional ByVal getMappingType As Boolean = False) As VB6ObjectAttribute
    ' This is a linear, case-insensitive scan, so with duplicate names the first entry wins. When
    ' nothing matches, type is left unchanged.
    For Each kvp As KeyValuePair(Of Type, VB6ObjectAttribute) In VB6ObjectAttributes
      With kvp.Value
        If (Functions.IsAnyOf(typeName, .TypeName, .AlternateName)) Then

          ' Get actual type.
          type = kvp.Key
          If (getMappingType AndAlso .MappingType IsNot Nothing) Then
            type = .MappingType
          End If

          Return kvp.Value

        End If
      End With
    Next
    Return Nothing
  End Function

#End Region

#Region "Assembly Attributes"

    ''' <summary>
    ''' Returns a list of available types in a given assembly.
    ''' </summary>
    Public Function GetAssemblyTypes(ByVal asm As Assembly, Optional ByVal includePrivateTypes As Boolean = False) As Type()
        DebugHelpers.Trace(2 _
        , "Parsing types in assembly '{0}'" _
        , asm.Location)
        Try
            If (includePrivateTypes) Then
                Return asm.GetTypes()
            End If
            ' On any failure the result is an empty array, so types that did load are dropped too.
            Return asm.GetExportedTypes() ' Doesn't include forwarded types.

        Catch ex As Exception
            DebugHelpers.Trace(2 _
        , "{2} while extracting types from assembly '{0}' :{1}" _
        , asm.FullName, ex.Message, ex.GetType.Name)

            If (TypeOf ex Is ReflectionTypeLoadException) Then
                ' Traces the reason why each type could not be loaded.
                '
                For Each loaderEx As Exception In DirectCast(ex, ReflectionTypeLoadException).LoaderExceptions
                    DebugHelpers.Trace(2, "  {0}", loaderEx.Message)
                Next
            End If

            ' Return an empty array so that subsequent operations succeed.
            '
            Return New Type() {}
        End Try
    End Function

    Public Function GetCustomAttributes(Of T As Attribute)(ByVal mi As MemberInfo) As T()
        ' Inherited attributes are included.
        Return DirectCast(Attribute.GetCustomAttributes(mi, GetType(T)), T())
    End Function

    Public Function GetCustomAttribute(Of T As Attribute)(ByVal asm As Assembly) As T
        ' IsDefined is checked first so that an absent attribute returns Nothing. An attribute
        ' applied several times makes GetCustomAttribute throw AmbiguousMatchException.
        If (Attribute.IsDefined(asm, GetType(T))) Then
            Return DirectCast(Attribute.GetCustomAttribute(asm, GetType(T)), T)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetCustomAttribute(Of T As Attribute)(ByVal pi As ParameterInfo) As T
        If (Attribute.IsDefined(pi, GetType(T))) Then
            Return DirectCast(Attribute.GetCustomAttribute(pi, GetType(T)), T)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetCustomAttribute(Of T As Attribute)(ByVal mi As MemberInfo) As T
        If (Attribute.IsDefined(mi, GetType(T))) Then
            Return DirectCast(Attribute.GetCustomAttribute(mi, GetType(T)), T)
        Else
            Return Nothing
        End If
    End Function

    Public Function TryGetCustomAttribute(Of T As Attribute)(ByVal mi As MemberInfo, ByRef attr As T) As Boolean
        attr = GetCustomAttribute(Of T)(mi)
        Return (attr IsNot Nothing)
    End Function

#End Region

End Module
