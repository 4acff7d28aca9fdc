' Wraps a file as a VB6-style Scripting.TextStream. CreateTextFile, OpenTextFile or
' OpenAsTextStream must run first: each opens a FileStream and then builds either a reader or a
' writer over it, never both, depending on the mode. Read members pull text through the
' StreamReader and append all of it to _buffer, and Line and Column are recomputed from that text
' on each access. Write members go through an auto-flushed StreamWriter. Read and write members
' raise VB6 error 54 when the matching reader or writer is absent, but the properties use the
' reader directly.
#Region "Imports"

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports VBLibrary.Scripting

#End Region

<VB6Object("Scripting.TextStream")> _
Public Class VB6TextStream
    Implements IDisposable
    
    ''' <summary>
    ''' Holds every character read so far, with ReadLine adding back a newline. It is never cleared,
    ''' and only Line and Column use it.
    ''' </summary>
    Private ReadOnly _buffer As New StringBuilder
    Private _disposedValue As Boolean
    Private _streamReader As StreamReader
    Private _streamWriter As StreamWriter
    Private _fileStream As FileStream

    ''' <summary>
    ''' Releases all resources used by this object.
    ''' </summary>
    ''' <filterpriority>1</filterpriority>
    Public Sub Close()
        _fileStream.Close()
    End Sub

    ''' <summary>
    ''' Only ForReading gets a reader. ForWriting and ForAppending both get a writer over the same
    ''' FileStream.
    ''' </summary>
    Private Sub CreateStreamReaderAndWriter(ByVal ioMode As IOMode, Optional ByVal unicode As Boolean = False)

        ' Unicode selects UTF-16. Otherwise the system's default ANSI code page is used; where
        ' that is UTF-8 (Mono), it is written without a byte-order mark.
        Dim enc As Encoding = If(unicode, Encoding.Unicode, If(Encoding.Default.CodePage = 65001, New UTF8Encoding(False), Encoding.Default))

        If ioMode = IOMode.ForReading Then

            _streamReader = New StreamReader(_fileStream, enc)

        Else

            _streamWriter = New StreamWriter(_fileStream, enc)
            ' With AutoFlush, text reaches the FileStream on every Write, before Close shuts the
            ' FileStream directly.
            _streamWriter.AutoFlush = True

        End If

    End Sub

    Friend Sub CreateTextFile(ByVal fileName As String,
                              Optional ByVal overwrite As Boolean = True,
                              Optional ByVal unicode As Boolean = False)

        If File.Exists(fileName) Then

            If overwrite Then
                FsoHelpers.DeleteFile(fileName, True)
            Else
                VB6Errors.FileAlreadyExists(Nothing)
            End If

        End If

        _fileStream = File.Open(fileName, FileMode.CreateNew, FileAccess.Write, FileShare.None)

        CreateStreamReaderAndWriter(IOMode.ForWriting, unicode)

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' The flag makes repeated Dispose calls run Close only once.
        If Not Me._disposedValue Then

            Me.Close()

        End If

        Me._disposedValue = True

    End Sub

    ''' <summary>
    ''' Both appending and writing need write access. Any other mode returns Nothing, the enum's
    ''' default value.
    ''' </summary>
    Private Function IOMode2FileAccess(ByVal mode As IOMode) As System.IO.FileAccess

        Select Case mode

            Case IOMode.ForReading
                Return FileAccess.Read

            Case IOMode.ForAppending
                Return FileAccess.Write

            Case IOMode.ForWriting
                Return FileAccess.Write

            Case Else
                Return Nothing

        End Select

    End Function

    ''' <summary>
    ''' Without create, ForWriting maps to Truncate, which needs an existing file. With create, it
    ''' maps to Create. ForReading with create maps to OpenOrCreate. ForAppending always maps to
    ''' Append, which creates a missing file.
    ''' </summary>
    Private Function IOMode2FileMode(ByVal mode As IOMode, ByVal create As Boolean) As FileMode

        Select Case mode

            Case IOMode.ForReading
                Return If(create, FileMode.OpenOrCreate, FileMode.Open)

            Case IOMode.ForWriting
                Return If(create, FileMode.Create, FileMode.Truncate)

            Case IOMode.ForAppending
                Return FileMode.Append

            Case Else
                Return Nothing

        End Select

    End Function

    ''' <summary>
    ''' Readers let other processes read the file at the same time, while writers hold it
    ''' exclusively.
    ''' </summary>
    Private Function IOMode2FileShare(ByVal mode As IOMode) As System.IO.FileShare

        If mode = IOMode.ForReading Then
            Return FileShare.Read
        Else
            Return FileShare.None
        End If

    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6TextStream) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6TextStream
        Return VB6Variant.ConvertToType(Of VB6TextStream)(var)
    End Operator

    ''' <summary>
    ''' Passes create as False and checks nothing first, so a missing file surfaces as File.Open's
    ''' own exception. Only TriState.True selects UTF-16.
    ''' </summary>
    Friend Sub OpenAsTextStream(ByVal fileName As String,
                                Optional ByVal ioMode As IOMode = IOMode.ForReading,
                                Optional ByVal format As TriState = TriState.False)
        ' Opens a specified file for reading, writing or appending.

        _fileStream = File.Open(fileName, IOMode2FileMode(ioMode, False), IOMode2FileAccess(ioMode), IOMode2FileShare(ioMode))

        CreateStreamReaderAndWriter(ioMode, format = TriState.True)
        

    End Sub

    ''' <summary>
    ''' The existence check runs only when create is False, so a missing file gets the VB6
    ''' file-not-found error before File.Open is reached.
    ''' </summary>
    Friend Sub OpenTextFile(ByVal fileName As String,
                            Optional ByVal ioMode As IOMode = IOMode.ForReading,
                            Optional ByVal create As Boolean = False,
                            Optional ByVal format As TriState = TriState.False)
        ' Opens a specified file for reading, writing or appending.

        If Not create AndAlso Not File.Exists(fileName) Then VB6Errors.FileNotFound(Nothing)

        Dim mode As FileMode = IOMode2FileMode(ioMode, create), access As FileAccess = IOMode2FileAccess(ioMode), share As FileShare = IOMode2FileShare(ioMode)
        _fileStream = File.Open(fileName, mode, access, share)

        CreateStreamReaderAndWriter(ioMode, format = TriState.True)

    End Sub

    ''' <summary>
    ''' Returns up to characters chars and fewer near the end. Example: asking for 10 with 4 left
    ''' yields a 4-char string. Asking for 0 yields an empty string.
    ''' </summary>
    Public Function Read(ByVal characters As Integer) As String

        If _streamReader Is Nothing Then
            Err.Raise(54)
        End If

        Dim buffer(characters - 1) As Char
        Dim count As Integer = _streamReader.Read(buffer, 0, characters)

        Dim result As String = New String(buffer, 0, count)
        _buffer.Append(result)

        Return result

    End Function

    Public Function ReadAll() As String

        If _streamReader Is Nothing Then
            Err.Raise(54)
        End If

        Dim result As String = _streamReader.ReadToEnd
        _buffer.Append(result)

        Return result

    End Function

    Public Function ReadLine() As String

        If _streamReader Is Nothing Then
            Err.Raise(54)
        End If

        Dim result As String = _streamReader.ReadLine
        ' StreamReader.ReadLine drops the line terminator, so Environment.NewLine is re-added to
        ' keep Line and Column counting. At end of stream the result is Nothing, and only the
        ' newline is appended.
        _buffer.Append(result & Environment.NewLine)

        Return result

    End Function

    ''' <summary>
    ''' Skipping goes through Read, so skipped text still moves Line and Column.
    ''' </summary>
    Public Sub Skip(ByVal characters As Integer)
        Read(characters)
    End Sub

    Public Sub SkipLine()
        ReadLine()
    End Sub

    Public Sub Write(ByVal text As String)

        If _streamWriter Is Nothing Then
            Err.Raise(54)
        End If

        _streamWriter.Write(text)

    End Sub

    Public Sub WriteBlankLines(ByVal lines As Integer)

        If _streamWriter Is Nothing Then
            Err.Raise(54)
        End If

        ' A count of zero or less writes nothing.
        For i As Integer = 1 To lines
            WriteLine("")
        Next

    End Sub

    Public Sub WriteLine(Optional ByVal text As String = "")

        If _streamWriter Is Nothing Then
            Err.Raise(54)
        End If

        _streamWriter.WriteLine(text)

    End Sub

#Region "Properties"

    Public ReadOnly Property AtEndOfLine As Boolean
        Get
            ' A carriage return or line feed ends the line, and so does the end of the stream
            ' (Peek returns -1).
            Return _streamReader.Peek = 13 OrElse _streamReader.Peek = 10 OrElse _streamReader.Peek = -1
        End Get
    End Property

    Public ReadOnly Property AtEndOfStream As Boolean
        Get
            Return _streamReader.EndOfStream
        End Get
    End Property

    Public ReadOnly Property Column As Integer
        Get
            ' Takes the text after the last newline in everything read. Example: buffer "ab" &
            ' NewLine & "cd" gives the last piece "cd", and Column is 3.
            Dim lastLine As String = Regex.Split(_buffer.ToString, Environment.NewLine)(Regex.Split(_buffer.ToString, Environment.NewLine).Length - 1)
            Return lastLine.Trim((Char.ConvertFromUtf32(10) & Char.ConvertFromUtf32(10)).ToCharArray).Length + 1
        End Get
    End Property

    Public ReadOnly Property Line As Integer
        Get
            ' Counts newlines read plus one. Example: two ReadLine calls returning "a" and "b"
            ' leave "a", "b" and an empty piece, so Line is 3.
            Return Regex.Split(_buffer.ToString, Environment.NewLine).Length
        End Get
    End Property

#End Region

End Class
