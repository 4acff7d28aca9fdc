Imports System.IO

''' <summary>
''' Most of the tests build their forms inside RunInMessageLoop. The ones that drive xdotool or
''' wmctrl act on real windows, so they start their key scripts or look up windows by caption before
''' they send any input.
''' </summary>
Public Class FormsAndGraphicsTests

    ' Job 21: a form is loaded, activated, resized and unloaded in the order a ported program expects.
    <Fact>
    Public Sub FormLifeCycleRaisesEventsInOrder()
        ' The handlers only append to log, so the order of its entries is the order in which the
        ' form raised its events.
        RunInMessageLoop(
            Sub()
                Dim log As New List(Of String)
                Dim form As New VB6Form
                AddHandler form.Load, Sub() log.Add("Load")
                AddHandler form.Activate, Sub() log.Add("Activate")
                ' QueryUnload also records its mode, so the final check can tell an unload from
                ' code apart from a close made by the user.
                AddHandler form.QueryUnload, Sub(ByRef cancel As Short, ByRef mode As Short) log.Add("QueryUnload" & mode)
                AddHandler form.Unload, Sub(ByRef cancel As Short) log.Add("Unload")
                ' Forms.Count is compared against its value before Show, so forms loaded elsewhere
                ' do not change the outcome.
                Dim before As Integer = VB6Helpers.Forms.Count
                form.Show()
                ' Activate may arrive later through the message queue. The loop therefore pumps
                ' messages for up to three seconds, rather than assuming that Show raised the
                ' event before it returned.
                Dim limit As Date = Now.AddSeconds(3)
                While Not log.Contains("Activate") AndAlso Now < limit
                    Application.DoEvents()
                End While
                ' Showing the form must add it to the forms collection, and Unload must take it
                ' out again.
                Assert.Equal(before + 1, VB6Helpers.Forms.Count)
                VB6Helpers.Unload(form)
                Assert.Equal(before, VB6Helpers.Forms.Count)
                Assert.Equal("Load", log(0))
                Assert.Equal("Activate", log(1))
                ' Only the last two entries are compared, so extra entries logged between Activate
                ' and the unload do not matter. The unload from code must report vbFormCode first,
                ' and Unload must follow it.
                Assert.Equal({"QueryUnload" & VBRUN.QueryUnloadConstants.vbFormCode, "Unload"}, log.Skip(log.Count - 2))
                form.Dispose()
            End Sub)
    End Sub

    ' Cancel in QueryUnload or Unload keeps the form loaded and visible; Hide keeps it loaded.
    <Fact>
    Public Sub CancelledUnloadKeepsFormOpen()
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form
                    ' The handlers read these locals each time they run. Changing the locals
                    ' between the Close calls therefore changes what the next close does, without
                    ' subscribing again.
                    Dim cancelQuery As Short = 1, cancelUnload As Short = 0, unloads As Integer = 0
                    AddHandler form.QueryUnload, Sub(ByRef cancel As Short, ByRef mode As Short) cancel = cancelQuery
                    AddHandler form.Unload, Sub(ByRef cancel As Short)
                                                unloads += 1
                                                cancel = cancelUnload
                                            End Sub
                    form.Show()
                    ' In the first round, QueryUnload cancels. The form must stay visible, and
                    ' Unload must never be raised.
                    form.Close()
                    Assert.True(form.Visible)
                    Assert.Equal(0, unloads)
                    ' In the second round, QueryUnload lets the close through but Unload cancels
                    ' it. Unload has then run once, and the form is still visible and still in
                    ' Forms.
                    cancelQuery = 0 : cancelUnload = 1
                    form.Close()
                    Assert.True(form.Visible)
                    Assert.Equal(1, unloads)
                    Assert.Contains(form, VB6Helpers.Forms.Cast(Of Object))
                    ' Hide only makes the form invisible. The form stays in Forms, unlike after a
                    ' completed unload.
                    form.Hide()
                    Assert.False(form.Visible)
                    Assert.Contains(form, VB6Helpers.Forms.Cast(Of Object))
                    cancelUnload = 0
                    ' With both cancels cleared, Unload completes and takes the form out of Forms.
                    ' The Using block then disposes the form.
                    VB6Helpers.Unload(form)
                    Assert.DoesNotContain(form, VB6Helpers.Forms.Cast(Of Object))
                End Using
            End Sub)
    End Sub

    ' Modal Show blocks until the form closes itself; Load fires once before Activate.
    <Fact>
    Public Sub ModalShowReturnsWhenFormClosesItself()
        RunInMessageLoop(
            Sub()
                Dim form As New VB6Form
                Dim loads As Integer = 0
                AddHandler form.Load, Sub() loads += 1
                ' Close is posted with BeginInvoke instead of being called inside the handler. The
                ' form therefore closes itself from within the modal message loop, and Show can
                ' only return after that.
                AddHandler form.Activate, Sub() form.BeginInvoke(New Action(AddressOf form.Close))
                form.Show(VBRUN.FormShowConstants.vbModal)
                ' Load must have run exactly once, even though the modal Show both loads and
                ' activates the form.
                Assert.Equal(1, loads)
                Assert.False(form.Visible)
                form.Dispose()
            End Sub)
    End Sub

    ' Resize fires while the form is visible; ScaleMode converts between twips and pixels; the
    ' scale height is measured below the main menu.
    <Fact>
    Public Sub ResizeAndScaleModes()
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form
                    Dim bar As New VB6MainMenu
                    bar.Items.Add(New VB6Menu With {.Name = "mnuFile", .Caption = "&File"})
                    ' The bar is both added to Controls and set as MainMenuStrip, which makes it
                    ' the form's main menu, taking up client height above the scaled area.
                    form.Controls.Add(bar) : form.MainMenuStrip = bar
                    Dim resizes As Integer = 0
                    AddHandler form.Resize, Sub() resizes += 1
                    form.Show()
                    ' TwipsPerPixelX links the two units. At 96 pixels per inch it is 1440 / 96 =
                    ' 15, so a client 200 pixels wide gives a ScaleWidth of 3000 twips.
                    Dim tpp As Single = VB6Helpers.Screen.TwipsPerPixelX
                    Dim clientW As Integer = form.ClientSize.Width
                    ' The default ScaleMode is twips, so ScaleWidth must equal the client width in
                    ' pixels times tpp, within one unit.
                    Assert.Equal(clientW * tpp, form.ScaleWidth, 1)
                    form.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
                    ' After the switch to pixels, the same width reads back as the client width
                    ' itself.
                    Assert.Equal(clientW, form.ScaleWidth, 1)
                    Assert.Equal(10 * tpp, form.ScaleX(10, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips), 2)
                    ' One inch is 1440 twips whatever the screen resolution, so this conversion
                    ' does not depend on tpp.
                    Assert.Equal(1440, form.ScaleX(1, VBRUN.ScaleModeConstants.vbInches, VBRUN.ScaleModeConstants.vbTwips), 1)
                    ' Scale with coordinates sets a user scale. The client area then spans 100
                    ' units across and 50 down, and ScaleMode reports vbUser.
                    form.Scale(0, 0, 100, 50)
                    Assert.Equal(VBRUN.ScaleModeConstants.vbUser, form.ScaleMode)
                    Assert.Equal(100, form.ScaleWidth, 1)
                    Assert.Equal(50, form.ScaleHeight, 1)
                    ' Scale with no arguments drops the user scale and brings ScaleMode back to
                    ' twips.
                    form.Scale()
                    Assert.Equal(VBRUN.ScaleModeConstants.vbTwips, form.ScaleMode)
                    ' The counter is reset here, so only Resize events that follow the width
                    ' change are counted.
                    resizes = 0
                    form.Width += 300
                    ' DoEvents pumps the queue, so a Resize that is delivered as a message is seen
                    ' before the check.
                    Application.DoEvents()
                    Assert.True(resizes > 0)
                    form.Close()
                End Using
            End Sub)
    End Sub

    ' MDI children are closed with their parent: QueryUnload tells the child why.
    <Fact>
    Public Sub MdiParentUnloadsChildren()
        RunInMessageLoop(
            Sub()
                Dim mdi As New VB6MdiForm
                ' Setting MdiParent is the only link between the two forms. Showing the child must
                ' also make the MDI parent visible.
                Dim child As New VB6Form With {.MdiParent = mdi}
                ' mode starts at -1, so if QueryUnload never reached the child, the equality check
                ' below fails.
                Dim mode As Short = -1, childUnloaded As Boolean
                AddHandler child.QueryUnload, Sub(ByRef c As Short, ByRef m As Short) mode = m
                AddHandler child.Unload, Sub(ByRef c As Short) childUnloaded = True
                child.Show()
                Assert.True(mdi.Visible)
                Assert.True(child.Visible)
                ' Closing the parent must unload the child: QueryUnload reports vbFormMDIForm as
                ' the reason, and the child's Unload is raised.
                mdi.Close()
                Assert.Equal(CShort(VBRUN.QueryUnloadConstants.vbFormMDIForm), mode)
                Assert.True(childUnloaded)
                Assert.False(mdi.Visible)
                mdi.Dispose()
            End Sub)
    End Sub

    ' Job 22: Print/PrintLine move CurrentX/CurrentY, Line and PSet leave them at the end point,
    ' Cls resets them; the same on a PictureBox. The drawn pixels, read back from the
    ' AutoRedraw surface, have the colours given (the short Line form too), the filled box and
    ' the circle included. (Point reads pixels through gdi32 GetPixel: not on Mono.)
    <Fact>
    Public Sub GraphicsMethodsOnFormAndPictureBox()
        ' The RGB value of a client-area pixel as the control paints it (Mono draws the client area).
        Dim pixel = Function(c As Control, x As Integer, y As Integer)
                        ' The helper renders the whole control into a bitmap and masks off the
                        ' alpha byte. A pure red pixel therefore reads &HFF0000, blue reads &HFF
                        ' and green reads &HFF00.
                        Using bmp As New Bitmap(c.Width, c.Height)
                            c.DrawToBitmap(bmp, New Rectangle(0, 0, c.Width, c.Height))
                            Return bmp.GetPixel(x, y).ToArgb() And &HFFFFFF
                        End Using
                    End Function
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form
                    Dim pic As New VB6PictureBox
                    form.Controls.Add(pic)
                    form.Show()
                    ' AutoRedraw keeps what is drawn on a persistent surface for the pixel checks.
                    ' The pixel ScaleMode makes every coordinate below a pixel position.
                    form.AutoRedraw = True
                    form.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
                    Assert.True(form.TextWidth("WWWW") > form.TextWidth("W"))
                    form.Print("one")
                    ' Print without a line end advances CurrentX by the width of the text and
                    ' leaves CurrentY on the first line.
                    Assert.Equal(form.TextWidth("one"), form.CurrentX, 1)
                    Assert.Equal(0, form.CurrentY, 1)
                    ' PrintLine ends the line: CurrentX goes back to 0, and CurrentY moves down by
                    ' one text height.
                    form.PrintLine("two")
                    Assert.Equal(form.TextHeight("Gg"), form.CurrentY, 1)
                    Assert.Equal(0, form.CurrentX, 1)
                    ' After this Step line, CurrentX is left at the line's end x, which is 30.
                    form.Line(VBRUN.GraphicsOptions.Step, 5, 5, 30, 40, Color.Red)
                    Assert.Equal(30, form.CurrentX, 1)
                    ' The short form has no start point: the line runs from the current position
                    ' (30, 40) to (30, 120). It is given the VB constant vbRed, yet pixel (30, 80)
                    ' on it must read the RGB red &HFF0000.
                    form.Line(0, 30, 120, VBRUN.ColorConstants.vbRed)
                    ' BoxFilled fills the rectangle from (150, 20) to (170, 40), so its centre
                    ' (160, 30) must read pure blue.
                    form.Line(VBRUN.GraphicsOptions.BoxFilled, 150, 20, 170, 40, VBRUN.ColorConstants.vbBlue)
                    ' A circle centred on (100, 100) with radius 10 passes through (110, 100), the
                    ' pixel checked for green.
                    form.Circle(0, 100, 100, 10, VBRUN.ColorConstants.vbGreen)
                    Assert.Equal(&HFF0000, pixel(form, 30, 80))
                    Assert.Equal(&HFF, pixel(form, 160, 30))
                    Assert.Equal(&HFF00, pixel(form, 110, 100))
                    ' Cls clears the surface and puts the current position back at the origin.
                    form.Cls()
                    Assert.Equal(0, form.CurrentY, 1)
                    pic.AutoRedraw = True
                    pic.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
                    pic.PSet(0, 5, 5, Color.Red)
                    ' The expected CurrentX is tied to DrawWidth, so a different default width
                    ' moves the expected value with it.
                    Assert.Equal(5 + pic.DrawWidth, pic.CurrentX, 1)
                    ' With a DrawWidth of 1, the start point is (6, 5). The line is then vertical
                    ' at x = 6, and pixel (6, 30) lies on it.
                    pic.Line(0, 6, 40, VBRUN.ColorConstants.vbRed)
                    Assert.Equal(&HFF0000, pixel(pic, 6, 30))
                    ' Print takes several items in one call. Only that it does not throw is
                    ' checked before Cls.
                    pic.Print("x", "y")
                    pic.Cls()
                    Assert.Equal(0, pic.CurrentX, 1)
                    ' With no colour given, a new PictureBox draws in a ForeColor that shows on its BackColor.
                    pic.Line(0, 20, 0, 20, 40)
                    ' The line runs from (20, 0) to (20, 40). Pixel (20, 30) lies on it and (25,
                    ' 30) on the untouched background, so the two must differ.
                    Assert.NotEqual(pixel(pic, 25, 30), pixel(pic, 20, 30))
                    ' An invisible DrawStyle draws nothing, whatever the DrawWidth.
                    pic.DrawWidth = 3 : pic.DrawStyle = VBRUN.DrawStyleConstants.vbInvisible
                    ' A red line three pixels wide at x = 10 with vbInvisible must leave pixel
                    ' (10, 30) not red.
                    pic.Line(0, 10, 0, 10, 40, VBRUN.ColorConstants.vbRed)
                    Assert.NotEqual(&HFF0000, pixel(pic, 10, 30))
                    ' AutoSize fits the whole picture inside the default 3D border.
                    Dim bmp As New Bitmap(20, 10)
                    ' Because AutoSize is set before Picture, the client area must become exactly
                    ' the bitmap's 20 by 10 pixels, with the border outside it.
                    pic.BorderStyle = VB6BorderStyleConstants.FixedSingle : pic.AutoSize = True : pic.Picture = bmp
                    Assert.Equal(bmp.Size, pic.ClientSize)
                    form.Close()
                End Using
            End Sub)
    End Sub

    ' Job 23: intrinsic controls keep their VB values.
    <Fact>
    Public Sub IntrinsicControlsWorkOnAForm()
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form
                    ' A sorted list keeps its items in alphabetical order as they are added, and
                    ' NewIndex reports where the last one went.
                    Dim list As New VB6ListBox With {.Sorted = True}
                    Dim check As New VB6CheckBox
                    Dim opt1 As New VB6OptionButton, opt2 As New VB6OptionButton
                    Dim combo As New VB6ComboBox
                    form.Controls.AddRange({list, check, opt1, opt2, combo})
                    form.Show()
                    list.AddItem("pear") : list.AddItem("apple") : list.AddItem("fig")
                    ' After pear, apple and fig are added, the list reads apple, fig, pear, so fig
                    ' landed at index 1.
                    Assert.Equal(1, list.NewIndex)
                    Assert.Equal("apple", list.List(0))
                    ' Index 2 is pear, which Text then reports.
                    list.ListIndex = 2
                    Assert.Equal("pear", list.Text)
                    ' Removing apple leaves fig and pear: two items, with fig first.
                    list.RemoveItem(0)
                    Assert.Equal(2, list.ListCount)
                    Assert.Equal("fig", list.List(0))
                    ' Reading List past the end gives an empty string, not an error.
                    Assert.Equal("", list.List(5))
                    ' Only the program's own selection raises Click, not RemoveItem or Clear.
                    Dim clicks As Integer = 0
                    AddHandler list.Click, Sub() clicks += 1
                    ' Setting ListIndex from code raises the one Click. The RemoveItem and Clear
                    ' that follow must not add to the count.
                    list.ListIndex = 0
                    list.RemoveItem(0)
                    list.Clear()
                    Assert.Equal(1, clicks)
                    check.Value = VBRUN.CheckBoxConstants.vbGrayed
                    Assert.Equal(VBRUN.CheckBoxConstants.vbGrayed, check.Value)
                    ' CheckBox values run only from unchecked through grayed, 0 to 2, so 7 must be
                    ' refused.
                    Assert.ThrowsAny(Of Exception)(Sub() check.Value = CType(7, VBRUN.CheckBoxConstants))
                    opt1.Value = True
                    ' Both option buttons are on the same form, so setting opt2 must clear opt1.
                    opt2.Value = True
                    Assert.False(opt1.Value)
                    ' ResetValue(False) on the button that is already cleared must not disturb the
                    ' one that is set.
                    opt1.ResetValue(False)
                    Assert.True(opt2.Value)
                    opt1.SetTextAlignment(ContentAlignment.TopRight)
                    check.SetTextAlignment(ContentAlignment.TopRight)
                    Dim cmd As New VB6CommandButton
                    ' The command button is never added to the form. SetTextAlignment must still
                    ' work on it, and all three control types must report TopRight through
                    ' TextAlign.
                    cmd.SetTextAlignment(ContentAlignment.TopRight)
                    Assert.Equal({ContentAlignment.TopRight, ContentAlignment.TopRight, ContentAlignment.TopRight}, {opt1.TextAlign, check.TextAlign, cmd.TextAlign})
                    ' A new MaskColor masks the picture, not the picture masked before; no mask shows the picture.
                    Dim pic As New Bitmap(2, 1)
                    ' The two-pixel picture is red and then blue, so each mask colour matches
                    ' exactly one pixel.
                    pic.SetPixel(0, 0, Color.Red) : pic.SetPixel(1, 0, Color.Blue)
                    cmd.Style = VBRUN.ButtonConstants.vbButtonGraphical
                    cmd.Picture = pic : cmd.UseMaskColor = True
                    ' MaskColor is set twice. Only the last colour, blue, may be masked, and it is
                    ' applied to the original picture, so red stays opaque (alpha 255) and blue
                    ' turns transparent (alpha 0).
                    cmd.MaskColor = Color.Red : cmd.MaskColor = Color.Blue
                    Dim shown As Bitmap = cmd.Image
                    Assert.Equal({255, 0}, {CInt(shown.GetPixel(0, 0).A), CInt(shown.GetPixel(1, 0).A)})
                    cmd.UseMaskColor = False
                    ' Without UseMaskColor, the button must show the very bitmap it was given.
                    Assert.Same(pic, cmd.Image)
                    combo.AddItem("a") : combo.AddItem("b")
                    ' vbComboDropdownList maps to the WinForms DropDownList style, where Text has
                    ' to name an existing item.
                    combo.Style = VBRUN.ComboBoxConstants.vbComboDropdownList
                    Assert.Equal(ComboBoxStyle.DropDownList, combo.DropDownStyle)
                    ' Setting Text to an item selects it, so b gives index 1. Text that matches no
                    ' item must throw in this style.
                    combo.Text = "b"
                    Assert.Equal(1, combo.ListIndex)
                    Assert.ThrowsAny(Of Exception)(Sub() combo.Text = "zzz")
                    form.Close()
                End Using
            End Sub)
    End Sub

    ' A Timer fires its Timer event within a bounded wait once Enabled.
    <Fact>
    Public Sub TimerFiresWhenEnabled()
        RunInMessageLoop(
            Sub()
                Dim form As New VB6Form
                Dim timer1 As New VB6Timer(form.ComponentsNET) With {.ParentForm = form}
                Dim ticks As Integer = 0
                AddHandler timer1.Timer, Sub() ticks += 1
                ' A 20 ms interval is far inside the three-second limit. The loop pumps messages
                ' and sleeps briefly, so the timer's ticks are delivered.
                timer1.Interval = 20
                timer1.Enabled = True
                Dim limit As Date = Now.AddSeconds(3)
                While ticks = 0 AndAlso Now < limit
                    Application.DoEvents()
                    Threading.Thread.Sleep(5)
                End While
                timer1.Enabled = False
                Assert.True(ticks > 0)
                Dim seen As Integer = ticks
                ' After the timer is disabled, a 60 ms pause (three intervals) followed by a
                ' message pump must add no ticks.
                Threading.Thread.Sleep(60)
                Application.DoEvents()
                Assert.Equal(seen, ticks)
                form.Dispose()
            End Sub)
    End Sub

    ' Control arrays load and unload elements at run time; design-time elements stay.
    <Fact>
    Public Sub ControlArrayLoadsAndUnloadsElements()
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form
                    Dim text0 As New VB6TextBox With {.Name = "Text1_000", .Text = "first"}
                    form.Controls.Add(text0)
                    ' The array is built from the design-time element, which keeps index 0
                    ' throughout.
                    Dim arr As New VB6ControlArray(Of VB6TextBox)(text0)
                    ' Load(2) creates element 2 on the same form, hidden, and UBound follows the
                    ' highest loaded index.
                    arr.Load(2)
                    Assert.Equal(2, arr.UBound)
                    Assert.Equal(2, arr.Item(2).Index)
                    Assert.Same(form, arr.Item(2).Parent)
                    Assert.False(arr.Item(2).Visible)
                    ' Loading an index that is already in use must throw. So must unloading the
                    ' design-time element and reading an index that was unloaded.
                    Assert.ThrowsAny(Of Exception)(Sub() arr.Load(2))
                    arr.Unload(2)
                    ' Unloading element 2 drops UBound back to 0, because element 1 was never
                    ' loaded.
                    Assert.Equal(0, arr.UBound)
                    Assert.ThrowsAny(Of Exception)(Sub() arr.Unload(0))
                    Assert.ThrowsAny(Of Exception)(Sub() arr.Item(2))
                    Dim cc As VB6ControlCollection = form.Controls6, n As Integer = cc.Count
                    ' The collection takes a VB class name and a control name, and Remove finds
                    ' the added label again by that name.
                    cc.Add("VB.Label", "lblTmp")
                    Assert.Equal(n + 1, cc.Count)
                    cc.Remove("lblTmp")
                    Assert.Equal(n, cc.Count)
                End Using
            End Sub)
    End Sub

    ' Menus keep Checked/Enabled and raise Click the way ported code subscribes to it.
    <Fact>
    Public Sub MenuClickCheckedAndEnabled()
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form
                    Dim bar As New VB6MainMenu
                    Dim mnuFile As New VB6Menu With {.Name = "mnuFile", .Caption = "&File"}
                    Dim mnuOpen As New VB6Menu With {.Name = "mnuOpen", .Caption = "&Open"}
                    mnuFile.DropDownItems.Add(mnuOpen)
                    bar.Items.Add(mnuFile)
                    form.Controls.Add(bar)
                    form.MainMenuStrip = bar
                    Dim clicks As Integer = 0
                    AddHandler mnuOpen.Click, Sub() clicks += 1
                    form.Show()
                    ' Checked is set before the click, so the check after it shows that a click
                    ' leaves Checked as it was.
                    mnuOpen.Checked = True
                    mnuOpen.PerformClick()
                    Assert.Equal(1, clicks)
                    Assert.True(mnuOpen.Checked)
                    Dim mnuSep As New VB6Menu With {.Name = "mnuSep", .Caption = "x"}
                    mnuFile.DropDownItems.Add(mnuSep)
                    ' When a caption becomes "-", the menu must be replaced by a separator at the
                    ' same place in DropDownItems.
                    mnuSep.Caption = "-"
                    Assert.IsType(Of ToolStripSeparator)(mnuFile.DropDownItems(1))
                    ' When the caption changes back, the same VB6Menu object must return to index
                    ' 1, not a new one.
                    mnuSep.Caption = "Close"
                    Assert.Same(mnuSep, mnuFile.DropDownItems(1))
                    form.Close()
                End Using
            End Sub)
    End Sub

    ' DirListBox and FileListBox follow Path and Pattern on a temp folder.
    <Fact>
    Public Sub DirAndFileListBoxFollowPathAndPattern()
        ' A new folder named with a GUID holds one subfolder and two files, so the counts below
        ' depend on nothing else in the temp directory.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "tforms_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "sub"))
        File.WriteAllText(Path.Combine(dir, "a.txt"), "")
        File.WriteAllText(Path.Combine(dir, "b.log"), "")
        Try
            RunInMessageLoop(
                Sub()
                    Using form As New VB6Form
                        Dim files As New VB6FileListBox
                        Dim dirs As New VB6DirListBox
                        files.BeginInit()
                        form.Controls.Add(files)
                        files.EndInit()
                        form.Controls.Add(dirs)
                        form.Show()
                        Dim changes As Integer = 0
                        AddHandler files.PatternChange, Sub() changes += 1
                        files.Path = dir
                        ' The default pattern lists both files. The subfolder is not a file, so
                        ' the count is 2.
                        Assert.Equal(2, files.ListCount)
                        ' The pattern *.txt leaves only a.txt, and the handler counts exactly one
                        ' PatternChange.
                        files.Pattern = "*.txt"
                        Assert.Equal(1, files.ListCount)
                        Assert.Equal("a.txt", files.List(0))
                        Assert.Equal(1, changes)
                        ' Switching to extended multi-select must keep FileName on the listed
                        ' file.
                        files.MultiSelect = VBRUN.MultiSelectConstants.vbMultiSelectExtended
                        Assert.Equal("a.txt", files.FileName)
                        dirs.Path = dir
                        Assert.Equal(dir, dirs.Path)
                        ' A relative path is resolved against the process's current directory.
                        dirs.Path = "."
                        Assert.Equal(Directory.GetCurrentDirectory(), dirs.Path)
                        Assert.True(dirs.ListCount >= 1)
                        form.Close()
                    End Using
                End Sub)
        Finally
            ' The folder is deleted recursively in Finally, so a failing assertion does not leave
            ' it behind.
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' Job 24: the common dialog shows the printer dialog, where a person (xdotool) picks the other printer,
    ' pages 2-4 and 3 copies, and reads the choice back; with PrinterDefault the program's Printer follows
    ' the new default. Escape cancels, and also ends a dialog the keys missed.
    <Fact>
    Public Sub CommonDialogShowPrinterHandsBackTheChoice()
        ' Each call starts a background shell, so the keys can reach the dialog while ShowPrinter
        ' blocks on it. The 20-second timeout and the closing Escape make sure a dialog the keys
        ' missed still ends.
        Dim keys = Sub(k As String) Process.Start("sh", "-c ""timeout 20 xdotool search --sync --onlyvisible --name '^Print$' windowactivate --sync key --delay 100 " & k & "; xdotool search --onlyvisible --name '^Print$' key Escape""")
        Try
            RunInMessageLoop(
                Sub()
                    ' The limits of 1 to 9 start with all pages selected, and the typed page
                    ' numbers 2 and 4 have to fall inside them.
                    Dim cd As New VB6CommonDialog With {.Min = 1, .Max = 9, .FromPage = 1, .ToPage = 9, .Copies = 1, .PrinterDefault = True}
                    ' The keys are started before ShowPrinter, because ShowPrinter does not return
                    ' until the dialog closes.
                    keys("Down alt+g alt+f End BackSpace 2 alt+t End BackSpace 4 Tab End BackSpace 3 Return")
                    cd.ShowPrinter()
                    Assert.Equal(3, cd.Copies)
                    Assert.Equal(2, cd.FromPage)
                    Assert.Equal(4, cd.ToPage)
                    ' The mask keeps the two low flag bits, which hold the page-range choice. The
                    ' typed page numbers must have selected the page-number option.
                    Assert.Equal(MSComDlg.PrinterConstants.cdlPDPageNums, cd.Flags And 3)
                    ' Down picked the other printer, and PrinterDefault must have made the
                    ' program's Printer follow the new choice.
                    Assert.Equal("VBLibraryFile", VB6Helpers.Printer.DeviceName)
                    cd.CancelError = True
                    keys("Escape")
                    ' With CancelError set, the Escape must surface as error 32755 rather than a
                    ' quiet return.
                    Assert.Equal(32755, ErrNumber(Sub() cd.ShowPrinter()))
                    Assert.ThrowsAny(Of Exception)(Sub() cd.Action = 9)
                End Sub)
        Finally
            ' The other tests print to VBLibraryTest, CUPS's default (see .ci/run).
            Process.Start("lpoptions", "-d VBLibraryTest").WaitForExit()
            Dim reloaded = Drawing.Printing.PrinterSettings.InstalledPrinters
            ' The Printer is reselected by name, so the tests that follow print to the restored
            ' default.
            VB6Helpers.Printer.SetPrinterByName("VBLibraryTest")
        End Try
    End Sub

    ' Cancelling a dialog raises error 32755 only with CancelError set.
    <Fact>
    Public Sub CommonDialogCancelError()
        RunInMessageLoop(
            Sub()
                Dim cd As New VB6CommonDialog
                ' The substituted dialog returns False from RunDialog, so each ShowColor behaves
                ' as a cancel without opening a window.
                cd.ColorDialog = New CancelledColorDialog
                ' Without CancelError the cancel returns quietly, so this first ShowColor must not
                ' throw.
                cd.ShowColor()
                cd.CancelError = True
                Assert.ThrowsAny(Of Exception)(Sub() cd.ShowColor())
                Assert.Equal(32755, Err.Number)
                ' Err still holds the number after the exception, so it is cleared before the test
                ' ends.
                Err.Clear()
            End Sub)
    End Sub

    ' With the create prompt, the save dialog takes the name of a file that does not exist yet.
    <Fact>
    Public Sub CommonDialogShowSaveTakesANewFileWithTheCreatePrompt()
        ' The GUID in the name means the file does not exist yet, which is the case the create
        ' prompt covers.
        Dim file As String = Path.Combine(Path.GetTempPath(), "new" & Guid.NewGuid().ToString("N") & ".txt")
        RunInMessageLoop(
            Sub()
                Dim cd As New VB6CommonDialog With {.Flags = MSComDlg.FileOpenConstants.cdlOFNCreatePrompt}
                ' The script types the full path and presses Return twice with pauses between, so
                ' a follow-up prompt can also be answered. It then sends Escape to any Save As
                ' window still open, so ShowSave cannot wait forever.
                Process.Start("sh", "-c ""timeout 20 xdotool search --sync --onlyvisible --name '^Save As$' windowactivate --sync type --delay 50 '" & file & "'; sleep 1; xdotool key Return; sleep 2; xdotool key Return; sleep 2; xdotool search --onlyvisible --name '^Save As$' key Escape""")
                cd.ShowSave()
                ' FileName must hold the typed path exactly.
                Assert.Equal(file, cd.FileName)
            End Sub)
    End Sub

    ' A colour dialog the user cancels at once (no window is shown).
    Private Class CancelledColorDialog
        Inherits ColorDialog
        Protected Overrides Function RunDialog(hwndOwner As IntPtr) As Boolean
            ' A False result from RunDialog makes ShowDialog report Cancel, and no window is ever
            ' shown.
            Return False
        End Function
    End Class

    ' A scale left out of ScaleX/ScaleY is the form's own ScaleMode (twips here).
    <Fact>
    Public Sub ScaleXYWithOneScaleOmitted()
        Using form As New VB6Form
            ' With the target scale left out, the form's ScaleMode (twips) is used, so 10 pixels
            ' become 10 times TwipsPerPixelX.
            Assert.Equal(10 * VB6Helpers.Screen.TwipsPerPixelX, form.ScaleX(10, VBRUN.ScaleModeConstants.vbPixels), 2)
            ' With the source scale left out, the value is read as twips, which converts back to
            ' 10 pixels.
            Assert.Equal(10, form.ScaleY(10 * VB6Helpers.Screen.TwipsPerPixelY, , VBRUN.ScaleModeConstants.vbPixels), 2)
        End Using
    End Sub

    ' After a modal dialog (the message box that shows the example's command line,
    ' closed with Return), the main form's modeless Show runs in the library's loop, so the
    ' program ends when that form is closed.
    <Fact>
    Public Sub ModelessShowAfterAModalDialog()
        Using example As Process = StartExample("hello")
            Try
                ' The argument hello is the text the example's message box shows. Return closes
                ' that box before the main form is looked up.
                Dim box As String = RunX("xdotool", "search --sync --onlyvisible --name ""^Example$""").Split(ControlChars.Lf)(0)
                RunX("xdotool", "windowactivate --sync " & box & " key Return")
                Dim window As String = RunX("xdotool", "search --sync --onlyvisible --name ""VBLibrary example""").Split(ControlChars.Lf)(0)
                RunX("wmctrl", "-i -c " & window)
                Assert.True(example.WaitForExit(20000), "the example did not end when its form was closed")
            Finally
                ' The process is killed only if it is still running, so a failed wait does not
                ' leave it behind.
                If Not example.HasExited Then example.Kill()
            End Try
        End Using
    End Sub

    ' With IgnoreLargeChange (the default), a click on a scroll bar's arrow moves it by
    ' SmallChange, a click in its trough by LargeChange, and an arrow click near Max reaches Max.
    <Fact>
    Public Sub ScrollBarsStepBySmallAndLargeChange()
        ' Max 100 with SmallChange 5 and LargeChange 20 gives the steps that are checked: an arrow
        ' click moves 0 to 5, and a trough click moves 5 to 25.
        Dim h As New VB6HScrollBar With {.Max = 100, .SmallChange = 5, .LargeChange = 20}
        Dim v As New VB6VScrollBar With {.Max = 100, .SmallChange = 5, .LargeChange = 20}
        ' The cast makes the call bind to Control.SetBounds, which places the bars in pixels.
        CType(h, Control).SetBounds(10, 10, 200, 20)
        CType(v, Control).SetBounds(230, 10, 20, 200)
        Dim flat As New VB6FlatScrollBar With {.Max = 100}
        CType(flat, Control).SetBounds(10, 50, 200, 20)
        Dim seen As New List(Of Integer), changes As Integer
        AddHandler h.Scroll, Sub() seen.Add(h.Value)
        AddHandler v.Scroll, Sub() seen.Add(v.Value)
        AddHandler flat.Scroll, Sub() seen.Add(flat.Value)
        AddHandler h.Change, Sub() changes += 1
        AddHandler v.Change, Sub() changes += 1
        AddHandler flat.Change, Sub() changes += 1
        ' A real click at a point along the bar (0 its left or top end, 1 its right or bottom end).
        Dim click = Sub(bar As Object, along As Double)
                        Dim c As Control = bar
                        ' The point is on the bar's long axis at the given fraction and centred
                        ' across it. For the 200-pixel bar, 0.98 gives x = CInt(199 * 0.98) = 195,
                        ' on the far arrow, and 0.7 gives 139, in the trough.
                        Dim at As Point = c.PointToScreen(If(c.Width > c.Height, New Point(CInt((c.Width - 1) * along), c.Height \ 2), New Point(c.Width \ 2, CInt((c.Height - 1) * along))))
                        ' The bar is late-bound as Object, so one lambda can read Value on every
                        ' scroll bar type.
                        Dim before As Integer = bar.Value, limit As Date = Now.AddSeconds(3)
                        RunX("xdotool", "mousemove --sync " & at.X & " " & at.Y & " click 1")
                        ' The loop waits up to three seconds for Value to change, pumping messages
                        ' so the click is processed. A click that changes nothing simply times
                        ' out, and the assertion then reports the failure.
                        While bar.Value = before AndAlso Now < limit
                            Application.DoEvents()
                        End While
                    End Sub
        OnForm(New Size(300, 300),
            Sub(form)
                form.Caption = "Scroll bars"
                Application.DoEvents()
                ' Waiting for the window by its caption makes sure it is shown before screen
                ' coordinates are clicked.
                RunX("xdotool", "search --sync --onlyvisible --name ""^Scroll bars$""")
                Application.DoEvents()
                For Each bar As Object In New Object() {h, v}
                    click(bar, 0.98)
                    Assert.Equal(5, CInt(bar.Value))
                    click(bar, 0.7)
                    Assert.Equal(25, CInt(bar.Value))
                    ' From 98, an arrow step of 5 would pass 100, so Value must stop at Max.
                    bar.Value = 98
                    click(bar, 0.98)
                    Assert.Equal(100, CInt(bar.Value))
                Next
                ' With Min above Max, Scroll sees the Value the click leaves, and Change fires once
                ' (after the pointer moves on).
                For Each bar As Object In New Object() {h, v, flat}
                    ' Min 100 and Max 0 make a reversed range, and Value 50 lies inside it.
                    bar.Min = 100 : bar.Max = 0 : bar.Value = 50
                    seen.Clear() : changes = 0
                    click(bar, 0.98)
                    RunX("xdotool", "mousemove_relative --sync 0 1")
                    Dim limit As Date = Now.AddMilliseconds(300)
                    ' The 300 ms pump gives Change time to arrive before the check for a single
                    ' change.
                    While Now < limit : Application.DoEvents() : End While
                    ' The first Scroll must already see the bar's final Value, and exactly one
                    ' Change must have been counted.
                    Assert.Equal({CInt(bar.Value), 1}, {seen(0), changes})
                Next
            End Sub, h, v, flat)
    End Sub

    ' FileListBox and DirListBox list names sorted, whatever order the file system keeps.
    <Fact>
    Public Sub FileAndDirListBoxesAreSorted()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "tsorted_" & Guid.NewGuid().ToString("N"))
        ' The names are in scrambled order, and each one is used for a subfolder and for a .txt
        ' file, so both lists have six entries to compare.
        Dim names As String() = {"b", "f", "c", "e", "a", "d"}
        For Each name In names
            Directory.CreateDirectory(Path.Combine(dir, name))
            File.WriteAllText(Path.Combine(dir, name & ".txt"), "")
        Next
        Dim files As New VB6FileListBox, dirs As New VB6DirListBox
        Try
            OnForm(Sub(form)
                       files.Path = dir
                       dirs.Path = dir
                       ' The expected order is a plain OrderBy on the names, so the files run from
                       ' a.txt to f.txt.
                       Assert.Equal(names.OrderBy(Function(n) n).Select(Function(n) n & ".txt"), Enumerable.Range(0, files.ListCount).Select(Function(i) files.List(i)))
                       ' Each DirListBox entry is reduced to its last character, which for these
                       ' one-letter subfolders is the folder name.
                       Assert.Equal(names.OrderBy(Function(n) n), Enumerable.Range(0, dirs.ListCount).Select(Function(i) dirs.List(i).Last().ToString()))
                   End Sub, files, dirs)
        Finally
            ' The folder is deleted recursively in Finally, so the folders and files go even when
            ' an order check fails.
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
