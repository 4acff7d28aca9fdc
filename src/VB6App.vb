' Supplies the VB6 App object for a .NET client assembly, answering most properties from that
' assembly's name, file location, version and attributes. The constructor fixes the assembly and,
' when it is the process's entry assembly, creates a shared named mutex whose prior existence
' becomes PrevInstance. Logging takes two steps: StartLogging records a mode and target, and each
' later LogEvent call reads them to send the message to the Windows event log or append it to a
' text file. Members without a .NET counterpart return a fixed value and report attempts to set
' another.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.EnterpriseServices
Imports Microsoft.VisualBasic.Devices
Imports MsgBoxStyle = Microsoft.VisualBasic.MsgBoxStyle

<VB6Object("VB.App")>
Public Class VB6App

    '--- private constants
    Private Const MAXCOUNT As Integer = 10000
    ''' <summary>
    ''' Bare file name that StartLogging stores when file logging is requested with no target;
    ''' LogToFile treats this exact value as a marker and places the file in the Windows directory.
    ''' </summary>
    Private Const VB6LOGNAME As String = "vbevents.log"

    '--- private variables
    Private Shared s_mutex As Mutex
    ''' <summary>
    ''' Shared by all instances; written only by the constructor that creates the mutex, and left
    ''' False in processes where the client assembly is not the entry assembly.
    ''' </summary>
    Private Shared s_prevInstance As Boolean
    Private ReadOnly _clientAssembly As Assembly
    ''' <summary>
    ''' Shared so that an overwriting LogToFile call deletes the old log file at most once per
    ''' process, not on every call.
    ''' </summary>
    Private Shared s_firstLog As Boolean = True

    Public Sub New()
        Me.New(VB6SpecialMethods.ClientAssembly)
    End Sub

    Public Sub New(clientAssembly As Assembly)
        Dim attribute As VB6AssemblyHelpFileAttribute

        _clientAssembly = clientAssembly
        attribute = Functions.GetCustomAttribute(Of VB6AssemblyHelpFileAttribute)(_clientAssembly)
        Me.HelpFile = If(attribute IsNot Nothing, attribute.FileName, String.Empty)

        ' Only the first instance built for the entry assembly creates the mutex; later instances,
        ' and those for other assemblies, just read the shared result. Holding the mutex in a
        ' shared field keeps its name registered while the process runs, so a second copy started
        ' meanwhile sees it.
        If s_mutex Is Nothing AndAlso Assembly.GetEntryAssembly() Is clientAssembly Then
            Dim createdNew As Boolean
            Dim MutexName As String = "VB6App_" & Me.Path & Me.EXEName
            ' Colons and backslashes are stripped from the name: Path C:\Apps\Tool with EXEName
            ' Tool gives VB6App_C:\Apps\ToolTool, then VB6App_CAppsToolTool.
            MutexName = MutexName.Replace(":", "").Replace("\", "")
            ' The mutex is never acquired, only named (initiallyOwned False). createdNew comes
            ' back False when another process already has a mutex of that name, meaning the same
            ' executable from the same folder is already running.
            s_mutex = New Mutex(False, MutexName, createdNew)
            s_prevInstance = Not createdNew
        End If
    End Sub

    ' VB6: New in VB7
    <VB6Annotation(WarningID:=VB6WarningID.App_LogEvent)>
    Public Sub LogEvent(logBuffer As String, Optional eventType As Integer = 4)
        ' Mode 0 is the state before StartLogging, or after StartLogging with 0; it uses the event
        ' log on NT-family Windows and the file otherwise, never overwriting.
        If Me.LogMode = 0 Then
            If System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
                LogToEventLog(logBuffer, eventType)
            Else
                LogToFile(logBuffer, eventType, False)
            End If
        Else
            ' Bits are tested in order, so 3 wins over 2, and bit 16 matters only on the file
            ' route. Mode 19 (16+2+1) goes to the event log, 18 (16+2) goes to the file with a
            ' first-time delete, and 1 or 16 log nothing.
            If (Me.LogMode And 3) = 3 Then
                LogToEventLog(logBuffer, eventType)
            ElseIf (Me.LogMode And 2) = 2 Then
                LogToFile(logBuffer, eventType, (Me.LogMode And 16) = 16)
            End If
        End If
    End Sub

    Private Sub LogToEventLog(logBuffer As String, Optional eventType As Integer = 4)
        Try
            ' The assembly name appears only in the message text; every entry is written under the
            ' fixed source .NET Application.
            Dim eventSource As String = _clientAssembly.GetName.Name
            Dim msgBufer As String = String.Format("The VB Application identified by the event source logged this Application {0}: Thread ID: {1} ,Logged: {2}", eventSource, Me.ThreadID.ToString, logBuffer)
            Using MyLog As New EventLog()

            ' Registering a missing source under the Application log normally needs elevated
            ' rights; that failure, like any other in this method, is swallowed by the empty Catch
            ' and the message is lost.
            If Not EventLog.SourceExists(".NET Application") Then
                EventLog.CreateEventSource(".NET Application", "Application")
            End If

            MyLog.Source = ".NET Application"

            ' eventType is passed through as an EventLogEntryType value: 1 Error, 2 Warning, 4
            ' Information (the default); the event ID is always 1.
            MyLog.WriteEntry(msgBufer, CType(eventType, EventLogEntryType), 1)
            End Using

        Catch
        End Try
    End Sub

    Private Sub LogToFile(logBuffer As String, Optional eventType As Integer = 4, Optional overwrite As Boolean = False)
        Dim fileName, outputText As String

        fileName = Me.LogPath
        ' Only the exact marker name is relocated: with the System folder at C:\Windows\System32,
        ' its parent gives C:\Windows\vbevents.log. Any other path, relative or absolute, is used
        ' as given.
        If fileName = VB6LOGNAME Then 'Normalizing the path here to conform to VB6 
            fileName = IO.Path.Combine(My.Computer.FileSystem.GetParentPath(Environment.GetFolderPath(Environment.SpecialFolder.System)), fileName)
        End If
        ' s_firstLog is cleared only inside the overwrite branch, so non-overwriting calls leave
        ' it set and the first overwriting call later in the process still deletes the existing
        ' file.
        If s_firstLog Then
            If overwrite Then
                If My.Computer.FileSystem.FileExists(fileName) Then
                    My.Computer.FileSystem.DeleteFile(fileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                End If
                s_firstLog = False
            End If
        End If

        ' The entry-type name is padded to 11 characters so columns line up: Error gets six
        ' trailing spaces, Information already fills 11. The second field is the log file path,
        ' where the event-log text puts the assembly name.
        outputText = String.Format("{0} Application {1}: Thread ID: {2} ,Logged: {3}",
            (CType(eventType, EventLogEntryType)).ToString.PadRight(11),
            fileName,
            Me.ThreadID.ToString,
            logBuffer)

        ' Opened in append mode and closed after each entry; I/O errors are not caught here and
        ' reach the caller of LogEvent.
        Using File As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(fileName, True)
            File.Write(outputText & Environment.NewLine)
        End Using
    End Sub

    ' VB6: New in VB7
    Public Sub StartLogging(logTarget As String, logModes As Integer)
        Me._logMode = logModes
        ' With bit 2 set and no target, as in StartLogging with an empty target and mode 2, the
        ' marker name is stored; with bit 2 clear the target is kept even when empty.
        If (Me.LogMode And 2) <> 0 AndAlso String.IsNullOrEmpty(logTarget) Then
            'gets VB6LOGNAME file 
            Me._logPath = VB6LOGNAME
        Else
            Me._logPath = logTarget
        End If
    End Sub

    ' VB6: New in VB7
    Public ReadOnly Property Comments As String
        Get
            Dim customAttribute As AssemblyDescriptionAttribute
            ' Returns an empty string when the assembly has no such attribute, the pattern shared
            ' by the other attribute-backed properties.
            customAttribute = Functions.GetCustomAttribute(Of AssemblyDescriptionAttribute)(_clientAssembly)
            Return If(customAttribute IsNot Nothing, customAttribute.Description, "")
        End Get
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property CompanyName As String
        Get
            Dim customAttribute As AssemblyCompanyAttribute
            customAttribute = Functions.GetCustomAttribute(Of AssemblyCompanyAttribute)(_clientAssembly)
            Return If(customAttribute IsNot Nothing, customAttribute.Company, "")
        End Get
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property EXEName As String
        Get
            If _clientAssembly Is Nothing Then Return ""
            ' Simple assembly name without extension, for example Tool for Tool.exe; it also forms
            ' part of the single-instance mutex name.
            Return _clientAssembly.GetName.Name
        End Get
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property FileDescription As String
        Get
            Dim customAttribute As AssemblyTitleAttribute
            customAttribute = Functions.GetCustomAttribute(Of AssemblyTitleAttribute)(_clientAssembly)
            Return If(customAttribute IsNot Nothing, customAttribute.Title, "")
        End Get
    End Property
    Private _HelpFile As String
    ' VB6: New in VB7
    Public Property HelpFile As String
        Get
            Return _HelpFile
        End Get
        Set(value As String)
            _HelpFile = value
        End Set
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property hInstance As Integer
        Get
            ' Returns the current process ID rather than a module handle.
            Return System.Diagnostics.Process.GetCurrentProcess.Id
        End Get
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property LegalCopyright As String
        Get
            Dim customAttribute As AssemblyCopyrightAttribute
            customAttribute = Functions.GetCustomAttribute(Of AssemblyCopyrightAttribute)(_clientAssembly)
            Return If(customAttribute IsNot Nothing, customAttribute.Copyright, "")
        End Get
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property LegalTrademarks As String
        Get
            Dim customAttribute As AssemblyTrademarkAttribute
            customAttribute = Functions.GetCustomAttribute(Of AssemblyTrademarkAttribute)(_clientAssembly)
            Return If(customAttribute IsNot Nothing, customAttribute.Trademark, "")
        End Get
    End Property

    ' VB6: New in VB7
    Private _logMode As Integer
    ''' <summary>
    ''' Bit flags from StartLogging, interpreted by LogEvent: 3 selects the event log, 2 the file,
    ''' 16 overwrite on first write.
    ''' </summary>
    Public ReadOnly Property LogMode As Integer
        Get
            Return _logMode
        End Get
    End Property
    ' VB6: New in VB7
    Private _logPath As String = ""
    Public ReadOnly Property LogPath As String
        Get
            Return _logPath
        End Get
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property Major As Short
        Get
            ' Version parts are Integer; narrowing to Short throws OverflowException when a part
            ' exceeds 32767, unless integer overflow checks are turned off.
            Return CType(_clientAssembly.GetName.Version.Major, Short)
        End Get
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property Minor As Short
        Get
            Return CType(_clientAssembly.GetName.Version.Minor, Short)
        End Get
    End Property

    ' VB6: This property has been replaced in .NET. NonModalAllowed is not support, we always 
    '      return True to support calling forms externally with .Show vbModeless.
    '      In .NET changing the app.NonModalAllowed from Outlook (e.g. calendar object) would affect VB6 foms 
    '   that are not exposed as COM objects because each APP object collaborates with its own .NET runtime instance,
    '   so each APP object has its local copy of NonModalAllowed property)
    <Obsolete("A propriedade NonModalAllowed não é suportada e sempre retorna True."),
    VB6Annotation(WarningID:=VB6WarningID.App_NonModalAllowed)>
    Public ReadOnly Property NonModalAllowed As Boolean
        Get
            Return True
        End Get
    End Property

    ' VB6: Not used in .NET
    <Obsolete("A propriedade OleRequestPendingMsgText não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleRequestPendingMsgText)>
    Public Property OleRequestPendingMsgText As String
        Get
            Return ""
        End Get
        Set(value As String)
            ' Nothing and the empty string count as the unchanged default and are accepted
            ' silently; only another value reaches VB6Errors.UnsupportedMember. The sibling
            ' setters below follow the same rule with their own defaults.
            If Not String.IsNullOrEmpty(value) Then
                VB6Errors.UnsupportedMember(Me, "A propriedade OleRequestPendingMsgText não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    ' VB6: Not used in .NET
    <Obsolete("A propriedade OleRequestPendingMsgTitle não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleRequestPendingMsgTitle)>
    Public Property OleRequestPendingMsgTitle As String
        Get
            Return ""
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then
                VB6Errors.UnsupportedMember(Me, "A propriedade OleRequestPendingMsgTitle não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    ' VB6: Not used in .NET
    <Obsolete("A propriedade OleRequestPendingTimeout não é suportada e sempre retorna zero. Atribuir um valor diferente dispara uma exceção."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleRequestPendingTimeout)>
    Public Property OleRequestPendingTimeout As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
            If value <> 0 Then
                VB6Errors.UnsupportedMember(Me, "A propriedade OleRequestPendingTimeout não é suportada e sempre retorna zero. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    ' VB6: Not used in .NET
    <Obsolete("A propriedade OleServerBusyMsgText não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleServerBusyMsgText)>
    Public Property OleServerBusyMsgText As String
        Get
            Return ""
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then
                VB6Errors.UnsupportedMember(Me, "A propriedade OleServerBusyMsgText não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    ' VB6: Not used in .NET
    <Obsolete("A propriedade OleServerBusyMsgTitle não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleServerBusyMsgTitle)>
    Public Property OleServerBusyMsgTitle As String
        Get
            Return ""
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then
                VB6Errors.UnsupportedMember(Me, "A propriedade OleServerBusyMsgTitle não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    ' VB6: Not used in .NET
    <Obsolete("A propriedade OleServerBusyRaiseError não é suportada e sempre retorna False. Atribuir um valor diferente dispara uma exceção."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleServerBusyRaiseError)>
    Public Property OleServerBusyRaiseError As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                VB6Errors.UnsupportedMember(Me, "A propriedade OleServerBusyRaiseError não é suportada e sempre retorna False. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    ' VB6: Not used in .NET
    <Obsolete("A propriedade OleServerBusyTimeout não é suportada e sempre retorna zero. Atribuir um valor diferente dispara uma exceção."),
    VB6Annotation(WarningID:=VB6WarningID.App_OleServerBusyTimeout)>
    Public Property OleServerBusyTimeout As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
            If value <> 0 Then
                VB6Errors.UnsupportedMember(Me, "A propriedade OleServerBusyTimeout não é suportada e sempre retorna zero. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property Path As String
        Get
            ' Folder of the assembly file without a trailing separator, or empty when no assembly
            ' was given.
            Return If(_clientAssembly Is Nothing, "", IO.Path.GetDirectoryName(_clientAssembly.Location))
        End Get
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property PrevInstance As Boolean
        Get
            ' True when another process with the same mutex name existed when this process first
            ' built an App for its entry assembly.
            Return s_prevInstance
        End Get
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property ProductName As String
        Get
            Dim customAttribute As AssemblyProductAttribute
            customAttribute = Functions.GetCustomAttribute(Of AssemblyProductAttribute)(_clientAssembly)
            Return If(customAttribute IsNot Nothing, customAttribute.Product, "")
        End Get
    End Property

    ' VB6: Not used in .NET
    <Obsolete("A propriedade RetainedProject não é suportada e sempre retorna False."),
    VB6Annotation(WarningID:=VB6WarningID.App_RetainedProject)>
    Public ReadOnly Property RetainedProject As Boolean
        Get
            Return False
        End Get
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property Revision As Short
        Get
            Return CType(_clientAssembly.GetName.Version.Build, Short)
        End Get
    End Property

    ' VB6: New in VB7
    Public ReadOnly Property StartMode As VBRUN.ApplicationStartConstants
        Get
            ' Decided only by file extension, compared after ToLower: Tool.EXE gives standalone,
            ' while a .dll client gives automation.
            Return If(IO.Path.GetExtension(_clientAssembly.Location).ToLower = ".exe", VBRUN.ApplicationStartConstants.vbSModeStandalone, VBRUN.ApplicationStartConstants.vbSModeAutomation)
        End Get
    End Property

    ' VB6: Not used in .NET
    <Obsolete("A propriedade TaskVisible não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção."),
    VB6Annotation(WarningID:=VB6WarningID.App_TaskVisible)>
    Public Property TaskVisible As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
            If value = False Then
                VB6Errors.UnsupportedMember(Me, "A propriedade TaskVisible não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    Public ReadOnly Property ThreadID As Integer
        Get
            ' Native operating-system thread ID, which LogToEventLog and LogToFile write into
            ' every entry.
            Return AppDomain.GetCurrentThreadId
        End Get
    End Property

    ' VB6: New in VB7
    <VB6Annotation(WarningID:=VB6WarningID.App_Title)>
    Public Property Title As String
        Get
            Dim customAttribute As AssemblyTitleAttribute
            customAttribute = Functions.GetCustomAttribute(Of AssemblyTitleAttribute)(_clientAssembly)
            Return If(customAttribute IsNot Nothing, customAttribute.Title, "")
        End Get
        Set(value As String)
            ' Reports every assignment, including one equal to the current title; the getter keeps
            ' returning the attribute value.
            VB6Errors.UnsupportedMember(Me, "A propriedade Title não é completamente suportada. Ler a propriedade retorna o valor de My.Application.Info.Title property. Atribuições não surtem qualquer efeito. Você pode mudar o texto exibido no Gerenciador de Tarefas do Windows atribuindo um valor a propriedade Text do Form.")
        End Set
    End Property

    ' VB6: Not used in .NET
    <Obsolete("A propriedade UnattendedApp não é suportada e sempre retorna False."),
    VB6Annotation(WarningID:=VB6WarningID.App_UnattendedApp)>
    Public ReadOnly Property UnattendedApp As Boolean
        Get
            Return False
        End Get
    End Property

End Class
