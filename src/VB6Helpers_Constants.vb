Partial Public Class VB6Helpers

#Region " Constants methods "

#Region " Const DateConst "

    ''' <summary>
    ''' Converts the string to a date/time using the invariant culture. The resulting date is empty
    ''' if it can't be parsed; this design prevents errors on class initializers when the use of
    ''' constants is required.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1301:AvoidDuplicateAccelerators", MessageId:="const")>
    Public Shared Function DateConst(ByVal dateText As String) As Date
      Dim result As Date
      ' If only time parts is provided, add the invariant date information
      If Not dateText.Contains("/") Then
        If Date.TryParse(dateText, s_cultureEnUs, Globalization.DateTimeStyles.NoCurrentDateDefault, result) AndAlso
           result.Date <> Date.MinValue Then
          Return result
        End If
        dateText = "12/30/1899 " & dateText
      End If

      ' Text without "/" and without a date part was taken as time-only and given the 12/30/1899
      ' base date above, so "2:45 PM" becomes 12/30/1899 14:45. Parsing is month/day/year through
      ' en-US.
      If Date.TryParse(dateText, s_cultureEnUs, Globalization.DateTimeStyles.None, result) Then
        Return result
      End If
      ' Unparseable text gives EmptyDate rather than an exception; a Nothing dateText still throws
      ' at Contains.
      Return EmptyDate
    End Function


    ''' <summary>
    ''' Builds the date
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Function DateConst(ByVal year As Integer,
                                     ByVal month As Integer,
                                     ByVal day As Integer) As Date
      ' Out-of-range parts throw ArgumentOutOfRangeException with no rollover, so (2021, 2, 30)
      ' fails.
      Return New Date(year, month, day)
    End Function

    ''' <summary>
    ''' Builds the date.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Function DateConst(ByVal year As Integer,
                                     ByVal month As Integer,
                                     ByVal day As Integer,
                                     ByVal hour As Integer,
                                     ByVal minute As Integer,
                                     Optional ByVal second As Integer = 0) As Date
      Return New Date(year, month, day, hour, minute, second)
    End Function

    ''' <summary>
    ''' Converts the string to a time value.
    ''' </summary>
    ''' <param name="timeText">A string that can be parsed using the invariant culture; e.g. "2:45 PM".</param>
    ''' <remarks>This function is not identical to the VB6 function; the VB6 TimeConst function only accepts numeric input,
    '''  e.g. TimeConst(hour, minute, second), and can't parse string values. For that, use the overloaded TimeConst function.</remarks>
    Public Shared Function TimeConst(ByVal timeText As String) As Date
      ' The base date contains "/", so DateConst doesn't add a second one; timeText should hold
      ' only a time.
      Return DateConst("12/30/1899 " & timeText)
    End Function

    ''' <summary>
    ''' Builds the time value.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Function TimeConst(ByVal hour As Integer,
                                     ByVal minute As Integer,
                                     Optional ByVal second As Integer = 0) As Date
      ' TimeSpan carries overflow into days: (25, 0) ends up as 12/31/1899 01:00.
      Dim ts As New TimeSpan(hour, minute, second)

      Return EmptyDate.Add(ts)
    End Function

#End Region

#End Region

  End Class
