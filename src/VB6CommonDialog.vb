' Emulates a VB6-style common dialog component on top of the WinForms dialogs. Callers set the
' public properties, including the Flags bit mask, and then call a Show method. That method copies
' the state into a ColorDialog, FontDialog, OpenFileDialog or SaveFileDialog, shows it through
' ShowCommonDialog, and on OK copies the results back into the same properties. The Open and Save
' paths share InitializeFileDialog before the dialog and ProcessFileResult and EnforceNewDirectory
' after it, with _saveCurrDir carrying the working directory between those calls. Printing goes to
' a late-bound COM object, help goes to either the Help class or a WinHelp wrapper, and the Action
' setter dispatches numeric codes 1 to 6 to these methods.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Windows.Forms


<ToolboxBitmap(GetType(OpenFileDialog))> _
<ToolboxItem(True)> _
<VB6Object("MSComDlg.CommonDialog", IgnoreMembers:="Left|Top|Width|Height", DefaultMember:="Action")>  _
Public Class VB6CommonDialog
    Inherits VB6Component
    ''' <summary>
    ''' Optional dialogs supplied from outside. When one is Nothing, the matching Show method
    ''' creates a new dialog for that call only and does not store it here.
    ''' </summary>
    Private _ColorDialog As ColorDialog
    Private _FontDialog As FontDialog
    Private _OpenFileDialog As OpenFileDialog
    Private _PrintDialog As PrintDialog
    Private _SaveFileDialog As SaveFileDialog

    ''' <summary>
    ''' Every string field starts as "" so that code such as DefaultExt.Length and Filter checks
    ''' works even if no setter has run.
    ''' </summary>
    Dim _defaultExt As String = ""
    Dim _dialogTitle As String = ""
    Dim _fileName As String = ""
    Dim _fileTitle As String = ""
    Dim _filter As String = ""
    Dim _fontName As String = ""
    Dim _helpFile As String = ""
    Dim _helpKey As String = ""
    Dim _initDir As String = ""

    ' The following fields are not supported by .NET
    Private _hDC As Int32
    ''' <summary>
    ''' Late-bound COM dialog object. ShowPrinter creates it on first use and reuses it on later
    ''' calls.
    ''' </summary>
    Private _vb6Dialog As Object 'used only to support the dialog invocation

    ''' <summary>
    ''' Written by InitializeFileDialog just before a file dialog opens. EnforceNewDirectory reads
    ''' it to put the working directory back when cdlOFNNoChangeDir is set.
    ''' </summary>
    Private _saveCurrDir As String

    Private _CancelError As Boolean
    ''' <summary>
    ''' Black here must stay in step with ResetColor and ShouldSerializeColor, which treat black as
    ''' the default.
    ''' </summary>
    Private _Color As System.Drawing.Color = System.Drawing.Color.Black
    Private _Copies As Short = 1
    Private _FilterIndex As Short
    Private _Flags As Int32
    Private _FontBold As Boolean
    Private _FontItalic As Boolean
    Private _FontSize As Single = 8.0!
    Private _FontStrikeThru As Boolean
    Private _FontUnderline As Boolean
    Private _FromPage As Short
    Private _HelpCommand As Short
    Private _HelpContext As Int32
    Private _Max As Short
    ''' <summary>
    ''' Caps the length of the multi-select FileName string that ShowOpen builds.
    ''' </summary>
    Private _MaxFileSize As Short = 260
    Private _Min As Short
    Private _Orientation As MSComDlg.PrinterOrientationConstants = MSComDlg.PrinterOrientationConstants.cdlPortrait
    Private _PrinterDefault As Boolean = True
    Private _ToPage As Short

    ''' <summary>
    ''' Despite its parameter name, this receives a file path. With cdlOFNNoChangeDir set it
    ''' restores the directory saved by InitializeFileDialog, so it must run after that method in
    ''' the same Show call. Otherwise the working directory moves to the file's folder; for example,
    ''' "C:\data\a.txt" becomes "C:\data". An empty path leaves the directory unchanged.
    ''' </summary>
    Private Sub EnforceNewDirectory(ByVal dirName As String)
        If (Flags And MSComDlg.FileOpenConstants.cdlOFNNoChangeDir) <> 0 Then
            'restore the original current folder
            System.IO.Directory.SetCurrentDirectory(_saveCurrDir)
        Else
            'change the current folder to the folder of the selected file
            If Not String.IsNullOrEmpty(dirName) Then
                System.IO.Directory.SetCurrentDirectory(System.IO.Path.GetDirectoryName(dirName))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pushes the shared properties into an Open or Save dialog and converts the VB6 Flags bits
    ''' into dialog settings. Both ShowOpen and ShowSave call it before showing the dialog.
    ''' </summary>
    Private Sub InitializeFileDialog(ByVal dlg As FileDialog)
        dlg.DefaultExt = DefaultExt
        dlg.Title = DialogTitle
        dlg.FileName = FileName
        dlg.InitialDirectory = InitDir

        ' Normalises the filter so it has an even number of "|" parts. For example, "Text|*.txt|"
        ' loses its trailing bar and stays "Text|*.txt". "Text" has one part, so it becomes
        ' "Text|*.*", and "Text|*.txt|All" has three parts, so it becomes "Text|*.txt|All|*.*".
        If Not String.IsNullOrEmpty(Filter) Then
            Try
                'reformat VB6 filter into filter than .NET can digest
                Dim tempFilter As String = Filter
                If tempFilter.EndsWith("|") Then
                    tempFilter = tempFilter.Substring(0, tempFilter.Length - 1)
                End If
                If tempFilter.Split("|"c).Length Mod 2 <> 0 Then
                    tempFilter += "|*.*"
                End If
                dlg.Filter = tempFilter
                ' FilterIndex is assigned only when the filter assignment succeeded. If either
                ' setter throws, the Catch leaves the dialog with no filter.
                dlg.FilterIndex = FilterIndex
            Catch
            ' in case the above code is still not enough (garbage in format)
            ' just ignore filter, by design (we don't want to throw exceptions)
            End Try
        End If

        dlg.ShowHelp = ((Flags And MSComDlg.FileOpenConstants.cdlOFNHelpButton) <> 0)
        ' Some mappings are inverted: the "No" flags (NoDereferenceLinks, NoValidate) must be
        ' clear for the dialog property to be True.
        dlg.DereferenceLinks = ((Flags And MSComDlg.FileOpenConstants.cdlOFNNoDereferenceLinks) = 0)
        dlg.ValidateNames = ((Flags And MSComDlg.FileOpenConstants.cdlOFNNoValidate) = 0)
        ' RestoreDirectory follows the same flag that EnforceNewDirectory checks afterwards.
        dlg.RestoreDirectory = ((Flags And MSComDlg.FileOpenConstants.cdlOFNNoChangeDir) <> 0)
        ' cdlOFNExtensionDifferent is cleared next, so after the call it reflects only the file
        ' chosen this time, as set by ProcessFileResult.
        dlg.CheckPathExists = ((Flags And MSComDlg.FileOpenConstants.cdlOFNPathMustExist) <> 0)

        'reset flags that are set by the dialog
        Flags = Flags _
            And Not MSComDlg.FileOpenConstants.cdlOFNExtensionDifferent

        ' save the current directory to be used by EnforceNewDirectory
        _saveCurrDir = System.IO.Directory.GetCurrentDirectory()
    End Sub

    ''' <summary>
    ''' These two conversions let the component pass to and from VB6Variant values through the
    ''' VB6Variant helpers.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6CommonDialog) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6CommonDialog
        Return VB6Variant.ConvertToType(Of VB6CommonDialog)(var)
    End Operator

    ''' <summary>
    ''' Copies a single-file Open or Save result back into the properties. FileTitle is the name
    ''' without its folder.
    ''' </summary>
    Private Sub ProcessFileResult(ByVal dlg As FileDialog)
        'set the selected filename as VB6 dialogs would do
        FileName = dlg.FileName

        ' set FileTitle as the file name minus the directory
        _fileTitle = System.IO.Path.GetFileName(dlg.FileName)

        ' handle the cdlOFNExtensionDifferent flag
        If DefaultExt.Length > 0 AndAlso _
            (System.IO.Path.GetExtension(FileName).TrimStart("."c).ToLower() <> DefaultExt.TrimStart("."c).ToLower()) _
            Then
            Flags = Flags Or MSComDlg.FileOpenConstants.cdlOFNExtensionDifferent
        End If

        ' handle the cdlOFNNoReadOnlyReturn flag
        If (Flags And MSComDlg.FileOpenConstants.cdlOFNNoReadOnlyReturn) <> 0 AndAlso _
            FileName.Length > 0 AndAlso System.IO.File.Exists(FileName) _
            Then
            ' When cdlOFNNoReadOnlyReturn is set and the chosen file exists, its read-only
            ' attribute is removed on disk and all its other attributes are kept.
            Dim currFileAttributes As System.IO.FileAttributes = System.IO.File.GetAttributes(FileName)
            If (currFileAttributes And System.IO.FileAttributes.ReadOnly) <> 0 Then
                System.IO.File.SetAttributes(FileName, currFileAttributes And Not System.IO.FileAttributes.ReadOnly)
            End If
        End If

        ' set the returned value into VB6Dialog object
        FilterIndex = dlg.FilterIndex

        ' restore the current directory as per Flags.cdlOFNNoChangeDir
        EnforceNewDirectory(FileName)
    End Sub

    ''' <summary>
    ''' ResetColor and ShouldSerializeColor follow the WinForms designer naming convention. Together
    ''' they make the designer store Color only when it differs from black.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetColor()
        Color = System.Drawing.Color.Black
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeColor() As Boolean
        Return Not Color.Equals(Drawing.Color.Black)
    End Function

    ''' <summary>
    ''' The current Color is preloaded only when cdlCCRGBInit is set. The property is updated only
    ''' when the user clicks OK.
    ''' </summary>
    Public Sub ShowColor()
        Dim dlg As ColorDialog = ColorDialog
        If dlg Is Nothing Then
            dlg = New ColorDialog
        End If

        dlg.ShowHelp = ((Flags And MSComDlg.ColorConstants.cdlCCHelpButton) <> 0)
        dlg.AllowFullOpen = ((Flags And MSComDlg.ColorConstants.cdlCCPreventFullOpen) = 0)
        dlg.FullOpen = ((Flags And MSComDlg.ColorConstants.cdlCCFullOpen) <> 0)
        If (Flags And MSComDlg.ColorConstants.cdlCCRGBInit) <> 0 Then
            dlg.Color = Color
        End If

        If ShowCommonDialog(dlg) Then
            Color = dlg.Color
        End If
    End Sub

    ''' <summary>
    ''' Every dialog shown by this class goes through here. IsMsgBoxActive is set for the time the
    ''' modal dialog is up, and the Finally clears it even if ShowDialog throws.
    ''' </summary>
    Private Function ShowCommonDialog(ByVal dlg As CommonDialog) As Boolean
        Dim result As DialogResult

        Try
            VB6Support.IsMsgBoxActive = True
            result = dlg.ShowDialog()
        Finally
            VB6Support.IsMsgBoxActive = False
        End Try
        ' Any result other than OK counts as cancel. When CancelError is True, error 32755 is
        ' raised, and the exception skips the caller's copy-back step. Otherwise the method
        ' returns False and the properties stay unchanged.
        If result <> DialogResult.OK AndAlso CancelError Then
            Err.Raise(32755, , "Cancel was selected")
        End If
        Return result = DialogResult.OK
    End Function

    ''' <summary>
    ''' Flags the WinForms FontDialog cannot honour are rejected with an exception before any dialog
    ''' is built.
    ''' </summary>
    Public Sub ShowFont()
        ' check for unsupported flags
        If (Flags And (MSComDlg.FontsConstants.cdlCFNoFaceSel _
            Or MSComDlg.FontsConstants.cdlCFNoSizeSel _
            Or MSComDlg.FontsConstants.cdlCFNoStyleSel)) <> 0 _
            Then
            Throw New NotSupportedException("cdlCFNoFaceSel, cdlCFNoSizeSel, and cdlCFNoStyleSel flags aren't supported")
        End If

        Dim dlg As FontDialog = FontDialog
        If dlg Is Nothing Then
            dlg = New FontDialog
        End If
        ' The four Font booleans are combined into one FontStyle. For example, FontBold and
        ' FontUnderline together give Bold Or Underline.
        Dim style As FontStyle = FontStyle.Regular
        If FontBold Then style = style Or FontStyle.Bold
        If FontItalic Then style = style Or FontStyle.Italic
        If FontUnderline Then style = style Or FontStyle.Underline
        If FontStrikeThru Then style = style Or FontStyle.Strikeout
        dlg.Font = New System.Drawing.Font(FontName, FontSize, style)
        dlg.Color = Color

        dlg.AllowVectorFonts = ((Flags And MSComDlg.FontsConstants.cdlCFNoVectorFonts) = 0)
        dlg.AllowSimulations = ((Flags And MSComDlg.FontsConstants.cdlCFNoSimulations) = 0)
        dlg.FixedPitchOnly = ((Flags And MSComDlg.FontsConstants.cdlCFFixedPitchOnly) <> 0)
        dlg.FontMustExist = ((Flags And MSComDlg.FontsConstants.cdlCFForceFontExist) <> 0)
        dlg.ShowApply = ((Flags And MSComDlg.FontsConstants.cdlCFApply) <> 0)
        ' cdlCFEffects controls both the colour picker and the strikeout and underline options.
        dlg.ShowColor = ((Flags And MSComDlg.FontsConstants.cdlCFEffects) <> 0)
        dlg.ShowEffects = ((Flags And MSComDlg.FontsConstants.cdlCFEffects) <> 0)
        dlg.ShowHelp = ((Flags And MSComDlg.FontsConstants.cdlCFHelpButton) <> 0)
        ' With cdlCFLimitSize set, a Max or Min of 0 leaves the dialog's own limit in place for
        ' that bound.
        If (Flags And MSComDlg.FontsConstants.cdlCFLimitSize) <> 0 Then
            If Max <> 0 Then dlg.MaxSize = Max
            If Min <> 0 Then dlg.MinSize = Min
        End If

        ' Name, size, the four style booleans and the colour are copied back only on OK.
        If ShowCommonDialog(dlg) Then
            FontName = dlg.Font.Name
            FontSize = dlg.Font.Size
            FontBold = dlg.Font.Bold
            FontItalic = dlg.Font.Italic
            FontUnderline = dlg.Font.Underline
            FontStrikeThru = dlg.Font.Strikeout
            Color = dlg.Color
        End If
    End Sub

    ''' <summary>
    ''' Uses the HTML Help path through the Help class unless HelpFile ends in ".hlp", in which case
    ''' WinHelp is called through APIWrappers. The owner comes from ParentForm.
    ''' </summary>
    Public Sub ShowHelp()
        Dim owner As Control = ParentForm
        If UsesHtmlHelp() Then
            Select Case HelpCommand
                Case MSComDlg.HelpConstants.cdlHelpContext
                    Help.ShowHelp(owner, HelpFile, HelpNavigator.TopicId, HelpContext)
                Case MSComDlg.HelpConstants.cdlHelpKey
                    Help.ShowHelp(owner, HelpFile, HelpNavigator.Topic, HelpKey)
                Case MSComDlg.HelpConstants.cdlHelpCommandHelp
                    ' cdlHelpCommandHelp shows HelpKey as popup text at a fixed screen point, and
                    ' HelpFile is not used for it.
                    Help.ShowPopup(owner, HelpKey, New Point(100, 100))
                Case Else
                    ' Any other HelpCommand, including the default 0, opens the help file's index.
                    Help.ShowHelpIndex(owner, HelpFile)
            End Select

        Else
            Select Case HelpCommand
                Case MSComDlg.HelpConstants.cdlHelpKey, MSComDlg.HelpConstants.cdlHelpPartialKey
                    ' HelpCommand goes to WinHelp unchanged. The key commands send the HelpKey
                    ' string, and every other command sends the HelpContext number.
                    APIWrappers.WinHelpShow(owner.Handle, HelpCommand, HelpFile, HelpKey)
                Case Else
                    APIWrappers.WinHelpShow(owner.Handle, HelpCommand, HelpFile, HelpContext)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The single-select result goes through ProcessFileResult. The multi-select path builds the
    ''' VB6 string format itself and does not call ProcessFileResult, so it updates neither
    ''' FilterIndex nor cdlOFNExtensionDifferent.
    ''' </summary>
    Public Sub ShowOpen()
        Dim dlg As OpenFileDialog = OpenFileDialog
        If dlg Is Nothing Then
            dlg = New OpenFileDialog
        End If

        InitializeFileDialog(dlg)

        ' special properties used in Open and Save dialogs
        dlg.Multiselect = ((Flags And MSComDlg.FileOpenConstants.cdlOFNAllowMultiselect) <> 0)
        dlg.CheckFileExists = ((Flags And MSComDlg.FileOpenConstants.cdlOFNFileMustExist) <> 0)
        ' cdlOFNHideReadOnly is inverted: the read-only checkbox is shown only while the flag is
        ' clear.
        dlg.ShowReadOnly = ((Flags And MSComDlg.FileOpenConstants.cdlOFNHideReadOnly) = 0)
        dlg.ReadOnlyChecked = ((Flags And MSComDlg.FileOpenConstants.cdlOFNReadOnly) <> 0)

        If ShowCommonDialog(dlg) Then
            If Not dlg.Multiselect Then
                ' for single-selection dialogs, this is quite simple
                ProcessFileResult(dlg)

                ' copy back the readonly status
                If dlg.ReadOnlyChecked Then
                    ' The checkbox state goes back into Flags so the caller can read
                    ' cdlOFNReadOnly after the call.
                    Flags = Flags Or MSComDlg.FileOpenConstants.cdlOFNReadOnly
                Else
                    Flags = Flags And Not MSComDlg.FileOpenConstants.cdlOFNReadOnly
                End If
            Else
                ' for multi-select dialogs...
                Dim sb As New System.Text.StringBuilder
                ' In Explorer style, the first entry is the full path of the first file and each
                ' further file name follows a NUL separator. For example, {"C:\d\a.txt",
                ' "C:\d\b.txt"} becomes "C:\d\a.txt", NUL, "b.txt".
                If (Flags And MSComDlg.FileOpenConstants.cdlOFNExplorer) <> 0 Then
                    ' with Explorer-style dialog
                    sb.Append(dlg.FileNames(0))
                    For index As Int32 = 1 To dlg.FileNames.Length - 1
                        sb.Append(ControlChars.NullChar)
                        sb.Append(System.IO.Path.GetFileName(dlg.FileNames(index)))
                    Next

                Else
                    ' without Explorer-style dialog
                    Dim dir As String = APIWrappers.GetShortFileName(System.IO.Path.GetDirectoryName(dlg.FileNames(0)))
                    sb.Append(dir)
                    If Not dir.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                        sb.Append(System.IO.Path.DirectorySeparatorChar)
                    End If
                    If dlg.FileNames.Length > 1 Then
                        sb.Append(" ")
                    End If
                    sb.Append(System.IO.Path.GetFileName(APIWrappers.GetShortFileName(dlg.FileNames(0))))
                    For index As Int32 = 1 To dlg.FileNames.Length - 1
                        sb.Append(" ")
                        sb.Append(System.IO.Path.GetFileName(APIWrappers.GetShortFileName(dlg.FileNames(index))))
                    Next

                End If

                ' both cases: finalize
                FileName = sb.ToString
                ' The built string is truncated to MaxFileSize characters, which is 260 by
                ' default. A value of 0 or less disables the cap.
                If MaxFileSize > 0 AndAlso MaxFileSize < FileName.Length Then
                    FileName = FileName.Substring(0, MaxFileSize)
                End If
                ' FileTitle is filled in only when exactly one file was selected and is "" for
                ' multiple files.
                If dlg.FileNames.Length = 1 Then
                    _fileTitle = System.IO.Path.GetFileName(dlg.FileNames(0))
                Else
                    _fileTitle = ""
                End If

                ' restore the current directory as per Flags.cdlOFNNoChangeDir
                EnforceNewDirectory(dlg.FileNames(0))

            End If
        End If
    End Sub

    ''' <summary>
    ''' Printer settings are handled by a COM common dialog created from its ProgID, with all
    ''' members resolved at run time through late binding. If the object cannot be created, an
    ''' ApplicationException with a readable message is thrown.
    ''' </summary>
    Public Sub ShowPrinter()

        If Me._vb6Dialog Is Nothing Then
            Try
                Me._vb6Dialog = CreateObject("MSComDlg.CommonDialog")
            Catch
                Throw New ApplicationException("The Microsoft Common Dialog Control ActiveX control, required for the printer dialogs, is missing.")
            End Try
        End If
        ' store RTL fields into public fields of the wrapped dialog 
        Me._vb6Dialog.CancelError = CancelError
        Me._vb6Dialog.Copies = Copies
        Me._vb6Dialog.DialogTitle = DialogTitle
        Me._vb6Dialog.Flags = Flags
        Me._vb6Dialog.FromPage = FromPage
        Me._vb6Dialog.Max = Max
        Me._vb6Dialog.Min = Min
        Me._vb6Dialog.Orientation = Orientation
        Me._vb6Dialog.PrinterDefault = PrinterDefault
        Me._vb6Dialog.ToPage = ToPage

        ' perform the dialog invocation
        Try
            ' Any exception from the COM ShowPrinter is treated as Cancel. With CancelError, it
            ' becomes error 32755 as in ShowCommonDialog; otherwise the method returns without
            ' copying anything back.
            Me._vb6Dialog.ShowPrinter()
        Catch
            ' the user clicked Cancel button
            If Me.CancelError Then
                Err.Raise(32755, , "Cancel was selected")
            End If

            Return
        End Try

        ' if we get here, the user clicked the OK button
        ' get back the dialog result
        CancelError = Me._vb6Dialog.CancelError
        Copies = Me._vb6Dialog.Copies
        DialogTitle = Me._vb6Dialog.DialogTitle
        Flags = Me._vb6Dialog.Flags
        FromPage = Me._vb6Dialog.FromPage
        Max = Me._vb6Dialog.Max
        Min = Me._vb6Dialog.Min
        Orientation = Me._vb6Dialog.Orientation
        PrinterDefault = Me._vb6Dialog.PrinterDefault
        ToPage = Me._vb6Dialog.ToPage
        Me._hDC = Me._vb6Dialog.hDC

        ' Simulate setting the printer as default
        If Me.PrinterDefault Then
            Dim printer As String = GetDefaultPrinterName()
            GetClientPrinter().SetPrinterByName(printer)
        End If
    End Sub

    ''' <summary>
    ''' Shares setup and result handling with ShowOpen. Only the create and overwrite prompts are
    ''' specific to saving.
    ''' </summary>
    Public Sub ShowSave()
        Dim dlg As SaveFileDialog = SaveFileDialog
        If dlg Is Nothing Then
            dlg = New SaveFileDialog
        End If
        InitializeFileDialog(dlg)

        ' special properties used in Open and Save dialogs
        dlg.CreatePrompt = ((Flags And MSComDlg.FileOpenConstants.cdlOFNCreatePrompt) <> 0)
        dlg.OverwritePrompt = ((Flags And MSComDlg.FileOpenConstants.cdlOFNOverwritePrompt) <> 0)

        If ShowCommonDialog(dlg) Then
            ' we have a result
            ProcessFileResult(dlg)
        End If
    End Sub

    ''' <summary>
    ''' HTML Help is the default. Only a HelpFile ending in ".hlp", as tested by EndsWithAnyOf,
    ''' selects the WinHelp path in ShowHelp.
    ''' </summary>
    Private Function UsesHtmlHelp() As Boolean
        Return Not Functions.EndsWithAnyOf(HelpFile, ".hlp")
    End Function

#Region "Public properties"

    ''' <summary>
    ''' Assigning a value runs the matching dialog at once: 1 Open, 2 Save, 3 Color, 4 Font, 5
    ''' Printer, 6 Help. It is hidden from the property grid and from designer code so that
    ''' design-time work never shows a dialog.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public WriteOnly Property Action() As Int32
        Set(ByVal value As Int32)
            Select Case value
                Case 1 : ShowOpen()
                Case 2 : ShowSave()
                Case 3 : ShowColor()
                Case 4 : ShowFont()
                Case 5 : ShowPrinter()
                Case 6 : ShowHelp()
                ' Any value outside 1 to 6 is passed to VB6Errors.InvalidPropertyValue.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(False)> _
    Public Property CancelError() As Boolean
        Get
            Return _CancelError
        End Get
        Set(ByVal Value As Boolean)
            _CancelError = Value
        End Set
    End Property

    <Category("Behavior")> _
   <Localizable(True)> _
   Public Property Color() As System.Drawing.Color
        Get
            Return _Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _Color = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the real ColorDialog component hosted in this instance
    ''' </summary>
    ''' <remarks>
    ''' If you set this property to Nothing, the component will create a 
    ''' default ColorDialog object when the dialog is invoked
    ''' </remarks>
    Public Property ColorDialog() As ColorDialog
        Get
            Return _ColorDialog
        End Get
        Set(ByVal Value As ColorDialog)
            _ColorDialog = Value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(CShort(1))> _
    <Localizable(True)> _
    Public Property Copies() As Short
        Get
            Return _Copies
        End Get
        Set(ByVal Value As Short)
            _Copies = Value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue("")> _
    Public Property DefaultExt() As String
        Get
            Return _defaultExt
        End Get
        Set(ByVal Value As String)
            _defaultExt = Functions.FixNullString(Value)
        End Set
    End Property

    <Category("Appearance")> _
      <DefaultValue("")> _
      <Localizable(True)> _
      Public Property DialogTitle() As String
        Get
            Return _dialogTitle
        End Get
        Set(ByVal Value As String)
            _dialogTitle = Functions.FixNullString(Value)
        End Set
    End Property

    <Category("Behavior")> _
        <DefaultValue("")> _
        Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal Value As String)
            _fileName = Functions.FixNullString(Value)
        End Set
    End Property

    ''' <summary>
    ''' Assigning FileTitle from outside goes to VB6Errors.ReadOnlyProperty. The value is set only
    ''' by the Open and Save result handling, through _fileTitle.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FileTitle() As String
        Get
            Return _fileTitle
        End Get
        Set(ByVal Value As String)
            VB6Errors.ReadOnlyProperty(Nothing)
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue("")> _
    Public Property Filter() As String
        Get
            Return _filter
        End Get
        Set(ByVal Value As String)
            _filter = Functions.FixNullString(Value)
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(CShort(0))> _
    Public Property FilterIndex() As Short
        Get
            Return _FilterIndex
        End Get
        Set(ByVal Value As Short)
            _FilterIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Flags is both input and output. ShowOpen, ShowSave and ShowPrinter write bits back into it
    ''' after the dialog closes.
    ''' </summary>
    <Category("Behavior")> _
    <DefaultValue(0)> _
    Public Property Flags() As Int32
        Get
            Return _Flags
        End Get
        Set(ByVal Value As Int32)
            _Flags = Value
        End Set
    End Property

    <Category("Font")> _
      <DefaultValue(False)> _
      <Localizable(True)> _
      Public Property FontBold() As Boolean
        Get
            Return _FontBold
        End Get
        Set(ByVal Value As Boolean)
            _FontBold = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the real FontDialog component hosted in this instance
    ''' </summary>
    ''' <remarks>
    ''' If you set this property to Nothing, the component will create a 
    ''' default FontDialog object when the dialog is invoked
    ''' </remarks>
    Public Property FontDialog() As FontDialog
        Get
            Return _FontDialog
        End Get
        Set(ByVal Value As FontDialog)
            _FontDialog = Value
        End Set
    End Property

    <Category("Font")> _
      <DefaultValue(False)> _
      <Localizable(True)> _
      Public Property FontItalic() As Boolean
        Get
            Return _FontItalic
        End Get
        Set(ByVal Value As Boolean)
            _FontItalic = Value
        End Set
    End Property

    <Category("Font")> _
      <DefaultValue("")> _
      <Localizable(True)> _
      Public Property FontName() As String
        Get
            Return _fontName
        End Get
        Set(ByVal Value As String)
            _fontName = Functions.FixNullString(Value)
        End Set
    End Property

    ''' <summary>
    ''' The designer default of 8 matches the 8.0 initial value of _FontSize.
    ''' </summary>
    <Category("Font")> _
      <DefaultValue(8)> _
      <Localizable(True)> _
      Public Property FontSize() As Single
        Get
            Return _FontSize
        End Get
        Set(ByVal Value As Single)
            _FontSize = Value
        End Set
    End Property

    <Category("Font")> _
      <DefaultValue(False)> _
      <Localizable(True)> _
      Public Property FontStrikeThru() As Boolean
        Get
            Return _FontStrikeThru
        End Get
        Set(ByVal Value As Boolean)
            _FontStrikeThru = Value
        End Set
    End Property

    <Category("Font")> _
      <DefaultValue(False)> _
      <Localizable(True)> _
      Public Property FontUnderline() As Boolean
        Get
            Return _FontUnderline
        End Get
        Set(ByVal Value As Boolean)
            _FontUnderline = Value
        End Set
    End Property

    <Category("Behavior")> _
      <DefaultValue(CShort(0))> _
      <Localizable(True)> _
      Public Property FromPage() As Short
        Get
            Return _FromPage
        End Get
        Set(ByVal Value As Short)
            _FromPage = Value
        End Set
    End Property

    ''' <summary>
    ''' Stays 0 until ShowPrinter completes with OK. It is exposed read-only and hidden from the
    ''' designer.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hDC() As Int32
        Get
            Return _hDC
        End Get
    End Property

    <Category("Behavior")> _
    <DefaultValue(CShort(0))> _
    <Localizable(True)> _
    Public Property HelpCommand() As Short
        Get
            Return _HelpCommand
        End Get
        Set(ByVal Value As Short)
            _HelpCommand = Value
        End Set
    End Property

    <Category("Behavior")> _
      <DefaultValue(0)> _
      <Localizable(True)> _
      Public Property HelpContext() As Int32
        Get
            Return _HelpContext
        End Get
        Set(ByVal Value As Int32)
            _HelpContext = Value
        End Set
    End Property

    <Category("Behavior")> _
      <DefaultValue("")> _
      <Localizable(True)> _
      Public Property HelpFile() As String
        Get
            Return _helpFile
        End Get
        Set(ByVal Value As String)
            _helpFile = Functions.FixNullString(value)
        End Set
    End Property

    <Category("Behavior")> _
      <DefaultValue("")> _
      <Localizable(True)> _
      Public Property HelpKey() As String
        Get
            Return _helpKey
        End Get
        Set(ByVal Value As String)
            _helpKey = Functions.FixNullString(value)
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue("")> _
    Public Property InitDir() As String
        Get
            Return _initDir
        End Get
        Set(ByVal Value As String)
            _initDir = Functions.FixNullString(value)
        End Set
    End Property

    ''' <summary>
    ''' Max and Min take effect for the font dialog only when cdlCFLimitSize is set. They are also
    ''' sent to the printer dialog unchanged.
    ''' </summary>
    <Category("Behavior")> _
      <DefaultValue(CShort(0))> _
      <Localizable(True)> _
      Public Property Max() As Short
        Get
            Return _Max
        End Get
        Set(ByVal Value As Short)
            _Max = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only when ShowOpen truncates a multi-select result.
    ''' </summary>
    <Category("Behavior")> _
    <DefaultValue(CShort(260))> _
    Public Property MaxFileSize() As Short
        Get
            Return _MaxFileSize
        End Get
        Set(ByVal Value As Short)
            _MaxFileSize = Value
        End Set
    End Property

    <Category("Behavior")> _
      <DefaultValue(CShort(0))> _
      <Localizable(True)> _
      Public Property Min() As Short
        Get
            Return _Min
        End Get
        Set(ByVal Value As Short)
            _Min = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the real OpenFileDialog component hosted in this instance
    ''' </summary>
    ''' <remarks>
    ''' If you set this property to Nothing, the component will create a 
    ''' default OpenFileDialog object when the dialog is invoked
    ''' </remarks>
    Public Property OpenFileDialog() As OpenFileDialog
        Get
            Return _OpenFileDialog
        End Get
        Set(ByVal Value As OpenFileDialog)
            _OpenFileDialog = Value
        End Set
    End Property

    <Category("Behavior")> _
      <DefaultValue(1)> _
      <Localizable(True)> _
      Public Property Orientation() As MSComDlg.PrinterOrientationConstants
        Get
            Return _Orientation
        End Get
        Set(ByVal Value As MSComDlg.PrinterOrientationConstants)
            _Orientation = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the real PrintDialog component hosted in this instance
    ''' </summary>
    ''' <remarks>
    ''' If you set this property to Nothing, the component will create a 
    ''' default PrintDialog object when the dialog is invoked
    ''' </remarks>
    Public Property PrintDialog() As PrintDialog
        Get
            Return _PrintDialog
        End Get
        Set(ByVal Value As PrintDialog)
            _PrintDialog = Value
        End Set
    End Property

    ''' <summary>
    ''' True by default, so a successful ShowPrinter call goes on to the default-printer lookup
    ''' unless the caller clears this property.
    ''' </summary>
    <Category("Behavior")> _
      <DefaultValue(True)> _
      <Localizable(True)> _
      Public Property PrinterDefault() As Boolean
        Get
            Return _PrinterDefault
        End Get
        Set(ByVal Value As Boolean)
            _PrinterDefault = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the real SaveFileDialog component hosted in this instance
    ''' </summary>
    ''' <remarks>
    ''' If you set this property to Nothing, the component will create a 
    ''' default SaveFileDialog object when the dialog is invoked
    ''' </remarks>
    Public Property SaveFileDialog() As SaveFileDialog
        Get
            Return _SaveFileDialog
        End Get
        Set(ByVal Value As SaveFileDialog)
            _SaveFileDialog = Value
        End Set
    End Property

    <Category("Behavior")> _
       <DefaultValue(CShort(0))> _
       <Localizable(True)> _
       Public Property ToPage() As Short
        Get
            Return _ToPage
        End Get
        Set(ByVal Value As Short)
            _ToPage = Value
        End Set
    End Property

#End Region  ' Public properties

End Class
