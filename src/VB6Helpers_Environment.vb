Partial Public Class VB6Helpers

#Region " Enviroment methods "

#Region " Error Handling "

    ''' <summary>
    ''' Clears VB6 error status.
    ''' </summary>
    Public Shared Sub ClearError()
      ' Clear Err object
      Err.Clear()

      ' Clear field values
      LastErrorNumber = 0
      ' Both Err and the thread-static copies are cleared; otherwise the next RestoreLastError
      ' would write the old error back into Err.
      LastErrorDescription = ""
      LastErrorSource = ""
    End Sub

#End Region

#Region " AppActivate "

    ''' <summary>
    ''' Activates an application window.
    ''' </summary>
    ''' <param name="processID">The process ID of the window to activate.</param>
    ''' <param name="wait">An optional value of the Boolean data type; the default is False.</param>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Sub AppActivate(ByVal processID As Int32, Optional ByVal wait As Boolean = False)
      VB6Methods.AppActivate6(processID, wait)
    End Sub

    ''' <summary>
    ''' Activates an application window.
    ''' </summary>
    ''' <param name="titleOrProcessID">
    ''' A String or a Double data type; if a string, it is contained in the Title argument
    ''' of a running Visual Basic application's window. If it is a number, it is the process ID
    ''' of the application.
    ''' </param>
    ''' <param name="wait">An optional value of the Boolean data type; the default is False.</param>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Sub AppActivate(ByVal titleOrProcessID As Object, Optional ByVal wait As Boolean = False)
      ' Object overload for late-bound values; Int32 and String arguments bind to the typed
      ' overloads at compile time.
      VB6Methods.AppActivate6(titleOrProcessID, wait)
    End Sub

    ''' <summary>
    ''' Activates an application window.
    ''' </summary>
    ''' <param name="title">The full or partial title of the window to activate.</param>
    ''' <param name="wait">An optional value of the Boolean data type; the default is False.</param>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Sub AppActivate(ByVal title As String, Optional ByVal wait As Boolean = False)
      VB6Methods.AppActivate6(title, wait)
    End Sub

    Public Shared Sub ApplicationExit()
      VB6Methods.ApplicationExit6()
    End Sub

    Public Shared Sub SetAsForegroundWindow(ByVal hWnd As Integer)
      VB6SpecialMethods.SetAsForegroundWindow(hWnd)
    End Sub

    Public Shared Sub SetAsForegroundWindow(ByVal form As System.Windows.Forms.Form)
      VB6SpecialMethods.SetAsForegroundWindow(form)
    End Sub

#End Region

#Region " Beep "

    ''' <summary>
    ''' Sounds a tone through the computer's speaker.
    ''' </summary>
    ''' <remarks>
    ''' Equivalent to My.Computer.Audio.Beep.
    ''' </remarks>
    Public Shared Sub Beep()
      Interaction.Beep()
    End Sub

#End Region

#Region " Command "

    ''' <summary>
    ''' Returns the command-line arguments
    ''' </summary>
    ''' <returns>A String representing the command-line.</returns>
    Public Shared Function Command() As String
      Return Interaction.Command()
    End Function

#End Region

#Region " CurDir "

    ''' <summary>
    '''Returns a Variant (String) representing the current path.
    ''' </summary>
    ''' <returns>A String representing the current path.</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Function CurDir(Optional ByVal path As String = "") As String
      ' This overload passes CurDir6's result through FixNullString; the Object overload below
      ' returns it untouched.
      Return FixNullString(VB6VariantMethods.CurDir6(path))
    End Function

    ''' <summary>
    '''Returns a Variant (String) representing the current path.
    ''' </summary>
    ''' <returns>A String representing the current path.</returns>
    Public Shared Function CurDir(ByVal path As Object) As Object
      Return VB6VariantMethods.CurDir6(path)
    End Function

#End Region

#Region " DoEvents "

    ''' <summary>
    ''' Yields execution so that the operating system can process other events.
    ''' </summary>
    ''' <returns>Returns the number of open forms.</returns>
    Public Shared Function DoEvents() As Int32
      ' The result is the number of open forms, not an error code.
      Return VB6Methods.DoEvents6()
    End Function

    ''' <summary>
    ''' Yields execution so that the operating system can process other events for some milliseconds.
    ''' </summary>
    ''' <returns>Returns the number of open forms.</returns>
    Public Shared Function DoEvents(ByVal milliseconds As Int32) As Int32
      Return VB6Methods.DoEvents6(milliseconds)
    End Function

#End Region

#Region " Environ "

    ''' <summary>
    ''' Returns the path string associated with a specified environment or "Set" string.
    ''' </summary>
    ''' <param name="expression">A String containing the name of an environment or "Set" string on the current
    '''  computer whose associated path is to be returned. If the environment or "Set" string can't be found, a zero-length string ("") is returned;
    ''' otherwise, Environ returns a Variant (String) containing the path associated with the specified environment or "Set" string.
    ''' The expression argument isn't case sensitive. </param>
    ''' <returns>A String.</returns>
    '''  <remarks>Equivalent to: System.Environment.GetEnvironmentVariable</remarks>
    Public Shared Function Environ(ByVal expression As String) As String
      ' An unknown variable name yields "" rather than Nothing.
      Return Interaction.Environ(expression)
    End Function

#End Region

#Region " Registry settings "

    Public Shared Sub DeleteSetting(ByVal appName As String, Optional ByVal section As String = Nothing, Optional ByVal key As String = Nothing)
      ' Settings live under the current user's "VB and VBA Program Settings" registry key, so they
      ' are per user.
      Interaction.DeleteSetting(appName, section, key)
    End Sub

    Public Shared Function GetAllSettings(ByVal appName As String, ByVal section As String) As String(,)
      Return Interaction.GetAllSettings(appName, section)
    End Function

    Public Shared Function GetSetting(ByVal appName As String, ByVal section As String, ByVal key As String, Optional ByVal defaultValue As String = Nothing) As String
      ' defaultValue is what comes back when the key is missing.
      Return Interaction.GetSetting(appName, section, key, defaultValue)
    End Function

    Public Shared Sub SaveSetting(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal setting As String)
      Interaction.SaveSetting(appName, section, key, setting)
    End Sub

#End Region

#Region " Objects, keys and processes "

    Public Shared Function CreateObject(ByVal progId As Object, Optional ByVal serverName As String = "") As Object
      Return VB6Methods.CreateObject6(progId, serverName)
    End Function

    Public Shared Function CreateObject(ByVal progId As String, Optional ByVal serverName As String = "") As Object
      Return VB6Methods.CreateObject6(progId, serverName)
    End Function

    Public Shared Function GetObject(Optional ByVal pathName As String = Nothing, Optional ByVal classname As String = Nothing) As Object
      Return Interaction.GetObject(pathName, classname)
    End Function

    Public Shared Sub SendKeys(ByVal keys As String, Optional ByVal wait As Boolean = False)
      ' With wait False the keys are queued and the call returns before they are processed.
      My.Computer.Keyboard.SendKeys(keys, wait)
    End Sub

    Public Shared Function Shell(ByVal pathName As String, Optional ByVal windowStyle As AppWinStyle = AppWinStyle.MinimizedFocus) As Double
      ' Starts the program without waiting (Wait False, Timeout -1) and returns its process ID;
      ' the default style is minimized with focus.
      Return Interaction.Shell(pathName, windowStyle, False, -1)
    End Function

#End Region

#Region " Random numbers "

    Public Shared Sub Randomize()
      ' Without an argument the seed comes from the system timer.
      VBMath.Randomize()
    End Sub

    Public Shared Sub Randomize(ByVal number As Double)
      VBMath.Randomize(number)
    End Sub

    Public Shared Function Rnd() As Single
      ' Returns the next number in the range [0, 1).
      Return VBMath.Rnd()
    End Function

    Public Shared Function Rnd(ByVal number As Double) As Single
      ' number is narrowed to Single first. A negative value always gives the same result for the
      ' same number, 0 repeats the last result, and a positive value gives the next one.
      Return VBMath.Rnd(CSng(number))
    End Function

#End Region

#End Region

  End Class
