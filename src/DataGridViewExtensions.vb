' Converts cell alignment between the AlignmentSettings enum and the Alignment property of a
' DataGridViewCellStyle, in both directions. The two FlexAlignment overloads share a name and
' differ only by argument count: the Sub writes style.Alignment and the Function reads it back.
' Their cases mirror each other, so each of the ten enum members comes back unchanged when it is
' set and then read.
Imports VBLibrary.MSFlexGridLib
Imports VBLibrary.MSFlexGridLib.AlignmentSettings
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Module DataGridViewExtensions

    ''' <summary>
    ''' Flex names put the horizontal part first (LeftTop), while DataGridView names put the
    ''' vertical part first (TopLeft), so each case swaps the word order. An integer outside the
    ''' enum, such as 42, matches no case and leaves contentAlign at NotSet. The style must not be
    ''' Nothing, or the final assignment throws a NullReferenceException.
    ''' </summary>
    Public Sub FlexAlignment(style As DataGridViewCellStyle, value As AlignmentSettings)
        Dim contentAlign As DataGridViewContentAlignment = DataGridViewContentAlignment.NotSet
        Select Case value
            Case flexAlignLeftTop       'Left-/Top-aligned 
                contentAlign = DataGridViewContentAlignment.TopLeft
            Case flexAlignLeftCenter    'Left-/Center-aligned 
                contentAlign = DataGridViewContentAlignment.MiddleLeft
            Case flexAlignLeftBottom    'Left-/Bottom-aligned 
                contentAlign = DataGridViewContentAlignment.BottomLeft
            Case flexAlignCenterTop     'Center-/Top-aligned 
                contentAlign = DataGridViewContentAlignment.TopCenter
            Case flexAlignCenterCenter  'Center-/center-aligned 
                contentAlign = DataGridViewContentAlignment.MiddleCenter
            Case flexAlignCenterBottom  'Center-/Bottom-aligned 
                contentAlign = DataGridViewContentAlignment.BottomCenter
            Case flexAlignRightTop      'Right-/Top-aligned 
                contentAlign = DataGridViewContentAlignment.TopRight
            Case flexAlignRightCenter   'Right-/Center-aligned 
                contentAlign = DataGridViewContentAlignment.MiddleRight
            Case flexAlignRightBottom   'Right-/Bottom-aligned 
                contentAlign = DataGridViewContentAlignment.BottomRight
            ' NotSet makes the style take its alignment from the styles it inherits from, so the
            ' rule that puts text left and numbers right is not applied here.
            Case flexAlignGeneral       'Standard. Text is left-, numbers are right-aligned. 
                contentAlign = DataGridViewContentAlignment.NotSet
        End Select
        style.Alignment = contentAlign
    End Sub

    ''' <summary>
    ''' Any Alignment value other than NotSet and the nine named positions, for example the integer
    ''' 3, reaches Case Else and reads back as flexAlignGeneral, the same result as NotSet.
    ''' </summary>
    Public Function FlexAlignment(style As DataGridViewCellStyle) As AlignmentSettings
        Select Case style.Alignment
            Case DataGridViewContentAlignment.TopLeft
                Return flexAlignLeftTop     'Left-/Top-aligned 
            Case DataGridViewContentAlignment.MiddleLeft
                Return flexAlignLeftCenter  'Left-/Center-aligned 
            Case DataGridViewContentAlignment.BottomLeft
                Return flexAlignLeftBottom  'Left-/Bottom-aligned 
            Case DataGridViewContentAlignment.TopCenter
                Return flexAlignCenterTop   'Center-/Top-aligned 
            Case DataGridViewContentAlignment.MiddleCenter
                Return flexAlignCenterCenter  'Center-/center-aligned 
            Case DataGridViewContentAlignment.BottomCenter
                Return flexAlignCenterBottom  'Center-/Bottom-aligned 
            Case DataGridViewContentAlignment.TopRight
                Return flexAlignRightTop 'Right-/Top-aligned 
            Case DataGridViewContentAlignment.MiddleRight
                Return flexAlignRightCenter  'Right-/Center-aligned 
            Case DataGridViewContentAlignment.BottomRight
                Return flexAlignRightBottom  'Right-/Bottom-aligned 
            Case DataGridViewContentAlignment.NotSet
                Return flexAlignGeneral  'Standard. Text is left-, numbers are right-aligned. 
            Case Else
                Return flexAlignGeneral  'Default: 'Standard. Text is left-, numbers are right-aligned. 
        End Select
    End Function

End Module
