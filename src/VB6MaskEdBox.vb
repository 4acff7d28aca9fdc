' Makes the .NET MaskedTextBox behave like a classic masked edit control by keeping two masks: the
' mask in classic syntax (_mask), which the text-walking helpers read, and a converted .NET mask
' (_netMask), which is applied to the base control. While focus is away, a full mask and a
' non-empty Format make OnLeave save the raw text in _saveFocusText, clear the base mask and show
' formatted text. OnEnter and OnVisibleChanged put the saved text and the converted mask back. All
' of these internal swaps set _ignoreChange, so OnTextChanged raises no Change event and leaves
' DataChanged alone. Rejected keystrokes and rejected Text assignments both pass through
' Control_MaskInputRejected, which raises ValidationError with rebuilt text.
Imports System.Text.RegularExpressions
Imports VBLibrary.Events
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Text
Imports System.Drawing

' Criticas
' Text nao pode ser usado para setar mascara (apenas valor)
' Format nao pode ser usado para formatar valor -> Usar Context.Format$

<ComponentModel.DefaultEvent("Change")> _
<ToolboxItem(True)> _
<ToolboxBitmap(GetType(MaskedTextBox))> _
<VB6Object("MSMask.MaskEdBox", DefaultMember:="Text", DefaultPropertyValues:="AllowPrompt=False,ResetOnPrompt=False,ResetOnSpace=False", IgnoreMembers:="Bindings|ClipText|PromptInclude", TranslateProperties:="AllowPrompt=AllowPromptAsInput")> _
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")> _
Public Class VB6MaskEdBox
    Inherits MaskedTextBox
    Implements IVB6Control, IVB6BoundControl, IVB6DragDropSource, IClassicDragDrop

    ''' <summary>
    ''' Change, GotFocus, LostFocus and ValidationError are raised by passing their names as strings
    ''' to the dispatcher helpers, so renaming one of these events means changing the matching
    ''' string too.
    ''' </summary>
    Public Shadows Event Change As VB6EventHandler
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Public Shadows Event LostFocus As VB6EventHandler
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler
    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Shadows Event Validate As VB6CancelEventHandler
    Public Event ValidationError As VB6ValidationErrorEventHandler

    Private _AutoTab As Boolean
    Private _DataChanged As Boolean
    Private _DragIcon As Bitmap
    Private _HelpContextID As Integer
    ''' <summary>
    ''' Resolved from DataSource and DataMember by VB6Utils.SetRealDataSource whenever either of
    ''' them changes. While it is set, each Leave hands the control to it.
    ''' </summary>
    Private _RealDataSource As IVB6DataSource
    Private _WhatsThisHelpID As Integer
    Private _appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    Private _borderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
    Private _clipMode As MSMask.ClipModeConstants
    Private _dataField As String = ""
    Private _dataFormat As VB6StdDataFormat
    Private _dataFormatValues As String = ""
    Private _dataMember As String = ""
    Private _dataSource As Object
    Private _dragMode As VBRUN.DragModeConstants
    Private _format As String = ""
    ''' <summary>
    ''' Holds Format split on ";". FormattedText reads the fourth section for an empty box, but only
    ''' when exactly four sections exist.
    ''' </summary>
    Private _formatPortions() As String = {}
    ''' <summary>
    ''' True while mask or text is swapped internally, so that OnTextChanged neither sets
    ''' DataChanged nor raises Change for those swaps.
    ''' </summary>
    Private _ignoreChange As Boolean
    ''' <summary>
    ''' Holds the last printable key that was typed, or NullChar if none is pending.
    ''' Control_MaskInputRejected resets it after each report.
    ''' </summary>
    Private _invalidChar As Char = ControlChars.NullChar
    ''' <summary>
    ''' Nothing except during a Text assignment. The setter stores the assigned value here, and the
    ''' rejection handler clears it after reporting. The setter reads a cleared field as a failed
    ''' assignment.
    ''' </summary>
    Private _invalidText As String
    Private _mask As String = ""
    ''' <summary>
    ''' Holds one character per displayed position: NullChar for a "#" or "9" placeholder, and the
    ''' mask character otherwise. For example, "(##)" gives "(", NUL, NUL, ")". The Text setter
    ''' turns it into the empty display by replacing the NULs with the prompt.
    ''' </summary>
    Private _maskWithoutPlaceholders As String = ""
    Private _maxLength As Short
    Private _mouseIcon As Icon
    Private _mousePointer As MSMask.MousePointerConstants
    ''' <summary>
    ''' The mask in .NET syntax. The base Mask holds it at all times except while OnLeave has
    ''' cleared it to show formatted text.
    ''' </summary>
    Private _netMask As String = ""
    Private _oleDragMode As VBRUN.OLEDragConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    ''' <summary>
    ''' While the box is unfocused and this is not Nothing, Text returns it. It holds either the raw
    ''' text that OnLeave saved or the prompt display that the Mask setter built. A restore or a
    ''' successful Text assignment sets it back to Nothing.
    ''' </summary>
    Private _saveFocusText As String

    ''' <summary>
    ''' HideSelection defaults to True and its setter keeps HidePromptOnLeave equal to it, so the
    ''' constructor starts both at the same value.
    ''' </summary>
    Public Sub New()
        HidePromptOnLeave = True
    End Sub

    ''' <summary>
    ''' Runs on every Leave. While the control is bound, it passes the control to its data source's
    ''' UpdateDataSource; while unbound, it does nothing.
    ''' </summary>
    Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
        If RealDataSource IsNot Nothing Then
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub

    ''' <summary>
    ''' Records the typed key so a rejection it causes can report it. Control characters are
    ''' stored as NullChar, and any text left by the Text setter is dropped. Called by OnKeyPress
    ''' before the base checks the key: Mono's MaskedTextBox raises no KeyPress event.
    ''' </summary>
    Private Sub Control_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        _invalidChar = If(Char.IsControl(e.KeyChar), ControlChars.NullChar, e.KeyChar)
        _invalidText = Nothing
    End Sub

    ''' <summary>
    ''' A rejection has two possible sources. If _invalidText is set, a Text assignment caused it,
    ''' and that whole value is reported with position 0. Otherwise a keystroke caused it: it is
    ''' reported only if a printable key was recorded, with text rebuilt around the key. Rejections
    ''' with no recorded key return without raising anything.
    ''' </summary>
    Private Sub Control_MaskInputRejected(ByVal sender As Object, ByVal e As MaskInputRejectedEventArgs) Handles MyBase.MaskInputRejected
        Dim errorPos As Short

        If _invalidText Is Nothing Then
            If _invalidChar.Equals(ControlChars.NullChar) Then
                Exit Sub
            Else
                errorPos = e.Position
                _invalidText = GetInvalidText(e.Position)
            End If
        End If

        VB6ValidationErrorEventDispatcher.Raise(Me, "ValidationError", _invalidText, errorPos)

        ' Both fields are reset so that a later rejection with no new key exits early instead of
        ' reusing this character. Clearing _invalidText is also the signal that the Text setter
        ' checks.
        _invalidChar = ControlChars.NullChar
        _invalidText = Nothing
    End Sub

    ''' <summary>
    ''' VB6Utils.SetOLEDragMode receives this handler from the OLEDragMode setter.
    ''' </summary>
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    ''' <summary>
    ''' VB6Utils.SetDragMode receives this handler from the DragMode setter.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Converts the mask one character at a time. "#" becomes the .NET required digit "0", and "9"
    ''' becomes the optional "#". A literal "0", "|", "L" or ":" is escaped, because .NET would
    ''' otherwise read it as a mask or separator character. Backslash escapes are copied together
    ''' with their next character, and everything else passes through unchanged. For example,
    ''' "##:##" gives "00\:00", and the ByRef output gets NUL, NUL, ":", NUL, NUL.
    ''' </summary>
    Private Function ConvertMaskToNET(ByVal sourceMask As String, ByRef maskWithoutPlaceholders As String) As String
        Dim result As String
        Dim isPlaceholder As Boolean
        Dim i As Integer
        Dim ch As Char

        maskWithoutPlaceholders = ""
        result = ""
        i = 0
        While i < sourceMask.Length
            ch = sourceMask.Chars(i)
            isPlaceholder = False
            ' The index moves past the current character before the Select, so the escape branch
            ' reads the character that follows the backslash at i.
            i += 1
            Select Case ch
                Case "\"c
                    result &= "\" & CStr(sourceMask.Chars(i))
                    i += 1
                Case "#"c
                    result &= "0"
                    isPlaceholder = True
                Case "9"c
                    result &= "#"
                    isPlaceholder = True
                Case "0"c, "|"c, "L"c
                    result &= "\" & ch
                Case ":"c
                    result &= "\" & ":"
                Case Else
                    result &= ch
            End Select

            ' For an escape pair, ch is the backslash, so that position records a backslash rather
            ' than the escaped character.
            maskWithoutPlaceholders &= CStr(If(isPlaceholder, ControlChars.NullChar, ch))
        End While

        Return result
    End Function

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Builds the text an empty box shows for the classic mask. "&lt;" and "&gt;" add nothing, an
    ''' escape pair adds its escaped character, each placeholder adds the prompt, and every other
    ''' character is copied as is. For example, "(###)" with prompt "_" gives "(___)".
    ''' </summary>
    Private Function GetEmptyText() As String
        Dim result As New StringBuilder()

        Dim m As String = Mask
        For i As Integer = 0 To m.Length - 1
            Select Case m.Chars(i)
                Case "<"c, ">"c

                Case "\"c
                    ' Moving i forward here, together with the loop's own step, skips the escaped
                    ' character so it is not read again.
                    i += 1
                    If i < m.Length Then
                        result.Append(CChar(m.Chars(i)))
                    End If
                Case Is = "#"c, "9"c, "."c, "&"c, "C"c, "A"c, "a"c, "?"c
                    result.Append(If(PromptChar Is Nothing, "_", PromptChar))
                Case Else
                    result.Append(CChar(m.Chars(i)))
            End Select
        Next

        Return result.ToString()
    End Function

    ''' <summary>
    ''' Walks the classic mask and the full display text side by side. It keeps only characters at
    ''' placeholder positions that fall inside [startIndex, startIndex + length) and are not the
    ''' prompt. For example, mask "(###)" with text "(12_)" gives "12" for the whole range and "2"
    ''' for startIndex 2 with length 1.
    ''' </summary>
    Private Function GetFilteredText(ByVal startIndex As Integer, ByVal length As Integer) As String
        Dim fullText As String = GetTextWithPromptAndLiterals()
        Dim maskText As String = Me.Mask
        Dim maskPos As Integer = 0
        Dim textPos As Integer = 0
        Dim filteredText As New StringBuilder()
        While maskPos < maskText.Length AndAlso textPos < fullText.Length
            Select Case maskText.Chars(maskPos)
                ' Case markers use up a mask character but are not shown, so the text position
                ' stays where it is.
                Case "<"c
                Case ">"c

                ' An escape pair takes two mask characters but only one displayed character. Here
                ' both positions move by one, and the shared step below moves the mask past the
                ' escaped character.
                Case "\"c
                    maskPos += 1
                    textPos += 1
                Case "#"c, "9"c, "."c, "&"c, "C"c, "A"c, "a"c, "?"c
                    If textPos >= startIndex AndAlso textPos < startIndex + length AndAlso fullText.Chars(textPos) <> CChar(PromptChar) Then
                        filteredText.Append(fullText.Chars(textPos))
                    End If
                    textPos += 1

                Case Else
                    textPos += 1

            End Select
            maskPos += 1
        End While

        Return filteredText.ToString()
    End Function

    ''' <summary>
    ''' Rebuilds what the box would show if the rejected key had been accepted. With mask "(###)",
    ''' text "(12_)" and "x" rejected at position 3, it takes "(12", adds "x" to get "(12x)", and
    ''' then copies the rest of the empty display, "(___)", from index 4 on, which gives "(12x)". If
    ''' the position is at or past the end, only the current text is returned.
    ''' </summary>
    Private Function GetInvalidText(ByVal errorPos As Integer) As String
        Dim result As String
        Dim fullText As String = GetTextWithPromptAndLiterals()

        If _invalidChar.Equals(ControlChars.NullChar) Then
            result = fullText
        Else
            Dim length As Integer = Math.Min(errorPos, fullText.Length)
            result = fullText.Substring(0, length)
            If errorPos < fullText.Length Then
                result &= _invalidChar
                Dim emptyText As String = GetEmptyText()
                If result.Length < emptyText.Length Then
                    result &= emptyText.Substring(result.Length)
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the text with prompts and literals, whatever TextMaskFormat is. It can also be
    ''' called after OnLeave has cleared the base mask, because it puts the converted mask on for
    ''' the read. Format, mask and _ignoreChange are restored in Finally. The caller's _ignoreChange
    ''' value is saved rather than forced to False, so a call made while changes are already
    ''' suppressed does not turn Change back on.
    ''' </summary>
    Private Function GetTextWithPromptAndLiterals() As String
        If TextMaskFormat = Windows.Forms.MaskFormat.IncludePromptAndLiterals Then
            GetTextWithPromptAndLiterals = MyBase.Text
        Else
            Dim result As String
            Dim saveMask As String = MyBase.Mask
            Dim saveTextMaskFormat As MaskFormat = TextMaskFormat
            Dim saveIgnoreChange As Boolean = _ignoreChange
            _ignoreChange = True
            Try
                ' Mono's MaskedTextBox drops its text on any Mask assignment, even of the same mask.
                If saveMask <> _netMask Then MyBase.Mask = _netMask
                TextMaskFormat = MaskFormat.IncludePromptAndLiterals
                result = MyBase.Text
            Finally
                ' Format is restored before the mask, so the mask swap-back happens under the
                ' caller's original format.
                TextMaskFormat = saveTextMaskFormat
                If saveMask <> _netMask Then MyBase.Mask = saveMask
                _ignoreChange = saveIgnoreChange
            End Try
            GetTextWithPromptAndLiterals = result
        End If
    End Function

    ''' <summary>
    ''' When the finished drag reports effect 2, the dragged selection is deleted from this box.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
        If effects = 2 Then
            SelectedText = ""
        End If
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        VB6Utils.ProcessOLEGiveFeedback(effects, defaultCursors)
    End Sub

    ''' <summary>
    ''' Offers the selection only when there is one. Otherwise data and effects are left as the
    ''' caller passed them.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        If SelectedText.Length > 0 Then
            data.SetData(SelectedText, 1)
            effects = 3
        End If
    End Sub

    ''' <summary>
    ''' Arguments that are left out arrive as Single.MinValue, and VB6Utils.Move receives them
    ''' unchanged.
    ''' </summary>
    Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag() Implements IVB6DragDropSource.OLEDrag
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Each drag override runs the base handler first and then passes the event on to the classic
    ''' OLE drag handling.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no DragEventArgs, so an empty set is built for the shared
        ' over-handler.
        Dim args As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' Undoes OnLeave. The saved text goes back while the base mask is still cleared, then the
    ''' converted mask is applied over it, only when it is not there already: Mono's
    ''' MaskedTextBox drops its text on any Mask assignment.
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        MyBase.OnEnter(e)

        If VB6Utils.IsDesignMode = False Then
            Try
                ' Suppression covers both the text write-back and the mask reassignment, so
                ' restoring the display raises no Change. Finally sets it back to False.
                _ignoreChange = True
                If _saveFocusText IsNot Nothing Then
                    MyBase.Text = _saveFocusText
                    _saveFocusText = Nothing
                End If
                If MyBase.Mask <> _netMask Then MyBase.Mask = _netMask
            Finally
                _ignoreChange = False
            End Try
        End If
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' The base help handling runs only when VB6Utils.ShowHelp reports that it did not handle
        ' the request.
        If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID) = False Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        Control_KeyPress(Me, e)
        MyBase.OnKeyPress(e)
        ' The classic KeyPress event is dispatched only after the base control has handled, and
        ' possibly rejected, the key.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    ''' <summary>
    ''' Switches to display mode only when the mask is full, a Format is set and HideSelection is
    ''' on. In every other case any saved text is dropped, so Text reads the live base text again.
    ''' </summary>
    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        MyBase.OnLeave(e)

        If VB6Utils.IsDesignMode = False Then
            If MaskFull AndAlso Format.Length > 0 AndAlso HideSelection Then
                _ignoreChange = True
                Try
                    ' The raw text must be saved before the mask is cleared: clearing the mask
                    ' discards the base text, and FormattedText reads this saved copy.
                    _saveFocusText = MyBase.Text
                    MyBase.Mask = ""
                    MyBase.Text = FormattedText
                Finally
                    _ignoreChange = False
                End Try
            Else
                _saveFocusText = Nothing
            End If
        End If
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ''' <summary>
    ''' For user edits, this marks the bound data as changed and raises Change. With AutoTab on, a
    ''' non-empty mask and a full mask, focus then moves to the next control in tab order.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)

        If _ignoreChange = False Then
            DataChanged = True
            VB6EventDispatcher.Raise(Me, "Change")

            ' Parent is the shadowed Object property, so the TypeOf test is needed before
            ' GetNextControl can be called on it.
            If AutoTab AndAlso Mask.Length > 0 AndAlso MaskFull AndAlso TypeOf Parent Is Control Then
                Dim nextControl As Control = CType(Parent, Control).GetNextControl(Me, True)
                If nextControl IsNot Nothing Then
                    nextControl.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The classic Validate event is dispatched only after the base Validating handlers have run,
    ''' and it shares their CancelEventArgs.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)

        ' Works like OnEnter, but runs each time the box becomes visible. A successful Text
        ' assignment clears _saveFocusText, so this restore writes back only what the Mask setter
        ' or OnLeave stored.
        If VB6Utils.IsDesignMode = False AndAlso Me.Visible = True Then
            Try
                _ignoreChange = True
                If _saveFocusText IsNot Nothing Then
                    MyBase.Text = _saveFocusText
                    _saveFocusText = Nothing
                End If
                If MyBase.Mask <> _netMask Then MyBase.Mask = _netMask
            Finally
                _ignoreChange = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' These conversions let the control be assigned to and from VB6Variant through VB6Variant's
    ''' own converters.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6MaskEdBox) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MaskEdBox
        Return VB6Variant.ConvertToType(Of VB6MaskEdBox)(var)
    End Operator

    ''' <summary>
    ''' Does nothing in design mode. With automatic drop, any text data replaces the selection; any
    ''' other mode raises the OLEDragDrop event instead.
    ''' </summary>
    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        If VB6Utils.IsDesignMode = False Then
            If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
                If e.Data.GetDataPresent(DataFormats.Text, True) Then
                    SelectedText = CStr(e.Data.GetData(DataFormats.Text, True))
                End If
            Else
                VB6Utils.DispatchOLEDragDropEvent(Me, e)
            End If
        End If
    End Sub

    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.ProcessOLEDragOver(Me, OLEDropMode, DataFormats.Text, e, state)
    End Sub

    ''' <summary>
    ''' A border style of None removes the border. Otherwise Appearance picks the border: Flat gives
    ''' FixedSingle and ThreeD gives Fixed3D.
    ''' </summary>
    Private Sub SetBorderStyle()
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.None
        Else
            If Appearance = VB6AppearanceConstants.Flat Then
                MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
            Else
                MyBase.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
            End If
        End If
    End Sub

    ''' <summary>
    ''' First removes length characters at startIndex from Text. n limits the removal so it cannot
    ''' run past the end. Then it walks the classic mask: placeholder positions from startIndex on
    ''' each take the next character of newText, and literal positions get the mask character
    ''' inserted. It stops when newText is used up or the mask ends, and writes the result to the
    ''' base text.
    ''' </summary>
    Private Sub SetFilteredText(ByVal startIndex As Integer, ByVal length As Integer, ByVal newText As String)
        Dim currentText As String = Me.Text
        Dim n As Integer

        If length > 0 Then
            n = Math.Min(length, currentText.Length - startIndex)
            currentText = currentText.Remove(startIndex, n)
        End If

        Dim maskText As String = Me.Mask
        Dim maskPos As Integer = 0
        Dim textPos As Integer = 0
        While maskPos < maskText.Length AndAlso newText.Length > 0
            Select Case maskText.Chars(maskPos)
                Case "<"c, ">"c
                Case "\"c
                    maskPos += 1
                    textPos += 1
                Case "#"c, "9"c, "."c, "&"c, "C"c, "A"c, "a"c, "?"c
                    If textPos >= startIndex Then
                        currentText = currentText.Insert(textPos, newText.Chars(0))
                        newText = newText.Substring(1)
                    End If
                    textPos += 1
                Case Else
                    currentText = currentText.Insert(textPos, CStr(maskText.Chars(maskPos)))
                    textPos += 1
            End Select
            maskPos += 1
        End While

        MyBase.Text = currentText
    End Sub

    Public Shadows Sub SetFocus()
        Focus()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' Builds the empty display with three regex passes. First, each placeholder not escaped by a
    ''' lone backslash becomes the prompt. Second, lone backslashes, "&lt;" and "&gt;" are removed.
    ''' Third, each doubled backslash becomes one. For example, "(##)" gives "(__)" and "\#9" gives
    ''' "#_".
    ''' </summary>
    Private Function StripMaskPlaceholders(ByVal sourceMask As String) As String
        Return Regex.Replace(Regex.Replace(Regex.Replace(sourceMask, "(?<!(?<!\\)\\)[9#&CAa?]", PromptChar), "(?<!\\)\\(?!\\)|<|>", ""), "\\\\", "\")
    End Function

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

    <Category("Behavior")> _
    <DefaultValue(False)> _
    <Localizable(True)> _
    <RefreshProperties(RefreshProperties.All)> _
    Public Property AllowPrompt() As Boolean
        Get
            ' Returns True only when AllowPromptAsInput and ResetOnPrompt are both on; the setter
            ' always writes both together.
            Return AllowPromptAsInput AndAlso ResetOnPrompt
        End Get
        Set(ByVal value As Boolean)
            AllowPromptAsInput = value
            ResetOnPrompt = value
        End Set
    End Property

    <Category("Appearance")> _
    <DefaultValue(VB6AppearanceConstants.ThreeD)> _
    <Localizable(True)> _
    Public Property Appearance() As VB6AppearanceConstants
        Get
            Return _appearance
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            ' Only Flat and ThreeD get past VB6Errors.InvalidPropertyValue. The border is
            ' recomputed only when the value actually changes.
            If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If _appearance <> value Then
                _appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(False)> _
    <Localizable(True)> _
    Public Property AutoTab() As Boolean
        Get
            Return _AutoTab
        End Get
        Set(ByVal value As Boolean)
            _AutoTab = value
        End Set
    End Property

    <Category("Appearance")> _
    <DefaultValue(VB6BorderStyleConstants.FixedSingle)> _
    <Localizable(True)> _
    Public Property BorderStyle() As VB6BorderStyleConstants
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            ' Only None and FixedSingle get past VB6Errors.InvalidPropertyValue. SetBorderStyle
            ' runs only when the value changes.
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If _borderStyle <> value Then
                _borderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property

    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            ' The bound value follows PromptInclude: with it on, the value is the full display
            ' text; with it off, the value is the entered characters only, taken from ClipText.
            If PromptInclude = True Then
                Return GetTextWithPromptAndLiterals()
            Else
                Return ClipText
            End If
        End Get
        Set(ByVal value As Object)
            ' The value goes through the Text setter, so a bound value the mask rejects raises
            ' ValidationError and InvalidPropertyValue just as an assignment in code would.
            Text = VB6Utils.ValueToBoundProperty(Of String)(value)
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(GetType(MSMask.ClipModeConstants), "0")> _
    <Localizable(True)> _
    Public Property ClipMode() As MSMask.ClipModeConstants
        Get
            Return _clipMode
        End Get
        Set(ByVal value As MSMask.ClipModeConstants)
            ' Sets the base CutCopyMaskFormat to match the clip mode. Any other value reaches
            ' VB6Errors.InvalidPropertyValue before the field is stored.
            Select Case value
                Case MSMask.ClipModeConstants.mskIncludeLiterals
                    CutCopyMaskFormat = MaskFormat.IncludePromptAndLiterals
                Case MSMask.ClipModeConstants.mskExcludeLiterals
                    CutCopyMaskFormat = MaskFormat.ExcludePromptAndLiterals
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            _clipMode = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ClipText() As String
        Get
            ' Filters from position 0 with length 9999, so the result keeps every entered
            ' character and drops literals and prompts.
            Return GetFilteredText(0, 9999)
        End Get
        Set(ByVal value As String)
            VB6Errors.ReadOnlyProperty(Nothing)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    <Obsolete("A propriedade DataBindings não é suportada e sempre retorna Nothing.")> _
    Public ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return _DataChanged
        End Get
        Set(ByVal value As Boolean)
            _DataChanged = value
        End Set
    End Property

    <Category("Data")> _
    <DefaultValue("")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return _dataField
        End Get
        Set(ByVal value As String)
            ' FixNullString0 normalises the name first, and then VB6Utils.SetDataField applies it
            ' to this control.
            _dataField = VB6Support.FixNullString0(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created the first time it is read, so the getter never returns Nothing unless
            ' Nothing was assigned directly.
            If _dataFormat Is Nothing Then _dataFormat = New VB6StdDataFormat()
            Return _dataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            _dataFormat = value
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue("")> _
    Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return _dataFormatValues
        End Get
        Set(ByVal value As String)
            ' Stores whatever VB6Utils.SetDataFormatValues returns, not the raw value that was
            ' passed in.
            _dataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property

    <Category("Data")> _
    <DefaultValue("")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return _dataMember
        End Get
        Set(ByVal value As String)
            _dataMember = VB6Support.FixNullString0(value)
            ' DataSource and DataMember both re-resolve RealDataSource, so either one can be set
            ' first.
            VB6Utils.SetRealDataSource(Me, RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <Category("Data")> _
    <DefaultValue(GetType(Object), Nothing)> _
    <Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <TypeConverter(GetType(DataSourceConverter))> _
    Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return _dataSource
        End Get
        Set(ByVal value As Object)
            _dataSource = value
            VB6Utils.SetRealDataSource(Me, RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(ByVal value As Bitmap)
            _DragIcon = value
        End Set
    End Property

    <DefaultValue(VBRUN.DragModeConstants.vbManual)> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' The helper receives the new mode, the current field and the mouse-move handler that
            ' automatic drag uses.
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal value As String)
            ' A new Font is built only when the name changes, keeping the current size and style.
            ' FontSize below works the same way.
            If value <> FontName Then MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            If value <> FontSize Then MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue("")> _
    <Localizable(True)> _
    Public Property Format() As String
        Get
            Return _format
        End Get
        Set(ByVal value As String)
            ' Splitting here means FormattedText does not split the format again on every read.
            _format = Functions.FixNullString(value)
            _formatPortions = _format.Split(";"c)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property FormattedText() As String
        Get
            ' An empty box with a four-section Format shows the fourth section. Otherwise the
            ' saved raw text is used if it exists, or the live full text if not. Without a Format,
            ' prompts are shown as spaces. With a Format and a full mask, VB6Methods.Format6 is
            ' applied, unless its result is identical to the format string itself.
            If MyBase.Text = "" AndAlso _formatPortions.Length = 4 Then
                Return _formatPortions(3)
            Else
                Dim displayText As String = If(_saveFocusText, GetTextWithPromptAndLiterals())
                If Format.Length = 0 Then
                    Return displayText.Replace(PromptChar, " ")
                Else
                    If MaskFull Then
                        Dim fmt As String = VB6Methods.Format6(displayText, _format, 0, 0)
                        If fmt.Equals(_format) = False Then
                            displayText = fmt
                        End If
                    End If
                    Return displayText
                End If
            End If
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Height() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Category("Help")> _
    <Localizable(True)> _
    <DefaultValue(0)> _
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal value As Integer)
            _HelpContextID = value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(True)> _
    <RefreshProperties(RefreshProperties.All)> _
    Public Shadows Property HideSelection() As Boolean
        Get
            Return MyBase.HideSelection
        End Get
        Set(ByVal value As Boolean)
            MyBase.HideSelection = value
            ' HidePromptOnLeave is kept equal to HideSelection, and OnLeave also reads
            ' HideSelection.
            HidePromptOnLeave = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    Public Property Mask() As String
        Get
            Return _mask
        End Get
        Set(ByVal value As String)
            _mask = Functions.FixNullString(value)
            ' Conversion also refills _maskWithoutPlaceholders, which the Text setter reads
            ' through the ByRef argument.
            _netMask = ConvertMaskToNET(_mask, _maskWithoutPlaceholders)
            ' An empty unfocused box reads the mask's prompt display. The base mask is applied
            ' at once, so a Text set before Show is checked and kept.
            If Not Focused AndAlso MyBase.Text = "" AndAlso _saveFocusText Is Nothing Then
                _saveFocusText = StripMaskPlaceholders(_mask)
            End If
            ' At design time the base mask is applied only while focused. The designer shows the
            ' classic mask itself as text instead.
            If Focused OrElse Not VB6Utils.IsDesignMode Then MyBase.Mask = _netMask
            If VB6Utils.IsDesignMode Then
                MyBase.Text = _mask
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.MaskEditBox_MaxLength)> _
    <Obsolete("A propriedade MaxLength não é suportada e sempre retorna 0; Atribuir um valor diferente de zero dispara uma exceção.")> _
    Public Property MaxLength() As Short
        Get
            Return _maxLength
        End Get
        Set(ByVal value As Short)
            ' Kept only past the check: where UnsupportedMember raises, MaxLength stays as it was.
            If value <> 0 Then
                VB6Errors.UnsupportedMember("A propriedade MaxLength não é suportada e sempre retorna 0; Atribuir um valor diferente de zero dispara uma exceção.")
            End If
            _maxLength = value
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Property MouseIcon() As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As Icon)
            ' The new icon is applied together with the current pointer before it is stored;
            ' MousePointer below applies a new pointer with the stored icon.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(GetType(MSMask.MousePointerConstants), "0")> _
    Public Property MousePointer() As MSMask.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As MSMask.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As MaskedTextBox
        Get
            Return Me
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")> _
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    <Category("Behavior")> _
    <DefaultValue(VBRUN.OLEDragConstants.vbOLEDragManual)> _
    <Localizable(True)> _
    Public Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            Return _oleDragMode
        End Get
        Set(ByVal value As VBRUN.OLEDragConstants)
            VB6Utils.SetOLEDragMode(Me, value, _oleDragMode, AddressOf Control_MouseMove)
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone)> _
    <Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' Any drop mode other than none turns on AllowDrop, so the drag overrides above
            ' receive events.
            AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Category("Behavior")> _
    <DefaultValue("_")> _
    <Localizable(True)> _
    Public Shadows Property PromptChar() As String
        Get
            ' A NullChar prompt reads as "". Assigning Nothing or "" sets "_", and only the first
            ' character of a longer string is used.
            If MyBase.PromptChar = ControlChars.NullChar Then Return ""
            Return MyBase.PromptChar.ToString()
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                MyBase.PromptChar = "_"c
            Else
                MyBase.PromptChar = value.Chars(0)
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PromptInclude() As Boolean
        Get
            ' PromptInclude maps straight onto TextMaskFormat: True means prompts and literals are
            ' included, False means both are excluded.
            Return TextMaskFormat = MaskFormat.IncludePromptAndLiterals
        End Get
        Set(ByVal value As Boolean)
            TextMaskFormat = If(value, MaskFormat.IncludePromptAndLiterals, MaskFormat.ExcludePromptAndLiterals)
        End Set
    End Property

    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return _RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            _RealDataSource = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelLength() As Integer
        Get
            Return MyBase.SelectionLength
        End Get
        Set(ByVal value As Integer)
            MyBase.SelectionLength = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelStart() As Integer
        Get
            Return MyBase.SelectionStart
        End Get
        Set(ByVal value As Integer)
            ' Scrolls the caret into view and then collapses the selection, so setting SelStart
            ' always leaves an empty selection.
            MyBase.SelectionStart = value
            ScrollToCaret()
            MyBase.SelectionLength = 0
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelText() As String
        Get
            ' With mskIncludeLiterals, the selection is read and written as displayed. Otherwise
            ' only the entered characters inside the selection are used, through GetFilteredText
            ' and SetFilteredText.
            If ClipMode = MSMask.ClipModeConstants.mskIncludeLiterals Then
                Return SelectedText
            Else
                Return GetFilteredText(SelStart, SelLength)
            End If
        End Get
        Set(ByVal value As String)
            If ClipMode = MSMask.ClipModeConstants.mskIncludeLiterals Then
                SelectedText = value
            Else
                SetFilteredText(SelStart, SelLength, value)
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <Localizable(True)> _
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Text() As String
        Get
            ' While unfocused, the saved text wins over the base text, whether that is the raw
            ' text hidden by OnLeave or the prompt display set up by Mask.
            If Focused = False AndAlso _saveFocusText IsNot Nothing Then
                Return _saveFocusText
            Else
                Return MyBase.Text
            End If
        End Get
        Set(ByVal value As String)
            value = VB6Support.FixNullString0(value)
            ' Longer values are cut to _maxLength only when it is positive.
            If _maxLength > 0 AndAlso value.Length > _maxLength Then
                value = value.Remove(_maxLength)
            End If

            Try
                ' Storing the value here marks the assignment as in progress. If the mask rejects
                ' it, Control_MaskInputRejected raises ValidationError with this value and clears
                ' the field. A thrown exception clears it too. Either way, a Nothing found
                ' afterwards leads to InvalidPropertyValue.
                _invalidText = value
                ' Assigning the empty display clears the box. For example, with mask "(##)" and
                ' prompt "_", assigning "(__)" stores "".
                If value = _maskWithoutPlaceholders.Replace(ControlChars.NullChar, PromptChar) Then
                    value = ""
                End If
                MyBase.Text = value
                _saveFocusText = Nothing
            Catch
                _invalidText = Nothing
            End Try

            If _invalidText Is Nothing Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            _invalidText = Nothing
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String Implements VBLibrary.IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    <Category("Help")> _
    <Localizable(True)> _
    <DefaultValue(0)> _
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

End Class
