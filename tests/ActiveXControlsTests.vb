Imports VBLibrary.ActiveTransition

Public Class ActiveXControlsTests

    <Fact>
    Public Sub ResizerScalesControlsWithTheForm()
        Dim rs As New VB6SSResizer, btn As New VB6CommandButton, fixedLbl As New VB6Label
        btn.SetBounds(20, 20, 100, 40)
        fixedLbl.SetBounds(200, 200, 50, 20)
        Dim font0 = btn.Font.Size
        OnForm(New Size(400, 300),
            Sub(f)
                Dim completes As Integer
                AddHandler rs.BeforeResize,
                    Sub(ctl, opts)
                        ' Clearing both flags in BeforeResize leaves the label where it is while
                        ' the button is still scaled.
                        If ctl Is fixedLbl Then opts.ApplyNewPosition = False : opts.ApplyNewSize = False
                    End Sub
                AddHandler rs.ResizeComplete, Sub() completes += 1
                ' Growing the form from 400x300 to 600x330 gives factors 1.5 across and 1.1 down,
                ' so the button's 20,20,100,40 becomes 30,22,150,44 and its font grows by the
                ' factor 1.1.
                CType(f, Form).Size = New Size(600, 330)
                Assert.Equal(New Rectangle(30, 22, 150, 44), btn.Bounds)
                Assert.InRange(btn.Font.Size, font0 * 1.1 - 0.01, font0 * 1.1 + 0.01)
                Assert.Equal(New Rectangle(200, 200, 50, 20), fixedLbl.Bounds)
                ' One resize of the form is expected to raise ResizeComplete exactly once.
                Assert.Equal(1, completes)

                rs.MinWidth = 3000 : rs.MinHeight = 1500
                ' MinWidth and MinHeight are given in twips; ScaleX and ScaleY from mode 1 to mode
                ' 3 turn them into the pixels expected in the form's MinimumSize.
                Assert.Equal(New Size(CInt(f.ScaleX(3000, 1, 3)), CInt(f.ScaleY(1500, 1, 3))), f.MinimumSize)
                rs.Enabled = False
                ' Disabling the resizer clears the minimum size and stops scaling, so shrinking
                ' the form back leaves the button at its scaled bounds.
                Assert.Equal(Size.Empty, f.MinimumSize)
                CType(f, Form).Size = New Size(400, 300)
                Assert.Equal(New Rectangle(30, 22, 150, 44), btn.Bounds)
            End Sub, rs, btn, fixedLbl)
    End Sub

    <Fact>
    Public Sub TransitionAndScrollHostControls()
        Dim tr As New VB6SSTransition, sc As New VB6SSScroll, txt As New VB6TextBox, btn As New VB6CommandButton
        tr.SetBounds(0, 0, 150, 100)
        sc.SetBounds(160, 0, 200, 150)
        btn.SetBounds(10, 100, 60, 20)
        OnForm(New Size(400, 300),
            Sub(f)
                ' AddControl moves the text box into the transition control; RemoveControl later
                ' hands it back to the form.
                tr.AddControl(txt)
                Assert.Same(tr, CType(txt, Control).Parent)
                Dim seen As String = Nothing, frozen As Boolean, freezeErr As Integer
                AddHandler tr.TransitionPrepare,
                    Sub(ByRef type As Constants_TransitionType, ByRef duration As Integer, tag As Object)
                        seen = type & "/" & duration & "/" & CStr(tag)
                        frozen = tr.FreezeImage
                        ' FreezeImage reads True during TransitionPrepare, and setting it there is
                        ' expected to raise 31053; once Transition returns it reads False.
                        freezeErr = ErrNumber(Sub() tr.FreezeImage = False)
                    End Sub
                tr.Transition(Constants_TransitionType.ssBoxIn, 500, "go")
                Assert.Equal("3/500/go", seen)
                Assert.True(frozen)
                Assert.Equal(31053, freezeErr)
                Assert.False(tr.FreezeImage)
                tr.RemoveControl(txt)
                Assert.Same(f, CType(txt, Control).Parent)

                sc.Controls.Add(btn)
                Dim vchanges As Integer
                AddHandler sc.VChange, Sub() vchanges += 1
                Dim y0 = sc.PointToClient(btn.PointToScreen(Point.Empty)).Y
                ' VPosition is in twips; 750 divided by the twips per pixel is how many pixels the
                ' hosted button moves up, with a single VChange.
                sc.VPosition = 750
                Assert.Equal(y0 - CInt(750 / f.ScaleY(1, 3, 1)), sc.PointToClient(btn.PointToScreen(Point.Empty)).Y)
                Assert.Equal(1, vchanges)
                ' The last pixel row of the scrolling area can be brought into view.
                Dim tpp = f.ScaleY(1, 3, 1), visible = sc.ClientSize.Height - SystemInformation.HorizontalScrollBarHeight
                Dim last As New VB6Label
                sc.Controls.Add(last)
                ' The label's bottom edge lands on the last pixel row of ScrollingHeight,
                ' converted from twips to pixels.
                last.SetBounds(0, CInt(sc.ScrollingHeight / tpp) - 10, 20, 10)
                sc.VPosition = sc.ScrollingHeight - CInt(visible * tpp)
                Assert.Equal(visible, sc.PointToClient(last.PointToScreen(New Point(0, 10))).Y)
                ' So it can when the user drags the bar's thumb to the end (xdotool).
                sc.VPosition = 0
                Dim bar = CType(sc, Control).Controls.OfType(Of VScrollBar)().First()
                ' The thumb is grabbed just below the top arrow and dragged to y 600, past the
                ' bar's end, so scrolling must stop at its maximum; the drag runs on a worker
                ' task.
                Dim drag = Task.Run(Sub() RunX("xdotool", String.Format("mousemove --window {0} {1} {2} sleep 0.3 mousedown 1 sleep 0.3 mousemove --window {0} {1} 60 sleep 0.3 mousemove --window {0} {1} 600 sleep 0.3 mouseup 1", bar.Handle, bar.Width \ 2, SystemInformation.VerticalScrollBarArrowHeight + 3)))
                ' The UI thread keeps pumping so the bar receives the real mouse events; the extra
                ' DoEvents handles what the release queued.
                While Not drag.IsCompleted : Application.DoEvents() : End While
                Application.DoEvents()
                Assert.Equal(visible, sc.PointToClient(last.PointToScreen(New Point(0, 10))).Y)
            End Sub, tr, sc, txt)
    End Sub

    <Fact>
    Public Sub SysInfoReportsScreenAndSystem()
        Dim si As New VB6SysInfo
        Dim work = Screen.PrimaryScreen.WorkingArea
        ' SysInfo reports screen measures in twips, so each pixel measure is multiplied by the
        ' twips per pixel.
        Assert.Equal(CSng(work.Width * VB6Helpers.Screen.TwipsPerPixelX), si.WorkAreaWidth)
        Assert.Equal(CSng(work.Height * VB6Helpers.Screen.TwipsPerPixelY), si.WorkAreaHeight)
        Assert.Equal(CSng(SystemInformation.HorizontalScrollBarHeight * VB6Helpers.Screen.TwipsPerPixelY), si.ScrollBarSize)
        Assert.Equal(CShort(PlatformID.Unix), si.OSPlatform)
        Dim v = Environment.OSVersion.Version
        ' OSVersion puts the minor version in hundredths, so 5.4 reads 5.04; compared to three
        ' decimals.
        Assert.Equal(CSng(v.Major + v.Minor / 100), si.OSVersion, 3)
    End Sub

    <Fact>
    Public Sub PictureClipCutsCells()
        Dim colors = {Color.Red, Color.Green, Color.Blue, Color.Yellow, Color.Cyan, Color.Magenta}
        Dim bmp As New Bitmap(60, 40)
        Using g = Graphics.FromImage(bmp)
            ' Colour i fills the 20x20 square at column i Mod 3 and row i \ 3, so cell 4 is column
            ' 1, row 1: cyan.
            For i = 0 To 5
                Using b As New SolidBrush(colors(i))
                    g.FillRectangle(b, (i Mod 3) * 20, (i \ 3) * 20, 20, 20)
                End Using
            Next
        End Using
        Using pc As New VB6PictureClip With {.Picture = bmp, .Cols = 3, .Rows = 2}
            Assert.Equal(20S, pc.CellWidth)
            Dim cell = DirectCast(pc.GraphicCell(4), Bitmap)
            Assert.Equal(New Size(20, 20), cell.Size)
            Assert.Equal(Color.Cyan.ToArgb(), cell.GetPixel(1, 1).ToArgb())
            Assert.Equal(Color.Cyan.ToArgb(), cell.GetPixel(18, 18).ToArgb())
            ' Cells are numbered 0 to 5 here, so 6 is out of range and raises 32006.
            Assert.Equal(32006, ErrNumber(Sub() pc.GraphicCell(6).Dispose()))

            ' The clip is the right column, blue over magenta, stretched to 10x10, so pixel row 1
            ' lies in blue and row 8 in magenta.
            pc.ClipX = 40 : pc.ClipY = 0 : pc.ClipWidth = 20 : pc.ClipHeight = 40
            pc.StretchX = 10 : pc.StretchY = 10
            Dim clip = DirectCast(pc.Clip, Bitmap)
            Assert.Equal(New Size(10, 10), clip.Size)
            Assert.Equal(Color.Blue.ToArgb(), clip.GetPixel(5, 1).ToArgb())
            Assert.Equal(Color.Magenta.ToArgb(), clip.GetPixel(5, 8).ToArgb())
            pc.ClipWidth = 0
            Assert.Equal(380, ErrNumber(Sub() pc.Clip.Dispose()))
            pc.Picture = New Bitmap(70, 40) : pc.Cols = 4
            ' 70 pixels over 4 columns gives 17, the fraction dropped.
            Assert.Equal(17S, pc.CellWidth)
        End Using
    End Sub

    <Fact>
    Public Sub ThreeDButtonsOptionsAndRibbons()
        Dim cmd As New VB6SSCommand, fr1 As New VB6SSFrame, fr2 As New VB6SSFrame
        Dim o1 As New VB6SSOption, o2 As New VB6SSOption, o3 As New VB6SSOption
        Dim r1 As New VB6SSRibbon, r2 As New VB6SSRibbon, r3 As New VB6SSRibbon With {.GroupNumber = 2}
        Dim ph As New VB6Placeholder
        ' o1 and o2 share fr1 while o3 sits in fr2, so option groups follow the containing frame.
        fr1.Controls.AddRange({o1, o2})
        fr2.Controls.Add(o3)
        OnForm(New Size(400, 300),
            Sub(f)
                Dim log As New List(Of String)
                AddHandler cmd.Click, Sub() log.Add("cmd:" & cmd.Value)
                ' Setting Value raises Click with Value True, then DoClick raises it with Value
                ' False, and the button ends released.
                cmd.Value = True
                cmd.DoClick()
                Assert.Equal({"cmd:True", "cmd:False"}, log)
                Assert.False(cmd.Value)

                log.Clear()
                AddHandler o2.Click, Sub(ByRef v As Short) log.Add("o2:" & v)
                o1.Value = True : o3.Value = True
                ' Choosing o2 releases o1 in its frame, leaves o3 pressed in the other, and o2's
                ' Click reports -1.
                o2.Value = True
                Assert.False(o1.Value)
                Assert.True(o3.Value)
                Assert.Equal({"o2:-1"}, log)

                log.Clear()
                AddHandler r1.Click, Sub(ByRef v As Short) log.Add("r1:" & v)
                ' r1 and r2 share the default group while r3 is in group 2, so pressing r2
                ' releases r1 (logged -1, then 0) and r3 stays down.
                r1.Value = True : r3.Value = True
                r2.Value = True
                Assert.False(r1.Value)
                Assert.True(r3.Value)
                Assert.Equal({"r1:-1", "r1:0"}, log)
                ' Without GroupAllowAllUp the group's only pressed button cannot be released.
                r1.GroupAllowAllUp = False : r2.GroupAllowAllUp = False
                r2.Value = False
                Assert.True(r2.Value)
                Assert.False(r1.Value)

                ' Move takes twips; the expected bounds are their pixel equivalents.
                ph.Move(1500, 750, 3000, 1500)
                Assert.Equal(New Rectangle(CInt(f.ScaleX(1500, 1, 3)), CInt(f.ScaleY(750, 1, 3)), CInt(f.ScaleX(3000, 1, 3)), CInt(f.ScaleY(1500, 1, 3))), ph.Bounds)
            End Sub, cmd, fr1, fr2, r1, r2, r3, ph)
    End Sub

    Private Class Doc
        Inherits VB6UserDocument
        Public ReadOnly Inner As New VB6TextBox With {.Text = "page"}
        Public Sub New()
            Controls.Add(Inner)
        End Sub
    End Class

    <Fact>
    Public Sub UserDocumentPrintsItsClientArea()
        Dim d As New Doc
        d.SetBounds(10, 10, 200, 120)
        OnForm(New Size(400, 300),
            Sub(f)
                ' CupsJobs counts print jobs, so one PrintForm call must add exactly one.
                Dim jobs = CupsJobs()
                d.PrintForm()
                Assert.Equal(jobs + 1, CupsJobs())
            End Sub, d)
    End Sub

End Class
