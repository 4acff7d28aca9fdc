Imports System.IO
Imports VBLibrary.Scripting

Public Class EnvironmentTests

    Private Shared Function NewTempFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "tenv_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ' Job 9: FileSystemObject as a ported program uses it: write, append, read back line by line,
    ' list a folder's files, ask for a missing file.
    <Fact>
    Public Sub FileSystemObjectWritesAppendsReadsAndListsFiles()
        Dim dir As String = NewTempFolder()
        Try
            Dim fso As New VB6FileSystemObject
            Dim name As String = fso.BuildPath(dir, "a.txt")
            Dim ts As VB6TextStream = fso.CreateTextFile(name)
            ts.WriteLine("one")
            ts.Close()
            ts = fso.OpenTextFile(name, IOMode.ForAppending)
            ts.WriteLine("two")
            ts.Close()
            fso.CreateTextFile(fso.BuildPath(dir, "b.log")).Close()

            ts = fso.OpenTextFile(name)
            Dim lines As New List(Of String)
            Do Until ts.AtEndOfStream
                lines.Add(ts.ReadLine())
            Loop
            Assert.Equal(3, ts.Line)
            ts.Close()
            Assert.Equal({"one", "two"}, lines.ToArray())

            Dim names As New List(Of String)
            For Each f As VB6File In fso.GetFolder(dir).Files
                names.Add(f.Name)
            Next
            names.Sort()
            Assert.Equal({"a.txt", "b.log"}, names.ToArray())
            Assert.Equal("txt", fso.GetExtensionName(fso.GetFile(name).Path))
            Assert.True(fso.FileExists(name))
            Assert.False(fso.FileExists(fso.BuildPath(dir, "missing.txt")))
            Assert.True(fso.FolderExists(dir))

            ' Folders.Add puts the new folder in the collection; Move to a new name follows it there.
            Dim subs As VB6Folders = fso.GetFolder(dir).SubFolders
            Dim added As VB6Folder = subs.Add("s1")
            Assert.Equal(1, subs.Count)
            Assert.Equal(added.Path, subs("s1").Path)
            added.Move(Path.Combine(dir, "s2"))
            Assert.Equal(Path.Combine(dir, "s2"), added.Path)
            Assert.Null(fso.GetFolder("/").ParentFolder)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' FSO error paths and modes: missing file without create (53), CreateTextFile onto an existing
    ' file without overwrite (58), reading a stream opened for writing (54), ForWriting truncates,
    ' ForReading with create makes an empty file, the unicode format reaches the file, Folder.Files
    ' by name, CreateFolder on an existing folder (58), DeleteFile with a pattern matching nothing (53).
    <Fact>
    Public Sub FileSystemObjectRaisesVbErrorsAndHonoursModes()
        Dim dir As String = NewTempFolder()
        Try
            Dim fso As New VB6FileSystemObject
            Dim name As String = Path.Combine(dir, "c.txt")
            Assert.Equal(53, ErrNumber(Sub() fso.OpenTextFile(name)))
            Dim ts As VB6TextStream = fso.CreateTextFile(name)
            ts.Write("first")
            Assert.Equal(54, ErrNumber(Sub() ts.ReadLine()))
            ts.Close()
            Assert.Equal(58, ErrNumber(Sub() fso.CreateTextFile(name, False)))

            ts = fso.OpenTextFile(name, IOMode.ForWriting)
            ts.Write("xy")
            ts.Close()
            Assert.Equal("xy", File.ReadAllText(name))

            ts = fso.OpenTextFile(Path.Combine(dir, "new.txt"), IOMode.ForReading, True)
            Assert.True(ts.AtEndOfStream)
            ts.Close()

            Dim u As String = Path.Combine(dir, "u.txt")
            ts = fso.OpenTextFile(u, IOMode.ForWriting, True, TriState.True)
            ts.Write("é")
            ts.Close()
            Assert.Equal(New Byte() {&HFF, &HFE, &HE9, 0}, File.ReadAllBytes(u))
            File.WriteAllBytes(u, New Byte() {&HE9, 0})
            ts = fso.GetFile(u).OpenAsTextStream(IOMode.ForReading, TriState.True)
            Assert.Equal("é", ts.ReadAll())
            ts.Close()

            Dim folder As VB6Folder = fso.GetFolder(dir)
            Assert.Equal(3, folder.Files.Count)
            Assert.Equal(name, folder.Files("C.TXT").Path)
            Assert.Equal(58, ErrNumber(Sub() fso.CreateFolder(dir)))
            Assert.Equal(53, ErrNumber(Sub() fso.DeleteFile(fso.BuildPath(dir, "*.none"))))
            fso.DeleteFile(fso.BuildPath(dir, "n*.txt"))
            Assert.False(File.Exists(Path.Combine(dir, "new.txt")))
            fso.DeleteFile(name)
            Assert.False(File.Exists(name))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' CreateTextFile over an existing file and DeleteFile with force; ASCII text has no byte-order
    ' mark, so Line Input reads it back; AtEndOfLine stops Read(1) at LF and at the end of stream.
    <Fact>
    Public Sub FileSystemObjectOverwritesAndDeletesExistingFile()
        Dim dir As String = NewTempFolder()
        Try
            Dim fso As New VB6FileSystemObject
            Dim name As String = fso.BuildPath(dir, "o.txt")
            File.WriteAllText(name, "old")
            Dim ts As VB6TextStream = fso.CreateTextFile(name)
            ts.Write("new")
            ts.Close()
            Assert.Equal("new", File.ReadAllText(name))
            fso.DeleteFile(name, True)
            Assert.False(File.Exists(name))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub FileSystemObjectAsciiTextHasNoBomAndEndsLines()
        Dim dir As String = NewTempFolder()
        Try
            Dim fso As New VB6FileSystemObject
            Dim name As String = fso.BuildPath(dir, "a.txt")
            Dim ts As VB6TextStream = fso.CreateTextFile(name)
            ts.WriteLine("alpha")
            ts.Write("be")
            ts.Close()
            Dim n As Integer = VB6Helpers.FreeFile()
            VB6Helpers.FileOpen(n, name, OpenMode.Input)
            Assert.Equal("alpha", VB6Helpers.FileLineInput(n))
            VB6Helpers.FileClose(n)
            ts = fso.OpenTextFile(name)
            Dim parts As New List(Of String)
            For i As Integer = 1 To 2
                Dim s As String = "", reads As Integer = 0
                Do Until ts.AtEndOfLine OrElse reads > 9
                    s &= ts.Read(1)
                    reads += 1
                Loop
                parts.Add(s)
                ts.Read(1)
            Next
            ts.Close()
            Assert.Equal({"alpha", "be"}, parts.ToArray())
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub DriveThatIsAMountPointIsTakenWhole()
        Dim fso As New VB6FileSystemObject
        Assert.True(fso.DriveExists("/"))
        Assert.Equal("/", fso.GetDrive("/").Path)
        Dim drives As New VB6DriveListBox
        OnForm(Sub(f)
                   drives.Refresh()
                   Assert.StartsWith("/", drives.List(0))
                   Assert.StartsWith("/", drives.Drive)
               End Sub, drives)
    End Sub

    ' Job 10: RegExp Test/Execute/Replace with Matches and SubMatches.
    <Fact>
    Public Sub RegExpFindsMatchesAndReplaces()
        Dim re As New VB6RegExp
        re.Pattern = "(\w+)@(\w+)\.com"
        Assert.True(re.Test("mail ann@site.com now"))
        Dim ms As VB6MatchCollection = re.Execute("ann@site.com, bob@web.com")
        Assert.Equal(1, ms.Count)
        Dim m As VB6Match = ms(0)
        Assert.Equal("ann@site.com", m.Value)
        Assert.Equal(0, m.FirstIndex)
        Assert.Equal(12, m.Length)
        Assert.Equal("ann", m.SubMatches(0))
        Assert.Equal("site", m.SubMatches(1))
        Assert.Equal("site@ann.com, bob@web.com", re.Replace("ann@site.com, bob@web.com", "$2@$1.com"))
    End Sub

    ' Global gives every match (first match only otherwise), IgnoreCase, MultiLine anchors, a
    ' group that took no part gives an empty SubMatch, and no match gives an empty collection.
    <Fact>
    Public Sub RegExpGlobalIgnoreCaseAndMultiLineRules()
        Dim re As New VB6RegExp With {.Pattern = "a(b)?", .Global = True}
        Dim ms As VB6MatchCollection = re.Execute("ab a AB")
        Assert.Equal(2, ms.Count)
        Assert.Equal(3, ms(1).FirstIndex)
        Assert.Equal("", ms(1).SubMatches(0))
        Assert.Equal("x x AB", re.Replace("ab a AB", "x"))
        re.IgnoreCase = True
        Assert.Equal(3, re.Execute("ab a AB").Count)
        re.Global = False
        Assert.Equal("x a AB", re.Replace("ab a AB", "x"))

        re.Pattern = "^z"
        Assert.False(re.Test("a" & vbLf & "z"))
        re.MultiLine = True
        Assert.True(re.Test("a" & vbLf & "z"))
        re.Pattern = "q"
        Assert.Equal(0, re.Execute("abc").Count)
    End Sub

    ' Job 11: App, Command, Environ, Shell, DoEvents, Beep, settings and Licenses as a program calls them.
    <Fact>
    Public Sub EnvironmentAppShellAndSettingsWork()
        Assert.False(String.IsNullOrEmpty(VB6Helpers.App.EXEName))
        Assert.True(Directory.Exists(VB6Helpers.App.Path))
        Assert.NotNull(VB6Helpers.Command())
        Assert.Equal(Environment.GetEnvironmentVariable("PATH"), VB6Helpers.Environ("PATH"))
        VB6Helpers.Beep()
        Assert.True(VB6Helpers.DoEvents() >= 0)

        Dim pid As Double = VB6Helpers.Shell("/bin/true", AppWinStyle.Hide)
        Assert.True(pid > 0)

        Dim lic As VB6Licenses = VB6Helpers.Licenses
        Dim before As Integer = lic.Count
        Assert.Equal("KEY", lic.Add("KEY", "Some.Control"))
        Assert.Equal("Some.Control", lic(before).ProgId)
        lic.Remove(before)
        Assert.Equal(before, lic.Count)
    End Sub

    ' Environ by index gives "name=value" (and "" past the end), by a name held in a Variant too;
    ' GetSetting falls back to the default when missing, SaveSetting round-trips, DeleteSetting removes.
    <Fact>
    Public Sub EnvironByIndexAndSettingsRoundTrip()
        Dim first As String = VB6Var.Environ(1).ToString()
        Assert.Contains("=", first)
        Dim varName As String = first.Substring(0, first.IndexOf("="c))
        Assert.Equal(first.Substring(varName.Length + 1), VB6Var.Environ(varName).ToString())
        Assert.Equal(first.Substring(varName.Length + 1), VB6Var.Environ(New VB6Variant(varName)).ToString())

        Dim app As String = "tenv_" & Guid.NewGuid.ToString("N")
        Try
            Assert.Equal("dflt", VB6Helpers.GetSetting(app, "Main", "Size", "dflt"))
            VB6Helpers.SaveSetting(app, "Main", "Size", "42")
            VB6Helpers.SaveSetting(app, "Main", "Name", "x")
            Assert.Equal("42", VB6Helpers.GetSetting(app, "Main", "Size", "dflt"))
            Assert.Equal(2, VB6Helpers.GetAllSettings(app, "Main").GetLength(0))
            VB6Helpers.DeleteSetting(app, "Main", "Size")
            Assert.Equal("dflt", VB6Helpers.GetSetting(app, "Main", "Size", "dflt"))
        Finally
            VB6Helpers.DeleteSetting(app)
        End Try
    End Sub

    ' Job 12: the Clipboard round-trips text inside a running message loop.
    <Fact>
    Public Sub ClipboardSetTextThenGetText()
        RunInMessageLoop(
            Sub()
                Dim cb As VB6Clipboard = VB6Helpers.Clipboard
                cb.Clear()
                cb.SetText("tenv clip")
                Assert.Equal("tenv clip", cb.GetText())
                Assert.True(cb.GetFormat(VBRUN.ClipBoardConstants.vbCFText))
                cb.SetData(New Bitmap(4, 4), VBRUN.ClipBoardConstants.vbCFDIB)
                Assert.True(cb.GetFormat(VBRUN.ClipBoardConstants.vbCFDIB))
            End Sub)
    End Sub

    ' Screen: twips per pixel follow the display's DPI, Width/Height are pixels times that, and
    ' Fonts/FontCount list the installed families; font helpers hand back the changed font.
    <Fact>
    Public Sub ScreenTwipsFontsAndFontHelpers()
        Dim scr As VB6Screen = VB6Helpers.Screen
        Dim dpi As Single
        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            dpi = g.DpiX
        End Using
        Assert.Equal(CSng(Math.Round(1440 / dpi)), scr.TwipsPerPixelX)
        Assert.Equal(Screen.PrimaryScreen.Bounds.Width * scr.TwipsPerPixelX, scr.Width)
#Disable Warning BC40000
        Assert.True(scr.FontCount > 0)
        Assert.Equal(FontFamily.Families(0).Name, scr.Fonts(0))
#Enable Warning BC40000

        Using f As New Font(FontFamily.GenericSansSerif, 10)
            Dim b As Font = VB6Helpers.FontChangeBold(f, True)
            Assert.True(b.Bold)
            Assert.False(f.Bold)
#Disable Warning BC40000
            Assert.Equal(700S, VB6Helpers.GetFontWeight(b))
            Assert.False(VB6Helpers.SetFontWeight(b, 400S).Bold)
#Enable Warning BC40000
            Assert.Equal(14.0F, VB6Helpers.FontChangeSize(f, 14.0F).Size)
        End Using
    End Sub

End Class
