Imports VBLibrary.Events

Public Class ControlsTests

    <Fact>
    Public Sub CommonControlsJob()
        Dim lv As New VB6ListView, tv As New VB6TreeView, tb As New VB6Toolbar, sb As New VB6StatusBar
        Dim slider As New VB6Slider, pb As New VB6ProgressBar, ts As New VB6TabStrip, ic As New VB6ImageCombo
        OnForm(
            Sub(f)
                lv.ListItems.Add(, "a", "Alpha")
                lv.ListItems.Add(, "b", "Beta")
                ' Items are found by key; adding a key already present raises 35602 and reading a
                ' missing key raises 35601.
                Assert.Equal("Beta", lv.ListItems("b").Text)
                Assert.Equal(2, lv.ListItems.Count)
                Assert.Equal(35602, ErrNumber(Sub() lv.ListItems.Add(, "a", "Again")))
                Assert.Equal(35601, ErrNumber(Sub() lv.ListItems.Item("zz").Text = ""))

                Dim root = tv.Nodes.Add(, , "r", "Root")
                tv.Nodes.Add("r", MSComctlLib.TreeRelationshipConstants.tvwChild, "c1", "Child1")
                ' Adding c0 as tvwPrevious of c1 puts it before c1 under the same parent, so the
                ' root has two children and Child0 comes first.
                tv.Nodes.Add("c1", MSComctlLib.TreeRelationshipConstants.tvwPrevious, "c0", "Child0")
                Assert.Equal(2, root.Children)
                Assert.Equal("Child0", root.Child.Text)
                Assert.Same(root, tv.Nodes("c1").Parent)

                tb.Buttons.Add(, "save", "Save")
                Dim clicked As String = Nothing
                AddHandler tb.ButtonClick, Sub(b) clicked = b.Key
                ' Clicking the underlying strip item raises ButtonClick with the VB button, whose
                ' Key is recorded.
                tb.Buttons("save").Object.PerformClick()
                Assert.Equal("save", clicked)

                sb.Panels.Add(, "msg", "Ready")
                Assert.Equal("Ready", sb.Panels("msg").Text)

                slider.Min = 0 : slider.Max = 10
                ' Values outside Min..Max are clamped: 50 becomes 10 and -5 becomes 0.
                slider.Value = 50
                Assert.Equal(10, slider.Value)
                slider.Value = -5
                Assert.Equal(0, slider.Value)

                pb.Min = 0 : pb.Max = 200 : pb.Value = 150
                Assert.Equal(150.0!, pb.Value)

                ts.Tabs.Add(, "one", "One")
                ts.Tabs.Add(, "two", "Two")
                ts.SelectedItem = ts.Tabs("two")
                Assert.Equal(2, ts.SelectedItem.Index)
                ' Deselecting the selected tab does not clear the selection.
                ts.Tabs("one").Selected = False
                Assert.Equal(2, ts.SelectedItem.Index)
                ' Reselecting the selected tab raises Click unless BeforeClick cancels it.
                Dim tabClicks As Integer, noClick As Short = -1
                AddHandler ts.BeforeClick, Sub(ByRef cancel As Short) cancel = noClick
                AddHandler ts.Click, Sub() tabClicks += 1
                ' With noClick at -1 BeforeClick cancels, so this first reselection raises no
                ' Click; after noClick becomes 0 the second one does, giving one Click in all.
                ts.SelectedItem = ts.SelectedItem
                noClick = 0
                ts.SelectedItem = ts.SelectedItem
                Assert.Equal(1, tabClicks)

                ic.ComboItems.Add(, "x", "Ex")
                Assert.Equal("Ex", ic.ComboItems("x").Text)
                ic.ComboItems("x").Selected = True
                ' Deselecting the only selected item leaves the combo with no SelectedItem.
                ic.ComboItems("x").Selected = False
                Assert.False(ic.ComboItems("x").Selected)
                Assert.Null(ic.SelectedItem)
            End Sub, lv, tv, tb, sb, slider, pb, ts, ic)
    End Sub

    <Fact>
    Public Sub ImageListImagesByKey()
        Dim il As New VB6ImageList
        ' The wrapped ImageList is set between BeginInit and EndInit before any image is added.
        il.BeginInit()
        il.ImageList = New ImageList
        il.EndInit()
        il.ListImages.Add(, "red", New Bitmap(16, 16))
        il.ListImages.Add(, "blue", New Bitmap(16, 16))
        Assert.Equal(2, il.ListImages("blue").Index)
        Assert.Equal(35602, ErrNumber(Sub() il.ListImages.Add(, "red", New Bitmap(16, 16))))
        ' Adding at index 1 puts green first, so red moves from zero-based position 0 to 1 in the
        ' wrapped list.
        il.ListImages.Add(1, "green", New Bitmap(16, 16))
        Assert.Equal("green", il.ImageList.Images.Keys(0))
        Assert.Equal(1, il.ImageList.Images.IndexOfKey("red"))
        ' BackColor pixels of the first image come out as MaskColor under a blank second image.
        Dim back As New Bitmap(16, 16)
        Graphics.FromImage(back).Clear(il.BackColor)
        il.ListImages.Add(, "back", back)
        ' back is filled with BackColor and blue is a blank 16x16 bitmap, so the top-left pixel of
        ' the overlay is expected to be MaskColor.
        Assert.Equal(il.MaskColor.ToArgb(), CType(il.Overlay("back", "blue"), Bitmap).GetPixel(0, 0).ToArgb())
    End Sub

    <Fact>
    Public Sub CommonControls2Job()
        Dim dtp As New VB6DTPicker, mv As New VB6MonthView, ud As New VB6UpDown, txt As New VB6TextBox
        Dim fsb As New VB6FlatScrollBar
        txt.Name = "Text1"
        OnForm(
            Sub(f)
                dtp.Value = #3/15/2021#
                Assert.Equal(2021S, dtp.Year)
                Assert.Equal(3S, dtp.Month)
                mv.Value = #7/4/2020#
                Assert.Equal(4S, mv.Day)

                ud.Min = 0 : ud.Max = 20
                ud.BuddyControl = txt
                ud.BuddyProperty = "Text"
                ud.SyncBuddy = True
                ' With SyncBuddy on, setting Value writes "7" into the buddy's Text property.
                ud.Value = 7
                Assert.Equal("7", txt.Text)
                txt.Text = "15"
                Assert.Equal(15, ud.Value)
                ' Buddy text beyond Max is clamped to 20, yet assigning 30 to Value directly
                ' raises 380.
                txt.Text = "99"
                Assert.Equal(20, ud.Value)
                Assert.Equal(380, ErrNumber(Sub() ud.Value = 30))

                fsb.Min = 0 : fsb.Max = 100 : fsb.Value = 40
                Assert.Equal(40, fsb.Value)
            End Sub, dtp, mv, ud, txt, fsb)
    End Sub

    <Fact>
    Public Sub OtherActiveXJob()
        Dim grid As New VB6MSFlexGrid, mask As New VB6MaskEdBox, tab As New VB6SSTab, panel As New VB6SSPanel
        Dim chk As New VB6SSCheck
        mask.Mask = "##-##"
        OnForm(
            Sub(f)
                grid.Rows = 3 : grid.Cols = 4
                grid.TextMatrix(2, 3) = "x"
                Assert.Equal("x", grid.TextMatrix(2, 3))
                ' AddItem splits its text on tabs, so the new row 3 gets "a" in column 0 and "b"
                ' in column 1.
                grid.AddItem("a" & vbTab & "b")
                Assert.Equal(4, grid.Rows)
                Assert.Equal("b", grid.TextMatrix(3, 1))
                ' A selection may run up and left from the current cell.
                grid.Row = 3 : grid.Col = 3
                ' The selection runs from row 3, column 3 back to row 1, column 1: three rows by
                ' three columns, 9 cells.
                grid.RowSel = 1 : grid.ColSel = 1
                Assert.Equal(9, grid.DataGridView.SelectedCells.Count)
                grid.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionByColumn
                grid.Cols = 5
                Assert.Equal(5, grid.Cols)

                mask.Text = "12-34"
                Assert.Equal("12-34", mask.Text)
                ' ClipText drops the mask's literal dash, and reading it leaves Text unchanged.
                Assert.Equal("1234", mask.ClipText)
                Assert.Equal("12-34", mask.Text)

                tab.Tabs = 3
                Dim clicks As Integer
                AddHandler tab.Click, Sub(ByRef prev As Short) clicks += 1
                ' Moving to tab 2 raises Click once.
                tab.Tab = 2
                Assert.Equal(2S, tab.Tab)
                Assert.Equal(1, clicks)
                tab.TabCaption(2) = "Third"
                tab.TabVisible(0) = False
                ' Caption reads and writes the current tab's caption, and a doubled ampersand is
                ' stored as one.
                Assert.Equal("Third", tab.Caption)
                tab.Caption = "R&&D"
                Assert.Equal("R&D", tab.TabCaption(2))
#Disable Warning BC40000
                ' Two tabs per row with three tabs takes more than one row, so Multiline turns on.
                tab.TabsPerRow = 2
#Enable Warning BC40000
                Assert.True(tab.Multiline)

                panel.Caption = "Panel"
                Assert.Equal("Panel", panel.Caption)
                ' A two-state 3D check box reads back True (-1) once checked.
                chk.Value = 1
                ' A checked two-state box reads back -1, the VB True value.
                Assert.Equal(-1, CInt(chk.Value))
            End Sub, grid, mask, tab, panel, chk)
    End Sub

    ''' <summary>Runs xdotool (a person's mouse and keyboard) while the form goes on taking its events.</summary>
    Private Shared Sub UserInput(ByVal arguments As String, ByVal done As Func(Of Boolean))
        ' xdotool runs on a worker task so the UI thread can pump messages meanwhile; without the
        ' pumping the form would not see the input it sends.
        Dim x As Task = Task.Run(Sub() RunX("xdotool", arguments))
        Dim deadline As Date = Now.AddSeconds(20)
        ' The loop ends only once xdotool is done and done() holds, or after 20 seconds, so the UI
        ' thread never waits forever.
        While Not (x.IsCompleted AndAlso done()) AndAlso Now < deadline
            Application.DoEvents()
        End While
        ' Wait surfaces any failure from running xdotool on the test thread.
        x.Wait()
    End Sub

    <Fact>
    Public Sub FlexGridSortRowDataPositionsAndMouseCell()
        Dim grid As New VB6MSFlexGrid With {.Size = New Size(300, 150)}
        OnForm(New Size(400, 300),
            Sub(f)
                grid.Cols = 3 : grid.Rows = 1
                For Each item In {"b", "10", "B", "9", "a"}
                    grid.AddItem(vbTab & item)
                    ' Each row's RowData is the row count just after it was added, so b to a get 2
                    ' to 6 in order of insertion.
                    grid.RowData(grid.Rows - 1) = grid.Rows
                Next
                grid.ColData(1) = 7
                Assert.Equal(7, grid.ColData(1))
                ' A column whose ColData was never set reads 0.
                Assert.Equal(0, grid.ColData(2))
                Dim column1 = Function() String.Join(",", Enumerable.Range(1, grid.Rows - 1).Select(Function(r) grid.TextMatrix(r, 1)))
                grid.Col = 1
                grid.Sort = MSFlexGridLib.SortSettings.flexSortGenericAscending
                ' Generic sorting puts numbers first in numeric order (9 before 10), then the
                ' text.
                Assert.Equal("9,10,a,b,B", column1())
                grid.Sort = MSFlexGridLib.SortSettings.flexSortStringAscending
                ' Plain string order compares characters, so "10" precedes "9" and "B" precedes
                ' "a".
                Assert.Equal("10,9,B,a,b", column1())
                grid.Sort = MSFlexGridLib.SortSettings.flexSortStringNoCaseDescending
                Assert.Equal("B,b,a,9,10", column1())
                grid.Sort = MSFlexGridLib.SortSettings.flexSortNumericDescending
                ' Numeric descending puts 10 and 9 first; the text rows, worth no number, come
                ' after in their previous order.
                Assert.Equal("10,9,B,b,a", column1())
                ' Custom: the Compare event orders the rows by their RowData, which moved with them.
                AddHandler grid.Compare, Sub(r1, r2, ByRef cmp) cmp = Math.Sign(grid.RowData(r1) - grid.RowData(r2))
                grid.Sort = MSFlexGridLib.SortSettings.flexSortCustom
                ' Ordering by RowData 2 to 6 restores the insertion order b,10,B,9,a, which shows
                ' RowData travelled with the sorted rows.
                Assert.Equal("b,10,B,9,a", column1())

                grid.ColWidth(0) = 900 : grid.RowHeight(1) = 450
                Assert.Equal(0, grid.ColPos(0))
                ' ColPos is the sum of the widths to the left, so column 2 starts at width 0 plus
                ' width 1; RowPos works the same down the rows.
                Assert.Equal(grid.ColWidth(0) + grid.ColWidth(1), grid.ColPos(2))
                Assert.Equal(grid.RowHeight(0) + grid.RowHeight(1), grid.RowPos(2))
                ' The mouse over row 3, column 2 (after passing row 1).
                Dim cellPoint = Function(r As Integer, c As Integer) grid.PointToScreen(New Point(CInt(f.ScaleX(grid.ColPos(c), 1, 3)) + 5, CInt(f.ScaleY(grid.RowPos(r), 1, 3)) + 5))
                Dim p1 = cellPoint(1, 1), p2 = cellPoint(3, 2)
                ' Passing over row 1 first means MouseRow must change on motion; waiting for
                ' MouseRow = 3 lets the form take the moves.
                UserInput(String.Format("mousemove {0} {1} sleep 0.2 mousemove {2} {3}", p1.X, p1.Y, p2.X, p2.Y), Function() grid.MouseRow = 3)
                Assert.Equal(3, grid.MouseRow)
                Assert.Equal(2, grid.MouseCol)
                ' A click on a fixed column's cell moves to that row, in the first scrollable column.
                grid.FixedCols = 2
                Dim p3 = cellPoint(1, 0)
                ' With two fixed columns, a click on column 0 of row 1 should leave Row at 1 and
                ' Col at 2.
                UserInput(String.Format("mousemove {0} {1} click 1", p3.X, p3.Y), Function() grid.Col = 2)
                Assert.Equal(1, grid.Row)
            End Sub, grid)
    End Sub

    <Fact>
    Public Sub MaskEdBoxTextBeforeShowAndTypedRejection()
        Dim mask As New VB6MaskEdBox, typed As New VB6MaskEdBox
        mask.Mask = "##-##" : typed.Mask = "##-##"
        ' Set as Form_Load does, before the form shows.
        Assert.Equal(380, ErrNumber(Sub() mask.Text = "ab-cd"))
        mask.Text = "12-34"
        Assert.Equal("1234", mask.ClipText)
        typed.Text = ""
        OnForm(
            Sub(f)
                Assert.Equal("12-34", mask.Text)
                Dim rejected As String = Nothing, position As Short = -1
                AddHandler typed.ValidationError, Sub(ByRef text As String, ByRef pos As Short)
                                                      rejected = text : position = pos
                                                  End Sub
                ' The caption gives xdotool a window name to search for and activate before
                ' typing.
                f.Caption = "MaskEdBoxTyping"
                typed.Focus()
                UserInput("search --sync --onlyvisible --name MaskEdBoxTyping windowactivate --sync type 1x", Function() rejected IsNot Nothing)
                ' Typing 1 then x makes x the rejected character: ValidationError gets the text
                ' with it in place, 1x-__, and its zero-based position 1.
                Assert.Equal("1x-__", rejected)
                Assert.Equal(1S, position)
            End Sub, mask, typed)
    End Sub

    <Fact>
    Public Sub ItemCollectionRules()
        Dim lv As New VB6ListView, tv As New VB6TreeView
        OnForm(
            Sub(f)
                ' A key made only of digits raises 35603.
                Assert.Equal(35603, ErrNumber(Sub() lv.ListItems.Add(, "12", "numeric key")))
                lv.ListItems.Add(, "a", "A") : lv.ListItems.Add(, "b", "B") : lv.ListItems.Add(, "c", "C")
                ' Inserting at index 1 puts First at the front: First, A, B, C; removing b then
                ' leaves three items with c third.
                lv.ListItems.Add(1, "first", "First")
                Assert.Equal("First", lv.ListItems(1).Text)
                lv.ListItems.Remove("b")
                Assert.Equal(3, lv.ListItems.Count)
                Assert.Equal(3, lv.ListItems("c").Index)
                Assert.Equal(35600, ErrNumber(Sub() lv.ListItems.Item(9).Text = ""))
                ' Changing a key to one already used raises 35602 and leaves the item as it was.
                Assert.Equal(35602, ErrNumber(Sub() lv.ListItems("a").Key = "c"))
                Assert.Equal("A", lv.ListItems("a").Text)
                ' An insertion index beyond the list raises 35600, the error that reading item 9
                ' gives.
                Assert.Equal(35600, ErrNumber(Sub() lv.ListItems.Add(99, "far", "Far")))

                tv.Nodes.Add(, , "r", "Root")
                tv.Nodes.Add("r", MSComctlLib.TreeRelationshipConstants.tvwChild, "k1", "Kid")
                tv.Nodes.Add("k1", MSComctlLib.TreeRelationshipConstants.tvwChild, "g1", "Grandkid")
                tv.Nodes.Add(, , "s", "Second")
                ' Removing r takes its whole branch, so only s remains and the grandchild's key is
                ' no longer found.
                tv.Nodes.Remove("r")
                Assert.Equal(1, tv.Nodes.Count)
                Assert.Equal(35601, ErrNumber(Sub() tv.Nodes.Item("g1").Text = ""))
            End Sub, lv, tv)
    End Sub

    <Fact>
    Public Sub ActiveXErrorPaths()
        Dim mask As New VB6MaskEdBox, tab As New VB6SSTab, ud As New VB6UpDown
        mask.Mask = "###"
        OnForm(
            Sub(f)
                Dim rejected As String = Nothing
                AddHandler mask.ValidationError, Sub(ByRef text As String, ByRef pos As Short) rejected = text
                ' A mask rejection both raises 380 and fires ValidationError with the rejected
                ' text.
                Assert.Equal(380, ErrNumber(Sub() mask.Text = "abc"))
                Assert.Equal("abc", rejected)
                ' ThrowOnUnsupportedMembers is shared setting, so it is saved here and restored in
                ' Finally whatever the assertion does, keeping other tests unaffected.
                Dim throwing As Boolean = VB6Config.ThrowOnUnsupportedMembers
                VB6Config.ThrowOnUnsupportedMembers = True
#Disable Warning BC40000
                Try
                    Assert.Equal(999, ErrNumber(Sub() mask.MaxLength = 5))
                Finally
                    VB6Config.ThrowOnUnsupportedMembers = throwing
                End Try
                ' With the setting on, MaxLength raises 999 and keeps its value of 0.
                Assert.Equal(0S, mask.MaxLength)
#Enable Warning BC40000

                tab.Tabs = 3
                tab.TabVisible(1) = False
                Assert.False(tab.TabVisible(1))
                ' A hidden tab cannot be selected (380) until it is made visible again.
                Assert.Equal(380, ErrNumber(Sub() tab.Tab = 1))
                tab.TabVisible(1) = True
                tab.Tab = 1
                Assert.Equal(1S, tab.Tab)

                ' BuddyProperty cannot be set while the UpDown has no buddy control: 35754.
                Assert.Equal(35754, ErrNumber(Sub() ud.BuddyProperty = "Text"))
            End Sub, mask, tab, ud)
    End Sub

    ''' <summary>
    ''' A small user control: Bump raises Changed with the new level, the two properties read the
    ''' host's Ambient values, and Save and Load expose the protected property handlers.
    ''' </summary>
    Private Class Gauge
        Inherits VB6UserControl
        Public Event Changed(ByVal level As Integer)
        Public ReadOnly Inner As New VB6TextBox
        Public Level As Integer
        Public Sub New()
            Controls.Add(Inner)
        End Sub
        Public Sub Bump()
            Level += 1
            RaiseEvent Changed(Level)
        End Sub
        Public ReadOnly Property HostBackColor As Color
            Get
                Return Ambient.BackColor
            End Get
        End Property
        Public ReadOnly Property Running As Boolean
            Get
                Return Ambient.UserMode
            End Get
        End Property
        Public Sub Save(ByVal bag As VB6PropertyBag)
            UserControl_WriteProperties(bag)
        End Sub
        Public Sub Load(ByVal bag As VB6PropertyBag)
            UserControl_ReadProperties(bag)
        End Sub
        Protected Overrides Sub UserControl_WriteProperties(ByRef PropBag As VB6PropertyBag)
            ' Level is written with a default of 0, and ReadProperty falls back to 0 when the bag
            ' lacks it.
            PropBag.WriteProperty("Level", Level, 0)
        End Sub
        Protected Overrides Sub UserControl_ReadProperties(ByRef PropBag As VB6PropertyBag)
            Level = CInt(PropBag.ReadProperty("Level", 0))
        End Sub
    End Class

    <Fact>
    Public Sub UserControlJob()
        Dim g As New Gauge
        OnForm(
            Sub(f)
                f.BackColor = Color.Teal
                ' Ambient.UserMode is True once the control sits on a running form, and
                ' Ambient.BackColor follows the form's BackColor.
                Assert.True(g.Running)
                Assert.Equal(Color.Teal, g.HostBackColor)
                Dim seen As Integer
                AddHandler g.Changed, Sub(level) seen = level
                g.Bump() : g.Bump()
                Assert.Equal(2, seen)

                Dim bag As New VB6PropertyBag
                g.Save(bag)
                ' Copying only Contents into a new bag shows the saved state survives outside the
                ' bag that wrote it.
                Dim copy As New VB6PropertyBag With {.Contents = bag.Contents}
                Dim g2 As New Gauge
                g2.Load(copy)
                Assert.Equal(2, g2.Level)
                Assert.Same(g, g.Inner.Parent)
            End Sub, g)
    End Sub

    <Fact>
    Public Sub DataObjectFormats()
        Dim d As New VB6DataObject
        d.SetData("hello")
        ' Text set without a format is found under format 1 and not under 2.
        Assert.True(d.GetFormat(1))
        Assert.Equal("hello", d.GetData(1))
        Assert.False(d.GetFormat(2))
        d.SetData(New String() {"a.txt"}, 15)
        Assert.True(d.GetFormat(15))
        ' A string array stored under 15 comes back through Files, whose first entry is index 1.
        Assert.Equal("a.txt", d.Files(1))
        ' A format number the data object does not know raises ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() d.SetData("x", 99))
        d.Clear()
        Assert.False(d.GetFormat(1))
    End Sub

    ''' <summary>The real pointer (xdotool) presses at a point of one control, moves to a point of another and releases there; messages are pumped until done() or a time limit.</summary>
    Private Shared Sub MouseDrag(ByVal source As Control, ByVal from As Point, ByVal target As Control, ByVal [to] As Point, ByVal done As Func(Of Boolean))
        ' The pointer presses in source, moves 8 pixels to the right while held, then enters
        ' target at to and moves 5 pixels more before the release.
        Dim steps As String = String.Format("mousemove --window {0} {1} {2} sleep 0.3 mousedown 1 sleep 0.3 mousemove --window {0} {3} {2} sleep 0.3 mousemove --window {4} {5} {6} sleep 0.3 mousemove --window {4} {7} {6} sleep 0.3 mouseup 1",
                                            source.Handle, from.X, from.Y, from.X + 8, target.Handle, [to].X, [to].Y, [to].X + 5)
        Dim failure As Exception = Nothing
        ' An exception in an event handler would otherwise open Mono's error dialog and hang the test.
        Dim onError As New Threading.ThreadExceptionEventHandler(Sub(s, e) failure = e.Exception)
        AddHandler Application.ThreadException, onError
        UserInput(steps, Function() done() OrElse failure IsNot Nothing)
        RemoveHandler Application.ThreadException, onError
        ' The exception is thrown again on the test thread once the handler is removed.
        If failure IsNot Nothing Then Throw failure
    End Sub

    <Fact>
    Public Sub ClassicDragWithTheMouseDropsTheSourceOnTheTarget()
        Dim txt As New VB6TextBox With {.Location = New Point(10, 10), .Size = New Size(120, 24)}
        Dim lst As New VB6ListBox With {.Location = New Point(10, 60), .Size = New Size(120, 80)}
        OnForm(
            Sub(f)
                Dim source As Control = Nothing
                AddHandler lst.DragDrop, Sub(ByRef s As Control, ByRef x As Single, ByRef y As Single) source = s
                ' With automatic DragMode a press and move on the text box starts the drag, and
                ' DragDrop reports it as the source.
                txt.DragMode = VBRUN.DragModeConstants.vbAutomatic
                MouseDrag(txt, New Point(2, 12), lst, New Point(40, 40), Function() source IsNot Nothing)
                Assert.Same(txt, source)
            End Sub, txt, lst)
    End Sub

    <Fact>
    Public Sub OleDragOfTextOffersTextOnlyAtTheDrop()
        Dim pic As New VB6PictureBox With {.Location = New Point(10, 10), .Size = New Size(120, 40)}
        Dim lst As New VB6ListBox With {.Location = New Point(10, 60), .Size = New Size(120, 80)}
        OnForm(
            Sub(f)
                Dim formats As String = Nothing
                ' OLEStartDrag puts text under format 1 and allows effect 1.
                AddHandler pic.OLEStartDrag, Sub(ByRef data As VB6DataObject, ByRef allowed As Integer)
                                                 data.SetData("dragged", 1)
                                                 allowed = 1
                                             End Sub
                AddHandler lst.OLEDragDrop,
                    Sub(ByRef data As VB6DataObject, ByRef effect As Integer, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single)
                        formats = data.GetFormat(1) & " " & data.GetFormat(15) & " " & CStr(data.GetData(1))
                    End Sub
                pic.OLEDragMode = VBRUN.OLEDragConstants.vbOLEDragAutomatic
                lst.OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropManual
                MouseDrag(pic, New Point(60, 20), lst, New Point(40, 40), Function() formats IsNot Nothing)
                ' At the drop the data holds the text format only, not format 15, with the text
                ' that was set.
                Assert.Equal("True False dragged", formats)
            End Sub, pic, lst)
    End Sub

    <Fact>
    Public Sub ClickAndValidateAndKeyPreview()
        Dim t1 As New VB6TextBox, t2 As New VB6TextBox, btn As New VB6CommandButton
        OnForm(
            Sub(f)
                Dim clicks As Integer
                AddHandler btn.Click, Sub() clicks += 1
                btn.PerformClick()
                Assert.Equal(1, clicks)

                Dim cancel As Boolean = True, focusLog As String = ""
                AddHandler t1.Validate, Sub(ByRef c As Boolean) c = cancel
                AddHandler t1.LostFocus, Sub() focusLog &= "lost1 "
                AddHandler t2.GotFocus, Sub() focusLog &= "got2"
                ' Validate is cancelled, so the move to t2 is refused: t1 keeps the focus and
                ' neither LostFocus nor GotFocus fires.
                t1.Focus()
                t2.Focus()
                Assert.True(t1.Focused)
                Assert.Equal("", focusLog)
                cancel = False
                t2.Focus()
                Assert.True(t2.Focused)
                Assert.Equal("lost1 got2", focusLog)

                Dim order As New List(Of String)
                f.KeyPreview = True
                ' With KeyPreview the form sees the key first and changes it to B, which the text
                ' box then receives.
                AddHandler f.KeyPress, Sub(ByRef k As Short)
                                           order.Add("form")
                                           k = Asc("B"c)
                                       End Sub
                AddHandler t2.KeyPress, Sub(ByRef k As Short) order.Add("text:" & Chr(k))
                ' The keys go to the active form: the window manager activates the shown form in its own time.
                Dim limit As Date = Now.AddSeconds(5)
                Do Until Form.ActiveForm Is f OrElse Now > limit
                    Application.DoEvents()
                Loop
                SendKeys.SendWait("a")
                Assert.Equal({"form", "text:B"}, order)
                ' A KeyPress handler that cancels the key is seen by the caller that dispatched it.
                Dim key As Short = Asc("a"c)
                AddHandler t1.KeyPress, Sub(ByRef k As Short) k = 0
                ' The handler sets the key to 0, and DispatchKeyPressEvent passes the key by
                ' reference, so the caller sees 0.
                VB6Utils.DispatchKeyPressEvent(t1, key)
                Assert.Equal(0S, key)
            End Sub, t1, t2, btn)
    End Sub

    ' Common controls on a shown form, used through real input (xdotool).

    ''' <summary>Lets the shown form handle what is pending (drawing, placing, input) for a moment.</summary>
    Private Shared Sub Pump()
        ' Pumps for 400 ms, sleeping 10 ms between rounds.
        Dim until As Date = Date.Now.AddMilliseconds(400)
        Do While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>A person's mouse or keyboard (xdotool), then the form handles the input.</summary>
    Private Shared Sub UserInput(ByVal xdotool As String)
        RunX("xdotool", xdotool)
        Pump()
    End Sub

    Private Shared Sub MoveMouseTo(ByVal c As Control, ByVal p As Point)
        p = c.PointToScreen(p)
        ' --sync makes xdotool wait until the pointer has arrived at the point.
        UserInput("mousemove --sync " & p.X & " " & p.Y)
    End Sub

    <Fact>
    Public Sub TabStripTabsShowAndAClickRaisesClick()
        Dim ts As New VB6TabStrip
        ts.SetBounds(10, 10, 200, 100)
        OnForm(
            Sub(f)
                ts.Tabs.Add(, "one", "One")
                ts.Tabs.Add(, "two", "Two")
                Dim clicks As Integer
                AddHandler ts.Click, Sub() clicks += 1
                Pump()
                ' GetTabRect counts from 0 while Tabs counts from 1, so rectangle 1 is the second
                ' tab, Index 2.
                Dim r As Rectangle = ts.GetTabRect(1)
                MoveMouseTo(ts, New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2))
                UserInput("click 1")
                Assert.Equal(2, ts.SelectedItem.Index)
                Assert.Equal(1, clicks)
            End Sub, ts)
    End Sub

    <Fact>
    Public Sub SliderMovedByTheUserRaisesChange()
        Dim slider As New VB6Slider
        slider.SetBounds(10, 10, 200, 45)
        OnForm(
            Sub(f)
                slider.Min = 0 : slider.Max = 10
                Dim changes As Integer
                AddHandler slider.Change, Sub() changes += 1
                Pump()
                ' Clicking near the right end of the 200-pixel slider moves it off 0 and raises
                ' Change.
                MoveMouseTo(slider, New Point(180, 15))
                UserInput("click 1")
                Assert.NotEqual(0, slider.Value)
                Assert.NotEqual(0, changes)
            End Sub, slider)
    End Sub

    <Fact>
    Public Sub NodeRootIsTheTopOfItsOwnBranch()
        Using tv As New VB6TreeView
            tv.Nodes.Add(, , "eu", "Europe")
            tv.Nodes.Add(, , "af", "Africa")
            tv.Nodes.Add("af", MSComctlLib.TreeRelationshipConstants.tvwChild, "gh", "Ghana")
            tv.Nodes.Add("gh", MSComctlLib.TreeRelationshipConstants.tvwChild, "acc", "Accra")
            Assert.Equal("af", tv.Nodes("acc").Root.Key)
            Assert.Equal("eu", tv.Nodes("eu").Root.Key)
        End Using
    End Sub

    <Fact>
    Public Sub TreeViewKeysRaiseNodeClickAndCollapse()
        Dim tv As New VB6TreeView, il As New VB6ImageList
        tv.SetBounds(10, 10, 200, 150)
        il.BeginInit()
        il.ImageList = New ImageList
        il.EndInit()
        il.ListImages.Add(, "closed", New Bitmap(16, 16))
        il.ListImages.Add(, "open", New Bitmap(16, 16))
        OnForm(
            Sub(f)
                tv.ImageList = il
                ' Africa uses image 1 normally and image 2 when expanded; ImageIndex is
                ' zero-based, so it reads 1 while expanded and 0 once collapsed.
                tv.Nodes.Add(, , "af", "Africa", 1).ExpandedImage = 2
                tv.Nodes.Add("af", MSComctlLib.TreeRelationshipConstants.tvwChild, "gh", "Ghana")
                tv.Nodes.Add(, , "eu", "Europe")
                tv.Nodes("af").Expanded = True
                Assert.Equal(1, tv.Nodes("af").Object.ImageIndex)
                Dim clicked As New List(Of String)
                AddHandler tv.NodeClick, Sub(n) clicked.Add(n.Key)
                Pump()
                Dim r As Rectangle = tv.Nodes("af").Object.Bounds
                MoveMouseTo(tv, New Point(r.X + 5, r.Y + r.Height \ 2))
                UserInput("click 1")
                ' A click on Africa then Down to Ghana raises NodeClick for each in turn.
                UserInput("key Down")
                Assert.Equal({"af", "gh"}, clicked)
                ' Up goes back to Africa and Left collapses it.
                UserInput("key Up Left")
                Assert.False(tv.Nodes("af").Expanded)
                Assert.Equal(0, tv.Nodes("af").Object.ImageIndex)
            End Sub, tv)
    End Sub

    <Fact>
    Public Sub ToolbarButtonWithAnImageNotInTheListIsNotAdded()
        Dim tb As New VB6Toolbar, il As New VB6ImageList
        ' A designer strip whose drop-down holds a separator between its menu items.
        Dim menu As New ToolStripDropDownButton("Open")
        menu.DropDownItems.AddRange({New ToolStripMenuItem("File"), New ToolStripSeparator, New ToolStripMenuItem("Url")})
        Dim strip As New ToolStrip(menu), designed As New VB6Toolbar With {.ToolStrip = strip}
        il.BeginInit()
        il.ImageList = New ImageList
        il.EndInit()
        il.ListImages.Add(, "red", New Bitmap(16, 16))
        OnForm(
            Sub(f)
                tb.ImageList = il
                ' The list holds one image, so image 5 raises 35600 and nothing is added to the
                ' strip.
                Assert.Equal(35600, ErrNumber(Sub() tb.Buttons.Add(, "save", "Save", , 5)))
                Assert.Equal(0, tb.ToolStrip.Items.Count)
                tb.Buttons.Add(, "save", "Save", , 1)
                Assert.Equal(1, tb.Buttons.Count)
                ' The drop-down holds two menu items and a separator, and only the two items
                ' become ButtonMenus.
                Assert.Equal(2, designed.Buttons(1).ButtonMenus.Count)
            End Sub, tb, designed)
    End Sub

    <Fact>
    Public Sub UpDownArrowPressedByTheUserSteps()
        Dim ud As New VB6UpDown
        ud.SetBounds(10, 10, 20, 40)
        OnForm(
            Sub(f)
                ud.Min = 0 : ud.Max = 10
                Dim log As New List(Of String)
                AddHandler ud.UpClick, Sub() log.Add("UpClick")
                AddHandler ud.Change, Sub() log.Add("Change")
                Pump()
                ' Point 10,10 of the 20x40 control is in its upper half, where the up arrow is.
                MoveMouseTo(ud, New Point(10, 10))
                UserInput("mousedown 1")
                UserInput("mouseup 1")
                Assert.NotEqual(0, ud.Value)
                Assert.Contains("Change", log)
                Assert.Contains("UpClick", log)
                ' A zero Increment leaves the value where it is.
                ud.Value = 3 : ud.Increment = 0
                UserInput("mousedown 1")
                UserInput("mouseup 1")
                Assert.Equal(3, ud.Value)
            End Sub, ud)
    End Sub

End Class
