Imports System.Text.RegularExpressions
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.Globalization
Imports System.Reflection

Public Module VB6FileMethods

    ''' <summary>
    ''' Channels run from 1 to this value. CheckFileNumber raises error 52 outside that range,
    ''' and FreeFile6 and FileClose6 scan exactly that range.
    ''' </summary>
    Private Const MAX_FILE_NUMBER As Integer = 255

    ''' <summary>
    ''' Numeric prefix used when a whole field fails to parse: optional sign, digits, an
    ''' optional fraction, and an exponent introduced by E or D. For "12.5kg" it matches "12.5".
    ''' </summary>
    Private ReadOnly s_numberRegex As New Regex("^\s*[+-]?\d+(\.\d+)?([EDed][+-]?\d+)?")
    ''' <summary>
    ''' A fixed culture, so numbers in files always use a dot as decimal separator whatever the
    ''' current culture.
    ''' </summary>
    Private ReadOnly s_cultureEnUs As New CultureInfo("en-US")
    ' greater than zero when executing code within a Structure, so to avoid considering EOF
    Private _structureNestLevel As Integer
    ''' <summary>
    ''' Indexed directly by channel number, so it holds MAX_FILE_NUMBER + 1 entries, and entry 0
    ''' is never marked open. Only channels opened through FileOpen6 are tracked; one opened
    ''' directly with the runtime FileOpen looks closed to every check in this module.
    ''' </summary>
    Private _openFileInfos(MAX_FILE_NUMBER) As OpenFileInfo

    ''' <summary>
    ''' Per-channel state kept beside the runtime channel, because Random files are opened as
    ''' Binary underneath and the runtime can no longer report the original mode or record
    ''' length. EOFSeek takes three kinds of value: -1 after the raw EOF last reported false,
    ''' Long.MaxValue after a read ran into the end, and otherwise the seek position at which
    ''' the raw EOF first turned true.
    ''' </summary>
    Private Structure OpenFileInfo
        ' true if this channel contains a valid file
        Public IsOpen As Boolean
        ' the open mode used
        Public Mode As OpenMode
        ' the RecordLength used in the FileOpen statement
        Public RecordLength As Integer
        ' if >= 0, we've already checked EOF for it
        Public EOFSeek As Long
    End Structure

    Public Sub ChDir6(ByVal path As String)
        ChDir(FixNullString0(path))
    End Sub

    Public Sub ChDrive6(ByVal path As String)
        ChDrive(FixNullString0(path))
    End Sub

    ' align the current record to a record boundary
    Private Sub AlignToRecordBoundary(ByVal fileNumber As Integer, ByRef recordNumber As Long)
        ' For Random files, turns a 1-based record number into a byte position, because the
        ' runtime channel was opened as Binary and would otherwise take the number as a byte
        ' offset. With no record number, the position moves forward to the next record
        ' boundary. On this path recordNumber comes back as -1, so the caller's following
        ' FileGet or FilePut reads at the current position instead of seeking again. Nothing
        ' happens in other modes or while a structure is being read or written, so the fields
        ' of one record stay contiguous.
        CheckFileNumber(fileNumber)

        ' a Binary byte position is taken here, so that the callers' end-of-file checks look at it
        If recordNumber > 0 AndAlso _openFileInfos(fileNumber).Mode = OpenMode.Binary AndAlso _structureNestLevel = 0 Then
            FileSeek6(fileNumber, recordNumber)
            recordNumber = -1
        End If
        ' the rest is relevant only for random files
        If _openFileInfos(fileNumber).Mode <> OpenMode.Random OrElse _structureNestLevel > 0 Then
            Exit Sub
        End If

        ' get record length from current state
        Dim recLen As Integer = GetRecordLength(fileNumber)
        ' Seek is 1-based; the arithmetic below works on a 0-based byte offset and adds 1 back
        ' when seeking.
        Dim currSeek As Long = Seek(fileNumber) - 1

        Dim newSeek As Long = currSeek

        ' With 128-byte records, record 3 starts at offset 256 (position 257). With no record
        ' given and the offset at 130, the position moves to the next boundary at 256.
        If recordNumber >= 0 Then
            ' recordNumber is 1-based
            newSeek = recLen * (recordNumber - 1)
        ElseIf currSeek Mod recLen <> 0 Then
            ' if not already aligned to a record boundary, proceed to the next boundary
            newSeek = ((currSeek \ recLen) + 1) * recLen
        End If

        ' restore seek position if necessary
        If newSeek <> currSeek Then
            Seek(fileNumber, newSeek + 1)
        End If

        ' from now on, just do a plain read/write
        recordNumber = -1
    End Sub

#Region "EOF6, FileAttr6, FileClose6, FileCopy6, FileLen6, FileMethods"
    ''' <summary>
    ''' Used by the get routines before reading. A true result marks the channel with
    ''' Long.MaxValue, so EOF6 reports True and FileSeek6 counts one record past the end in
    ''' Random mode.
    ''' </summary>
    Private Function CheckFileEOF(ByVal fileNumber As Integer) As Boolean
        If EOF(fileNumber) Then
            FileSetEOF6(fileNumber)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Raises error 52 for a channel outside 1 to MAX_FILE_NUMBER, and for a closed channel
    ''' unless checkIsopen is False. The True return is reached only when no error was raised.
    ''' </summary>
    Private Function CheckFileNumber(ByVal fileNumber As Integer, _
                                     Optional ByVal checkIsopen As Boolean = True) As Boolean
        If fileNumber < 1 OrElse fileNumber > MAX_FILE_NUMBER Then
            Err.Raise(52, , "Bad file name or number")
        ElseIf checkIsopen AndAlso Not _openFileInfos(fileNumber).IsOpen Then
            Err.Raise(52, , "Bad file name or number")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Binary and Random files follow the classic rule: EOF turns true only after a read has
    ''' gone past the last byte, not on reaching it. The first call that sees the raw EOF
    ''' records the position and still answers False. Later calls answer False while the
    ''' position is unchanged and True once it has moved on.
    ''' </summary>
    Public Function EOF6(ByVal fileNumber As Integer) As Boolean
        CheckFileNumber(fileNumber)

        ' Long.MaxValue is excluded here so that, after a read hit the end, EOF6 keeps
        ' returning True even if the raw EOF no longer does. Only FileSeek6 to a position
        ' before the last byte, or opening the channel again, clears it.
        If Not EOF(fileNumber) _
            AndAlso _openFileInfos(fileNumber).EOFSeek <> Long.MaxValue Then
            ' the raw EOF function has reported EOF = false
            _openFileInfos(fileNumber).EOFSeek = -1
            Return False
        End If

        ' further tests are necessary on fixed-length files (opened in BINARY or RANDOM mode)
        Select Case _openFileInfos(fileNumber).Mode
            Case OpenMode.Random, OpenMode.Binary
                ' is seek position past last byte?
                Dim seekValue As Long = Seek(fileNumber)
                ' For example, a 10-byte file read up to position 11: the first call stores 11
                ' and returns False, a second call at 11 also returns False, and a call after
                ' the position has moved returns True.
                If _openFileInfos(fileNumber).EOFSeek < 0 Then
                    ' it was false last time EOF was called, save current seek value
                    _openFileInfos(fileNumber).EOFSeek = seekValue
                    Return False
                ElseIf _openFileInfos(fileNumber).EOFSeek = seekValue Then
                    ' seek didn't change since last time EOF had returned false
                    Return False
                Else
                    Return True
                End If
            Case Else
                ' Input, Output and Append follow the raw runtime EOF, except that a recorded
                ' Long.MaxValue still forces True.
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Reports the mode given to FileOpen6, so a Random file answers Random even though the
    ''' runtime channel is Binary.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Function FileAttr6(ByVal fileNumber As Integer) As OpenMode
        CheckFileNumber(fileNumber)
        Return _openFileInfos(fileNumber).Mode
    End Function

    ''' <summary>
    ''' With no arguments, every channel from 1 to MAX_FILE_NUMBER is closed. Element 0 of the
    ''' generated array stays 0 and is skipped because entry 0 is never open. Channels not
    ''' marked open are passed over silently, so closing twice raises no error.
    ''' </summary>
    Public Sub FileClose6(ByVal ParamArray fileNumbers() As Integer)
        If fileNumbers Is Nothing OrElse fileNumbers.Length = 0 Then
            ' create an array with all possible file handles
            ReDim fileNumbers(MAX_FILE_NUMBER)
            For i As Integer = 1 To MAX_FILE_NUMBER
                fileNumbers(i) = i
            Next
        End If
        For Each fileNumber As Integer In fileNumbers
            If _openFileInfos(fileNumber).IsOpen Then
                ' close the file, reset the structure
                FileClose(fileNumber)
                ' Resetting the entry clears mode, record length and EOF state, so a later
                ' FileOpen6 on the same number starts fresh.
                _openFileInfos(fileNumber) = New OpenFileInfo
            End If
        Next
    End Sub

    Public Sub FileCopy6(ByVal source As String, ByVal destination As String)
        FileCopy(FixNullString0(source), FixNullString0(destination))
    End Sub

    ''' <summary>
    ''' A fixed-length string is read into its current length. A variable-length string first
    ''' reads a 2-byte length and is resized to it, so a prefix of 5 gives 5 characters. Past
    ''' the end of file the result is an empty string.
    ''' </summary>
    Public Sub FileGet6(ByVal fileNumber As Integer, ByRef value As String, _
        Optional ByVal recordNumber As Long = -1, Optional ByVal stringIsFixedLength As Object = Nothing)

        ' this methods handles all strings in a single way,
        ' see the FileGet below for a more general case that handles all types

        ' no seeking is allowed in Binary, Input, or Append files
        AlignToRecordBoundary(fileNumber, recordNumber)

        ' return "" if at or past the end of file
        If FileSeek6(fileNumber) > LOF6(fileNumber) Then
            value = ""
            Exit Sub
        End If

        value = FixNullString(value)

        ' read string length if string is variable length
        Dim length As Short
        If Not IsFixedLengthString(fileNumber, stringIsFixedLength) Then
            FileGet(fileNumber, length)
            value = New String(" "c, length)
        End If

        ' handle DBCS strings manually (directly read bytes, not characters)
        If VB6Config.DBCSSupport AndAlso _structureNestLevel = 0 Then
            ' The byte-wise DBCS read is used only outside structures; fields inside a
            ' structure go through the runtime reader directly.
            FileGetDBCString(fileNumber, value, recordNumber)
        Else
            FileGet(fileNumber, value, recordNumber, True)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the runtime type of value, so value must already hold an instance of the
    ''' expected type; Nothing is rejected because its type could not be known. At or past the
    ''' end of file, value is replaced by a default for its type and nothing is read. A
    ''' reference type matched by no branch leaves value unchanged.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileGet6(ByVal fileNumber As Integer, ByRef value As Object, _
                       Optional ByVal recordNumber As Long = -1, _
                       Optional ByVal arrayIsDynamic As Boolean = False, _
                       Optional ByVal stringIsFixedLength As Boolean = False)

        If value Is Nothing Then
            Throw New ArgumentException("Value can't be null")
        End If

        ' no seeking is allowed in Binary, Input, or Append files
        AlignToRecordBoundary(fileNumber, recordNumber)

        Dim t As Type = value.GetType()

        ' return default value if at or past the end of file
        If CheckFileEOF(fileNumber) Then
            value = GetDefaultValue(t, value)
            Exit Sub
        End If

        ' faster processing paths for simple cases (no attributes, non-array variables)
        If t Is GetType(Boolean) Then
            Dim temp As Boolean : FileGet(fileNumber, temp, recordNumber)
            value = temp
        ElseIf t Is GetType(Byte) Then
            Dim temp As Byte : FileGet(fileNumber, temp, recordNumber)
            value = temp
        ElseIf t Is GetType(Char) Then
            Dim temp As Char : FileGet(fileNumber, temp, recordNumber)
            value = temp
        ElseIf t Is GetType(Short) Then
            Dim temp As Short : FileGet(fileNumber, temp, recordNumber)
            value = temp
        ElseIf t Is GetType(Integer) OrElse t.IsEnum Then
            ' Enums are read as a 4-byte Integer whatever their underlying type.
            Dim temp As Integer : FileGet(fileNumber, temp, recordNumber)
            value = temp
        ElseIf t Is GetType(Long) Then
            Dim temp As Long : FileGet(fileNumber, temp, recordNumber)
            value = temp
        ElseIf t Is GetType(Single) Then
            Dim temp As Single : FileGet(fileNumber, temp, recordNumber)
            value = temp
        ElseIf t Is GetType(Double) Then
            Dim temp As Double : FileGet(fileNumber, temp, recordNumber)
            value = temp
        ElseIf t Is GetType(Decimal) Then
            Dim temp As Decimal : FileGet(fileNumber, temp, recordNumber)
            value = temp
        ElseIf t Is GetType(Date) Then
            ' Dates are stored as an 8-byte Double and converted with DoubleToDate6.
            Dim temp As Double : FileGet(fileNumber, temp, recordNumber)
            value = DoubleToDate6(temp)
        ElseIf t Is GetType(String) Then
            ' implement string, with fixed-length or variable-length attribute
            Dim temp As String = If(value Is Nothing, "", CStr(value))
            FileGet6(fileNumber, temp, recordNumber, If(arrayIsDynamic OrElse stringIsFixedLength, CObj(True), Nothing))
            value = temp

        ElseIf t Is GetType(Object) Then
            FileGetObject(fileNumber, value, recordNumber)

        ElseIf TypeOf value Is IVB6FixedString Then
            ' implement fixed-length string (no need to test attribute)
            Dim varString As IVB6FixedString = CType(value, IVB6FixedString)
            Dim temp As String = varString.Value
            FileGet(fileNumber, temp, recordNumber, True)
            varString.Value = temp

        ElseIf t Is GetType(VB6Variant) Then
            ' read into the Value property of the structure
            Dim temp As VB6Variant = CType(value, VB6Variant)
            FileGetObject(fileNumber, temp.Value, recordNumber)

        ElseIf t.IsArray Then
            ' implement dynamic, fixed-size, and fixed-length arrays
            Dim arr As Array = CType(value, Array)
            If arr.Rank = 1 Then
                ' when elements are UDT or fixed-length strings, call FileGet6 for each single item
                Dim item As Object = arr.GetValue(arr.GetLowerBound(0))
                ' Only the first element is inspected, so all elements must be of the same
                ' kind. Each element is read in turn without a record number, so elements
                ' follow one another in the file.
                If TypeOf item Is IVB6FixedString OrElse TypeOf item Is IVB6FileGetPut Then
                    ' elements are UDT or fixed-length strings
                    For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                        Dim item1 As Object = arr.GetValue(i)
                        FileGet6(fileNumber, item1, , , True)
                        arr.SetValue(item1, i)
                    Next
                Else
                    Dim attr As OpenMode = FileAttr(fileNumber)
                    ' A Binary array of fixed-length strings carries no header, so the header
                    ' flag is cleared before reading.
                    If attr = OpenMode.Binary AndAlso stringIsFixedLength Then
                        ' if array of fixed-length, must read without the header
                        arrayIsDynamic = False
                    End If
                    FileGet(fileNumber, arr, recordNumber, arrayIsDynamic, stringIsFixedLength)
                End If
            ElseIf arr.Rank = 2 Then
                ' when elements are UDT or fixed-length strings, call FileGet6 for each single item
                Dim item As Object = arr.GetValue(arr.GetLowerBound(0), arr.GetLowerBound(1))
                If TypeOf item Is IVB6FixedString OrElse TypeOf item Is IVB6FileGetPut Then
                    ' elements are UDT or fixed-length strings
                    For x As Integer = arr.GetLowerBound(1) To arr.GetUpperBound(1)
                        For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                            Dim item1 As Object = arr.GetValue(i, x)
                            FileGet6(fileNumber, item1, , , True)
                            arr.SetValue(item1, i, x)
                        Next
                    Next
                Else
                    Dim attr As OpenMode = FileAttr(fileNumber)
                    If attr = OpenMode.Binary OrElse Not arrayIsDynamic Then
                        ' read without datatype/extra dimensions header if arrays are read
                        ' in Binary mode or aren't dynamic
                        FileGet(fileNumber, arr, recordNumber, False, stringIsFixedLength)
                    Else
                        ' get data
                        FileGet(fileNumber, arr, recordNumber, arrayIsDynamic, stringIsFixedLength)
                        ' A dynamic 2-dim array read from a Random file gets the same reshape
                        ' FilePut6 applies before writing. Applied twice, the reshape restores
                        ' the original layout.
                        arr = SpecialTransposedArray(arr)
                    End If
                End If
            Else
                ' it's a 3-dim array, just use the underlying FileGet method
                If FileAttr(fileNumber) <> OpenMode.Binary AndAlso arrayIsDynamic Then
                    Throw New ArgumentException("Unable to read 3-dim arrays in Random files.")
                End If
                ' Arrays of three or more dimensions are always read without a header.
                FileGet(fileNumber, arr, recordNumber, False, stringIsFixedLength)
            End If
            value = arr

        ElseIf IsUdtTypeRequiringGetPut(t) Then
            ' UDT that must be handled specially
            If recordNumber >= 0 Then
                ' In Random mode outside a structure, AlignToRecordBoundary has already reset
                ' recordNumber to -1. So this seek serves Binary files, where the number is a
                ' 1-based byte position, and reads nested in another structure.
                Dim seekTo As Long = recordNumber
                If _openFileInfos(fileNumber).Mode = OpenMode.Random Then
                    seekTo = (recordNumber - 1) * Marshal.SizeOf(value) + 1
                End If
                FileSeek6(fileNumber, seekTo)
            End If

            Try
                ' While the level is above zero, the fields the structure reads are not
                ' realigned to record boundaries and strings default to variable-length. The
                ' Finally restores the level even when Read throws.
                _structureNestLevel += 1

                Dim varStruct As IVB6FileGetPut = CType(value, IVB6FileGetPut)
                value = varStruct.Read(fileNumber, recordNumber, arrayIsDynamic, stringIsFixedLength)
            Finally
                _structureNestLevel -= 1
            End Try

        ElseIf t.IsValueType Then
            ' if we got here, this must be a UDT that doesn't implement IVB6FileGetPut
            Throw New ArgumentException("Unable to read structures that don't implement the IVB6FileGetPut interface")
        End If
    End Sub

    ''' <summary>
    ''' At end of file value is left unchanged. A dynamic 2-dim array is read into a new array
    ''' of the same size, and value is replaced by a VB6Array built from it.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileGet6(Of T)(ByVal fileNumber As Integer, ByRef value As VB6Array(Of T), _
                Optional ByVal recordNumber As Long = -1, _
                Optional ByVal arrayIsDynamic As Boolean = False, _
                Optional ByVal stringIsFixedLength As Boolean = False)
        ' no seeking is allowed in Binary, Input, or Append files
        AlignToRecordBoundary(fileNumber, recordNumber)

        ' no action if at or beyond end of file
        If CheckFileEOF(fileNumber) Then
            Exit Sub
        End If

        If FileAttr(fileNumber) = OpenMode.Binary OrElse Not arrayIsDynamic Then
            ' read without datatype/extra dimensions header if arrayIsDynamic = false
            FileGet6(fileNumber, value.Items, recordNumber, False, stringIsFixedLength)
        Else
            If value.Rank = 1 Then
                FileGet6(fileNumber, value.Items, recordNumber, True, stringIsFixedLength)
            ElseIf value.Rank = 2 Then
                Dim items(value.Length1 - 1, value.Length2 - 1) As T
                FileGet6(fileNumber, items, recordNumber, True, stringIsFixedLength)
                value = VB6Array(Of T).FromArray(items)
            Else
                Throw New ArgumentException("Unable to write 3-dim arrays in Random files.")
            End If
        End If
    End Sub

    ' special case to manage arrays (which passed as is cause runtime checking to fail)
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileGet6(Of T)(ByVal fileNumber As Integer, ByRef value() As T, _
                Optional ByVal recordNumber As Long = -1, _
                Optional ByVal arrayIsDynamic As Object = False, _
                Optional ByVal stringIsFixedLength As Boolean = False)
        ' no seeking is allowed in Binary, Input, or Append files
        AlignToRecordBoundary(fileNumber, recordNumber)

        ' The header, when present, is read before the end-of-file check. A header of rank 0
        ' leaves value as Nothing, and nothing more is read.
        If CBool(arrayIsDynamic) Then
            ' get array header if this was a dynamic array
            FileGetArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing OrElse CheckFileEOF(fileNumber) Then
            Exit Sub
        End If

        If IsUdtTypeRequiringGetPut(GetType(T)) Then
            ' The first element serves as the reader for every slot, and each call returns the
            ' next structure from the file. The array must therefore hold at least one
            ' element.
            Dim varStruct As IVB6FileGetPut = CType(value(0), IVB6FileGetPut)
            For i As Integer = 0 To value.GetUpperBound(0)
                value(i) = varStruct.Read(fileNumber, recordNumber, False, False)
            Next
        ElseIf IsFixedStringType(GetType(T)) Then
            For i As Integer = 0 To value.GetUpperBound(0)
                CreateInitializeUDT(value(i), False)
                Dim varString As IVB6FixedString = CType(value(i), IVB6FixedString)
                Dim temp As String = varString.Value
                FileGet(fileNumber, temp, , True)
                varString.Value = temp
            Next
        Else
            ' normal code paths
            Try
                FileGet(fileNumber, value, , False, stringIsFixedLength)
            Catch ex As ArgumentException
                ' translate the underlying EndOfFileException
                Throw New EndOfStreamException
            End Try
        End If
    End Sub

    ' special case for 2-dim arrays (which passed as is cause runtime checking to fail)
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileGet6(Of T)(ByVal fileNumber As Integer, ByRef value(,) As T, _
                Optional ByVal recordNumber As Long = -1, _
                Optional ByVal arrayIsDynamic As Object = False, _
                Optional ByVal stringIsFixedLength As Boolean = False)
        ' no seeking is allowed in Binary, Input, or Append files
        AlignToRecordBoundary(fileNumber, recordNumber)

        If CBool(arrayIsDynamic) Then
            ' get array header if this was a dynamic array
            FileGetArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing OrElse CheckFileEOF(fileNumber) Then
            Exit Sub
        End If

        If IsUdtTypeRequiringGetPut(GetType(T)) Then
            Dim varStruct As IVB6FileGetPut = CType(value(0, 0), IVB6FileGetPut)
            For j As Integer = 0 To value.GetUpperBound(1)
                For i As Integer = 0 To value.GetUpperBound(0)
                    value(i, j) = varStruct.Read(fileNumber, recordNumber, False, False)
                Next
            Next
        ElseIf IsFixedStringType(GetType(T)) Then
            For j As Integer = 0 To value.GetUpperBound(1)
                For i As Integer = 0 To value.GetUpperBound(0)
                    CreateInitializeUDT(value(i, j), False)
                    Dim varString As IVB6FixedString = CType(value(i, j), IVB6FixedString)
                    Dim temp As String = varString.Value
                    FileGet(fileNumber, temp, , True)
                    varString.Value = temp
                Next
            Next
        Else
            ' normal code paths
            Try
                FileGet(fileNumber, value, , False, stringIsFixedLength)
            Catch ex As ArgumentException
                ' translate the underlying EndOfFileException
                Throw New EndOfStreamException
            End Try
        End If
    End Sub

    ' special case for 3-dim arrays (which passed as is cause runtime checking to fail)
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileGet6(Of T)(ByVal fileNumber As Integer, ByRef value(,,) As T, _
                Optional ByVal recordNumber As Long = -1, _
                Optional ByVal arrayIsDynamic As Object = False, _
                Optional ByVal stringIsFixedLength As Boolean = False)
        ' no seeking is allowed in Binary, Input, or Append files
        AlignToRecordBoundary(fileNumber, recordNumber)

        If CBool(arrayIsDynamic) Then
            ' get array header if this was a dynamic array
            FileGetArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing OrElse CheckFileEOF(fileNumber) Then
            Exit Sub
        End If

        If IsUdtTypeRequiringGetPut(GetType(T)) Then
            ' These ranks are rejected only after the header, if any, has been read.
            Throw New ArgumentException("File I/O with UDT arrays with rank > 2 isn't supported")
        ElseIf IsFixedStringType(GetType(T)) Then
            Throw New ArgumentException("File I/O with arrays of fixed-length strings with rank > 2 isn't supported")
        Else
            ' normal code paths
            Try
                FileGet(fileNumber, value, , False, stringIsFixedLength)
            Catch ex As ArgumentException
                ' translate the underlying EndOfFileException
                Throw New EndOfStreamException
            End Try
        End If
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileGet6(Of T)(ByVal fileNumber As Integer, ByRef value(,,,) As T, _
                Optional ByVal recordNumber As Long = -1, _
                Optional ByVal arrayIsDynamic As Object = False, _
                Optional ByVal stringIsFixedLength As Boolean = False)
        ' no seeking is allowed in Binary, Input, or Append files
        AlignToRecordBoundary(fileNumber, recordNumber)

        If CBool(arrayIsDynamic) Then
            ' get array header if this was a dynamic array
            FileGetArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing OrElse CheckFileEOF(fileNumber) Then
            Exit Sub
        End If

        If IsUdtTypeRequiringGetPut(GetType(T)) Then
            Throw New ArgumentException("File I/O with UDT arrays with rank > 2 isn't supported")
        ElseIf IsFixedStringType(GetType(T)) Then
            Throw New ArgumentException("File I/O with arrays of fixed-length strings with rank > 2 isn't supported")
        Else
            ' normal code paths
            Try
                FileGet(fileNumber, value, , False, stringIsFixedLength)
            Catch ex As ArgumentException
                ' translate the underlying EndOfFileException
                Throw New EndOfStreamException
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A header is a 2-byte rank followed, for each dimension from last to first, by a 4-byte
    ''' element count and a 4-byte lower bound that must be 0. FilePutArrayHeader6 writes the
    ''' same layout. A rank of 0 stands for an array that was Nothing.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileGetArrayHeader6(Of T)(ByVal fileNumber As Integer, ByRef array() As T)
        Dim rank As Short : FileGet6(fileNumber, rank)
        If rank = 0 Then
            array = Nothing
        Else
            Dim ubound1, lbound1 As Integer
            FileGet6(fileNumber, ubound1)
            FileGet6(fileNumber, lbound1)
            ' A rank different from this overload's, or a nonzero lower bound, raises
            ' ArgumentException before any element is read.
            If rank <> 1 OrElse lbound1 <> 0 Then
                Throw New ArgumentException("Invalid .NET array")
            End If

            ' The stored value is an element count, so a count of 5 creates an array from 0 To
            ' 4.
            array = CreateArray6(Of T)(0, ubound1 - 1)
        End If
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileGetArrayHeader6(Of T)(ByVal fileNumber As Integer, ByRef array(,) As T)
        Dim rank As Short : FileGet6(fileNumber, rank)
        If rank = 0 Then
            array = Nothing
        Else
            Dim ubound1, ubound2 As Integer
            Dim lbound1, lbound2 As Integer
            ' Dimensions come last-first. For a(0 To 4, 0 To 2) the file holds rank 2, then 3
            ' and 0, then 5 and 0: 18 bytes in all.
            FileGet6(fileNumber, ubound2)
            FileGet6(fileNumber, lbound2)
            FileGet6(fileNumber, ubound1)
            FileGet6(fileNumber, lbound1)
            If rank <> 2 OrElse lbound1 <> 0 OrElse lbound2 <> 0 Then
                Throw New ArgumentException("Invalid .NET array")
            End If

            array = CreateArray6(Of T)(0, ubound1 - 1, 0, ubound2 - 1)
        End If
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileGetArrayHeader6(Of T)(ByVal fileNumber As Integer, ByRef array(,,) As T)
        Dim rank As Short
        FileGet6(fileNumber, rank)
        If rank = 0 Then
            array = Nothing
        Else
            Dim ubound1, ubound2, ubound3 As Integer
            Dim lbound1, lbound2, lbound3 As Integer
            FileGet6(fileNumber, ubound3)
            FileGet6(fileNumber, lbound3)
            FileGet6(fileNumber, ubound2)
            FileGet6(fileNumber, lbound2)
            FileGet6(fileNumber, ubound1)
            FileGet6(fileNumber, lbound1)
            If rank <> 3 OrElse lbound1 <> 0 OrElse lbound2 <> 0 OrElse lbound3 <> 0 Then
                Throw New ArgumentException("Invalid .NET array")
            End If

            array = CreateArray6(Of T)(0, ubound1 - 1, 0, ubound2 - 1, 0, ubound3 - 1)
        End If
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileGetArrayHeader6(Of T)(ByVal fileNumber As Integer, ByRef array(,,,) As T)
        Dim rank As Short
        FileGet6(fileNumber, rank)
        If rank = 0 Then
            array = Nothing
        Else
            Dim ubound1, ubound2, ubound3, ubound4 As Integer
            Dim lbound1, lbound2, lbound3, lbound4 As Integer
            FileGet6(fileNumber, ubound4)
            FileGet6(fileNumber, lbound4)
            FileGet6(fileNumber, ubound3)
            FileGet6(fileNumber, lbound3)
            FileGet6(fileNumber, ubound2)
            FileGet6(fileNumber, lbound2)
            FileGet6(fileNumber, ubound1)
            FileGet6(fileNumber, lbound1)
            If rank <> 4 OrElse lbound1 <> 0 OrElse lbound2 <> 0 OrElse lbound3 <> 0 OrElse lbound4 <> 0 Then
                Throw New ArgumentException("Invalid .NET array")
            End If

            array = CreateArray6(Of T)(0, ubound1 - 1, 0, ubound2 - 1, 0, ubound3 - 1, 0, ubound4 - 1)
        End If
    End Sub
#End Region

#Region "FileGet6 special handling for strings"
    ''' <summary>
    ''' Reads one character for each character of value's current length, so a string of n
    ''' characters can take up to 2n bytes of the file. A byte that is a lead byte in the system
    ''' ANSI code page causes a step back and a 2-byte read of the whole character. A null or
    ''' empty value reads nothing.
    ''' </summary>
    Friend Sub FileGetDBCString(ByVal fileNumber As Integer, ByRef value As String, _
                                Optional ByVal recordNumber As Long = -1)
        If String.IsNullOrEmpty(value) Then
            Exit Sub
        End If

        ' read characters one by one and gather bytes into a StringBuilder
        Dim sb As New StringBuilder
        For i As Integer = 1 To value.Length
            Dim tempString As String = Space(1)
            FileGet(fileNumber, tempString, recordNumber, False)
            If APIWrappers.IsDBCSLeadingByte(Encoding.Default.GetBytes(tempString)(0)) Then
                ' one more read to gather the whole DBCS character (which takes 2 bytes)
                tempString = Space(2)
                FileSeek6(fileNumber, FileSeek6(fileNumber) - 1)
                FileGet(fileNumber, tempString, recordNumber, True)
            End If
            sb.Append(tempString)
        Next
        ' return result
        value = sb.ToString()
    End Sub

    ''' <summary>
    ''' Each element is read as a fixed-length string of its current length, with no length
    ''' prefix. The header, when present, is read first, and a rank of 0 leaves value as
    ''' Nothing.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileGetFS6(ByVal fileNumber As Integer, _
                          ByRef value() As IVB6FixedString, _
                          Optional ByVal recordNumber As Long = -1, _
                          Optional ByVal arrayIsDynamic As Object = False, _
                          Optional ByVal fsType As Type = Nothing)
        ' no seeking is allowed in Binary, Input, or Append files
        AlignToRecordBoundary(fileNumber, recordNumber)

        If CBool(arrayIsDynamic) Then
            ' get array header if this was a dynamic array
            FileGetArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing OrElse CheckFileEOF(fileNumber) Then
            Exit Sub
        End If

        ' array of fixed-length strings
        For i As Integer = 0 To value.GetUpperBound(0)
            CreateInitializeUDT(value(i), False)
            Dim temp As String = value(i).Value
            FileGet(fileNumber, temp, , True)
            value(i).Value = temp
        Next

    End Sub
#End Region

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As IVB6FixedString)
        FileInput6(fileNumber, value.Value)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As VB6FixedString)
        FileInput6(fileNumber, value.Value)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As VB6Variant)
        ' Reads into a plain Object first and converts with CVar6.
        Dim temp As Object = Nothing
        FileInput6(fileNumber, temp)
        value = CVar6(temp)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As Boolean)
        CheckFileNumber(fileNumber)
        Input(fileNumber, value)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As Byte)
        CheckFileNumber(fileNumber)
        ' The number is parsed as a Double and then converted, so a value too large for Byte
        ' raises an overflow error. A fraction is rounded with halves going to the even
        ' neighbour: 2.5 becomes 2, 3.5 becomes 4.
        value = CByte(GetFileDoubleValue(fileNumber))
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As Char)
        CheckFileNumber(fileNumber)
        Input(fileNumber, value)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As Date)
        CheckFileNumber(fileNumber)
        Input(fileNumber, value)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As Decimal)
        CheckFileNumber(fileNumber)
        ' don't use Decimal Input method
        value = GetFileDecimalValue(fileNumber)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As Double)
        CheckFileNumber(fileNumber)
        value = GetFileDoubleValue(fileNumber)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As Short)
        CheckFileNumber(fileNumber)
        value = CShort(GetFileDoubleValue(fileNumber))
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As Integer)
        CheckFileNumber(fileNumber)
        value = CInt(GetFileDoubleValue(fileNumber))
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As Long)
        CheckFileNumber(fileNumber)
        ' Parsing goes through Decimal rather than Double so that integers beyond 2^53 keep
        ' every digit.
        value = CLng(GetFileDecimalValue(fileNumber))
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As Object)
        CheckFileNumber(fileNumber)
        Input(fileNumber, value)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As Single)
        CheckFileNumber(fileNumber)
        value = CSng(GetFileDoubleValue(fileNumber))
    End Sub

#Region "FileInput6 special handling for strings"
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As String)
        CheckFileNumber(fileNumber)
        Input(fileNumber, value)

        ' When DBCS support is on, the position is moved on by the count
        ' APIWrappers.DBCSCharCount gives for the string just read.
        If VB6Config.DBCSSupport Then
            ' manually adjust seek position if we have DBCS characters
            FixSeekPosition(fileNumber, value)
        End If
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileInput6(ByVal fileNumber As Integer, ByRef value As String, _
                    ByVal dbcsSupport As Boolean)
        CheckFileNumber(fileNumber)
        FileInput6(fileNumber, value)

        If dbcsSupport AndAlso Not VB6Config.DBCSSupport Then
            ' manually adjust for DBCS characters
            FixSeekPosition(fileNumber, value)
        End If
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Function FileInputString6(ByVal fileNumber As Integer, ByVal charCount As Integer) As String
        CheckFileNumber(fileNumber)
        ' InputString reads one byte at a time, not character by character
        Dim value As String = InputString(fileNumber, charCount)

        If VB6Config.DBCSSupport Then
            ' manually adjust for DBCS characters
            FixSeekPosition(fileNumber, value)
        End If

        Return value
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Function FileInputString6(ByVal fileNumber As Integer, ByVal charCount As Integer, _
                                     ByVal dbcsSupport As Boolean) As String
        CheckFileNumber(fileNumber)
        ' InputString reads one byte at a time, not character by character
        Dim value As String = InputString(fileNumber, charCount)
        If dbcsSupport Then
            ' manually adjust for DBCS characters
            FixSeekPosition(fileNumber, value)
        End If
        Return value
    End Function
#End Region

    Public Function FileLen6(ByVal path As String) As Long
        Return FileLen(FixNullString0(path))
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Function FileLineInput6(ByVal fileNumber As Integer) As String
        CheckFileNumber(fileNumber)
        Return LineInput(fileNumber)
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileLock6(ByVal fileNumber As Integer)
        CheckFileNumber(fileNumber)
        Lock(fileNumber)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileLock6(ByVal fileNumber As Integer, ByVal record As Long)
        CheckFileNumber(fileNumber)
        Lock(fileNumber, record)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileLock6(ByVal fileNumber As Integer, ByVal fromRecord As Long, ByVal toRecord As Long)
        CheckFileNumber(fileNumber)
        Lock(fileNumber, fromRecord, toRecord)
    End Sub

    ''' <summary>
    ''' Random is opened as Binary underneath so this module can position by bytes itself. The
    ''' original mode and record length are kept for FileAttr6, FileSeek6, Loc6 and record
    ''' alignment. The default RecordLength of -1 makes record operations assume 128 bytes.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileOpen6(ByVal fileNumber As Integer, ByVal fileName As String, ByVal mode As OpenMode, _
                Optional ByVal access As OpenAccess = OpenAccess.Default, _
                Optional ByVal share As OpenShare = OpenShare.Default, _
                Optional ByVal RecordLength As Integer = -1)

        ' Only the range is checked here, not whether the channel is open, so the test below
        ' can raise error 55 instead of 52.
        CheckFileNumber(fileNumber, False)
        If _openFileInfos(fileNumber).IsOpen Then
            Err.Raise(55, , "File already open")
        End If
        fileName = FixNullString0(fileName)

        ' random files are opened in binary mode, the original mode is saved for FileAttr6
        Dim vbMode As OpenMode = mode
        If vbMode = OpenMode.Random Then vbMode = OpenMode.Binary
        FileOpen(fileNumber, fileName, vbMode, access, OpenShare.Shared, RecordLength)

        ' refresh the item in the _openFileInfos array
        _openFileInfos(fileNumber).IsOpen = True
        ' save info
        _openFileInfos(fileNumber).Mode = mode
        _openFileInfos(fileNumber).RecordLength = RecordLength
        ' A new channel starts with EOF not yet seen.
        _openFileInfos(fileNumber).EOFSeek = -1
    End Sub

    ''' <summary>
    ''' Arguments are normalised in place before Print. Empty becomes "", Tab and Spc markers
    ''' pass through so column positioning still works, and every other value goes through
    ''' VB6Utils.GetDisplayString. An array passed as the ParamArray is changed by the call.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FilePrint6(ByVal fileNumber As Integer, ByVal ParamArray args() As Object)
        CheckFileNumber(fileNumber)
        ProcessFilePrintArguments(args)
        Print(fileNumber, args)
    End Sub

    ' Print with linebreak
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FilePrintLine6(ByVal fileNumber As Integer, ByVal ParamArray args() As Object)
        CheckFileNumber(fileNumber)
        ProcessFilePrintArguments(args)
        PrintLine(fileNumber, args)
    End Sub

    ' put the specified string value
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FilePut6(ByVal fileNumber As Integer, ByRef value As String, _
                        Optional ByVal recordNumber As Long = -1, Optional ByVal stringIsFixedLength As Object = Nothing)
        ' don't permit seek when in Binary, Input, or Append mode
        AlignToRecordBoundary(fileNumber, recordNumber)

        value = FixNullString(value)

        Dim fixedLength As Boolean = IsFixedLengthString(fileNumber, stringIsFixedLength)
        If Not fixedLength Then
            ' must wrap string into a structure
            If recordNumber >= 0 Then Throw New ArgumentException("Writing standard strings with RecordNumber >= 0 isn't supported")

            Dim tempString As New StringUDT With {.value = value}
            FilePut(fileNumber, tempString)
        Else

            If APIWrappers.IsDBCSString(value) Then value = RTrim(value)
            FilePut(fileNumber, value, recordNumber, fixedLength)
        End If
    End Sub

    ' special case to manage ambiguity with VB6FileGetPut method for simple arrays
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FilePut6(Of T)(ByVal fileNumber As Integer, ByVal value As VB6Array(Of T), _
            Optional ByVal recordNumber As Long = -1, _
            Optional ByVal arrayIsDynamic As Boolean = False, _
            Optional ByVal stringIsFixedLength As Boolean = False)
        ' no seeking is allowed in Binary, Input, or Append files
        AlignToRecordBoundary(fileNumber, recordNumber)

        ' In Binary mode, or when arrayIsDynamic is False, only the items are written.
        ' Otherwise a header precedes them, and a 2-dim array is first copied into a plain
        ' array.
        If FileAttr(fileNumber) = OpenMode.Binary OrElse Not arrayIsDynamic Then
            ' write without datatype/extra dimensions header if arrayIsDynamic = false
            FilePut6(fileNumber, value.Items, recordNumber, False, stringIsFixedLength)
        Else
            If value.Rank = 1 Then
                FilePut6(fileNumber, value.Items, recordNumber, True, stringIsFixedLength)
            ElseIf value.Rank = 2 Then
                Dim items(,) As T = value.ToArray()
                FilePut6(fileNumber, items, recordNumber, True, stringIsFixedLength)
            Else
                Throw New ArgumentException("Unable to write 3-dim arrays in Random files.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the dispatch of FileGet6(Object); Nothing raises a type mismatch. A reference
    ''' type matched by no branch writes nothing.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FilePut6(ByVal fileNumber As Integer, ByVal value As Object, _
                        Optional ByVal recordNumber As Long = -1, _
                        Optional ByVal arrayIsDynamic As Object = False, _
                        Optional ByVal stringIsFixedLength As Boolean = False)
        ' The dynamic flag accepts True or any nonzero numeric value, so 1, -1 and "1" count
        ' as dynamic, while 0, "0" and non-numeric text do not.
        Dim isDynamic As Boolean = True.Equals(arrayIsDynamic) OrElse (IsNumeric(arrayIsDynamic) AndAlso CInt(arrayIsDynamic) <> 0)

        ' no seeking is allowed in Binary, Input, or Append files
        AlignToRecordBoundary(fileNumber, recordNumber)

        If value Is Nothing Then
            VB6Errors.TypeMismatch(Nothing)
        End If
        Dim t As Type = value.GetType()
        Dim objValue As Object = value

        ' faster processing paths for simple cases (no attributes, non-array variables)
        If t Is GetType(Boolean) Then
            FilePut(fileNumber, CBool(objValue), recordNumber)
        ElseIf t Is GetType(Byte) Then
            FilePut(fileNumber, CByte(objValue), recordNumber)
        ElseIf t Is GetType(Char) Then
            FilePut(fileNumber, CChar(objValue), recordNumber)
        ElseIf t Is GetType(Short) Then
            FilePut(fileNumber, CShort(objValue), recordNumber)
        ElseIf t Is GetType(Integer) OrElse t.IsEnum Then
            FilePut(fileNumber, CInt(objValue), recordNumber)
        ElseIf t Is GetType(Long) Then
            FilePut(fileNumber, CLng(objValue), recordNumber)
        ElseIf t Is GetType(Single) Then
            FilePut(fileNumber, CSng(objValue), recordNumber)
        ElseIf t Is GetType(Double) Then
            FilePut(fileNumber, CDbl(objValue), recordNumber)
        ElseIf t Is GetType(Decimal) Then
            FilePut(fileNumber, CDec(objValue), recordNumber)
        ElseIf t Is GetType(Date) Then
            ' Dates are written as the 8-byte Double from DateToDouble6, which FileGet6 reads
            ' back with DoubleToDate6.
            FilePut(fileNumber, DateToDouble6(objValue), recordNumber)
        ElseIf t Is GetType(String) Then
            ' implement string, with fixed-length or variable-length attribute
            If isDynamic OrElse stringIsFixedLength OrElse IsFixedLengthString(fileNumber, Nothing) Then
                FilePut(fileNumber, FixNullString(objValue), recordNumber, If(isDynamic, True, stringIsFixedLength))
            Else
                ' a variable-length string in a Random record or a structure carries its 2-byte length
                FilePut6(fileNumber, CStr(FixNullString(objValue)), recordNumber, False)
            End If

        ElseIf t Is GetType(Object) Then
            ' implement object
            FilePutObject(fileNumber, objValue, recordNumber)

        ElseIf TypeOf value Is IVB6FixedString Then
            ' implement fixed-length string (no need to test attribute)
            FilePut(fileNumber, CType(objValue, IVB6FixedString).Value, recordNumber, True)

        ElseIf t Is GetType(VB6Variant) Then
            ' write the Value property of the structure
            Dim varucValue As VB6Variant = CType(objValue, VB6Variant)
            FilePutObject(fileNumber, varucValue.Value, recordNumber)

        ElseIf t.IsArray Then
            ' implement dynamic, numeric, and fixed-length string arrays
            Dim arr As Array = CType(objValue, Array)
            ' An empty array writes nothing at all, not even a header.
            If arr.Length = 0 Then
                Exit Sub
            ElseIf arr.Rank = 1 Then
                ' treat UDT or fixed-length strings differently
                If FileAttr(fileNumber) = OpenMode.Binary Then
                    If stringIsFixedLength Then
                        ' if array of fixed-length, must write without the header
                        isDynamic = False
                    End If
                End If
                ' VB6 writes the array header if the array is dynamic
                Dim firstElement As Object = arr.GetValue(arr.GetLowerBound(0))
                Dim isFixedString As Boolean = TypeOf firstElement Is IVB6FixedString
                If TypeOf firstElement Is IVB6FileGetPut OrElse isFixedString Then
                    ' array of UDT or fixed-length strings
                    ' must manage writing the array item by item but without the header
                    _structureNestLevel += 1
                    Try
                        For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                            FilePut6(fileNumber, arr.GetValue(i), , False, isFixedString)
                        Next
                    Finally
                        _structureNestLevel -= 1
                    End Try
                Else
                    ' VB6 writes "as is" number and variable-length arrays
                    FilePut(fileNumber, arr, recordNumber, isDynamic, stringIsFixedLength)
                End If
            ElseIf arr.Rank = 2 Then
                ' treat UDT or fixed-length strings differently
                Dim firstElement As Object = arr.GetValue(arr.GetLowerBound(0), arr.GetLowerBound(1))
                Dim isFixedString As Boolean = TypeOf firstElement Is IVB6FixedString
                If TypeOf firstElement Is IVB6FileGetPut OrElse isFixedString Then
                    _structureNestLevel += 1
                    Try
                        ' Same order as the read side: the first index varies fastest.
                        For x As Integer = arr.GetLowerBound(1) To arr.GetUpperBound(1)
                            ' must manage writing the array item by item but without the header
                            For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                                FilePut6(fileNumber, arr.GetValue(i, x), , False, isFixedString)
                            Next
                        Next
                    Finally
                        _structureNestLevel -= 1
                    End Try
                ElseIf FileAttr(fileNumber) = OpenMode.Binary OrElse Not isDynamic Then
                    FilePut(fileNumber, arr, recordNumber, False, stringIsFixedLength)
                Else
                    ' get SpecialTransposed array
                    arr = SpecialTransposedArray(arr)
                    ' Written after the reshape; FileGet6 repeats the reshape after reading,
                    ' which gives back the original shape.
                    FilePut(fileNumber, arr, recordNumber, isDynamic, stringIsFixedLength)
                End If
            Else
                ' it's a 3-dim array, just use the underlying FilePut method
                If FileAttr(fileNumber) <> OpenMode.Binary AndAlso isDynamic Then
                    Throw New ArgumentException("Unable to write 3-dim arrays in Random files.")
                End If
                FilePut(fileNumber, arr, recordNumber, False, stringIsFixedLength)
            End If

        ElseIf IsUdtTypeRequiringGetPut(t) Then
            ' UDT that must be handled specially
            If recordNumber >= 0 Then
                ' Same rule as the read side: in Random mode outside a structure recordNumber
                ' is already -1, so this serves Binary files and nested writes.
                Dim seekTo As Long = recordNumber
                If _openFileInfos(fileNumber).Mode = OpenMode.Random Then
                    seekTo = (recordNumber - 1) * Marshal.SizeOf(value) + 1
                End If
                FileSeek6(fileNumber, seekTo)
            End If
            Try
                ' Raising the level keeps the fields the structure writes contiguous, with no
                ' record alignment between them. The Finally restores it even when Write
                ' throws.
                _structureNestLevel += 1
                Dim varStruct As IVB6FileGetPut = CType(objValue, IVB6FileGetPut)
                varStruct.Write(fileNumber, recordNumber, isDynamic, stringIsFixedLength)
            Finally
                _structureNestLevel -= 1
            End Try

        ElseIf t.IsValueType Then
            ' if we got here, this must be a UDT that doesn't implement IVB6FileGetPut
            Throw New ArgumentException("Unable to write structures that don't implement the IVB6FileGetPut interface")
        End If
    End Sub

    ' special case to manage ambiguity with VB6FileGetPut method for simple arrays
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FilePut6(Of T)(ByVal fileNumber As Integer, ByVal value() As T, _
                              Optional ByVal recordNumber As Long = -1, _
                              Optional ByVal arrayIsDynamic As Object = False, _
                              Optional ByVal stringIsFixedLength As Boolean = False)
        ' The header is written before the Nothing check, so an array that is Nothing still
        ' leaves a 2-byte rank of 0, which FileGetArrayHeader6 turns back into Nothing.
        ' recordNumber reaches only the structure writer; strings and plain arrays go to the
        ' current position.
        If CBool(arrayIsDynamic) Then
            ' write array header if this is a dynamic array
            FilePutArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing Then Exit Sub

        If IsUdtTypeRequiringGetPut(GetType(T)) Then
            For i As Integer = 0 To value.GetUpperBound(0)
                CType(value(i), IVB6FileGetPut).Write(fileNumber, recordNumber, False, False)
            Next
        ElseIf IsFixedStringType(GetType(T)) Then
            ' Each fixed-length string is written at its own length with no prefix.
            For i As Integer = 0 To value.GetUpperBound(0)
                FilePut(fileNumber, CType(value(i), IVB6FixedString).Value, , True)
            Next
        Else
            ' simple arrays are written as a whole
            FilePut(fileNumber, DirectCast(value, Array), , False, stringIsFixedLength)
        End If
    End Sub

    ' special case for 2-dim arrays (value(,) won't match)
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FilePut6(Of T)(ByVal fileNumber As Integer, ByVal value(,) As T, _
                    Optional ByVal recordNumber As Long = -1, _
                    Optional ByVal arrayIsDynamic As Object = False, _
                    Optional ByVal stringIsFixedLength As Boolean = False)
        If CBool(arrayIsDynamic) Then
            ' write array header if this is a dynamic array
            FilePutArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing Then Exit Sub

        If IsUdtTypeRequiringGetPut(GetType(T)) Then
            ' The outer loop runs on the last dimension, so the first index varies fastest, in
            ' the same order as the read overloads.
            For j As Integer = 0 To CType(value, Array).GetUpperBound(1)
                For i As Integer = 0 To CType(value, Array).GetUpperBound(0)
                    CType(value(i, j), IVB6FileGetPut).Write(fileNumber, recordNumber, False, False)
                Next
            Next
        ElseIf IsFixedStringType(GetType(T)) Then
            For j As Integer = 0 To CType(value, Array).GetUpperBound(1)
                For i As Integer = 0 To CType(value, Array).GetUpperBound(0)
                    FilePut(fileNumber, CType(value(i, j), IVB6FixedString).Value, , True)
                Next
            Next
        Else
            ' simple arrays are written as a whole
            FilePut(fileNumber, CType(value, Array), , False, stringIsFixedLength)
        End If
    End Sub

    ' special case for 3-dim arrays (value(,) won't match)
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FilePut6(Of T)(ByVal fileNumber As Integer, ByVal value(,,) As T, _
                    Optional ByVal recordNumber As Long = -1, _
                    Optional ByVal arrayIsDynamic As Object = False, _
                    Optional ByVal stringIsFixedLength As Boolean = False)
        If CBool(arrayIsDynamic) Then
            ' write array header if this is a dynamic array
            FilePutArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing Then Exit Sub

        If IsUdtTypeRequiringGetPut(GetType(T)) Then
            For k As Integer = 0 To CType(value, Array).GetUpperBound(2)
                For j As Integer = 0 To CType(value, Array).GetUpperBound(1)
                    For i As Integer = 0 To CType(value, Array).GetUpperBound(0)
                        CType(value(i, j, k), IVB6FileGetPut).Write(fileNumber, recordNumber, False, False)
                    Next
                Next
            Next
        ElseIf IsFixedStringType(GetType(T)) Then
            For k As Integer = 0 To CType(value, Array).GetUpperBound(2)
                For j As Integer = 0 To CType(value, Array).GetUpperBound(1)
                    For i As Integer = 0 To CType(value, Array).GetUpperBound(0)
                        FilePut(fileNumber, CType(value(i, j, k), IVB6FixedString).Value, , True)
                    Next
                Next
            Next
        Else
            ' simple arrays are written as a whole
            FilePut(fileNumber, CType(value, Array), , False, stringIsFixedLength)
        End If
    End Sub

    ' special case for 4-dim arrays (value(,,) won't match)
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FilePut6(Of T)(ByVal fileNumber As Integer, ByVal value(,,,) As T, _
                    Optional ByVal recordNumber As Long = -1, _
                    Optional ByVal arrayIsDynamic As Object = False, _
                    Optional ByVal stringIsFixedLength As Boolean = False)
        If CBool(arrayIsDynamic) Then
            ' write array header if this is a dynamic array
            FilePutArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing Then Exit Sub

        If IsUdtTypeRequiringGetPut(GetType(T)) Then
            For l As Integer = 0 To CType(value, Array).GetUpperBound(3)
                For k As Integer = 0 To CType(value, Array).GetUpperBound(2)
                    For j As Integer = 0 To CType(value, Array).GetUpperBound(1)
                        For i As Integer = 0 To CType(value, Array).GetUpperBound(0)
                            CType(value(i, j, k, l), IVB6FileGetPut).Write(fileNumber, recordNumber, False, False)
                        Next
                    Next
                Next
            Next
        ElseIf IsFixedStringType(GetType(T)) Then
            For l As Integer = 0 To CType(value, Array).GetUpperBound(3)
                For k As Integer = 0 To CType(value, Array).GetUpperBound(2)
                    For j As Integer = 0 To CType(value, Array).GetUpperBound(1)
                        For i As Integer = 0 To CType(value, Array).GetUpperBound(0)
                            FilePut(fileNumber, CType(value(i, j, k, l), IVB6FixedString).Value, , True)
                        Next
                    Next
                Next
            Next
        Else
            ' simple arrays are written as a whole
            FilePut(fileNumber, CType(value, Array), , False, stringIsFixedLength)
        End If
    End Sub

    ' write array layout down to the file
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FilePutArrayHeader6(ByVal fileNumber As Integer, ByVal array As Array)
        ' For a(0 To 4, 0 To 2) this writes rank 2, then 3 and 0, then 5 and 0. Lower bounds
        ' are always written as 0 whatever the array's real lower bounds, and the count is
        ' upper bound + 1, so arrays are expected to start at 0.
        If array Is Nothing Then
            FilePut(fileNumber, CShort(0))
        Else
            FilePut(fileNumber, CShort(array.Rank))
            For rank As Integer = array.Rank To 1 Step -1
                FilePut(fileNumber, array.GetUpperBound(rank - 1) + 1)
                FilePut(fileNumber, 0)
            Next
        End If
    End Sub

    ''' <summary>
    ''' FileSystem.Reset closes every runtime channel, including any not opened through
    ''' FileOpen6; the table is then replaced with fresh entries.
    ''' </summary>
    Public Sub FileReset6()
        ' need to reset the openFiles structure as well
        FileSystem.Reset()
        ReDim _openFileInfos(MAX_FILE_NUMBER)
    End Sub

    ''' <summary>
    ''' In Random mode the byte position is turned into a record number, rounding a position
    ''' inside a record up to the next record. With 128-byte records, position 1 gives record 1,
    ''' 129 gives 2 and 130 gives 3. After a read has hit the end, the result is one higher.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Function FileSeek6(ByVal fileNumber As Integer) As Long
        CheckFileNumber(fileNumber)
        Dim result As Long = Seek(fileNumber)
        If _openFileInfos(fileNumber).Mode = OpenMode.Random Then
            ' we have to adjust result with the RecordLength setting
            Dim RecLen As Integer = GetRecordLength(fileNumber)
            ' (NOTE: this works also when the previous file pointer was at EOF)
            result = (result - 1 + RecLen - 1) \ RecLen + 1
            If _openFileInfos(fileNumber).EOFSeek = Long.MaxValue Then
                ' if file pointer is at EOF, the original function adds 1 to syncronize
                ' the file pointer after a call to positive EOF
                result += 1
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' In Random mode position is a record number: record 3 with 128-byte records becomes byte
    ''' position 257. The EOF state is cleared only when the new position lies before the last
    ''' byte (Seek below LOF). Seeking to or past the end keeps it.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileSeek6(ByVal fileNumber As Integer, ByVal position As Long)
        CheckFileNumber(fileNumber)
        If _openFileInfos(fileNumber).Mode = OpenMode.Random Then
            ' must be corrected with RecordLength setting
            position = (position - 1) * GetRecordLength(fileNumber) + 1
        End If
        Seek(fileNumber, position)
        If Seek(fileNumber) < LOF(fileNumber) Then
            ' we probably unset the EOF status
            _openFileInfos(fileNumber).EOFSeek = -1
        End If
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileSetEOF6(ByVal fileNumber As Integer)
        ' Marks the channel as having hit the end. From then on EOF6 reports True and
        ' FileSeek6 adds one record, until a seek before the last byte clears it. No range
        ' check is made here.
        _openFileInfos(fileNumber).EOFSeek = Long.MaxValue
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileUnlock6(ByVal fileNumber As Integer)
        CheckFileNumber(fileNumber)
        Unlock(fileNumber)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileUnlock6(ByVal fileNumber As Integer, ByVal record As Long)
        CheckFileNumber(fileNumber)
        Unlock(fileNumber, record)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileUnlock6(ByVal fileNumber As Integer, ByVal fromRecord As Long, ByVal toRecord As Long)
        CheckFileNumber(fileNumber)
        Unlock(fileNumber, fromRecord, toRecord)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileWidth6(ByVal fileNumber As Integer, ByVal recordWidth As Integer)
        CheckFileNumber(fileNumber)
        FileSystem.FileWidth(fileNumber, recordWidth)
    End Sub

    ''' <summary>
    ''' Empty or Nothing arguments become "" and enums become their Integer value before Write
    ''' formats them. The caller's array is modified in place.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileWrite6(ByVal fileNumber As Integer, ByVal ParamArray args() As Object)
        CheckFileNumber(fileNumber)
        ProcessFileWriteArguments(args)
        ' use Write method so that all elements are quoted and omitted properly
        Write(fileNumber, args)
    End Sub

    ' Write with linebreak
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Sub FileWriteLine6(ByVal fileNumber As Integer, ByVal ParamArray args() As Object)
        CheckFileNumber(fileNumber)
        ProcessFileWriteArguments(args)
        WriteLine(fileNumber, args)
    End Sub

    ' adjust the seek position when DBCS chars have been read/written
    ' using normal arguments to FilePut/FileGet
    Private Sub FixSeekPosition(ByVal fileNumber As Integer, ByVal value As String)
        ' skip if no DBCS chars are involved
        Dim charCount As Integer = APIWrappers.DBCSCharCount(value)
        If charCount <= 0 Then Exit Sub

        ' move the seek position past the extra DBCS bytes
        Dim oldSeek As Long = FileSeek6(fileNumber)
        ' A count of zero or less moves nothing. Otherwise, with the position at 40 and a
        ' count of 3, the new position is 43.
        FileSeek6(fileNumber, oldSeek + charCount)
    End Sub

    ''' <summary>
    ''' Returns the lowest channel not opened through FileOpen6. Only a rangeNumber of 0 is
    ''' accepted; any other raises ArgumentException. When every channel is open,
    ''' VB6Errors.TooManyFiles is called.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Function FreeFile6(Optional ByVal rangeNumber As Integer = 0) As Integer
        If rangeNumber <> 0 Then
            Throw New ArgumentException()
        End If

        ' look for the first file handle not used
        For i As Integer = 1 To MAX_FILE_NUMBER
            If Not _openFileInfos(i).IsOpen Then Return i
        Next
        ' error if we get here
        VB6Errors.TooManyFiles(Nothing)
    End Function

    Public Function GetAttr6(ByVal path As String) As FileAttribute
        Return GetAttr(FixNullString0(path))
    End Function

    ' read a decimal number from file
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Function GetFileDecimalValue(ByVal fileNumber As Integer) As Decimal
        ' get as string, extract the floating-point portion, then parse it
        Dim temp As String = Nothing
        ' The field is read as text and parsed with en-US rules. If the whole text fails, the
        ' leading number matched by s_numberRegex is used; if that also fails, the result is
        ' 0. "12.5kg" gives 12.5, and "1,234" gives 1 because thousands separators are not
        ' allowed.
        Input(fileNumber, temp)
        Dim result As Decimal
        If Not Decimal.TryParse(temp, NumberStyles.Float, s_cultureEnUs, result) Then
            Dim m As Match = s_numberRegex.Match(temp)
            If m.Success Then
                Decimal.TryParse(m.Value, NumberStyles.Float, s_cultureEnUs, result)
            End If
        End If
        Return result
    End Function

    ' read a floating-point number from file
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Function GetFileDoubleValue(ByVal fileNumber As Integer) As Double
        ' get as string, extract the floating-point portion, then parse it
        Dim temp As String = Nothing
        ' Same parsing rules as GetFileDecimalValue, into a Double.
        Input(fileNumber, temp)
        Dim result As Double
        If Not Double.TryParse(temp, NumberStyles.Float, s_cultureEnUs, result) Then
            Dim m As Match = s_numberRegex.Match(temp)
            If m.Success Then
                Double.TryParse(m.Value, NumberStyles.Float, s_cultureEnUs, result)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' A RecordLength of 0 or less, as when FileOpen6 was called without one, means 128-byte
    ''' records.
    ''' </summary>
    Private Function GetRecordLength(ByVal fileNumber As Integer) As Integer
        Dim recordLength As Integer = _openFileInfos(fileNumber).RecordLength
        If recordLength <= 0 Then
            ' use the default record size if no RecordLength specified on file open
            recordLength = 128
        End If
        Return recordLength
    End Function

    ''' <summary>
    ''' An explicit argument wins, and any value other than a Boolean False counts as
    ''' fixed-length, including the Integer 0. When it is omitted, strings are fixed-length
    ''' unless the file is Random or a structure is being read or written.
    ''' </summary>
    Private Function IsFixedLengthString(ByVal fileNumber As Integer, ByVal stringIsFixedLength As Object) As Boolean
        Return If(stringIsFixedLength IsNot Nothing, _
             Not stringIsFixedLength.Equals(False), _
             (FileAttr6(fileNumber) <> OpenMode.Random AndAlso _structureNestLevel <= 0))
    End Function

    Public Sub Kill6(ByVal path As String)
        Kill(FixNullString0(path))
    End Sub

    ''' <summary>
    ''' For Random files with an explicit record length, the byte count from Loc is divided by
    ''' it with truncation: 300 bytes with 128-byte records gives 2. Without an explicit record
    ''' length the raw byte value is returned, with no 128-byte default applied.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Function Loc6(ByVal fileNumber As Integer) As Long
        CheckFileNumber(fileNumber)
        If _openFileInfos(fileNumber).Mode = OpenMode.Random AndAlso _
            _openFileInfos(fileNumber).RecordLength > 0 Then
            ' within portions of records, the Loc function returns the same value as in VB6
            Return Loc(fileNumber) \ _openFileInfos(fileNumber).RecordLength
        Else
            Return Loc(fileNumber)
        End If
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)> _
    Public Function LOF6(ByVal fileNumber As Integer) As Long
        CheckFileNumber(fileNumber)
        Return LOF(fileNumber)
    End Function

    Public Sub MkDir6(ByVal path As String)
        MkDir(FixNullString0(path))
    End Sub

#Region "Helper functions"
    Private Sub ProcessFilePrintArguments(ByVal args As Object())
        ' normalize arguments
        For i As Integer = 0 To args.Length - 1
            Dim value As Object = args(i)
            If VB6VariantMethods.IsEmpty6(value) Then
                value = ""
            ElseIf TypeOf value Is TabInfo Then
                ' no change
            ElseIf TypeOf value Is SpcInfo Then
                ' no change
            Else
                value = VB6Utils.GetDisplayString(value)
            End If
            args(i) = value
        Next
    End Sub

    Private Sub ProcessFileWriteArguments(ByVal args As Object())
        ' normalize arguments
        For i As Integer = 0 To args.Length - 1
            Dim value As Object = args(i)
            If VB6VariantMethods.IsEmpty6(value) OrElse value Is Nothing Then
                value = ""
            ElseIf value.GetType().IsEnum Then
                value = CInt(value)
            End If
            args(i) = value
        Next
    End Sub
#End Region

    Public Sub RmDir6(ByVal path As String)
        RmDir(FixNullString0(path))
    End Sub

    Public Sub SetAttr6(ByVal path As String, ByVal attributes As FileAttribute)
        SetAttr(FixNullString0(path), attributes)
    End Sub

    ' an array "as is" written to file has its indices "transposed"
    Private Function SpecialTransposedArray(ByVal value As Array) As Array
        ' create an array with dimensions inverted (useful for 2-dim arrays)
        Dim result As Array = Array.CreateInstance(value.GetType().GetElementType(), value.GetUpperBound(1) + 1, value.GetUpperBound(0) + 1)
        ' This is not a transposition in the usual sense. The result has the two dimension
        ' sizes swapped and receives the elements in the same first-index-fastest order. A 2
        ' by 3 array read as (0,0), (1,0), (0,1), (1,1), (0,2), (1,2) fills a 3 by 2 result at
        ' (0,0), (1,0), (2,0), (0,1), (1,1), (2,1). Applying it twice gives back the original
        ' shape and positions. Only arrays starting at index 0 are handled.
        Dim i As Integer
        Dim j As Integer
        For i = 0 To value.GetUpperBound(1)
            For j = 0 To value.GetUpperBound(0)
                ' k and x are declared without an initializer inside the loop, so they keep
                ' their values from one iteration to the next instead of restarting at 0. The
                ' running position in the result depends on that.
                Dim k As Integer
                Dim x As Integer
                result.SetValue(value.GetValue(j, i), k, x)
                k += 1
                If k > result.GetUpperBound(0) Then
                    k = 0
                    x += 1
                End If
            Next
        Next
        Return result
    End Function

    ' copy the byte representation of a structure
    Private Function StructureToByteArray(ByVal struct As Object, ByVal fileMode As OpenMode) As Byte()
        ' Writes public fields in the order GetFields returns them. A ByValTStr string is
        ' padded to SizeConst, and a longer one is written in full; any other string gets a
        ' 2-byte length prefix. Characters go through BinaryWriter's default UTF-8 encoding,
        ' so a non-ASCII character takes more than one byte.
        Dim ms As New MemoryStream
        Dim bw As New BinaryWriter(ms)
        Dim fields() As FieldInfo = struct.GetType().GetFields()
        For Each field As FieldInfo In fields
            Dim fieldType As Type = field.FieldType
            Dim value As Object = field.GetValue(struct)
            If fieldType Is GetType(String) Then
                Dim temp As String = If(value Is Nothing, "", CStr(value))
                Dim marshalAs As MarshalAsAttribute = GetCustomAttribute(Of MarshalAsAttribute)(field)
                If marshalAs IsNot Nothing AndAlso marshalAs.Value = UnmanagedType.ByValTStr Then
                    temp = temp.PadRight(marshalAs.SizeConst)
                Else
                    ' prepend a 2-byte length
                    bw.Write(CShort(temp.Length))
                End If
                bw.Write(temp.ToCharArray())
            Else
                Dim bytes() As Byte = ValueToByteArray(value)
                bw.Write(bytes)
            End If
        Next
        ' this ensures that the buffer is complete when converted to a byte array
        bw.Flush()
        Return ms.ToArray()
    End Function

    ' translate a value to its byte representation
    Private Function ValueToByteArray(Of T)(ByVal value As T, _
                                                    Optional ByVal arrayIsDynamic As Boolean = False, _
                                                    Optional ByVal stringIsFixedLength As Boolean = False) As Byte()
        Dim ms As New MemoryStream
        Dim bw As New BinaryWriter(ms)
        ' note: the value itself can be Nothing
        Dim obj As Object = value
        If value Is Nothing Then
            If GetType(T) Is GetType(String) Then
                obj = ""
            ElseIf GetType(T) Is GetType(Object) Then
                obj = VB6VariantMethods.Empty6
            End If
        End If

        If TypeOf obj Is Boolean Then
            ' A Boolean is stored as a 2-byte Short: -1 for True, 0 for False.
            bw.Write(CShort(obj))
        ElseIf TypeOf obj Is Byte Then
            bw.Write(CByte(obj))
        ElseIf TypeOf obj Is Char Then
            bw.Write(CChar(obj))
        ElseIf TypeOf obj Is Short Then
            bw.Write(CShort(obj))
        ElseIf TypeOf obj Is Integer Then
            bw.Write(CInt(obj))
        ElseIf TypeOf obj Is Long Then
            bw.Write(CLng(obj))
        ElseIf TypeOf obj Is Single Then
            bw.Write(CSng(obj))
        ElseIf TypeOf obj Is Double Then
            bw.Write(CDbl(obj))
        ElseIf TypeOf obj Is Decimal Then
            bw.Write(CDec(obj))
        ElseIf TypeOf obj Is Date Then
            bw.Write(DateToDouble6(CDate6(obj)))
        ElseIf TypeOf obj Is String Then
            ' The 2-byte length prefix limits a variable-length string to 32767 characters; a
            ' longer one makes CShort overflow.
            Dim temp As String = If(obj Is Nothing, "", CStr(obj))
            If Not stringIsFixedLength Then
                ' prepend a 2-byte length
                bw.Write(CShort(temp.Length))
            End If
            bw.Write(temp.ToCharArray())
        ElseIf TypeOf obj Is IVB6FixedString Then
            ' fixed length string (this doesn't prepend the length even in Binary access mode)
            Dim temp As IVB6FixedString = DirectCast(obj, IVB6FixedString)
            bw.Write(temp.Value.ToCharArray())
        ElseIf TypeOf obj Is Object AndAlso GetType(T) IsNot GetType(Object) Then
            ' variant
            ' (write a 4-bytes Integer holding the subtype, followed by its byte representation)
            ' this works only for simple datatypes
            bw.Write(CInt(VB6Methods.VarType6(obj)))
            bw.Write(ValueToByteArray(Of Object)(obj))
        ElseIf TypeOf obj Is VB6Variant Then
            ' variant: write the Value property of the structure
            Dim variantValue As VB6Variant = CType(obj, VB6Variant)
            bw.Write(CInt(variantValue.VarType))
            bw.Write(ValueToByteArray(Of Object)(variantValue.Value))
        ElseIf obj.GetType().IsArray Then
            ' can't write an array
            Throw New ArgumentException("Unable to read or write arrays.")
        Else
            ' invalid UDT
            Throw New ArgumentException("Unable to read/write elements of type " & value.GetType().FullName)
        End If
        ' this ensures that the buffer is complete when converted to a byte array
        bw.Close()
        Return ms.ToArray()
    End Function

    ' fill a structure from its byte representation
    Private Sub ByteArrayToStructure(Of T)(ByRef [struct] As T, ByVal bytes As Byte())
        ' Fields are read in GetFields order, matching StructureToByteArray. A field of any
        ' type not listed, such as Byte or Char, raises ArgumentException.
        Dim ms As New MemoryStream(bytes)
        Dim br As New BinaryReader(ms)
        Dim fields() As FieldInfo = [struct].GetType().GetFields()
        For Each field As FieldInfo In fields
            Dim fieldType As Type = field.FieldType
            ' read value
            Dim value As Object = Nothing
            If fieldType Is GetType(Boolean) Then
                value = br.ReadBoolean()
            ElseIf fieldType Is GetType(Short) Then
                value = br.ReadInt16()
            ElseIf fieldType Is GetType(Integer) Then
                value = br.ReadInt32()
            ElseIf fieldType Is GetType(Long) Then
                value = br.ReadInt64()
            ElseIf fieldType Is GetType(Single) Then
                value = br.ReadSingle()
            ElseIf fieldType Is GetType(Double) Then
                value = br.ReadDouble()
            ElseIf fieldType Is GetType(DateTime) Then
                ' we expect an OADate
                value = DoubleToDate6(br.ReadDouble())
            ElseIf fieldType Is GetType(Decimal) Then
                value = br.ReadDecimal()
            ElseIf fieldType Is GetType(String) Then
                Dim temp As String = FixNullString(value)
                Dim marshalAs As MarshalAsAttribute = GetCustomAttribute(Of MarshalAsAttribute)(field)
                If marshalAs IsNot Nothing AndAlso marshalAs.Value = UnmanagedType.ByValTStr Then
                    temp = temp.PadRight(marshalAs.SizeConst)
                End If
                value = New String(br.ReadChars(temp.Length))
            ElseIf fieldType Is GetType(VB6FixedString) Then
                ' a VB6FixedString
                Dim temp As String = CType(value, VB6FixedString).Value
                value = New String(br.ReadChars(temp.Length))
            Else
                ' can't read an array or VB6Variant or Object
                If fieldType.IsArray OrElse fieldType Is GetType(VB6Variant) OrElse fieldType Is GetType(Object) Then
                    Throw New ArgumentException("Unable to read or write structures containing one or more arrays, VB6Variant, or Object elements")
                Else
                    Throw New ArgumentException("Unable to read or write structures containing elements of type " & fieldType.FullName)
                End If
            End If
            ' store value
            field.SetValue([struct], value)
        Next
    End Sub

    ' read a value from a byte buffer
    Private Sub ByteArrayToValue(Of T)(ByRef value As T, ByVal bytes As Byte(), _
                                                    Optional ByVal arrayIsDynamic As Boolean = False, _
                                                    Optional ByVal stringIsFixedLength As Boolean = False)
        Dim ms As New MemoryStream(bytes)
        Dim br As New BinaryReader(ms)
        Dim obj As Object = value
        If value Is Nothing Then
            If GetType(T) Is GetType(String) Then
                obj = ""
            ElseIf GetType(T) Is GetType(Object) Then
                obj = VB6VariantMethods.Empty6
            End If
        End If

        If TypeOf obj Is Boolean Then
            obj = br.ReadInt16() <> 0
        ElseIf TypeOf obj Is Byte Then
            obj = br.ReadByte()
        ElseIf TypeOf obj Is Char Then
            obj = br.ReadChar()
        ElseIf TypeOf obj Is Short Then
            obj = br.ReadInt16()
        ElseIf TypeOf obj Is Integer Then
            obj = br.ReadInt32()
        ElseIf TypeOf obj Is Long Then
            obj = br.ReadInt64()
        ElseIf TypeOf obj Is Single Then
            obj = br.ReadSingle()
        ElseIf TypeOf obj Is Double Then
            obj = br.ReadDouble()
        ElseIf TypeOf obj Is Decimal Then
            obj = br.ReadDecimal()
        ElseIf TypeOf obj Is Date Then
            ' we expect an OADate
            obj = DoubleToDate6(br.ReadDouble())
        ElseIf TypeOf obj Is String Then
            ' a fixed-length string keeps its current length
            Dim length As Short = CShort(If(obj Is Nothing, "", CStr(obj)).Length)
            ' A variable-length string reads its 2-byte length first. A fixed-length one reads
            ' as many characters as the current value holds.
            If Not stringIsFixedLength Then
                length = br.ReadInt16()
            End If
            obj = New String(br.ReadChars(length))
        ElseIf TypeOf obj Is VB6FixedString Then
            ' a VB6FixedString
            Dim vValue As New VB6FixedString(obj.ToString().Length)
            vValue.Value = New String(br.ReadChars(vValue.Value.Length))
        ElseIf TypeOf obj Is IVB6FixedString Then
            ' custom Structure that implements IVB6FixedString
            Dim vValue As IVB6FixedString = DirectCast(Activator.CreateInstance(GetType(T)), IVB6FixedString)
            vValue.Value = New String(br.ReadChars(vValue.Value.Length))
        ElseIf TypeOf obj Is Object Then
            ' no action
        ElseIf TypeOf obj Is VB6Variant Then
            ' no action
        ElseIf obj.GetType().IsArray Then
            ' can't read an array
            Throw New ArgumentException("Unable to read or write arrays.")
        Else
            ' invalid UDT
            Throw New ArgumentException("Unable to read/write elements of type " & value.GetType().FullName)
        End If
        br.Close()

        value = CType(obj, T)
    End Sub

    ' this temporary UDT supports reading/writing a variable-length string 
    Private Structure StringUDT
        Public value As String
    End Structure

End Module
