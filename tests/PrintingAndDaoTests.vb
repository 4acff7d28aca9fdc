Imports System.IO
Imports DT = VBLibrary.DAOEnums.DataTypeEnum

''' <summary>
''' Tests for the printer emulation and the DAO database layer. The printer tests follow CurrentX,
''' CurrentY and Page through drawing, paging and scale changes. They confirm that EndDoc submits a
''' job by comparing the CupsJobs count before and after. The PrintForm test sends output to the
''' VBLibraryFile queue, waits for the queue to drain, and has Ghostscript measure the ink. The DAO
''' tests share NewDatabase, which builds a fresh People table with three rows, and Names, which
''' walks a recordset into a "Name;" string.
''' </summary>
Public Class PrintingAndDaoTests

    <Fact>
    Public Sub PrinterDrawsPagesAndPrintsToTheDefaultPrinter()
        Dim prn = VB6Helpers.Printer
        Assert.Equal("VBLibraryTest", prn.DeviceName)
        Dim jobs = CupsJobs()
        prn.CurrentX = 1440 : prn.CurrentY = 720
        prn.Print("Hello")
        ' Print without a line break advances CurrentX by the text's width from 1440 and leaves
        ' CurrentY where it was.
        Assert.Equal(1440 + prn.TextWidth("Hello"), prn.CurrentX, 1)
        prn.PrintLine(" world")
        ' PrintLine returns CurrentX to 0 and moves CurrentY down one text height, so it ends at
        ' 720 plus TextHeight.
        Assert.Equal(0, prn.CurrentX, 1)
        Assert.Equal(720 + prn.TextHeight("Hello"), prn.CurrentY, 1)
        prn.Line(VBRUN.GraphicsOptions.None, 0, 2000, 2880, 2000)
        ' With Step the coordinates are relative to the current point, which the previous Line
        ' left at (2880, 2000), so the box ends at (2980, 2100).
        prn.Line(VBRUN.GraphicsOptions.Step Or VBRUN.GraphicsOptions.Box, 100, 100)
        Assert.Equal(2980, prn.CurrentX, 1)
        Assert.Equal(2100, prn.CurrentY, 1)
        prn.Circle(VBRUN.GraphicsOptions.None, 3000, 4000, 500)
        ' Circle leaves the current point at its centre.
        Assert.Equal(3000, prn.CurrentX, 1)
        Assert.Equal(1, prn.Page)
        prn.NewPage()
        Assert.Equal(2, prn.Page)
        Assert.Equal(0, prn.CurrentY, 1)
        prn.PrintLine("Page two")
        prn.EndDoc()
        ' After EndDoc the page number is back to 1 and exactly one job has been queued.
        Assert.Equal(1, prn.Page)
        Assert.Equal(jobs + 1, CupsJobs())
    End Sub

    <Fact>
    Public Sub PrintersCollectionListsInstalledPrinters()
        Dim printers = VB6Helpers.Printers
        Assert.True(printers.Count >= 1)
        Dim test = printers("VBLibraryTest")
        Assert.Equal("VBLibraryTest", test.DeviceName)
        Assert.Contains(test, printers)
        ' Assigning Printer replaces the program's printer, and Assert.Same checks that the same
        ' object comes back.
        VB6Helpers.Printer = test
        Assert.Same(test, VB6Helpers.Printer)
    End Sub

    <Fact>
    Public Sub PrinterScaleModesConvertBetweenUnits()
        Dim prn As New VB6Printer()
        Assert.Equal(1S, prn.ScaleMode)
        Dim widthTwips = prn.ScaleWidth
        prn.CurrentX = 2880
        ' Switching to inches converts the position, so 2880 twips becomes 2.
        prn.ScaleMode = 5 ' inches: the position stays on the page
        Assert.Equal(2, prn.CurrentX, 3)
        Assert.Equal(widthTwips / 1440, prn.ScaleWidth, 3)
        ' A width measured in inches times 1440 must equal the twips width from a fresh printer.
        Assert.Equal(prn.TextWidth("Sample") * 1440, (New VB6Printer()).TextWidth("Sample"), 1)
        ' ScaleX(value, from, to) here gives 1 inch = 1440 twips and 1440 twips = 25.4 mm.
        Assert.Equal(1440, prn.ScaleX(1, 5, 1), 2)
        Assert.Equal(25.4, prn.ScaleX(1440, 1, 6), 2)
        ' Without units the source is himetric and the target is the current mode, so 2540
        ' himetric is 1 inch.
        Assert.Equal(1, prn.ScaleY(2540), 3) ' himetric by default, to the current mode
        ' Scale with coordinates switches to user mode 0 with a width of 100, so x = 50 is halfway
        ' across and converts back to half the twips width.
        prn.Scale(0, 0, 100, 50)
        Assert.Equal(0S, prn.ScaleMode)
        Assert.Equal(100, prn.ScaleWidth, 3)
        prn.CurrentX = 50
        prn.ScaleMode = 1
        Assert.Equal(widthTwips / 2, prn.CurrentX, 0)
        prn.Scale()
        Assert.Equal(1S, prn.ScaleMode)
        ' Text containing vbCrLf is measured as two lines.
        Assert.Equal(2 * prn.TextHeight("A"), prn.TextHeight("A" & vbCrLf & "B"), 2)
        Assert.Equal(380, ErrNumber(Sub() prn.ScaleMode = 9))
        Assert.Equal(380, ErrNumber(Sub() prn.Scale(0, 0, 0, 10)))
        ' A source unit of 0 raises 5 here, while the invalid settings above raise 380.
        Assert.Equal(5, ErrNumber(Sub() prn.ScaleX(1, 0, 1)))
        Assert.Equal(380, ErrNumber(Sub() prn.Orientation = 3))
        Dim w = prn.Width, h = prn.Height
        ' Orientation 2 swaps Width and Height.
        prn.Orientation = 2
        Assert.Equal(h, prn.Width)
        Assert.Equal(w, prn.Height)
    End Sub

    <Fact>
    Public Sub KillDocDiscardsThePagesAndEndDocWithoutDrawingPrintsNothing()
        Dim prn As New VB6Printer()
        Dim jobs = CupsJobs()
        ' EndDoc with nothing drawn sends no job, which the check at the end relies on.
        prn.EndDoc()
        prn.PrintLine("first")
        prn.NewPage()
        prn.NewPage()
        Assert.Equal(3, prn.Page)
        prn.CurrentX = 500
        ' KillDoc throws away all three pages, so Page returns to 1, CurrentX to 0, and the
        ' following EndDoc queues nothing.
        prn.KillDoc()
        Assert.Equal(1, prn.Page)
        Assert.Equal(0, prn.CurrentX, 1)
        prn.EndDoc()
        Assert.Equal(jobs, CupsJobs())
    End Sub

    <Fact>
    Public Sub PrinterTabWithoutColumnMovesToTheNextPrintZone()
        Dim prn As New VB6Printer()
        prn.Print("ab", VB6Helpers.TAB(), "cd")
        ' TAB without a column moves to the next print zone, which is 14 widths of "0" because
        ' "ab" is shorter than that, and "cd" is printed from there.
        Assert.Equal(14 * prn.TextWidth("0") + prn.TextWidth("cd"), prn.CurrentX, 1)
        Assert.Equal(0, prn.CurrentY, 1)
        prn.KillDoc()
    End Sub

    <Fact>
    Public Sub PrintFormPrintsTheFormOnTheProgramsPrinter()
        ' VBLibraryFile (see .ci/run) writes its jobs to a file; Ghostscript measures the ink on its page.
        Dim saved = VB6Helpers.Printer, out = "/tmp/VBLibraryFile.ps"
        ' Starts the command without the shell and returns everything it wrote to standard output.
        Dim run = Function(cmd As String, args As String) As String
                      Using p = Process.Start(New ProcessStartInfo(cmd, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
                          Return p.StandardOutput.ReadToEnd()
                      End Using
                  End Function
        ' Deleting the old file means the File.Exists check below only sees this run's output.
        File.Delete(out)
        ' The Finally block restores the saved printer so later tests keep the default one.
        VB6Helpers.Printer = VB6Helpers.Printers("VBLibraryFile")
        Try
            OnForm(Sub(form)
                       form.BackColor = Color.Navy
                       form.PrintForm()
                       Assert.Equal(1, VB6Helpers.Printer.Page)
                   End Sub)
        Finally
            VB6Helpers.Printer = saved
        End Try
        ' Polls every 100 ms, up to 100 times, until the file exists and lpstat no longer lists a
        ' job for the queue.
        For i = 1 To 100
            If File.Exists(out) AndAlso Not run("lpstat", "-o VBLibraryFile").Contains("VBLibraryFile") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' Cyan, magenta, yellow and black coverage: a blank page has none.
        Dim cyan = run("gs", "-q -dBATCH -dNOPAUSE -sDEVICE=inkcov -o - " & out).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)(0)
        ' The first field of the inkcov line is cyan coverage, and a navy page must exceed 0.05;
        ' the invariant culture parses the decimal point the same everywhere.
        Assert.True(Double.Parse(cyan, Globalization.CultureInfo.InvariantCulture) > 0.05, cyan)
    End Sub

    Private Shared Function NewDatabase() As DAODatabase
        ' A GUID file name in the temp folder gives each call its own database.
        Dim db = VB6Helpers.DBEngine.Workspaces(0).CreateDatabase(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".mdb"), ";LANGID=0x0409")
        Dim td = db.CreateTableDef("People")
        td.Fields.Append(td.CreateField("Id", DT.dbLong))
        td.Fields.Append(td.CreateField("Name", DT.dbText, 50))
        td.Fields.Append(td.CreateField("Age", DT.dbInteger))
        db.TableDefs.Append(td)
        ' Each row is given as Id, Name, Age, and every AddNew is closed by an Update.
        Dim rs = db.OpenRecordset("People")
        For Each row In {New Object() {1, "Ann", 30}, New Object() {2, "Bob", 25}, New Object() {3, "Cid", 40}}
            rs.AddNew()
            rs("Id").Value = row(0) : rs("Name").Value = row(1) : rs("Age").Value = row(2)
            rs.Update()
        Next
        ' Only the recordset is closed; the caller owns the open database.
        rs.Close()
        Return db
    End Function

    Private Shared Function Names(ByVal rs As DAORecordset) As String
        Dim s = ""
        ' MoveFirst makes the result independent of the recordset's current position, for example
        ' "Ann;Bob;Cid;".
        rs.MoveFirst()
        Do Until rs.EOF
            s &= rs("Name").Value & ";"
            rs.MoveNext()
        Loop
        Return s
    End Function

    <Fact>
    Public Sub DaoDatabaseTablesRecordsetsAndQueries()
        Dim engine = VB6Helpers.DBEngine
        Dim db = NewDatabase()
        Assert.Equal(1, db.TableDefs.Count)
        Assert.Equal(3, db.TableDefs("People").Fields.Count)
        Dim rs = db.OpenRecordset("People", DAOEnums.RecordsetTypeEnum.dbOpenDynaset)
        Assert.Equal(3, rs.RecordCount)
        Assert.Equal("Ann;Bob;Cid;", Names(rs))
        rs.FindFirst("Name = 'Bob'")
        Assert.False(rs.NoMatch)
        rs.Edit()
        rs("Name").Value = "Rob"
        rs.Update()
        ' Age > 35 finds Cid (40), so the delete leaves Ann and Rob.
        rs.FindFirst("Age > 35")
        rs.Delete()
        Assert.Equal("Ann;Rob;", Names(rs))
        Dim qd = db.CreateQueryDef("Older", "PARAMETERS [MinAge] Short; SELECT * FROM People WHERE Age >= [MinAge] ORDER BY Age")
        Assert.Equal("MinAge", qd.Parameters(0).Name)
        ' A parameter can be set through the query's default member or through Parameters; 26
        ' excludes Rob (25) and keeps Ann (30).
        qd("MinAge").Value = 26
        Assert.Equal("Ann;", Names(qd.OpenRecordset()))
        qd.Parameters("MinAge").Value = 0
        Assert.Equal("Rob;Ann;", Names(db.QueryDefs("Older").OpenRecordset()))

        ' The doubled apostrophe stores O'Dee in the table.
        db.Execute("INSERT INTO People (Id, Name, Age) VALUES (5, 'O''Dee', 50)")
        Assert.Equal(1, db.RecordsAffected)
        db.Execute("UPDATE People SET Age = Age + 1, Name = Name + '!' WHERE Age < 40")
        ' Age < 40 matches Rob (25) and Ann (30) but not O'Dee (50), so two rows change.
        Assert.Equal(2, db.RecordsAffected)
        ' An empty name makes a temporary query, and the parameter value needs no quote escaping.
        Dim del = db.CreateQueryDef("", "PARAMETERS Who Text; DELETE FROM People WHERE Name = Who")
        del("Who").Value = "O'Dee"
        del.Execute()
        Assert.Equal(1, del.RecordsAffected)
        Assert.Equal("Rob!;Ann!;", Names(db.OpenRecordset("SELECT * FROM People ORDER BY Age")))

        ' rs is the dynaset from the start of the test; Rollback must undo both its edit and the
        ' Execute delete.
        rs.MoveFirst()
        engine.BeginTrans()
        rs.Edit()
        rs("Name").Value = "Changed"
        rs.Update()
        db.Execute("DELETE FROM People WHERE Id = 2")
        Assert.Equal("Changed;", Names(db.OpenRecordset("People")))
        engine.Rollback()
        Assert.Equal("Ann!", rs("Name").Value)
        Assert.Equal("Ann!;Rob!;", Names(db.OpenRecordset("People")))
        Assert.Equal(0, engine.Errors.Count)
        db.Close()
    End Sub

    <Fact>
    Public Sub DaoNullsNoMatchSeekAndRelations()
        Dim db = NewDatabase()
        Dim rs = db.OpenRecordset("People")
        rs.AddNew()
        rs("Id").Value = 4
        rs.Update()
        rs.FindFirst("Id = 4")
        ' Name and Age were never set, so both read as Null, yet they convert to "" and 0.
        Assert.True(VB6Helpers.IsNull(rs("Name").Value))
        Assert.True(VB6Helpers.IsNull(rs("Age").Value))
        Assert.Equal("", Convert.ToString(rs("Name").Value))
        Assert.Equal(0, Convert.ToInt32(rs("Age").Value))
        rs.FindFirst("Name = 'Nobody'")
        Assert.True(rs.NoMatch)
        rs.FindFirst("Id > 1")
        Assert.False(rs.NoMatch)

        Dim td = db.TableDefs("People")
        Dim ix = td.CreateIndex("ByAge")
        ix.Fields = "Age"
        td.Indexes.Append(ix)
        ' Seek needs a table-type recordset with Index set; >= 26 lands on Ann (30), since Bob is
        ' 25.
        Dim t = db.OpenRecordset("People", DAOEnums.RecordsetTypeEnum.dbOpenTable)
        t.Index = "ByAge"
        t.Seek(">=", 26)
        Assert.False(t.NoMatch)
        Assert.Equal("Ann", t("Name").Value)
        t.Seek("=", 99)
        Assert.True(t.NoMatch)

        ' The relation links People.Id to Friends.PersonId and is read back by name, with its
        ' field read by its primary name.
        Dim rel = db.CreateRelation("PeopleFriends", "People", "Friends", 0)
        Dim f = rel.CreateField("Id")
        f.ForeignName = "PersonId"
        rel.Fields.Append(f)
        db.Relations.Append(rel)
        Assert.Equal("Friends", db.Relations("PeopleFriends").ForeignTable)
        Assert.Equal("PersonId", db.Relations("PeopleFriends")("Id").ForeignName)
    End Sub

End Class
