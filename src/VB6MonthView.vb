' Wraps the WinForms MonthCalendar so it exposes the MonthView object model of MSComCtl2,
' translating properties, error numbers, hit-test codes and events. Selection changes arrive
' through OnDateChanged, which raises SelChange, can roll a cancelled change back, and marks the
' bound value dirty; leaving the control pushes that value to the data source. Each selection
' change and EndInit start a short timer, and its tick asks GetDayBold handlers which visible days
' to bold. Until EndInit runs, the range and MultiSelect checks accept anything, so designer-set
' properties can arrive in any order.
Imports System.ComponentModel
Imports VBLibrary.VBRUN
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices
Imports VBLibrary.Events
Imports VBLibrary.VB6Utils
Imports System.Drawing.Design

''' <summary>
''' A MonthCalendar subclass whose properties, events and error numbers follow the MonthView
''' contract; bound-data state, bolding state and selection history are kept in the private fields
''' below.
''' </summary>
<DefaultEvent("DateClick")>
<ToolboxBitmap(GetType(MonthCalendar)), ToolboxItem(True)>
<VB6Object("MSComCtl2.MonthView", DefaultMember:="Value", IgnoreMembers:="Appearance|BackColor|BorderStyle|CurrentDate|StartOfWeek|Negotiate")>
Public Class VB6MonthView
    Inherits MonthCalendar
    Implements IVB6Control, IVB6BoundControl, ISupportInitialize, IClassicDragDrop

    ' instance variables
    Private _HelpContextID As Integer
    ''' <summary>
    ''' Resolved binding target, rebuilt whenever DataSource or DataMember is assigned; when it is
    ''' Nothing, leaving the control sends nothing to a database.
    ''' </summary>
    Private _RealDataSource As IVB6DataSource
    Private _WhatsThisHelpID As Integer
    ''' <summary>
    ''' True while the control represents a null bound value; Value then reports NULLDATE and
    ''' BoundValue reports DBNull, and any accepted selection change clears it.
    ''' </summary>
    Private _currentDateIsNull As Boolean

    ' implicit properties
    Private _backColor As Color
    Private _dataChanged As Boolean
    Private _dataField As String = ""
    Private _dataFormat As VB6StdDataFormat
    Private _dataFormatValues As String = ""
    Private _dataMember As String = ""
    Private _dataSource As Object
    Private _dragIcon As Bitmap
    Private _dragMode As DragModeConstants
    ''' <summary>
    ''' First date covered by the display range at the last bold check; the timer tick skips its
    ''' work while the displayed range still starts here.
    ''' </summary>
    Private _firstVisibleDate As Date
    ''' <summary>
    ''' Set only while OnDateChanged restores a cancelled selection, so that the DateChanged event
    ''' caused by the restore is ignored.
    ''' </summary>
    Private _isSelChanging As Boolean
    Private _lastClickTime As DateTime
    ''' <summary>
    ''' Mirrors the base MaxSelectionCount while MultiSelect is True; MultiSelect falls back to 1
    ''' when False.
    ''' </summary>
    Private _maxSelCount As Short = 7
    Private _mouseIcon As Icon
    Private _mousePointer As MSComCtl2.MousePointerConstants
    Private _multiSelect As Boolean
    ''' <summary>
    ''' Remains True until EndInit; CheckDateRange and CheckMultiSelect accept every value while it
    ''' is set.
    ''' </summary>
    Private _objectIsInitializing As Boolean = True
    Private _oleDropMode As OLEDropConstants
    ''' <summary>
    ''' MinValue means no selection has been recorded yet, and then a cancelled SelChange cannot be
    ''' reverted.
    ''' </summary>
    Private _prevEndDate As Date = System.DateTime.MinValue
    Private _prevStartDate As Date = System.DateTime.MinValue
    ' timer used so that GetDayBold events are not raised every time
    ' a new month is scrolled in (VB Bug #3)
    Private WithEvents _timer As New System.Windows.Forms.Timer

    ' events
    Public Event Click As VB6EventHandler
    ''' <summary>
    ''' Events are raised indirectly: dispatcher calls pass the control and the event name as a
    ''' string, e.g. "SelChange" or "DateClick".
    ''' </summary>
    Public Event DateClick As VB6DateClickEventHandler
    Public Event DateDblClick As VB6DateClickEventHandler
    Public Event DblClick As VB6EventHandler
    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Event GetDayBold As VB6GetDayBoldEventHandler
    Public Event GotFocus As VB6EventHandler
    Public Event KeyDown As VB6KeyEventHandler
    Public Event KeyPress As VB6KeyPressEventHandler
    Public Event KeyUp As VB6KeyEventHandler
    Public Event LostFocus As VB6EventHandler
    Public Event MouseDown As VB6MouseEventHandler
    Public Event MouseMove As VB6MouseEventHandler
    Public Event MouseUp As VB6MouseEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event SelChange As VB6SelChangeEventHandler
    Public Event Validate As VB6CancelEventHandler

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        ' do nothing
    End Sub

    ''' <summary>
    ''' Runs on Leave, so the current value is written to the data source once, when focus leaves
    ''' the control rather than on every selection change.
    ''' </summary>
    Private Sub BoundPropertyChanged(sender As System.Object, e As System.EventArgs) Handles Me.Leave
        If Me.RealDataSource IsNot Nothing Then
            ' notify database that text has changed
            Me.RealDataSource.UpdateDataSource(Me)
        End If
    End Sub

    ' check that a Date property is within minDate and MaxDate. If yes
    ' return true, otherwise optionally generate an error and return false
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Private Function CheckDateRange(ByVal value As Date, ByVal errNumber As Integer,
                                    Optional ByVal forceError As Boolean = False) As Boolean
        ' Passes during initialization or when value lies within MinDate..MaxDate and no error is
        ' forced; forceError lets a caller fail an in-range value, as SelEnd does for an over-long
        ' selection.
        If Me._objectIsInitializing OrElse
           (value >= Me.MinDate AndAlso value <= Me.MaxDate AndAlso forceError = False) Then

            ' SPECIAL CASE: no check during initialization, and when the value is inbound
            Return True
        Else
            ' Only 35770 and 35773 raise; any other number, such as the 0 passed by BoundValue,
            ' makes the check just return False without raising.
            Select Case errNumber
                Case 35770
                    Err.Raise(errNumber, , "An invalid date range was specified")
                Case 35773
                    Err.Raise(errNumber, , "A date was specified that doesn't fall within MinDate and MaxDate properties.")
            End Select
            Return False
        End If
    End Function

    ' Start the timer that is used to check if it's time to fire GetDayBold events
    Private Sub CheckGetDayBold()
        ' The tick fires after 100 ms and disables the timer, so a burst of selection or scroll
        ' changes within that time leads to a single GetDayBold round.
        Me._timer.Interval = 100
        Me._timer.Enabled = True
    End Sub

    ' Raise error number <errNumber> if MultiSelect property is not as expected
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Private Sub CheckMultiSelect(ByVal validMultiSelectValue As Boolean, ByVal errNumber As Integer, ByVal propName As String)
        ' Raises unless initializing or MultiSelect already has the expected value; e.g. Day,
        ' Month, Week and Year require False, while SelStart, SelEnd and MaxSelCount require True.
        If Not (Me._objectIsInitializing OrElse
               Me.MultiSelect = validMultiSelectValue) Then
            Err.Raise(
                errNumber,,
                "Can't set " & propName & " property when MultiSelect = False.")
        End If
    End Sub

    ' Check that the MonthRows and MonthColumns properties are valid
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Private Sub CheckRowsColumns(ByVal rows As Integer, ByVal cols As Integer)
        ' Each dimension must be 1 to 12 and their product at most 12: 4 rows by 3 columns passes,
        ' while 3 by 5 gives 15 months and raises 35777.
        If rows < 1 OrElse rows > 12 OrElse cols < 1 OrElse cols > 12 Then
            Err.Raise(35776,, "A value was specified for MonthRows or MonthColumns that is not between 1 and 12.")
        ElseIf rows * cols > 12 Then
            Err.Raise(35777,, "A value was specified for MonthRows or MonthColumns that would cause the total number" _
                          & " of months (ie. MonthRows * MonthColumns) to be greater than 12.")
        End If
    End Sub

    ''' <summary>
    ''' Measures the size a given grid of months would need: redraw is suspended, the dimensions are
    ''' applied temporarily, the display rectangle is converted from pixels, and the original
    ''' dimensions are restored before redraw resumes.
    ''' </summary>
    Public Sub ComputeControlSize(
                             ByVal rows As Short, ByVal columns As Short,
                             ByRef width As Short, ByRef height As Short)
        SetRedraw(False)
        Dim currentDimensions As Size = Me.CalendarDimensions
        ' SetCalendarDimensions takes columns first, matching the Size(width, height) layout of
        ' CalendarDimensions.
        Me.SetCalendarDimensions(CInt(columns), CInt(rows))
        width = CShort(VB6Utils.FromPixelX(Me, DisplayRectangle.Width, True))
        height = CShort(VB6Utils.FromPixelY(Me, DisplayRectangle.Height, True, False))
        ' Restoring the saved dimensions keeps the call free of visible side effects; without it
        ' the control would remain resized.
        Me.CalendarDimensions = currentDimensions
        SetRedraw(True)
    End Sub

    ''' <summary>
    ''' MouseMove handler that SetDragMode hooks up for automatic dragging; it lets
    ''' CheckAutomaticDrag decide whether a drag begins.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object,
                                    ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The timer is stopped before disposal so a pending tick cannot reach OnGetDayBold on a
        ' control that is being torn down.
        If disposing Then
            ' release timer
            With Me._timer
                .Enabled = False
                .Dispose()
            End With
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public Sub Drag(Optional ByVal action As DragConstants = DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' After designer loading ends, range and MultiSelect checks become active and the first
    ''' bolding round is scheduled.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ' turn the flag off
        Me._objectIsInitializing = False
        CheckGetDayBold()
    End Sub

    ''' <summary>
    ''' Converts the given point to pixels, hit-tests it and maps each HitArea to its
    ''' MonthViewHitTestAreas value; x and y are passed ByRef but not changed.
    ''' </summary>
    Public Function HitTest(ByRef x As Integer, ByRef y As Integer,
                            ByRef hitTestDate As Date) As MSComCtl2.MonthViewHitTestAreas
        ' do the test and convert the result
        Dim px As Point = VB6Utils.TwipsToPixelPoint(x, y)
        ' The wrapper turns any exception from the base hit test into Nowhere, which maps to
        ' mvwNoWhere.
        Select Case Me.HitTestWrapper(px.X, px.Y, hitTestDate)
            Case MonthCalendar.HitArea.Nowhere : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwNoWhere
            Case MonthCalendar.HitArea.TitleBackground : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwTitleBack
            Case MonthCalendar.HitArea.TitleMonth : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwTitleMonth
            Case MonthCalendar.HitArea.TitleYear : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwTitleYear
            Case MonthCalendar.HitArea.NextMonthButton : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwTitleBtnNext
            Case MonthCalendar.HitArea.PrevMonthButton : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwTitleBtnPrev
            Case MonthCalendar.HitArea.CalendarBackground : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwCalendarBack
            Case MonthCalendar.HitArea.Date : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwCalendarDate
            Case MonthCalendar.HitArea.NextMonthDate : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwCalendarDateNext
            Case MonthCalendar.HitArea.PrevMonthDate : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwCalendarDatePrev
            Case MonthCalendar.HitArea.DayOfWeek
                ' For a day-of-week header the date is replaced by the day before the first of the
                ' selected month, e.g. a selection in the fifth month yields the last day of the
                ' fourth.
                HitTest = MSComCtl2.MonthViewHitTestAreas.mvwCalendarDay
                ' the day click that follows contains a garbage value for CurrentEnd
                hitTestDate = New Date(Me.Year, Me.Month, 1).AddDays(-1)
            Case MonthCalendar.HitArea.WeekNumbers : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwCalendarWeekNum
            Case MonthCalendar.HitArea.TodayLink : HitTest = MSComCtl2.MonthViewHitTestAreas.mvwTodayLink
            ' An unmatched area leaves the function result at its default value of 0.
            Case Else
                ' MvwError
        End Select
    End Function

    ' an error-trapped version of the original function
    Private Function HitTestWrapper(ByVal x As Integer, ByVal y As Integer, ByRef hitTestDate As Date) _
        As MonthCalendar.HitArea
        ' On failure hitTestDate is left untouched and Nowhere is returned, so callers should
        ' trust the date only when the area says a date was hit.
        Try
            With MyBase.HitTest(x, y)
                hitTestDate = .Time
                Return .HitArea
            End With
        Catch
            Return MonthCalendar.HitArea.Nowhere
        End Try
    End Function

    ''' <summary>
    ''' The default of -3.4028235E+38 (Single.MinValue) marks an argument as omitted for
    ''' VB6Utils.Move.
    ''' </summary>
    Public Sub Move(ByVal Left As Single, Optional ByVal Top As Single = -3.4028235E+38!,
                    Optional ByVal Width As Single = -3.4028235E+38!,
                    Optional ByVal Height As Single = -3.4028235E+38!) Implements IVB6Control.Move
        VB6Utils.Move(Me, Left, Top, Width, Height)
    End Sub

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Flow: ignore changes caused by our own revert, skip unchanged ranges, schedule a bold check,
    ''' raise SelChange, then either restore the previous range or accept the new one.
    ''' </summary>
    Protected Overrides Sub OnDateChanged(e As System.Windows.Forms.DateRangeEventArgs)
        MyBase.OnDateChanged(e)

        ' ignore a change event raised from this
        If Me._isSelChanging Then
            ' Returning here stops the revert below from raising SelChange a second time and from
            ' overwriting the saved previous range.
            Return
        End If

        ' raise SelChange event if either of the dates is different
        If _prevStartDate <> e.Start OrElse _prevEndDate <> e.End Then
            ' become aware of changes of displayed month and DAY in current month
            CheckGetDayBold()

            ' cancel is filled in by SelChange handlers through the dispatcher.
            Dim cancel As Boolean = False
            VB6SelChangeEventDispatcher.Raise(Me, "SelChange", e.Start, e.End, cancel)
            ' A cancel is honoured only when a previous range exists; before the first accepted
            ' change both saved dates are MinValue, so the new range is accepted despite the
            ' cancel.
            If cancel AndAlso _prevStartDate <> DateTime.MinValue AndAlso _prevEndDate <> DateTime.MinValue Then
                ' handle changed selection
                Try
                    ' The flag is cleared in Finally, so an exception during the restore cannot
                    ' leave later changes permanently ignored.
                    Me._isSelChanging = True
                    ' revert to original values
                    SelectionRange = New SelectionRange(Me._prevStartDate, Me._prevEndDate)
                Finally
                    Me._isSelChanging = False
                End Try
            Else
                ' Recording the accepted range makes the next comparison see only real changes;
                ' marking DataChanged and clearing the null flag makes the new date the bound
                ' value.
                Me._prevStartDate = e.Start
                Me._prevEndDate = e.End
                ' in multiselect mode date changed means Value changed
                DataChanged = True
                Me._currentDateIsNull = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' DateClick is raised after the base class has processed the selection, carrying the start of
    ''' the selected range.
    ''' </summary>
    Protected Overrides Sub OnDateSelected(e As DateRangeEventArgs)
        MyBase.OnDateSelected(e)

        ' single click
        VB6DateClickEventDispatcher.Raise(Me, "DateClick", e.Start)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        Me.ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        Me.ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' The base call supplies only EventArgs, so an empty DragEventArgs is built to give leave
        ' notifications the same shape as enter and over.
        Dim newEventArg As DragEventArgs = VB6Utils.CreateDragEventArgs()
        Me.ProcessDragOver(newEventArg, DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        Me.ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' Tick handler: a one-shot check that asks GetDayBold handlers which of the currently
    ''' displayed days to bold and replaces the whole bolded set with the answer.
    ''' </summary>
    Private Sub OnGetDayBold(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
        ' disable the timer and descover the days currently visible
        Me._timer.Enabled = False
        ' False asks for the full displayed range, including leading and trailing days of adjacent
        ' months.
        Dim display As SelectionRange = Me.GetDisplayRange(False)

        ' do we really need to run this code?
        If display.Start = Me._firstVisibleDate Then
            ' no, period already examined for bolded days
            Return
        End If

        ' yes, save currently first visible date
        Me._firstVisibleDate = display.Start

        ' Inclusive day count: a range whose end is 41 days after its start gives 42 entries, with
        ' index i standing for start plus i days.
        Dim daCount As Integer = CType(display.End.Subtract(display.Start).Days + 1, Int32)
        Dim daBolds(0 To daCount - 1) As Boolean

        ' GetDayBold can deal only with short values
        If daCount < 65535 Then
            If daCount > 32767 Then
                daCount = daCount - 65535
            End If

            ' retrieve bolded dates for this period
            VB6GetDayBoldEventDispatcher.Raise(Me, "GetDayBold", display.Start, CType(daCount, Int16), daBolds)
        End If

        ' update the bolded dates
        Dim hadBolds As Boolean = Me.BoldedDates.Length > 0
        ' All bolded dates are cleared first, so bolds set earlier through DayBold last only until
        ' the displayed range changes and handlers are asked again.
        RemoveAllBoldedDates()
        Dim boldsNumber As Integer = 0
        For i As Integer = 0 To daCount - 1
            If daBolds(i) = True Then
                AddBoldedDate(display.Start.AddDays(CDbl(i)))
                boldsNumber = boldsNumber + 1
            End If
        Next

        ' apply the bolded dates
        If boldsNumber > 0 OrElse hadBolds Then
            ' Repainting is skipped only when there were no bolds before and none now, saving an
            ' update when nothing changes.
            UpdateBoldedDates()
        End If
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base help handling runs only when ShowHelp reports that it did not show help itself.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' MouseDown is dispatched before Click, and Click is raised on every mouse press, not on
        ' release.
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")

        ' check for double clicks (VBName "DblClick")
        ' single click
        VB6EventDispatcher.Raise(Me, "Click")
        ' A press close enough to the previous one also raises DblClick, after the Click raised
        ' for the same press.
        If VB6Utils.CheckDoubleClick(Me._lastClickTime) Then
            VB6EventDispatcher.Raise(Me, "DblClick")


            ' double click on a date (VBName "DateDblClick")
            Dim clickedDate As Date
            ' DateDblClick requires HitArea.Date; double clicks on dates of the previous or next
            ' month (PrevMonthDate, NextMonthDate) do not raise it.
            If Me.HitTestWrapper(e.X, e.Y, clickedDate) = HitArea.Date Then
                VB6DateClickEventDispatcher.Raise(Me, "DateDblClick", clickedDate)
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' Conversions to and from VB6Variant go through the generic helpers so the control can travel
    ''' in variant-typed code.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6MonthView) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6MonthView)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MonthView
        Return VB6Variant.ConvertToType(Of VB6MonthView)(var)
    End Operator

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs,
                                ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Public Sub SetFocus()
        MyBase.Focus()
    End Sub

    ''' <summary>
    ''' Sends WM_SETREDRAW straight to the default window procedure to suspend or resume painting
    ''' during ComputeControlSize.
    ''' </summary>
    Private Sub SetRedraw(ByVal state As Boolean)
        Const WM_SETREDRAW As Long = &HBL
        Dim m As New System.Windows.Forms.Message
        m.HWnd = Me.Handle
        m.Msg = WM_SETREDRAW
        ' CInt(True) is -1 in Visual Basic, so Math.Abs turns True into 1 and False into 0, the
        ' values the message expects in WParam.
        m.WParam = New System.IntPtr(Math.Abs(CInt(state)))
        MyBase.DefWndProc(m)
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

#Region "Implicit Properties"
    ' Exposes a subset of the VB6 properties as the original until properly converted

    <Obsolete("A propriedade Appearance não é suportada e sempre retorna 1-cc23D. Atribuir um valor diferente dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.MonthView_Appearance)>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Appearance() As MSComCtl2.AppearanceConstants
        Get
            Return MSComCtl2.AppearanceConstants.cc23D
        End Get
        Set(ByVal Value As MSComCtl2.AppearanceConstants)
            ' Only cc23D is accepted; any other value is passed to UnsupportedMember.
            If Value <> MSComCtl2.AppearanceConstants.cc23D Then
                VB6Errors.UnsupportedMember("A propriedade Appearance não é suportada e sempre retorna 1-cc23D. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    <Obsolete("A propriedade BackColor não é suportada.")>
    <VB6Annotation(WarningID:=VB6WarningID.MonthView_BackColor)>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property BackColor() As Color
        Get
            ' The color is only stored and read back; the base control's color is changed through
            ' MonthBackColor.
            Return Me._backColor
        End Get
        Set(ByVal Value As Color)
            Me._backColor = Value
        End Set
    End Property

    <Obsolete("A propriedade BorderStyle não é suportada e sempre retorna 0-cc2None. Atribuir um valor diferente dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.MonthView_BorderStyle)>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property BorderStyle() As MSComCtl2.BorderStyle
        Get
            Return MSComCtl2.BorderStyle.cc2None
        End Get
        Set(ByVal Value As MSComCtl2.BorderStyle)
            If Value <> MSComCtl2.BorderStyle.cc2None Then
                VB6Errors.UnsupportedMember("A propriedade BorderStyle não é suportada e sempre retorna 0-cc2None. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Binding entry point: reading yields DBNull while the null flag is set, writing maps DBNull
    ''' or NULLDATE to the null state.
    ''' </summary>
    Private Property IVB6BoundControl_BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            If Me._currentDateIsNull Then
                Return System.DBNull.Value
            Else
                Return Me.Value
            End If
        End Get
        Set(ByVal Value As Object)
            ' Override the DateTimePicker null-setting mechanism to force value to current date
            If VB6VariantMethods.IsNull6(Value) OrElse NULLDATE.Equals(Value) Then
                ' A null is stored as NULLDATE; the flag stays True because the Value setter sets
                ' it from the Value = NULLDATE comparison.
                Value = NULLDATE
                Me._currentDateIsNull = True

                ' Error number 0 never raises, so a NULLDATE outside MinDate..MaxDate silently
                ' keeps the old date while the null flag is already set.
                If Not Me.CheckDateRange(NULLDATE, 0) Then
                    Return
                End If
            End If
            Me.Value = VB6Utils.ValueToBoundProperty(Of DateTime)(Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    <Obsolete("A propriedade DataBindings não é suportada e sempre retorna Nothing.")>
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
    <Browsable(False)>
    Public ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return Me._dataChanged
        End Get
        Set(ByVal Value As Boolean)
            Me._dataChanged = Value
        End Set
    End Property

    <Category("Data"), DefaultValue("")>
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return Me._dataField
        End Get
        Set(ByVal Value As String)
            Me._dataField = VB6Support.FixNullString0(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter does not return Nothing even if no format was
            ' ever assigned.
            If Me._dataFormat Is Nothing Then
                Me._dataFormat = New VB6StdDataFormat
            End If
            Return Me._dataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            Me._dataFormat = Value
        End Set
    End Property

    <Browsable(False), DefaultValue("")>
    Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return Me._dataFormatValues
        End Get
        Set(ByVal Value As String)
            ' The stored text is whatever SetDataFormatValues returns for the control and the
            ' given value, not necessarily the value itself.
            Me._dataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
        End Set
    End Property

    <Category("Data"), DefaultValue("")>
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return Me._dataMember
        End Get
        Set(ByVal Value As String)
            Me._dataMember = VB6Support.FixNullString0(Value)
            ' DataMember and DataSource both pass the field with both current settings to
            ' SetRealDataSource, so assigning either one refreshes the resolved binding.
            VB6Utils.SetRealDataSource(Me, Me._RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <Category("Data"), TypeConverter(GetType(DataSourceConverter)),
    DefaultValue(GetType(Object), Nothing),
    Editor(GetType(DataSourceEditor), GetType(UITypeEditor))>
    Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return Me._dataSource
        End Get
        Set(ByVal Value As Object)
            Me._dataSource = Value
            VB6Utils.SetRealDataSource(Me, Me._RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Day() As Short
        Get
            Return CShort(Me.SelectionStart.Day)
        End Get
        Set(ByVal Value As Short)
            ' a lot of checks here
            Me.CheckMultiSelect(False, 35779, "Day")
            Dim curYear As Integer = Me.SelectionStart.Year
            Dim curMonth As Integer = Me.SelectionStart.Month
            If Value <= 0 OrElse Value > DateTime.DaysInMonth(curYear, curMonth) Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            ' Assigning through Value collapses the selection to this single date and applies the
            ' MinDate..MaxDate check.
            Me.Value = New Date(curYear, curMonth, Value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Default Public Property DayBold(ByVal dateIndex As System.DateTime) As Boolean
        Get
            ' Only the date part is compared, so any time of day on a bolded date reads as True.
            Return Array.IndexOf(Me.BoldedDates, dateIndex.Date) > -1
        End Get
        Set(ByVal Value As Boolean)
            ' Adds or removes the date and repaints at once; exceptions from these calls are
            ' caught and ignored.
            Try
                If Value = True Then
                    Me.AddBoldedDate(dateIndex.Date)
                Else
                    Me.RemoveBoldedDate(dateIndex.Date)
                End If
                Me.UpdateBoldedDates()
            Catch
            End Try
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DayOfWeek() As MSComCtl2.DayConstants
        Get
            If Me.MultiSelect = False Then
                ' System.DayOfWeek counts from Sunday = 0, so adding 1 yields DayConstants with
                ' Sunday as 1; in MultiSelect mode the getter returns Sunday.
                Return CType(Me.SelectionStart.DayOfWeek + 1S, MSComCtl2.DayConstants)
            Else
                Return MSComCtl2.DayConstants.mvwSunday
            End If
        End Get
        Set(ByVal Value As MSComCtl2.DayConstants)
            If Value < MSComCtl2.DayConstants.mvwSunday OrElse Value > MSComCtl2.DayConstants.mvwSaturday Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            ' do the assignment
            Me.Value = Me.Value.AddDays(CInt(Value - Me.DayOfWeek))
        End Set
    End Property

    <Category("DragDrop"), DefaultValue(GetType(Icon), CStr(Nothing)), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Overloads Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return Me._dragIcon
        End Get
        Set(ByVal Value As Bitmap)
            Me._dragIcon = Value
        End Set
    End Property

    <Category("DragDrop"), DefaultValue(DragModeConstants.vbManual)>
    Public Overloads Property DragMode() As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return Me._dragMode
        End Get
        Set(ByVal Value As DragModeConstants)
            ' SetDragMode receives the value, the current field and the automatic-drag handler;
            ' the field is not assigned directly here.
            SetDragMode(Me, Value, Me._dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Height() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetHeight(Me, Value)
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return Me._HelpContextID
        End Get
        Set(ByVal Value As Integer)
            Me._HelpContextID = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.HWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetLeft(Me, Value)
        End Set
    End Property

    <Category("Behavior"), DefaultValue(CShort(7)), Localizable(True)>
    Public Property MaxSelCount() As Short
        Get
            Return Me._maxSelCount
        End Get
        Set(ByVal Value As Short)
            ' Requires MultiSelect True outside initialization; the value is pushed to the base
            ' MaxSelectionCount straight away.
            Me.CheckMultiSelect(True, 35784, "MaxSelCount")
            Me._maxSelCount = Value
            MyBase.MaxSelectionCount = Me.MaxSelCount
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property MaxSelectionCount() As Integer
        Get
            Return MyBase.MaxSelectionCount
        End Get
        Set(ByVal Value As Integer)
            MyBase.MaxSelectionCount = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Month() As MSComCtl2.MonthConstants
        Get
            Return CType(Me.SelectionStart.Month, MSComCtl2.MonthConstants)
        End Get
        Set(ByVal Value As MSComCtl2.MonthConstants)
            Me.CheckMultiSelect(False, 35781, "Month")
            ' Keeps the current year and day, and the result goes through Value, so the selection
            ' collapses to one date.
            Me.Value = New Date(Me.SelectionStart.Year, Value, Me.SelectionStart.Day)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MonthBackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MonthColumns() As Short
        Get
            Return CShort(Me.CalendarDimensions.Width)
        End Get
        Set(ByVal Value As Short)
            ' Validates the new column count against the current row count before resizing; e.g.
            ' with 3 rows, 5 columns raises 35777.
            Me.CheckRowsColumns(Me.MonthRows, Value)
            Me.CalendarDimensions = New Size(Value, Me.MonthRows)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MonthRows() As Short
        Get
            Return CShort(Me.CalendarDimensions.Height)
        End Get
        Set(ByVal Value As Short)
            ' Validates the new row count against the current column count, the mirror of
            ' MonthColumns.
            Me.CheckRowsColumns(Value, Me.MonthColumns)
            Me.CalendarDimensions = New Size(Me.MonthColumns, Value)
        End Set
    End Property

    <Browsable(False), DefaultValue(GetType(Icon), CStr(Nothing)), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Overloads Property MouseIcon() As Icon
        Get
            Return Me._mouseIcon
        End Get
        Set(ByVal Value As Icon)
            ' The cursor is recomputed with the current pointer before the new icon is stored.
            VB6Utils.SetMouseCursor(Me, Me._mousePointer, Value)
            Me._mouseIcon = Value
        End Set
    End Property

    <Browsable(False), DefaultValue(MSComCtl2.MousePointerConstants.cc2Default)>
    Public Overloads Property MousePointer() As MSComCtl2.MousePointerConstants
        Get
            Return Me._mousePointer
        End Get
        Set(ByVal Value As MSComCtl2.MousePointerConstants)
            ' The cursor is recomputed with the current icon before the new pointer is stored.
            VB6Utils.SetMouseCursor(Me, Value, Me._mouseIcon)
            Me._mousePointer = Value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(False), Localizable(True)>
    Public Property MultiSelect() As Boolean
        Get
            Return Me._multiSelect
        End Get
        Set(ByVal Value As Boolean)
            Me._multiSelect = Value
            ' Turning MultiSelect off limits the base control to one-day selections; turning it on
            ' restores the stored MaxSelCount.
            MyBase.MaxSelectionCount = If(Value = True, Me.MaxSelCount, 1)
        End Set
    End Property

    Public Overloads Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject() As MonthCalendar
        Get
            Return Me
        End Get
    End Property

    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")>
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    <Category("Behavior"), DefaultValue(OLEDropConstants.vbOLEDropNone), Localizable(True)> _
    Public Property OLEDropMode() As OLEDropConstants
        Get
            Return Me._oleDropMode
        End Get
        Set(ByVal Value As OLEDropConstants)
            Me._oleDropMode = Value
            ' Any mode other than 0 enables dropping on the control.
            Me.AllowDrop = (Value <> 0)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return Me._RealDataSource
        End Get
        Set(ByVal Value As IVB6DataSource)
            Me._RealDataSource = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ScrollRate() As Short
        Get
            ' ScrollRate maps onto ScrollChange; negative values are rejected by the setter.
            Return CType(Me.ScrollChange, Short)
        End Get
        Set(ByVal Value As Short)
            If Value < 0 Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            Me.ScrollChange = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelEnd() As Date
        Get
            Return MyBase.SelectionEnd
        End Get
        Set(ByVal Value As Date)
            Me.CheckMultiSelect(True, 35785, "SelEnd")
            ' Forces error 35770 when the span from SelectionStart reaches MaxSelCount days: with
            ' 7, an end 6 days after the start passes and 7 days after raises.
            Me.CheckDateRange(Value, 35770, (Value.Subtract(Me.SelectionStart).Days >= Me.MaxSelCount))
            MyBase.SelectionEnd = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelStart() As Date
        Get
            Return MyBase.SelectionStart
        End Get
        Set(ByVal Value As Date)
            Me.CheckMultiSelect(True, 35786, "SelStart")
            ' Requires MultiSelect True and a date inside MinDate..MaxDate before the base start
            ' is changed.
            CheckDateRange(Value, 35770, False)
            MyBase.SelectionStart = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property StartOfWeek() As MSComCtl2.DayConstants
        Get
            ' check special cases for .NET Default and Sunday values
            If Me.FirstDayOfWeek = System.Windows.Forms.Day.Default Then
                ' Default follows the current culture's first day of week, shifted by one so
                ' Sunday becomes 1.
                Return CType(CInt(System.Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek) + 1, MSComCtl2.DayConstants)
            ElseIf Me.FirstDayOfWeek = System.Windows.Forms.Day.Sunday Then
                Return MSComCtl2.DayConstants.mvwSunday
            Else
                ' The WinForms Day enum starts at Monday = 0 and ends at Sunday = 6, so adding 2
                ' yields DayConstants where Monday is 2; Sunday is handled separately above.
                Return CType(CInt(Me.FirstDayOfWeek) + 2, MSComCtl2.DayConstants)
            End If
        End Get
        Set(ByVal Value As MSComCtl2.DayConstants)
            If Value = MSComCtl2.DayConstants.mvwSunday Then
                Me.FirstDayOfWeek = System.Windows.Forms.Day.Sunday
            Else
                ' Inverse of the getter: DayConstants Monday (2) minus 2 gives Day.Monday (0).
                Me.FirstDayOfWeek = CType(Value - 2S, System.Windows.Forms.Day)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetTop(Me, Value)
        End Set
    End Property

    <Category("Behavior"), Localizable(True)> _
    Public Overloads Property Value() As Date
        Get
            ' While the null flag is set the date shown by the control is ignored and NULLDATE is
            ' reported.
            If Me._currentDateIsNull Then
                Return NULLDATE
            Else
                Return Me.SelectionStart
            End If
        End Get
        Set(ByVal Value As Date)
            ' Checked against MinDate..MaxDate with error 35773 unless still initializing.
            CheckDateRange(Value, 35773, False)
            ' Setting start and end to the same date collapses any multi-day selection; the
            ' resulting DateChanged clears the null flag, which the next statement then sets again
            ' from the new value.
            MyBase.SelectionStart = Value
            MyBase.SelectionEnd = Value

            Me._currentDateIsNull = (Value = NULLDATE)
        End Set
    End Property

    ' Make the VisibleDates property return a Date instead of Boolean
    ' GetDisplayRange has a funny behaviour when used for months other
    ' than CurrentDate (in can return a blank). In VB6 version of of the function
    ' the current month is identified also on the basis of other properties
    ' (DAY is 15, ITEM(1) is the current month). In .NET version I can test
    ' only the current month and year. Anyway, the situation that differs
    ' from VB6 version can't happen because the .NET control has not
    ' blank rows in it.
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property VisibleDays(ByVal index As Short) As Date
        Get
            ' Index is 1-based over the full displayed range: index 1 is its first date, index 2
            ' the day after.
            Dim visibles As SelectionRange = Me.GetDisplayRange(False)
            Dim requestedDate As Date = visibles.Start.AddDays(index - 1)

            ' Zero, negative indexes and indexes past the end of the displayed range are reported
            ' as invalid property values.
            If index <= 0 OrElse requestedDate > visibles.End Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            Return requestedDate
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Week() As Short
        Get
            ' Converts the WinForms Day enum to System.DayOfWeek: Monday (0) becomes 1, Sunday (6)
            ' becomes 7 Mod 7 = 0, and Default (7) becomes 1, Monday.
            Dim firstDayOfWeekNetBug As System.DayOfWeek = CType(CInt(Me.FirstDayOfWeek + 1) Mod 7, System.DayOfWeek)
            ' Week numbers use the FirstFourDayWeek rule of the current culture's calendar,
            ' applied to Value.
            Return CType(System.Globalization.CultureInfo.CurrentCulture.Calendar.GetWeekOfYear(Me.Value, Globalization.CalendarWeekRule.FirstFourDayWeek, firstDayOfWeekNetBug), Int16)
        End Get
        Set(ByVal Value As Short)
            ' value is invalid if MultiSelect = True
            Me.CheckMultiSelect(False, 35782, "Week")

            ' range should be validated
            If Value <= 0 OrElse Value > 53 Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            ' Moves by whole weeks from the current week number, e.g. from week 10 to week 12 adds
            ' 14 days, keeping the weekday.
            Me.Value = Me.Value.AddDays(CInt(Value - Me.Week) * 7S)
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return Me._WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            Me._WhatsThisHelpID = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetWidth(Me, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Year() As Short
        Get
            Return CType(Me.SelectionStart.Year, Short)
        End Get
        Set(ByVal Value As Short)
            Me.CheckMultiSelect(False, 35783, "Year")
            ' Keeps the current month and day and goes through Value, so range checks and the
            ' single-date selection apply.
            Me.Value = New Date(Value, Me.SelectionStart.Month, Me.SelectionStart.Day)
        End Set
    End Property
#End Region

    ' this is useful in operations that affect _dataChanged and _currentDateIsNull
    ' and should have no reflex into the underlying database
    Private Const NULLDATE As Date = #12/30/1899#
End Class
