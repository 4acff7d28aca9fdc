#If TRACE Then

Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO


''' <summary>
''' Helper functions that allow to easily toggle between two versions of a method.
''' </summary>
Public Class DebugHelpers

    ''' <summary>
    ''' Both file names are relative, so they resolve against the current working directory, not the
    ''' executable's folder.
    ''' </summary>
    Private Const FIX_FILENAME As String = "VBMigrationTool.fixes"
    Private Const TRACE_FILENAME As String = "VBMigrationTool.trace"
    ''' <summary>
    ''' Filled only by the shared constructor, so fix values are fixed for the process lifetime and
    ''' later edits to the file are not seen.
    ''' </summary>
    Private Shared ReadOnly s_values As New StringDictionary(Of String)


    Shared Sub New()
        ' read all text from fix file (if present)
        If File.Exists(FIX_FILENAME) Then
            Try
                Dim allLines() As String = File.ReadAllLines(FIX_FILENAME)
                For Each line As String In allLines
                    ' The name is everything up to the first '=' minus trailing spaces, and the
                    ' value is the rest, including any spaces after '='. For example, "TraceLevel
                    ' = 2" gives "TraceLevel" and " 2". Lines with no '=' or nothing after it are
                    ' ignored.
                    Dim mtch As Match = Regex.Match(line, "^(?<name>.+?)\s*=(?<value>.+)$", RegexOptions.IgnoreCase)
                    ' On duplicate names the first line wins.
                    If mtch.Success AndAlso Not s_values.ContainsKey(mtch.Groups("name").Value) Then
                        s_values.Add(mtch.Groups("name").Value, mtch.Groups("value").Value)
                    End If
                Next
            Catch
            End Try

            ' delete trace file unless it must be preserved
            Try
                ' This runs only when the fix file exists. It must follow the read loop, because
                ' AppendTrace reads the values loaded above.
                If File.Exists(TRACE_FILENAME) Then
                    If AppendTrace Then
                        ' Appends a separator of 100 dashes between blank lines so each run's
                        ' trace stays distinct.
                        File.AppendAllText(TRACE_FILENAME, String.Format("{0}{1}{0}{0}", Environment.NewLine, New String("-"c, 100)))
                    Else
                        File.Delete(TRACE_FILENAME)
                    End If
                End If
            Catch
            End Try
        End If
    End Sub

    ' primary method called when a conditional breakpoint is requested
    Public Shared Sub ConditionalBreak(ByVal level As Integer, ByVal message As String)
        ' write the message to a trace file
        Trace(level, message)
        ' stop current thread if appropriate
        If VB6SpecialMethods.ConditionalBreak(1) Then
            Debugger.Break()
        End If
    End Sub

    ' this is the primary method that allow to temporarily modify the behavior of the converted code
    ' -1 means check always if not specified
    Public Shared ReadOnly Property ConditionalBreakLevel() As Integer
        Get
            Return ReadFixValue("ConditionalBreakLevel", -1)
        End Get
    End Property

    Private Shared s_disabledPragmaRegex As Regex
    ' this other methods disables "disable warning" statements that match a pattern (default = none)
    Public Shared ReadOnly Property DisabledPragmasRegex() As Regex
        Get
            ' Built once and cached. An empty pattern gives "^$", which matches only an empty
            ' string, so nothing is disabled.
            If s_disabledPragmaRegex Is Nothing Then
                Try
                    Dim pattern As String = ReadFixValue("DisabledPragmas", "")
                    ' The pattern is anchored, so it must match the whole text, not just part of
                    ' it.
                    s_disabledPragmaRegex = New Regex("^" & pattern & "$", RegexOptions.IgnoreCase)
                Catch
                    ' An invalid pattern falls back to the match-nothing regex instead of
                    ' throwing.
                    s_disabledPragmaRegex = New Regex("^$")
                End Try
            End If
            Return s_disabledPragmaRegex
        End Get
    End Property


#Region "Generic functions to read fixes"
    ' get the value associated with a given fix name
    Public Shared Function ReadFixValue(Of T)(ByVal fixName As String, _
        ByVal defaultValue As T) As T

        Dim value As String = Nothing
        If s_values.TryGetValue(fixName, value) Then
            ' The Encoding branch is taken only when defaultValue is a non-null Encoding, because
            ' TypeOf is False for Nothing.
            If TypeOf defaultValue Is Encoding Then
                Return CType(CObj(CreateEncoding(value)), T)
            Else
                Return CType(CObj(value), T)
            End If
        Else
            Return defaultValue
        End If
    End Function

    ' (do not use CType since string are not tested as Boolean)
    Public Shared Function ReadFixValue(ByVal fixName As String, _
        ByVal defaultValue As Boolean) As Boolean

        Dim stringValue As String = Nothing
        If s_values.TryGetValue(fixName, stringValue) Then
            ' Anything other than "True" (after trimming) reads as False, including numbers such
            ' as "1".
            Return Functions.EqualStrings(stringValue.Trim, "True")
        End If
        Return defaultValue
    End Function

#End Region


#Region "Special-purpose properties that read fixes"
    Public Shared Function AutoCollectLevel() As Integer
        Return ReadFixValue("AutoCollectLevel", 0)
    End Function

    Public Shared Function AxImpPattern(ByVal n As Integer, ByVal defaultPattern As String) As String

        Return DebugHelpers.ReadFixValue(String.Format("AxImpPattern{0}", n), defaultPattern)
    End Function

    Public Shared Function ButtonImageSize() As Integer
        Return ReadFixValue("ButtonImageSize", 0)
    End Function

    ' should the frx file be read as Unicode even if the project is Unicode or not?
    Public Shared Function FrxFileEncoding(ByVal defaultValue As Encoding) As Encoding
        Return ReadFixValue("FrxFileEncoding", defaultValue)
    End Function

    ' convert Icon to Image objects?
    Public Shared Function ConvertIconsToImages() As Boolean
        Return ReadFixValue("ConvertIconsToImages", True)
    End Function

    ' do not trace if value is less than DebugHelpers.TraceLevel
    Public Shared ReadOnly Property TraceLevel() As Integer
        Get
            Return ReadFixValue("TraceLevel", 0)
        End Get
    End Property

    ''' <summary>
    ''' With the default level 1 and AutoCollectLevel defaulting to 0, no collection happens unless
    ''' the fix file sets AutoCollectLevel.
    ''' </summary>
    Public Shared Sub GCCollect(Optional ByVal level As Integer = 1)
        If level <= DebugHelpers.AutoCollectLevel Then
            GC.Collect()
            ' Finalizers run before memory is measured, so the traced total reflects the reclaimed
            ' objects.
            GC.WaitForPendingFinalizers()
            DebugHelpers.Trace("Forced GC. Total memory = {0}", GC.GetTotalMemory(False).ToString)
        End If
    End Sub

    ' load dependencies at startup via a Load statement
    Public Shared Function LoadFilesOnStartup() As String
        Return ReadFixValue("LoadFilesOnStartup", ".*")
    End Function

    ' use form.Width and .Height in Form.PrintForm
    Public Shared Function PrintFormUsesSize() As Boolean
        Return ReadFixValue("PrintFormUsesSize", False)
    End Function

    ' should VB6 project files be read as Unicode even if the project is Unicode or not
    ' (the actual file encoding is unreliable)
    Public Shared Function ProjectFileEncoding(ByVal defaultValue As Encoding) As Encoding
        Return ReadFixValue("ProjectFileEncoding", defaultValue)
    End Function

    ' should the res file be read as Unicode even if the project is Unicode or not?
    Public Shared Function ResFileEncoding(ByVal defaultValue As Encoding) As Encoding
        If s_values.ContainsKey("ResFileEncoding") Then
            ' Passes a non-null Encoding as the default so ReadFixValue converts the string
            ' through CreateEncoding even when the caller's default is Nothing.
            Return ReadFixValue("ResFileEncoding", Encoding.Default)
        Else
            Return defaultValue
        End If
    End Function

    ' convert icons to bitmap?
    Public Shared Function SaveIconsAsBitmap() As Boolean
        Return ReadFixValue("SaveIconsAsBitmap", False)
    End Function

    Public Shared Function ShowTimeInLog() As Boolean
        Return ReadFixValue("ShowTimeInLog", False)
    End Function

    ' should text files be read as Unicode even if the project is Unicode or not
    Public Shared Function TextFileEncoding(ByVal defaultValue As Encoding) As Encoding
        Return ReadFixValue("TextFileEncoding", defaultValue)
    End Function

    Public Shared Function UseLoadFrom() As Boolean
        Return ReadFixValue("UseLoadFrom", False)
    End Function

    Public Shared Function TargetFramework(ByVal defaultValue As Integer) As Integer
        Return ReadFixValue("TargetFramework", defaultValue)
    End Function

#End Region

#Region "Special-purpose properties that toggle between preview/release behaviors"
    Public Shared ReadOnly Property AppendTrace() As Boolean
        Get
            Return ReadFixValue("AppendTrace", False)
        End Get
    End Property

    Public Shared ReadOnly Property AssemblyNoLock() As Boolean
        Get
            ' The fix key is "AssemblyNoLocks", with a trailing s, unlike the property name.
            Return ReadFixValue("AssemblyNoLocks", False)
        End Get
    End Property

    ' in developer mode the tool doesn't perform some automatic operations 
    ' that can hide problems.
    Public Shared ReadOnly Property DeveloperMode() As Boolean
        Get
            Return ReadFixValue("DeveloperMode", False)
        End Get
    End Property

    Public Shared ReadOnly Property DisableIsNot() As Boolean
        Get
            Return ReadFixValue("DisableIsNot", False)
        End Get
    End Property

    Public Shared ReadOnly Property SplashScreen() As Boolean
        Get
            Return ReadFixValue("SplashScreen", False)
        End Get
    End Property

#End Region

#Region "Tracing"

    Public Shared Sub Trace(ByVal message As String, ParamArray ByVal args() As String)
        ' A TraceLevel of 0 (the default) turns off all tracing, including calls with no level.
        If DebugHelpers.TraceLevel = 0 Then
            Exit Sub
        End If
        ' Formatting and file errors are swallowed, so a bad format string or a locked trace file
        ' never stops the caller.
        On Error Resume Next
        message = String.Format(message, args)
        ' tag the date before each trace message
        message = "[" & VB6Methods.Format6(Now, "yy/MM/dd hh:mm:ss", 0, 0) & "] " & message
        System.Diagnostics.Trace.WriteLine(message)
        ' The file is opened in append mode and closed on every call, so messages survive a crash.
        Using sw As New StreamWriter(TRACE_FILENAME, True)
            sw.WriteLine(message)
        End Using
    End Sub

    Public Shared Sub Trace(ByVal level As Integer, ByVal message As String, _
        ByVal ParamArray args() As String)
        ' filter on tracing level
        If level <= DebugHelpers.TraceLevel Then
            Trace(message, args)
        End If
    End Sub
#End Region

    Private Shared Function CreateEncoding(ByVal encodingName As String) As Encoding
        ' An empty value yields Nothing. A numeric value is taken as a code page, for example
        ' "1252" gives Encoding.GetEncoding(1252). Any other unknown name yields Encoding.Default.
        Select Case encodingName.ToLower()
            Case ""
                Return Nothing
            Case "utf7" : Return Encoding.UTF7
            Case "utf8" : Return Encoding.UTF8
            Case "utf32" : Return Encoding.UTF32
            Case "unicode" : Return Encoding.Unicode
            Case "ascii" : Return Encoding.ASCII
            Case "bigendianunicode" : Return Encoding.BigEndianUnicode
            Case Else
                Dim n As Integer
                If Integer.TryParse(encodingName, n) Then
                    Return Encoding.GetEncoding(n)
                Else
                    Return Encoding.Default
                End If
        End Select
    End Function

End Class
#End If
