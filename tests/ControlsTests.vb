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
                Assert.Equal("Beta", lv.ListItems("b").Text)
                Assert.Equal(2, lv.ListItems.Count)
                Assert.Equal(35602, ErrNumber(Sub() lv.ListItems.Add(, "a", "Again")))
                Assert.Equal(35601, ErrNumber(Sub() lv.ListItems.Item("zz").Text = ""))

                Dim root = tv.Nodes.Add(, , "r", "Root")
                tv.Nodes.Add("r", MSComctlLib.TreeRelationshipConstants.tvwChild, "c1", "Child1")
                tv.Nodes.Add("c1", MSComctlLib.TreeRelationshipConstants.tvwPrevious, "c0", "Child0")
                Assert.Equal(2, root.Children)
                Assert.Equal("Child0", root.Child.Text)
                Assert.Same(root, tv.Nodes("c1").Parent)

                tb.Buttons.Add(, "save", "Save")
                Dim clicked As String = Nothing
                AddHandler tb.ButtonClick, Sub(b) clicked = b.Key
                tb.Buttons("save").Object.PerformClick()
                Assert.Equal("save", clicked)

                sb.Panels.Add(, "msg", "Ready")
                Assert.Equal("Ready", sb.Panels("msg").Text)

                slider.Min = 0 : slider.Max = 10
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

                ic.ComboItems.Add(, "x", "Ex")
                Assert.Equal("Ex", ic.ComboItems("x").Text)
            End Sub, lv, tv, tb, sb, slider, pb, ts, ic)
    End Sub

    <Fact>
    Public Sub ImageListImagesByKey()
        Dim il As New VB6ImageList
        il.BeginInit()
        il.ImageList = New ImageList
        il.EndInit()
        il.ListImages.Add(, "red", New Bitmap(16, 16))
        il.ListImages.Add(, "blue", New Bitmap(16, 16))
        Assert.Equal(2, il.ListImages("blue").Index)
        Assert.Equal(35602, ErrNumber(Sub() il.ListImages.Add(, "red", New Bitmap(16, 16))))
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
                ud.Value = 7
                Assert.Equal("7", txt.Text)
                txt.Text = "15"
                Assert.Equal(15, ud.Value)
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
                grid.AddItem("a" & vbTab & "b")
                Assert.Equal(4, grid.Rows)
                Assert.Equal("b", grid.TextMatrix(3, 1))

                mask.Text = "12-34"
                Assert.Equal("12-34", mask.Text)
                Assert.Equal("1234", mask.ClipText)
                Assert.Equal("12-34", mask.Text)

                tab.Tabs = 3
                Dim clicks As Integer
                AddHandler tab.Click, Sub(ByRef prev As Short) clicks += 1
                tab.Tab = 2
                Assert.Equal(2S, tab.Tab)
                Assert.Equal(1, clicks)

                panel.Caption = "Panel"
                Assert.Equal("Panel", panel.Caption)
                ' A two-state 3D check box reads back True (-1) once checked.
                chk.Value = 1
                Assert.Equal(-1, CInt(chk.Value))
            End Sub, grid, mask, tab, panel, chk)
    End Sub

    <Fact>
    Public Sub ItemCollectionRules()
        Dim lv As New VB6ListView, tv As New VB6TreeView
        OnForm(
            Sub(f)
                Assert.Equal(35603, ErrNumber(Sub() lv.ListItems.Add(, "12", "numeric key")))
                lv.ListItems.Add(, "a", "A") : lv.ListItems.Add(, "b", "B") : lv.ListItems.Add(, "c", "C")
                lv.ListItems.Add(1, "first", "First")
                Assert.Equal("First", lv.ListItems(1).Text)
                lv.ListItems.Remove("b")
                Assert.Equal(3, lv.ListItems.Count)
                Assert.Equal(3, lv.ListItems("c").Index)
                Assert.Equal(35600, ErrNumber(Sub() lv.ListItems.Item(9).Text = ""))

                tv.Nodes.Add(, , "r", "Root")
                tv.Nodes.Add("r", MSComctlLib.TreeRelationshipConstants.tvwChild, "k1", "Kid")
                tv.Nodes.Add("k1", MSComctlLib.TreeRelationshipConstants.tvwChild, "g1", "Grandkid")
                tv.Nodes.Add(, , "s", "Second")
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
                Assert.Equal(380, ErrNumber(Sub() mask.Text = "abc"))
                Assert.Equal("abc", rejected)

                tab.Tabs = 3
                tab.TabVisible(1) = False
                Assert.False(tab.TabVisible(1))
                Assert.Equal(380, ErrNumber(Sub() tab.Tab = 1))
                tab.TabVisible(1) = True
                tab.Tab = 1
                Assert.Equal(1S, tab.Tab)

                Assert.Equal(35754, ErrNumber(Sub() ud.BuddyProperty = "Text"))
            End Sub, mask, tab, ud)
    End Sub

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
                Assert.True(g.Running)
                Assert.Equal(Color.Teal, g.HostBackColor)
                Dim seen As Integer
                AddHandler g.Changed, Sub(level) seen = level
                g.Bump() : g.Bump()
                Assert.Equal(2, seen)

                Dim bag As New VB6PropertyBag
                g.Save(bag)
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
        Assert.True(d.GetFormat(1))
        Assert.Equal("hello", d.GetData(1))
        Assert.False(d.GetFormat(2))
        d.SetData(New String() {"a.txt"}, 15)
        Assert.True(d.GetFormat(15))
        Assert.Equal("a.txt", d.Files(1))
        Assert.Throws(Of ArgumentException)(Sub() d.SetData("x", 99))
        d.Clear()
        Assert.False(d.GetFormat(1))
    End Sub

    ''' <summary>The real pointer (xdotool) presses at a point of one control, moves to a point of another and releases there; messages are pumped until done() or a time limit.</summary>
    Private Shared Sub MouseDrag(ByVal source As Control, ByVal from As Point, ByVal target As Control, ByVal [to] As Point, ByVal done As Func(Of Boolean))
        Dim steps As String = String.Format("mousemove --window {0} {1} {2} sleep 0.3 mousedown 1 sleep 0.3 mousemove --window {0} {3} {2} sleep 0.3 mousemove --window {4} {5} {6} sleep 0.3 mousemove --window {4} {7} {6} sleep 0.3 mouseup 1",
                                            source.Handle, from.X, from.Y, from.X + 8, target.Handle, [to].X, [to].Y, [to].X + 5)
        Dim until As Date = Now.AddSeconds(5), failure As Exception = Nothing
        ' An exception in an event handler would otherwise open Mono's error dialog and hang the test.
        Dim onError As New Threading.ThreadExceptionEventHandler(Sub(s, e) failure = e.Exception)
        AddHandler Application.ThreadException, onError
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", steps) With {.UseShellExecute = False})
            Do Until done() OrElse failure IsNot Nothing OrElse Now > until
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            p.WaitForExit()
        End Using
        RemoveHandler Application.ThreadException, onError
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
                AddHandler f.KeyPress, Sub(ByRef k As Short)
                                           order.Add("form")
                                           k = Asc("B"c)
                                       End Sub
                AddHandler t2.KeyPress, Sub(ByRef k As Short) order.Add("text:" & Chr(k))
                SendKeys.SendWait("a")
                Assert.Equal({"form", "text:B"}, order)
            End Sub, t1, t2, btn)
    End Sub

End Class
