' Emulates VB6 byte-oriented string functions and pointer functions on .NET strings, which hold
' two-byte UTF-16 code units. AscB6, ChrB6 and InstrB6 work directly on a string's UTF-16
' little-endian bytes. The other B-suffixed helpers halve a byte count into a character count and
' defer to the matching Visual Basic string function. ObjPtr6, StrPtr6 and the Object overload of
' VarPtr6 throw NotSupportedException. The typed VarPtr6 overloads report through
' VB6Errors.UnsupportedMember and then get an address by having user32 CallWindowProc hand a ByRef
' argument to a managed callback. IMEStatus6 and Calendar6 return zero.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Public Module VB6ObsoleteMethods

	' Private callback used by VarPtr functions
	Private Delegate Function VarPtrCallbackDelegate(address As Integer, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer

	''' <summary>
	''' Each overload binds the same entry point with a different ByRef type, so a variable of that
	''' type is marshalled as a pointer in the window-handle slot. CallWindowProc then invokes the
	''' delegate with that pointer as its first argument.
	''' </summary>
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As Byte, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As Char, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As Date, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As Decimal, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As Double, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As Int16, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As Int32, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As Int64, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As SByte, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As Single, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As UInt16, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As UInt32, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
	Private Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (wndProc As VB6ObsoleteMethods.VarPtrCallbackDelegate, ByRef var As UInt64, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer

	''' <summary>
	''' Returns the first byte of the UTF-16 little-endian encoding, which is the low byte of the
	''' first character. "A" (U+0041) encodes as 41 00 and gives 65, while U+0100 encodes as 00 01
	''' and gives 0.
	''' </summary>
	Public Function AscB6(text As String) As Byte

		If VB6VariantMethods.IsNull6(text) Then _
			VB6Errors.InvalidUseOfNull(Nothing)

		' Nothing and the empty string both go to InvalidProcedureCall, after the IsNull6 check
		' has had its turn.
		If String.IsNullOrEmpty(text) Then
			VB6Errors.InvalidProcedureCall(Nothing)
		End If

		' Translate to Byte
		Dim b() As Byte = Encoding.Unicode.GetBytes(text)
		Return b(0)

	End Function

	''' <summary>
	''' Builds one UTF-16 code unit with code as its low byte and zero as its high byte, so the
	''' result is a single character from U+0000 to U+00FF: 65 gives "A".
	''' </summary>
	Public Function ChrB6(code As Byte) As String
		' Translate to String
		Return Encoding.Unicode.GetString(New Byte() {code, 0})

	End Function

	<Obsolete("A função IMEStatus não é suportada. A função IMEStatus6 sempre retorna 0. No .NET, esta funcionalidade é substituída pela propriedade DefaultImeMode na maioria dos controles e pela enumeração ImeMode, ambas no namespace System.Windows.Forms.")> _
	Public Function IMEStatus6() As Integer
		' do nothing
		Return 0
	End Function

	<MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization), Obsolete("A função InputB não é suportada. A função InputB6 se comporta como InputString, exceto que considera o comprimento em bytes e não em caracteres.")> _
	Public Function InputB6(number As Integer, filenum As Integer) As String
		' The byte count is halved with integer division because each character read is two bytes.
		' An odd count rounds down, so 5 bytes reads 2 characters.
		Return FileSystem.InputString(filenum, number \ 2)
	End Function

	''' <summary>
	''' Without a start argument the search begins at byte 1.
	''' </summary>
	Public Function InstrB6(text As String, search As String, Optional compare As CompareMethod = CompareMethod.Binary) As Integer
		Return InstrB6_Core(1, text, search, compare)
	End Function

	Public Function InstrB6(start As Integer, text As String, search As String, Optional compare As CompareMethod = CompareMethod.Binary) As Integer
		Return InstrB6_Core(start, text, search, compare)
	End Function

	''' <summary>
	''' Returns a 1-based byte position within the UTF-16 little-endian bytes of text, or 0 when
	''' there is no match. start is counted in bytes as well.
	''' </summary>
	Private Function InstrB6_Core(start As Integer, text As String, search As String, Optional compare As CompareMethod = CompareMethod.Binary) As Integer
		If start < 1 Then
			VB6Errors.InvalidProcedureCall(Nothing)
		Else
			' Empty or Nothing text is checked before an empty search, so InstrB6("", "") gives 0
			' while InstrB6(3, "abc", "") gives 3.
			If String.IsNullOrEmpty(text) Then Return 0
			If String.IsNullOrEmpty(search) Then Return start

			' Both strings are lowercased with the current culture before encoding, which makes
			' the byte comparison case-insensitive.
			If compare = CompareMethod.Text Then
				text = text.ToLower
				search = search.ToLower
			End If
		End If
		Dim source() As Byte = Encoding.Unicode.GetBytes(text)
		Dim sea() As Byte = Encoding.Unicode.GetBytes(search)
		' A start more than one byte past the end gives 0 here. When start - 1 equals the length,
		' Array.IndexOf returns -1, which also ends as 0.
		If start - 1 > source.Length Then Return 0
		' Candidates are the 0-based offsets of the first search byte. On a mismatch the scan
		' resumes one byte after the candidate, so a match can begin at any byte offset, even or
		' odd.
		Dim pos As Integer = Array.IndexOf(Of Byte)(source, sea(0), start - 1)
		While pos <> -1
			For i As Integer = 1 To sea.Length - 1
				' The bounds check rejects a candidate whose remaining bytes would run past the
				' end of text. Exit While leaves pos on the full match.
				If pos + i < source.Length AndAlso source(pos + i) = sea(i) Then
					If i = sea.Length - 1 Then Exit While
				Else
					pos = Array.IndexOf(Of Byte)(source, sea(0), pos + 1)
					Exit For
				End If
			Next
		End While

		' Converts the 0-based offset to 1-based, and -1 to 0. For example, "AB" is 41 00 42 00
		' and "B" is 42 00: the first 42 is at offset 2 and byte 3 matches 00, so the result is 3.
		Return pos + 1
	End Function

	<Obsolete("A função LeftB não é suportada. A função LeftB6 se comporta como Left, exceto que considera o comprimento em bytes e não em caracteres.")> _
	Public Function LeftB6(text As String, length As Integer) As String
		' The byte length is halved with integer division, so LeftB6("abcd", 3) returns "a".
		Return Left(text, length \ 2)
	End Function

	<Obsolete("A função LenB não é suportada. A função LenB6 retorna duas vezes o número de caracteres (se for utilizada uma string como argumento) ou o valor retornado pelo método System.Runtime.InteropServices.Marshal.SizeOf (se for utilizado Structures como argumento).")> _
	Public Function LenB6(struct As Object) As Integer
		' A string counts two bytes per character, so "abc" gives 6. Any other value, Nothing
		' included, goes to Marshal.SizeOf, which measures a structure's unmanaged size and throws
		' on Nothing.
		If struct IsNot Nothing AndAlso TypeOf struct Is String Then
			Return Len(struct.ToString) * 2
		Else
			Return Marshal.SizeOf(struct)
		End If
	End Function

	<Obsolete("A função LenB não é suportada. A função LenB6 retorna duas vezes o número de caracteres (se for utilizada uma string como argumento) ou o valor retornado pelo método System.Runtime.InteropServices.Marshal.SizeOf (se for utilizado Structures como argumento).")> _
	Public Function LenB6(text As String) As Integer
		' Len of Nothing is 0, so a Nothing string gives 0.
		Return Len(text) * 2
	End Function

	<Obsolete("A função MidB não é suportada. A função MidB6 se comporta como a função Mid, exceto que o argumento de início é computado em bytes ao invés de caracteres.")> _
	Public Function MidB6(text As String, start As Integer) As String
		' Byte start maps to character (start + 1) \ 2, so bytes 1 and 2 both land on character 1
		' and byte 3 begins character 2.
		Return Mid(text, (start + 1) \ 2)
	End Function

	<Obsolete("A função MidB não é suportada. A função MidB6 se comporta como a função Mid, exceto que o argumento de início é computado em bytes ao invés de caracteres.")> _
	Public Function MidB6(text As String, start As Integer, length As Integer) As String
		' The length is also halved, so MidB6("abcdef", 3, 4) starts at character 2, takes 2
		' characters and returns "bc".
		Return Mid(text, (start + 1) \ 2, length \ 2)
	End Function

	''' <summary>
	''' Always throws NotSupportedException, the same way ObjPtr6 does.
	''' </summary>
	Friend Function ObjPtr_Core(var As Object) As Integer
		Throw New NotSupportedException("The ObjPtr function isn't supported.")
	End Function

	<Obsolete("A função ObjPtr não é suportada. A função ObjPtr6 sempre dispara uma exceção.")> _
	Public Function ObjPtr6(var As Object) As Integer
		Throw New NotSupportedException("The ObjPtr function isn't supported.")
	End Function

	<Obsolete("A função RightB não é suportada. A função RightB6 se comporta como a função Right, exceto que retorna o comprimento em bytes ao inves de caracteres.")> _
	Public Function RightB6(text As String, length As Integer) As String
		' The byte length is halved with integer division, so RightB6("abcd", 3) returns "d".
		Return Right(text, length \ 2)
	End Function

	Friend Function StrPtr_Core(var As Object) As Integer
		Throw New NotSupportedException("The StrPtr function isn't supported.")
	End Function

	<Obsolete("A função StrPtr não é suportada. A função StrPtr6 sempre dispara uma exceção.")> _
	Public Function StrPtr6(var As String) As Integer
		Throw New NotSupportedException("The StrPtr function isn't supported.")
	End Function

	''' <summary>
	''' Arguments that match none of the typed ByRef overloads, such as strings, reach
	''' VarPtr6(Object) and end here with NotSupportedException.
	''' </summary>
	Friend Function VarPtr_Core(var As Object) As Integer
		Throw New NotSupportedException("The VarPtr function isn't supported.")
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As Byte) As Integer
		' UnsupportedMember reports the call first. If it returns, CallWindowProc runs
		' VarPtrCallback with the address of var, and the callback's return value becomes the
		' result. Every typed overload below follows this same sequence.
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As Char) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As Date) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As Decimal) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As Double) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As Short) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As Integer) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As Long) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As SByte) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As Single) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As UShort) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As UInteger) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(ByRef var As ULong) As Integer
		VB6Errors.UnsupportedMember("A função VarPtr não é suportada e sua chamada dispara uma exceção.")
		Return CallWindowProc(AddressOf VarPtrCallback, var, 0, 0, 0)
	End Function

	<Obsolete("A função VarPtr não é suportada e sua chamada dispara uma exceção.")> _
	Public Function VarPtr6(var As Object) As Integer
		Return VarPtr_Core(var)
	End Function

	<Obsolete("A propriedade Calendar não é suportada. A propriedade Calendar6 sempre retorna 0 (vbCalGreg). Atribuir um valor diferente de zero dispara uma exceção.")> _
	Public Property Calendar6() As Integer
		Get
			Return 0
		End Get
		Set(value As Integer)
			' do nothing
			If value <> 0 Then VB6Errors.UnsupportedMember("A propriedade Calendar não é suportada. A propriedade Calendar6 sempre retorna 0 (vbCalGreg). Atribuir um valor diferente de zero dispara uma exceção.")
		End Set
	End Property

	''' <summary>
	''' Receives CallWindowProc's window-handle argument, which holds the pointer to the marshalled
	''' ByRef variable, and hands it back unchanged. The other three values are the zeros that
	''' VarPtr6 passes.
	''' </summary>
	Private Function VarPtrCallback(address As Integer, unused1 As Integer, unused2 As Integer, unused3 As Integer) As Integer
		Return address
	End Function

End Module
