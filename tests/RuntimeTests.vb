Imports System.IO

''' <summary>Run-time helpers a ported program calls: dates, math, the Err object, classic file I/O.</summary>
Public Class RuntimeTests

    ' --- Dates and times ---

    <Fact>
    Public Sub DateFunctionsFollowClassicRules()
        ' Adding a month to 31 January has no 31 February to land on, so the day is clamped to the
        ' month's last day, 28 February in the non-leap year 2021.
        Assert.Equal(#2/28/2021#, VB6Helpers.DateAdd("m", 1, #1/31/2021#))
        ' Month 13 rolls over into January of the following year instead of failing.
        Assert.Equal(#1/1/2022#, VB6Helpers.DateSerial(2021, 13, 1))
        ' Day 0 means the day before the 1st, which is the last day of the previous month: 28
        ' February 2021.
        Assert.Equal(#2/28/2021#, VB6Helpers.DateSerial(2021, 3, 0))
        ' The 90 minutes carry into the hour: 1 h + 90 min gives 2:30. Only the time of day is
        ' compared, so whatever date part TimeSerial returns does not matter.
        Assert.Equal(#2:30:00 AM#.TimeOfDay, VB6Helpers.TimeSerial(1, 90, 0).TimeOfDay)
        ' "d" counts the day boundaries crossed: 10 − 1 = 9.
        Assert.Equal(9L, VB6Helpers.DateDiff("d", #1/1/2021#, #1/10/2021#))
        ' "yyyy" counts year boundaries, not elapsed years, so two dates one day apart across New
        ' Year give 1.
        Assert.Equal(1L, VB6Helpers.DateDiff("yyyy", #12/31/2020#, #1/1/2021#))
        ' 4 January 2021 is a Monday, which is day 2 when weeks start on Sunday and day 1 when
        ' they start on Monday.
        Assert.Equal(2, CInt(VB6Helpers.Weekday(#1/4/2021#)))
        Assert.Equal(1, CInt(VB6Helpers.Weekday(#1/4/2021#, FirstDayOfWeek.Monday)))
        ' The quarter is taken from the month: March is in the first quarter.
        Assert.Equal(1, VB6Helpers.DatePart("q", #3/31/2021#))
        ' DateConst reads the ISO text as a date at midnight.
        Assert.Equal(New Date(2021, 3, 15), VB6Helpers.DateConst("2021-03-15"))
        ' A month-name date whose day the month lacks is not a date.
        Assert.False(VB6Helpers.IsDate("Feb 30, 2021"))
    End Sub

    <Fact>
    Public Sub WeekIntervalsHonourFirstDayOfWeek()
        ' Fri 1 Jan 2021 to Sun 10 Jan: "ww" counts week starts passed, "w" whole weeks.
        Assert.Equal(2L, VB6Helpers.DateDiff("ww", #1/1/2021#, #1/10/2021#))
        ' With Monday as the first day, only Mon 4 Jan is a week start inside the span, so the
        ' count drops to 1.
        Assert.Equal(1L, VB6Helpers.DateDiff("ww", #1/1/2021#, #1/10/2021#, FirstDayOfWeek.Monday))
        ' "w" counts whole seven-day blocks: 9 days give 1.
        Assert.Equal(1L, VB6Helpers.DateDiff("w", #1/1/2021#, #1/10/2021#))
        ' Week 1 with Sunday weeks is Fri 1 to Sat 2 Jan, so Sun 3 Jan opens week 2.
        Assert.Equal(2, VB6Helpers.DatePart("ww", #1/3/2021#))
        ' With Monday weeks, week 1 runs Mon 28 Dec to Sun 3 Jan, so 3 Jan is still in week 1.
        Assert.Equal(1, VB6Helpers.DatePart("ww", #1/3/2021#, FirstDayOfWeek.Monday))
    End Sub

    <Fact>
    Public Sub FormatOfDatesAndTimer()
        Dim d As Date = #1/4/2021 2:05:09 PM#
        ' "mm" right after "yyyy-" is the month (01), while "nn" is always minutes.
        Assert.Equal("2021-01-04 14:05:09", VB6Helpers.Format(d, "yyyy-mm-dd hh:nn:ss"))
        ' "mm" straight after "hh" is read as minutes, not month, giving 14:05.
        Assert.Equal("14:05", VB6Helpers.Format(d, "hh:mm"))
        ' "h" with AM/PM gives an unpadded 12-hour clock: 14 h becomes 2 PM.
        Assert.Equal("2:05 PM", VB6Helpers.Format(d, "h:mm AM/PM"))
        ' q is the quarter (1), w the weekday with Sunday as day 1 (Monday is 2), y the day of the
        ' year (4).
        Assert.Equal("1 2 4", VB6Helpers.Format(d, "q w y"))
        ' A string argument is read as a date first; the backslash makes the slash literal rather
        ' than a date separator.
        Assert.Equal("01/04/21", VB6Helpers.Format("2021-01-04", "mm\/dd\/yy"))
        Dim t As Single = VB6Helpers.Timer
        ' Timer is seconds since midnight as a Single; the two-second margin absorbs Single
        ' rounding and the time between the two reads.
        Assert.InRange(CDbl(t), Now.TimeOfDay.TotalSeconds - 2, Now.TimeOfDay.TotalSeconds + 2)
    End Sub

    ' --- Math ---

    <Fact>
    Public Sub MathFunctions()
        ' Int rounds toward negative infinity, so −2.5 becomes −3.
        Assert.Equal(-3.0, VB6Helpers.Int(-2.5))
        ' Fix truncates toward zero, so −2.5 becomes −2.
        Assert.Equal(-2, VB6Helpers.Fix(-2.5))
        Assert.Equal(2.0, VB6Helpers.Int(2.7))
        Assert.Equal("FF", VB6Helpers.Hex(255))
        ' A negative Integer is shown as its 32-bit two's-complement pattern.
        Assert.Equal("FFFFFFFF", VB6Helpers.Hex(-1))
        ' 8 in base 8 is written 10.
        Assert.Equal("10", VB6Helpers.Oct(8))
        ' First-period double-declining depreciation is cost × 2 / life = 1000 × 2 / 5 = 400,
        ' compared to 6 decimal places.
        Assert.Equal(400.0, VB6Helpers.DDB(1000, 100, 5, 1), 6)
    End Sub

    <Fact>
    Public Sub RoundIsBankersRounding()
        ' A value exactly halfway goes to the even neighbour: 2.5 → 2, 3.5 → 4, −2.5 → −2.
        Assert.Equal(2.0, VB6Helpers.Round(2.5))
        Assert.Equal(4.0, VB6Helpers.Round(3.5))
        Assert.Equal(-2.0, VB6Helpers.Round(-2.5))
        ' 0.125 lies halfway between 0.12 and 0.13, and the even last digit wins.
        Assert.Equal(0.12, VB6Helpers.Round(0.125, 2))
        ' The Decimal overload rounds halves to even as well.
        Assert.Equal(2D, VB6Helpers.Round(2.5D))
    End Sub

    <Fact>
    Public Sub ValReadsLeadingNumber()
        ' The &H prefix reads hexadecimal: 10 → 16.
        Assert.Equal(16.0, VB6Helpers.Val("&H10"))
        ' The &O prefix reads octal: 17 → 15.
        Assert.Equal(15.0, VB6Helpers.Val("&O17"))
        ' Reading stops at the first character that cannot continue a number.
        Assert.Equal(12.5, VB6Helpers.Val("12.5kg"))
        ' Blanks between digits are skipped, so the digits join up as 123.
        Assert.Equal(123.0, VB6Helpers.Val(" 1 2 3"))
        Assert.Equal(1000.0, VB6Helpers.Val("1e3"))
        ' Text with no leading number gives 0 rather than an error.
        Assert.Equal(0.0, VB6Helpers.Val("abc"))
    End Sub

    <Fact>
    Public Sub RndRepeatsForNegativeSeedAndZero()
        ' A negative argument reseeds with that value and returns the first number of the new
        ' sequence.
        Dim a As Single = VB6Helpers.Rnd(-1)
        Dim b As Single = VB6Helpers.Rnd()
        ' Rnd(0) repeats the most recently generated number, which is b.
        Assert.Equal(b, VB6Helpers.Rnd(0))
        ' Reseeding with the same −1 restarts the same sequence, so a and then b come back.
        Assert.Equal(a, VB6Helpers.Rnd(-1))
        Assert.Equal(b, VB6Helpers.Rnd())
        VB6Helpers.Randomize()
        Dim r As Single = VB6Helpers.Rnd()
        ' 0.99999994 is the largest Single below 1, so this checks the half-open range [0, 1).
        ' After Randomize only the range can be checked.
        Assert.InRange(r, 0.0F, 0.99999994F)
    End Sub

    ' --- Errors ---

    <Fact>
    Public Sub ErrRaiseSetsNumberSourceDescriptionAndClear()
        ' Record.Exception catches the throw instead of failing the test, so the Err fields that
        ' Raise filled can be read afterwards.
        Dim ex As Exception = Record.Exception(Sub() VB6Error.Raise(vbObjectError + 513, "MyApp", "Custom failure"))
        Assert.NotNull(ex)
        Assert.Equal(vbObjectError + 513, VB6Error.Number)
        Assert.Equal("MyApp", VB6Error.Source)
        Assert.Equal("Custom failure", VB6Error.Description)
        VB6Error.Clear()
        ' Clearing through VB6Error also empties what VB6Helpers.Err reports, so both read the
        ' same error state.
        Assert.Equal(0, VB6Helpers.Err.Number)
        Assert.Equal("", VB6Helpers.Err.Description)
        ' StartsWith allows the message to carry text after the standard wording.
        Assert.StartsWith("File not found", VB6Helpers.ErrorToString(53))
        ' GetException fills Err from the number alone when no exception is passed.
        VB6Error.GetException(Nothing, 11)
        Assert.Equal("Division by zero", VB6Helpers.Err.Description)
        ' Leaves no recorded error for the next test.
        VB6Helpers.ClearError()
    End Sub

    <Fact>
    Public Sub DotNetExceptionsMapToClassicNumbers()
        ' A fresh GUID name makes sure the file does not exist.
        Dim missing As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".none")
        ' IgnoreError runs the action, turns the .NET exception into a classic error number in
        ' Err, and does not rethrow.
        VB6Helpers.IgnoreError(Sub() File.OpenRead(missing).Dispose())
        Assert.Equal(53, VB6Helpers.Err.Number)
        ' The zero is kept in a variable because dividing by the literal 0 is rejected at compile
        ' time.
        Dim zero As Integer = 0
        VB6Helpers.IgnoreError(Sub() Console.Write(1 \ zero))
        Assert.Equal(11, VB6Helpers.Err.Number)
        ' Clearing here keeps the next check from passing on the stale 11.
        VB6Helpers.ClearError()
        ' Div raises 11 where plain floating-point division would give Infinity.
        VB6Helpers.IgnoreError(Sub() VB6Helpers.Div(1.0, 0.0))
        Assert.Equal(11, VB6Helpers.Err.Number)
        ' 0/0 would give NaN; Div raises the classic overflow number 6 instead.
        VB6Helpers.IgnoreError(Sub() VB6Helpers.Div(0.0, 0.0))
        Assert.Equal(6, VB6Helpers.Err.Number)
        VB6Helpers.ClearError()
        Assert.Equal(0, VB6Helpers.Err.Number)
    End Sub

    <Fact>
    Public Sub DivOfObjectsRaisesDivisionByZeroNotTypeMismatch()
        ' Object operands are unboxed to numbers first, so 5/0 reports 11 and 0/0 reports 6. Only
        ' a non-numeric operand yields 13.
        Assert.Equal(11, ErrNumber(Sub() VB6Helpers.Div(CObj(5), CObj(0))))
        Assert.Equal(6, ErrNumber(Sub() VB6Helpers.Div(CObj(0), CObj(0))))
        Assert.Equal(13, ErrNumber(Sub() VB6Helpers.Div(CObj("x"), CObj(1))))
        VB6Helpers.ClearError()
    End Sub

    <Fact>
    Public Sub IgnoreErrorKeepsRaisedNumberAndSource()
        ' An error raised through Err.Raise keeps its own number and source rather than being
        ' mapped from the exception type.
        VB6Helpers.IgnoreError(Sub() Err.Raise(vbObjectError + 7, "Orders", "x"))
        Assert.Equal(vbObjectError + 7, VB6Helpers.Err.Number)
        Assert.Equal("Orders", VB6Helpers.Err.Source)
        ' 52 and 380 are passed on unchanged as raised.
        VB6Helpers.IgnoreError(Sub() Err.Raise(52))
        Assert.Equal(52, VB6Helpers.Err.Number)
        VB6Helpers.IgnoreError(Sub() Err.Raise(380))
        Assert.Equal(380, VB6Helpers.Err.Number)
        VB6Helpers.ClearError()
        ' An action that does not fail leaves Source empty after ClearError.
        VB6Helpers.IgnoreError(Sub() Console.Write(""))
        Assert.Equal("", VB6Helpers.Err.Source)
    End Sub

    <Fact>
    Public Sub ReturnWithoutGoSubIsError3()
        ' An empty GoSub return stack has no label to pop, so error 3 is raised.
        Assert.Equal(3, ErrNumber(Sub() VB6Helpers.GetReturnLabel(New Stack(Of Integer))))
        VB6Helpers.ClearError()
    End Sub

    <Fact>
    Public Sub OnErrorResumeNextIsOnByDefaultOnEveryThread()
        ' Read here first, then on a thread that has not used it yet.
        Dim mine As Boolean = VB6Helpers.OnErrorResumeNext
        Dim other As Boolean
        ' The lambda writes the captured variable; Join makes the write visible before the assert
        ' reads it.
        Dim t As New Threading.Thread(Sub() other = VB6Helpers.OnErrorResumeNext)
        t.Start()
        t.Join()
        Assert.True(other)
    End Sub

    ' --- Classic file I/O ---

    Private Shared Function NewTempFolder() As String
        ' A GUID-named folder keeps each test's files apart and lets the Finally block delete the
        ' whole folder.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "rt" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    <Fact>
    Public Sub SequentialPrintWriteInputRoundTrip()
        Dim dir As String = NewTempFolder()
        Try
            Dim file As String = Path.Combine(dir, "seq.txt")
            ' FreeFile hands out an unused channel number, and once n is open it hands out a
            ' different one.
            Dim n As Integer = VB6Helpers.FreeFile()
            VB6Helpers.FileOpen(n, file, OpenMode.Output)
            Assert.NotEqual(n, CInt(VB6Helpers.FreeFile()))
            VB6Helpers.FilePrintLine(n, "Hello world")
            ' Write quotes strings (keeping commas and edge spaces inside the quotes), writes
            ' Booleans as #TRUE#, and separates fields with commas, as checked below.
            VB6Helpers.FileWriteLine(n, "a,b", 42, True, " padded ")
            VB6Helpers.FileClose(n)
            Dim lines() As String = IO.File.ReadAllLines(file)
            Assert.Equal("Hello world", lines(0))
            Assert.Equal("""a,b"",42,#TRUE#,"" padded """, lines(1))

            ' After FileClose the same channel number can be opened again.
            VB6Helpers.FileOpen(n, file, OpenMode.Input)
            ' LineInput returns the whole line without splitting at commas.
            Assert.Equal("Hello world", VB6Helpers.FileLineInput(n))
            Dim s As String = Nothing, i As Integer, b As Boolean
            ' Each Input reads one comma-separated field, converted to the target variable's type;
            ' the quotes keep "a,b" as a single field.
            VB6Helpers.FileInput(n, s)
            VB6Helpers.FileInput(n, i)
            VB6Helpers.FileInput(n, b)
            Assert.Equal("a,b", s)
            Assert.Equal(42, i)
            Assert.True(b)
            ' A field is still unread, so EOF stays False until the last one is taken.
            Assert.False(VB6Helpers.EOF(n))
            VB6Helpers.FileInput(n, s)
            Assert.Equal(" padded ", s)
            Assert.True(VB6Helpers.EOF(n))
            ' LOF is the file length in bytes.
            Assert.Equal(IO.File.ReadAllBytes(file).Length, VB6Helpers.LOF(n))
            VB6Helpers.FileClose(n)
            ' A closed channel is error 52, reopening an open one 55.
            Dim num As Integer
            Try
                ' The call throws, and Err.Number is read in the Catch block because the error
                ' number is set before the throw.
                VB6Helpers.EOF(n)
            Catch
                num = VB6Helpers.Err.Number
            End Try
            Assert.Equal(52, num)
            VB6Helpers.FileOpen(n, file, OpenMode.Input)
            Try
                ' A second FileOpen on a channel that is already open fails while the first stays
                ' open.
                VB6Helpers.FileOpen(n, file, OpenMode.Input)
            Catch
                num = VB6Helpers.Err.Number
            End Try
            Assert.Equal(55, num)
        Finally
            ' FileClose with no argument closes every open channel, so the folder can be deleted
            ' even when an assert failed midway.
            VB6Helpers.FileClose()
            VB6Helpers.ClearError()
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub InputOfANumberWorksOnAnotherThread()
        Dim dir As String = NewTempFolder()
        Try
            Dim file As String = Path.Combine(dir, "num.txt")
            IO.File.WriteAllText(file, "12.5kg" & vbCrLf)
            ' This call runs on the test thread first, so the worker below starts from helper
            ' state it has not used yet.
            VB6Helpers.FreeFile()
            Dim d As Double, failure As Exception = Nothing
            Dim t As New Threading.Thread(Sub()
                                              Try
                                                  Dim n As Integer = VB6Helpers.FreeFile()
                                                  VB6Helpers.FileOpen(n, file, OpenMode.Input)
                                                  ' Input into a Double takes the field's leading
                                                  ' number, as Val does: "12.5kg" gives 12.5.
                                                  VB6Helpers.FileInput(n, d)
                                                  VB6Helpers.FileClose(n)
                                              Catch ex As Exception
                                                  ' The exception is captured so that the test thread,
                                                  ' not the worker, reports it.
                                                  failure = ex
                                              End Try
                                          End Sub)
            t.Start()
            t.Join()
            Assert.Null(failure)
            Assert.Equal(12.5, d)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub RandomAndBinaryGetPut()
        Dim dir As String = NewTempFolder()
        Try
            Dim file As String = Path.Combine(dir, "rec.dat")
            Dim n As Integer = VB6Helpers.FreeFile()
            ' With 8-byte records, record k starts at byte (k − 1) × 8.
            VB6Helpers.FileOpen(n, file, OpenMode.Random, RecordLength:=8)
            Dim rec As New VB6FixedString(8)
            rec.Value = "second"
            ' Writing record 2 before record 1 extends the file over the unwritten first record.
            VB6Helpers.FilePut(n, rec, 2)
            rec.Value = "first"
            VB6Helpers.FilePut(n, rec, 1)
            ' Two 8-byte records make 16 bytes.
            Assert.Equal(16, VB6Helpers.LOF(n))
            Dim back As New VB6FixedString(8)
            VB6Helpers.FileGet(n, back, 2)
            ' A fixed-length string is padded with spaces to its width: "second" plus 2 spaces.
            Assert.Equal("second  ", back.Value)
            ' After reading record 2, the next record position is 3.
            Assert.Equal(3, VB6Helpers.FileSeek(n))
            VB6Helpers.FileGet(n, back, 1)
            Assert.Equal("first   ", back.Value)
            ' Loc gives the number of the record last read or written: 1.
            Assert.Equal(1, VB6Helpers.Loc(n))
            ' A variable-length string in a record carries a 2-byte length.
            VB6Helpers.FilePut(n, "abc", 3)
            Dim s As String = ""
            VB6Helpers.FileGet(n, s, 3)
            Assert.Equal("abc", s)
            VB6Helpers.FileClose(n)
            ' Record 3 starts at byte 16; its first bytes are the length (3, 0) and then the three
            ' characters.
            Assert.Equal({3, 0, 97, 98, 99}, IO.File.ReadAllBytes(file).Skip(16).Take(5).Select(Function(x) CInt(x)).ToArray())

            ' Binary: strings as they are; EOF turns True only after a Get failed.
            VB6Helpers.FileOpen(n, file, OpenMode.Binary)
            ' The file is 21 bytes (16 + 5). Seeking to 20 and writing "xy" overwrites bytes 20
            ' and 21 without a length prefix, so the length stays 21.
            VB6Helpers.FileSeek(n, VB6Helpers.LOF(n) - 1)
            VB6Helpers.FilePut(n, "xy")
            VB6Helpers.FileSeek(n, VB6Helpers.LOF(n) - 1)
            Dim count As Integer, c As Byte
            ' From byte 20, two Gets read x and y, and a third fails past the end and sets EOF, so
            ' the loop runs 3 times. The limit of 9 stops a runaway loop.
            Do While Not VB6Helpers.EOF(n) AndAlso count < 9
                VB6Helpers.FileGet(n, c)
                count += 1
            Loop
            Assert.Equal(3, count)
            s = "  "
            ' Get of a string reads as many bytes as the string already holds: two spaces, so two
            ' characters.
            VB6Helpers.FileGet(n, s, VB6Helpers.LOF(n) - 1)
            Assert.Equal("xy", s)
            VB6Helpers.FileClose(n)
        Finally
            VB6Helpers.FileClose()
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub DirectoryAndFileStatements()
        Dim dir As String = NewTempFolder()
        Dim oldDir As String = Directory.GetCurrentDirectory()
        Try
            IO.File.WriteAllText(Path.Combine(dir, "a.txt"), "12345")
            IO.File.WriteAllText(Path.Combine(dir, "b.txt"), "x")
            IO.File.WriteAllText(Path.Combine(dir, "c.log"), "y")
            Dim found As New List(Of String)
            ' Dir with a pattern returns the bare name of the first match; Dir() with no argument
            ' continues that search and returns "" when no match is left.
            Dim name As String = VB6Helpers.Dir(Path.Combine(dir, "*.txt"))
            While name <> ""
                found.Add(name)
                name = VB6Helpers.Dir()
            End While
            ' Sorted because the order of matches is not fixed.
            found.Sort()
            Assert.Equal({"a.txt", "b.txt"}, found.ToArray())
            Assert.Equal("", VB6Helpers.Dir(Path.Combine(dir, "*.none")))

            Dim a As String = Path.Combine(dir, "a.txt")
            Assert.Equal(5L, VB6Helpers.FileLen(a))
            ' FileDateTime gives a file's last write time but a folder's creation time.
            Assert.Equal(IO.File.GetLastWriteTime(a), VB6Helpers.FileDateTime(a))
            Assert.Equal(Directory.GetCreationTime(dir), VB6Helpers.FileDateTime(dir))
            VB6Helpers.SetAttr(a, FileAttribute.ReadOnly)
            Assert.True((VB6Helpers.GetAttr(a) And FileAttribute.ReadOnly) <> 0)
            ' Normal clears the read-only flag set above.
            VB6Helpers.SetAttr(a, FileAttribute.Normal)

            VB6Helpers.Rename(a, Path.Combine(dir, "d.txt"))
            Assert.True(IO.File.Exists(Path.Combine(dir, "d.txt")))
            ' The old name no longer exists after the rename, so the second rename reports 53.
            VB6Helpers.IgnoreError(Sub() VB6Helpers.Rename(a, Path.Combine(dir, "e.txt")))
            Assert.Equal(53, VB6Helpers.Err.Number)
            ' Kill accepts wildcards.
            VB6Helpers.Kill(Path.Combine(dir, "*.log"))
            Assert.False(IO.File.Exists(Path.Combine(dir, "c.log")))

            Dim sub1 As String = Path.Combine(dir, "sub")
            VB6Helpers.MkDir(sub1)
            VB6Helpers.ChDir(sub1)
            Assert.Equal(Path.GetFullPath(sub1), Directory.GetCurrentDirectory())
            ' Moves out of sub before removing it.
            VB6Helpers.ChDir(dir)
            VB6Helpers.RmDir(sub1)
            Assert.False(Directory.Exists(sub1))
        Finally
            VB6Helpers.ClearError()
            ' The current directory belongs to the whole process, so it is restored for later
            ' tests.
            Directory.SetCurrentDirectory(oldDir)
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
