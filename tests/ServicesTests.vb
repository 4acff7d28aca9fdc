Imports System.IO
Imports System.Runtime.CompilerServices

''' <summary>Persistence, tracing, script control and transaction-context services (jobs 14-17).</summary>
Public Class ServicesTests

    ' ---- 14. Persistence ----

    <Fact>
    Public Sub PropertyBagKeepsWrittenValuesAndRoundTripsThroughContents()
        Dim bag As New VB6PropertyBag
        bag.WriteProperty("Caption", "Hello", "")
        bag.WriteProperty("BackColor", 255, 0)
        Dim copy As New VB6PropertyBag
        ' Reading Contents serialises the bag to bytes, and assigning those bytes to another bag
        ' loads them.
        copy.Contents = bag.Contents
        ' Names are matched without regard to case.
        Assert.Equal("Hello", copy.ReadProperty("caption", "x"))
        Assert.Equal(255, copy.ReadProperty("BackColor", 0))
        ' A name that was never written returns the caller's default.
        Assert.Equal("dflt", copy.ReadProperty("Missing", "dflt"))
        Dim bytes As Byte() = bag.Contents
        Assert.Equal(CByte(11), bytes(bytes.Length - 1))  ' ends with the stream's end record, no padding
        ' Fonts come back; bytes that hold a type no property bag holds are refused.
        bag.WriteProperty("Font", New Font("Arial", 9))
        copy.Contents = bag.Contents
        Assert.Equal(New Font("Arial", 9), copy.ReadProperty("Font"))
        bag.WriteProperty("Version", New Version(1, 0))
        Assert.ThrowsAny(Of Exception)(Sub() copy.Contents = bag.Contents)
    End Sub

    <Fact>
    Public Sub PropertyBagDropsValuesEqualToTheirDefaultAndRejectsNonByteContents()
        Dim bag As New VB6PropertyBag
        bag.WriteProperty("Width", 100, 50)
        ' The earlier 100 is removed, so the read falls back to the caller's default of 7.
        bag.WriteProperty("Width", 50, 50)      ' back to the default: not stored
        bag.WriteProperty("Tag", Nothing)       ' Nothing with no default: not stored
        Assert.Equal(7, bag.ReadProperty("Width", 7))
        Assert.Equal("none", bag.ReadProperty("Tag", "none"))
        Assert.ThrowsAny(Of Exception)(Sub() bag.Contents = "not bytes")
        ' The refusal sets Err to 13.
        Assert.Equal(13, Information.Err.Number)
    End Sub

    Private Class AsyncCtl
        Inherits VB6UserControl
        Public Got As VB6AsyncProperty
#Disable Warning BC40000
        Public Sub Read(ByVal target As String, ByVal asyncType As Integer)
            ' "Data" becomes the PropertyName of the VB6AsyncProperty passed to AsyncReadComplete.
            AsyncRead(target, asyncType, "Data")
        End Sub
        Private Sub Done(ByRef prop As VB6AsyncProperty) Handles MyBase.AsyncReadComplete
            Got = prop
        End Sub
#Enable Warning BC40000
    End Class

    <Fact>
    Public Sub AsyncReadRaisesCompleteWithTheFileBytesOrAnError()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllBytes(path, New Byte() {1, 2, 3})
            Using ctl As New AsyncCtl
                ' The completion event has already fired when Read returns, with status
                ' EndSyncOperation.
                ctl.Read(path, VBRUN.AsyncTypeConstants.vbAsyncTypeByteArray)
                Assert.Equal(New Byte() {1, 2, 3}, CType(ctl.Got.Value, Byte()))
                Assert.Equal("Data", ctl.Got.PropertyName)
                ' BytesMax equals the 3 bytes read.
                Assert.Equal(3, ctl.Got.BytesMax)
                Assert.Equal(VBRUN.AsyncStatusCodeConstants.vbAsyncStatusCodeEndSyncOperation, ctl.Got.StatusCode)
                ' A missing file does not throw; completion still fires with no value, BytesMax 0
                ' and the error status.
                ctl.Read(path & ".missing", VBRUN.AsyncTypeConstants.vbAsyncTypeByteArray)
                Assert.Null(ctl.Got.Value)
                Assert.Equal(0, ctl.Got.BytesMax)
                Assert.Equal(VBRUN.AsyncStatusCodeConstants.vbAsyncStatusCodeError, ctl.Got.StatusCode)
            End Using
        Finally
            File.Delete(path)
        End Try
    End Sub

    ' ---- 15. Tracing and debugging ----

    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub TracedOuter(ByVal t As VB6AppTrace)
        ' The arguments appear after the name in the Enter line: 1, "a".
        Dim mt As VB6MethodTrace = t.EnterMethod("Mod.Outer", 1, "a")
        TracedInner(t, "Mod.Inner", True)
        TracedInner(t, "Mod.Silent", False)  ' returns without ExitMethod
        ' Entering a method at Silent's depth ends Silent first, written as an Exit line with no
        ' value because IncludeImplicit is set.
        TracedInner(t, "Mod.Next", True)     ' pops Mod.Silent as an implicit exit
        t.ExitMethod(mt)
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub TracedInner(ByVal t As VB6AppTrace, ByVal name As String, ByVal callExit As Boolean)
        ' With no arguments, the Enter line keeps a trailing space after the name.
        Dim mt As VB6MethodTrace = t.EnterMethod(name)
        mt.Trace("hi")
        ' The value passed to ExitMethod is written after the name in the Exit line.
        If callExit Then t.ExitMethod(mt, 2)
    End Sub

    <Fact>
    Public Sub AppTraceWritesIndentedEnterExitLinesToTheFile()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "tsvc_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim t As New VB6AppTrace
            ' The empty pattern excludes nothing; each nesting level indents by two spaces.
            t.Init(AppTraceOptions.IndentTrace Or AppTraceOptions.IncludeImplicit, "", Path.Combine(dir, "VB6trace.txt"))
            TracedOuter(t)
            ' Dispose writes the END line and closes the file before it is read.
            t.Dispose()
            ' The output is read from NETtrace.txt in the same folder, not from the name passed to
            ' Init.
            Dim lines() As String = File.ReadAllLines(Path.Combine(dir, "NETtrace.txt"))
            Assert.Equal(New String() {
                "--- START -------------------------",
                "Enter Mod.Outer 1, ""a""",
                "  Enter Mod.Inner ",
                "    Mod.Inner: hi",
                "  Exit  Mod.Inner 2",
                "  Enter Mod.Silent ",
                "    Mod.Silent: hi",
                "  Exit  Mod.Silent",
                "  Enter Mod.Next ",
                "    Mod.Next: hi",
                "  Exit  Mod.Next 2",
                "Exit  Mod.Outer ",
                "--- END   -------------------------"}, lines)
            ' A trace file that cannot be made costs the traced program nothing.
            Dim lost As New VB6AppTrace
            lost.Init(AppTraceOptions.None, "", Path.Combine(dir, "missing", "t.txt"))
            ' Must run without throwing.
            TracedOuter(lost)
            lost.Dispose()
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub AppTraceExcludePatternSilencesMatchingMethodsAndTheirCallees()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "tsvc_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim t As New VB6AppTrace
            ' The pattern is matched against each method name passed to EnterMethod; Mod.Inner and
            ' Mod.Silent match.
            t.Init(AppTraceOptions.None, "(Inner|Silent)$", Path.Combine(dir, "t.txt"))
            TracedOuter(t)
            t.Dispose()
            Dim text As String = File.ReadAllText(Path.Combine(dir, "t.txt"))
            Assert.DoesNotContain("Mod.Inner", text)
            Assert.DoesNotContain("Mod.Silent", text) ' returns without ExitMethod: its implicit exit ends the exclusion
            ' Mod.Next is traced, so the exclusion ended with Silent's implicit exit.
            Assert.Contains("Enter Mod.Next", text)
            Assert.Contains("Exit  Mod.Outer", text)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub DebugPrintWritesToTraceListenersWithTabAndSpcColumns()
        Dim sw As New StringWriter
        Dim listener As New TextWriterTraceListener(sw)
        Trace.Listeners.Add(listener)
        Try
            ' Ends any pending line so that columns count from 0, then the buffer is emptied.
            VB6Helpers.DebugPrintLine()
            sw.GetStringBuilder().Clear()
            ' TAB() pads "ab" with six spaces so "c" starts at column 9. SPC(2) adds two spaces,
            ' and 5 is printed with a leading sign space and a trailing space.
            VB6Helpers.DebugPrint("ab", TAB(), "c", SPC(2), 5)
            VB6Helpers.DebugPrintLine("x")
            ' The listener is flushed so the StringWriter holds all output.
            listener.Flush()
            Assert.Equal("ab      c   5 x" & vbCrLf, sw.ToString())
        Finally
            Trace.Listeners.Remove(listener)
        End Try
    End Sub

    <Fact>
    Public Sub IgnoreErrorRecordsFailuresAndGoesOnUnlessResumeNextIsOff()
        Dim ran As Boolean = False
        ' The second action runs even though the first failed.
        VB6Helpers.IgnoreError(Sub() Err.Raise(5), Sub() ran = True)
        Assert.True(ran)
        Assert.Equal(5, Information.Err.Number)
        ' A condition that fails counts as True.
        Assert.True(VB6Helpers.IgnoreErrorBool(Function() CInt("x") = 0))
        ' A failed expression yields the given fallback, −1.
        Assert.Equal(-1, VB6Helpers.IgnoreErrorExpr(Of Integer)(Function() CInt("x"), -1))
        ' With resume-next off, IgnoreError rethrows. The flag is reset in Finally because other
        ' tests expect it on.
        VB6Helpers.OnErrorResumeNext = False
        Try
            Assert.ThrowsAny(Of Exception)(Sub() VB6Helpers.IgnoreError(Sub() Err.Raise(6)))
        Finally
            VB6Helpers.OnErrorResumeNext = True
        End Try
    End Sub

    ' ---- 16. Script control and encoder ----

    <Fact>
    Public Sub ScriptControlRunsJScriptAndRaisesErrorOnAScriptError()
        OnForm(Sub(form)
                   ' Sited on its form as designer code does: the events go through the form.
                   Dim sc As New VB6ScriptControl With {.ParentForm = form, .Language = "JScript"}
                   Dim description As String = Nothing
                   ' The handler copies the description when a script error is raised through the
                   ' form.
                   AddHandler sc.ErrorEvent6, Sub() description = sc.Error.Description
                   ' Script precedence applies: 2 * 3 first, giving 7.
                   Assert.Equal(7, CInt(sc.Eval("1 + 2 * 3")))
                   sc.AddCode("function twice(x) { return 2 * x; }")
                   Assert.Equal(42, CInt(sc.Run("twice", 21)))
                   Dim text As New Text.StringBuilder("a")
                   ' The script sees the same StringBuilder instance, so its Append changes the
                   ' .NET object.
                   sc.AddObject("text", text)
                   sc.ExecuteStatement("text.Append('b')")
                   Assert.Equal("ab", text.ToString())
                   ' The syntax error raises ErrorEvent6 before the exception reaches ErrNumber,
                   ' so the description is set when checked.
                   Assert.NotEqual(0, ErrNumber(Sub() sc.ExecuteStatement("var = ;")))
                   Assert.False(String.IsNullOrEmpty(description))
               End Sub)
    End Sub

    <Fact>
    Public Sub ScriptEncoderRaisesUnsupportedMemberWhenConfiguredToThrow()
        Dim enc As New VB6ScriptEncoder
        ' This setting is shared, so it is saved and restored around the test.
        Dim saved As Boolean = VB6Config.ThrowOnUnsupportedMembers
        VB6Config.ThrowOnUnsupportedMembers = True
        Try
#Disable Warning BC40000
            Assert.ThrowsAny(Of Exception)(Sub() enc.EncodeScriptFile(".vbs", "MsgBox 1", 0, "VBScript"))
#Enable Warning BC40000
            Assert.Equal(999, Information.Err.Number)
        Finally
            VB6Config.ThrowOnUnsupportedMembers = saved
        End Try
    End Sub

    ' ---- 17. Transaction server context ----

    <Fact>
    Public Sub OutsideComPlusGetObjectContextIsNothingAndContextReadsFail()
        ' A ported program checks "If Not GetObjectContext() Is Nothing" before SetComplete/SetAbort.
        Assert.Null(VB6MtsMethods.GetObjectContext())
        ' Each context read throws when no transaction context exists.
        Assert.ThrowsAny(Of Exception)(Function() VB6MtsMethods.GetObjectContext("Response"))
        Assert.ThrowsAny(Of Exception)(Function() New VB6SecurityProperty().GetDirectCallerName())
        Assert.ThrowsAny(Of Exception)(Function() New VB6ContextInfo().IsInTransaction())
    End Sub

    ' ---- 30. Events ----

    ' Disable stops after-event notifications until Enable; a before-event listener that runs the
    ' event itself and cancels the original makes the handler run once.
    <Fact>
    Public Sub EventNotifierDisableEnableAndDispatchFromBeforeListener()
        Dim seen As New List(Of String)
        Dim after As NotifyEventHandler = Sub(e) seen.Add(e.EventName)
        ' For Click, the listener runs the event itself and cancels the original, so the handler
        ' runs only once.
        Dim before As NotifyEventHandler = Sub(e) If e.EventName = "Click" Then e.DispatchEvent(True)
        Dim bar As New VB6HScrollBar With {.Max = 10}
        Dim btn As New VB6CommandButton
        Dim clicks As Integer = 0
        AddHandler btn.Click, Sub() clicks += 1
        AddHandler VB6EventNotifier.AfterControlEvent, after
        Try
            OnForm(Sub(f)
                       ' Setting Value raises Change, which the notifier reports after the event.
                       bar.Value = 1
                       Assert.Contains("Change", seen)
                       seen.Clear()
                       VB6EventNotifier.Disable()
                       bar.Value = 2
                       Assert.Empty(seen)
                       VB6EventNotifier.Enable()
                       bar.Value = 3
                       Assert.Contains("Change", seen)
                       AddHandler VB6EventNotifier.BeforeControlEvent, before
                       btn.PerformClick()
                       Assert.Equal(1, clicks)
                   End Sub, bar, btn)
        Finally
            ' The notifier is shared, so it is re-enabled and unhooked even when an assert fails.
            VB6EventNotifier.Enable()
            RemoveHandler VB6EventNotifier.AfterControlEvent, after
            RemoveHandler VB6EventNotifier.BeforeControlEvent, before
        End Try
    End Sub

    Public Class ProbeBox
        Inherits VB6TextBox
        ''' <summary>
        ''' The handler type takes its Boolean by reference, which is what lets the raiser see
        ''' changes.
        ''' </summary>
        Public Event Probe As Events.VB6ByrefBooleanEventHandler
    End Class

    Public Class FakeBrowser
        Inherits ComponentModel.Component
        Public Event DocumentComplete As Events.VB6DocumentCompleteEventHandler
        Public Event Hover As Events.VB6DragOverEventHandler
        Public Function Complete(ByVal url As Object) As Object
            ' url is passed by reference, so the returned value is whatever the handlers left in
            ' it.
            RaiseEvent DocumentComplete(Nothing, url)
            Return url
        End Function
        Public Function HoverAt(ByVal x As Single) As Single
            RaiseEvent Hover(Nothing, x, 0, 0)
            Return x
        End Function
    End Class

    ' A handler's change to a by-reference argument gets back to the code that raised the event.
    <Fact>
    Public Sub EventHandlersHandByReferenceValuesBackToTheRaiser()
        Dim box As New ProbeBox
        OnForm(Sub(f)
                   AddHandler box.Probe, Sub(ByRef value As Boolean) value = True
                   Dim flag As Boolean = False
                   ' Raises the event by name on the box and copies the handler's new value back
                   ' into flag.
                   Events.VB6ByrefBooleanEventDispatcher.Raise(box, "Probe", flag)
                   Assert.True(flag)
               End Sub, box)

        Dim browser As New FakeBrowser
        ' The conversion wraps the component in an extender that relays each of its events as
        ' ObjectEvent with named parameters.
        Dim ext As VB6VBControlExtender = CType(browser, ComponentModel.Component)
        AddHandler ext.ObjectEvent,
            Sub(ByRef info As VB6EventInfo)
                ' Setting a parameter's Value writes through to the raiser's by-reference
                ' argument, so Complete returns "about:blank" and HoverAt returns 7.
                If info.Name = "DocumentComplete" Then info.EventParameters("url").Value = "about:blank"
                If info.Name = "Hover" Then info.EventParameters("x").Value = 7.0F
            End Sub
        Assert.Equal("about:blank", browser.Complete("http://example.com/"))
        Assert.Equal(7.0F, browser.HoverAt(1))
        ' Converting the control again gives its extender, not one more set of handlers on the control.
        Assert.Same(ext, CType(browser, VB6VBControlExtender))
        Assert.Same(ext, VB6Helpers.CreateVBExtender(browser))
    End Sub

End Class
