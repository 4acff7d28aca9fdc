Partial Public Class VB6Helpers

#Region " Input/Output Helpers "

#Region " Input "

    ''' <summary>
    ''' Displays a prompt in a dialog box, waits for the user to input text or click a button, and returns the contents of the text box.
    ''' </summary>
    ''' <param name="prompt">Required. String expression shown as the message in the dialog box. The maximum length
    ''' of prompt is approximately 1024 characters, depending on the width of the characters used. If prompt consists of
    ''' more than one line, you can separate the lines using a  or Microsoft.VisualBasic.vbNewLine between each line.</param>
    ''' <param name="title">Optional. String expression displayed in the title bar of the dialog box. If you omit
    ''' title, the application name is placed in the title bar.</param>
    ''' <param name="defaultResponse">Optional. String expression displayed in the text box as the default response
    ''' if no other input is provided. If you omit defaultResponse, the displayed text box is empty.</param>
    ''' <param name="xpos">Optional. Numeric expression that specifies, in twips, the distance of the left edge of
    ''' the dialog box from the left edge of the screen. If xpos is omitted, the dialog box is horizontally centered.</param>
    ''' <param name="ypos">Optional. Numeric expression that specifies, in twips, the distance of the upper edge
    ''' of the dialog box from the top of the screen. If ypos is omitted, the dialog box is vertically positioned approximately
    ''' one-third of the way down the screen.</param>
    ''' <returns>Returns the contents of the text box.</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Function InputBox(ByVal prompt As String, Optional ByVal title As String = Nothing, Optional ByVal defaultResponse As String = "", Optional ByVal xpos As Int32 = -1, Optional ByVal ypos As Int32 = -1) As String
      ' xpos and ypos are in twips; -1 leaves the box centred horizontally and about a third of
      ' the way down. A Nothing title puts the application name in the title bar.
      Return VB6Methods.InputBox6(prompt, title, defaultResponse, xpos, ypos)
    End Function

#End Region

#Region " MsgBox "

    ''' <summary>
    ''' Displays a message in a dialog box, waits for the user to click a button.
    ''' </summary>
    ''' <param name="prompt">Required. String expression shown as the message in the dialog box. The maximum length
    ''' of prompt is approximately 1024 characters, depending on the width of the characters used. If prompt consists of
    ''' more than one line, you can separate the lines using a  or Microsoft.VisualBasic.vbNewLine between each line.</param>
    ''' <param name="buttons">Optional. Numeric expression that is the sum of values specifying the number and type
    ''' of buttons to display, the icon style to use, the identity of the default button, and the modality of the message box.
    ''' If omitted, the default value for buttons is 0.</param>
    ''' <param name="title">Optional. String expression displayed in the title bar of the dialog box. If you omit
    ''' title, the application name is placed in the title bar.</param>
    ''' <returns>Returns the button the user clicked.</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Function MsgBox(ByVal prompt As Object, Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly,
                                  Optional ByVal title As String = Nothing) As MsgBoxResult
      ' prompt is Object so numbers and other values can be shown; buttons combines MsgBoxStyle
      ' flags, and the MsgBoxResult tells which button was pressed.
      Return VB6Methods.MsgBox6(prompt, buttons, title)
    End Function

#End Region

#End Region

  End Class
