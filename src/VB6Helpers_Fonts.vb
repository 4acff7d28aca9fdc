Partial Public Class VB6Helpers

#Region " Font Methods Replacements "

#Region " FreezeControlsFont "

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2208")>
    Public Shared Sub FreezeControlsFont(ByVal container As Windows.Forms.Control)
      VB6Support.FreezeControlsFont6(container)
    End Sub

#End Region

#Region " StdFont "

    Public Shared Function FromStdFont(ByVal font As Object) As System.Drawing.Font
      ' font is Object because StdFont is a COM type; the conversion is done by FromStdFont6.
      Return VB6Support.FromStdFont6(font)
    End Function

    Public Shared Function ToStdFont(ByVal font As System.Drawing.Font) As Object
      Return VB6Support.ToStdFont6(font)
    End Function

    Public Shared Function ToStdFont(ByVal font As Object) As Object
      ' Object overload for late-bound fonts; a System.Drawing.Font argument binds to the typed
      ' overload above.
      Return VB6Support.ToStdFont6(font)
    End Function

#End Region

#Region " ChangeGdiCharSet "

    ''' <summary>
    ''' Change the font charset value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeGdiCharSet(ByVal font As Object,
                                                ByVal charset As Object) As Object
      ' Returns the reference that was passed in, whatever FontChangeGdiCharSet6 did to it;
      ' callers get back their own argument.
      VB6Support.FontChangeGdiCharSet6(font, charset)
      Return font
    End Function

    ''' <summary>
    ''' Change the font charset value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeGdiCharSet(ByVal font As System.Drawing.Font,
                                                ByVal charset As Byte) As System.Drawing.Font
      ' The Byte overload binds when the charset is typed; the Object overloads cover late-bound
      ' values.
      VB6Support.FontChangeGdiCharSet6(font, charset)
      Return font
    End Function

    ''' <summary>
    ''' Change the font charset value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeGdiCharSet(ByVal font As System.Drawing.Font,
                                                ByVal charset As Object) As System.Drawing.Font
      VB6Support.FontChangeGdiCharSet6(font, charset)
      Return font
    End Function

#End Region

#Region " ChangeBold "

    ''' <summary>
    ''' Change the font bold value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeBold(ByVal font As Object,
                                          ByVal value As Object) As Object
      ' Every FontChange function follows this pattern: the font argument is returned as passed,
      ' so calls can be chained on the same reference.
      VB6Support.FontChangeBold6(font, value)
      Return font
    End Function

    ''' <summary>
    ''' Change the font bold value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeBold(ByVal font As System.Drawing.Font,
                                          ByVal value As Boolean) As System.Drawing.Font
      VB6Support.FontChangeBold6(font, value)
      Return font
    End Function

    ''' <summary>
    ''' Change the font bold value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeBold(ByVal font As System.Drawing.Font,
                                          ByVal value As Object) As System.Drawing.Font
      VB6Support.FontChangeBold6(font, value)
      Return font
    End Function

#End Region

#Region " ChangeItalic "

    ''' <summary>
    ''' Change the font italic value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeItalic(ByVal font As System.Drawing.Font,
                                            ByVal value As Boolean) As System.Drawing.Font
      VB6Support.FontChangeItalic6(font, value)
      ' Italic, Strikeout and Underline follow the same return-the-argument pattern, with Boolean
      ' and Object value overloads.
      Return font
    End Function

    ''' <summary>
    ''' Change the font italic value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeItalic(ByVal font As System.Drawing.Font,
                                            ByVal value As Object) As System.Drawing.Font
      VB6Support.FontChangeItalic6(font, value)
      Return font
    End Function

    ''' <summary>
    ''' Change the font italic value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeItalic(ByVal font As Object,
                                            ByVal value As Object) As Object
      VB6Support.FontChangeItalic6(font, value)
      Return font
    End Function

#End Region

#Region " ChangeName "

    ''' <summary>
    ''' Change the font name value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeName(ByVal font As Object,
                                          ByVal name As Object) As Object
      VB6Support.FontChangeName6(font, name)
      ' name arrives as Object or String; converting it is left to FontChangeName6.
      Return font
    End Function

    ''' <summary>
    ''' Change the font name value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeName(ByVal font As System.Drawing.Font,
                                          ByVal name As Object) As System.Drawing.Font
      VB6Support.FontChangeName6(font, name)
      Return font
    End Function

    ''' <summary>
    ''' Change the font name value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeName(ByVal font As System.Drawing.Font,
                                          ByVal name As String) As System.Drawing.Font
      VB6Support.FontChangeName6(font, name)
      Return font
    End Function

#End Region

#Region " ChangeSize "

    ''' <summary>
    ''' Change the font size value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeSize(ByVal font As Object,
                                          ByVal size As Object) As Object
      VB6Support.FontChangeSize6(font, size)
      Return font
    End Function

    ''' <summary>
    ''' Change the font size value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeSize(ByVal font As System.Drawing.Font,
                                          ByVal size As Object) As System.Drawing.Font
      VB6Support.FontChangeSize6(font, size)
      Return font
    End Function

    ''' <summary>
    ''' Change the font size value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeSize(ByVal font As System.Drawing.Font,
                                          ByVal size As Single) As System.Drawing.Font
      VB6Support.FontChangeSize6(font, size)
      Return font
    End Function

#End Region

#Region " ChangeStrikeout "

    ''' <summary>
    ''' Change the font strikeout value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeStrikeout(ByVal font As Object,
                                               ByVal value As Object) As Object
      VB6Support.FontChangeStrikeout6(font, value)
      Return font
    End Function

    ''' <summary>
    ''' Change the font strikeout value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeStrikeout(ByVal font As System.Drawing.Font,
                                             ByVal value As Object) As System.Drawing.Font
      VB6Support.FontChangeStrikeout6(font, value)
      Return font
    End Function

    ''' <summary>
    ''' Change the font strikeout value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeStrikeout(ByVal font As System.Drawing.Font,
                                               ByVal value As Boolean) As System.Drawing.Font
      VB6Support.FontChangeStrikeout6(font, value)
      Return font
    End Function

#End Region

#Region " ChangeUnderline "

    ''' <summary>
    ''' Change the font underline value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeUnderline(ByVal font As System.Drawing.Font,
                                               ByVal value As Boolean) As System.Drawing.Font
      VB6Support.FontChangeUnderline6(font, value)
      Return font
    End Function

    ''' <summary>
    ''' Change the font underline value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeUnderline(ByVal font As System.Drawing.Font,
                                               ByVal value As Object) As System.Drawing.Font
      VB6Support.FontChangeUnderline6(font, value)
      Return font
    End Function

    ''' <summary>
    ''' Change the font underline value of the sent font object.
    ''' </summary>
    Public Shared Function FontChangeUnderline(ByVal font As Object,
                                               ByVal value As Object) As Object
      VB6Support.FontChangeUnderline6(font, value)
      Return font
    End Function

#End Region

#Region " GetFontWeight - Obsolete "

    ''' <summary>
    ''' Returns the weight (degree of blackness) of a Font object.
    ''' </summary>
    ''' <param name="font">The source Font value.</param>
    ''' <returns>The Font object's weight. This parameter can be in the range 0 through 32,767,
    ''' with standard values ranging from 100 to 900, in increments of 100; if values are
    ''' skipped, the next lowest value is used. If it isn't specified, normal weight (400) is assumed.
    ''' If the weight is greater than 550, the font is bold.</returns>
    <Obsolete("The Font.Weight property isn't supported. This method always returns 400 for regular fonts or 700 for bold fonts.")>
    Public Shared Function GetFontWeight(ByVal font As Drawing.Font) As Short
      ' Only the Bold flag is read: a bold font reports 700 and anything else 400, so weights such
      ' as 100 or 900 never come back. font must not be Nothing.
      If (font.Style And Drawing.FontStyle.Bold) = Drawing.FontStyle.Bold Then
        Return 700
      End If
      Return 400
    End Function

#End Region

#Region " SetFontWeight - Obsolete "

    ''' <summary>
    ''' Sets the weight (degree of blackness) of a Font object.
    ''' </summary>
    ''' <param name="font">The source  Font value.</param>
    ''' <param name="value">The Font object's weight. This parameter can be in the range 0 through 32,767
    ''' with standard values ranging from 100 to 900, in increments of 100; if values are
    ''' skipped, the next lowest value is used.If the weight is greater than 550, the font is bold.</param>
    <Obsolete("The Font.Weight property isn't supported. This method affects sets Bold property to False if value is 400 or lower, or sets the Bold property to True if value is 700 or higher.")>
    Public Shared Function SetFontWeight(ByVal font As Drawing.Font, ByVal value As Short) As Drawing.Font
      ' Weight handling is left to SetFontWeightCore; the font reference passed in is returned.
      VB6Support.SetFontWeightCore(font, value)
      Return font
    End Function

    <Obsolete("The Font.Weight property isn't supported. This method affects sets Bold property to False if value is 400 or lower, or sets the Bold property to True if value is 700 or higher.")>
    Public Shared Function SetFontWeight(ByVal font As Drawing.Font, ByVal value As Object) As Drawing.Font
      ' CShort throws for text that isn't numeric and for values outside -32768 to 32767; Nothing
      ' converts to 0.
      VB6Support.SetFontWeightCore(font, CShort(value))
      Return font
    End Function
#End Region

#End Region

  End Class
