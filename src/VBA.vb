''' <summary>
''' Groups three enumerations, each tagged with a VB6ObjectAttribute carrying a VBA-qualified name,
''' that hold string-conversion, IME-status and calendar constants.
''' </summary>
Public Class VBA

    <VB6ObjectAttribute("VBA.VbStrConv")> _
    Public Enum VbStrConv
        vbUpperCase = 1
        vbLowerCase = 2
        vbProperCase = 3
        ''' <summary>
        ''' Values from 4 up are single bits, while the first three are plain numbers, so
        ''' vbProperCase equals vbUpperCase Or vbLowerCase.
        ''' </summary>
        vbWide = 4
        vbNarrow = 8
        vbKatakana = 16
        vbHiragana = 32
        vbUnicode = 64
        vbFromUnicode = 128
    End Enum

    <VB6ObjectAttribute("VBA.VbIMEStatus")> _
    Public Enum VbIMEStatus
        ''' <summary>
        ''' Names come in alias pairs that share one value, except the two Hangul modes.
        ''' </summary>
        vbIMENoOp = 0
        vbIMEModeNoControl = 0
        vbIMEModeOn = 1
        vbIMEOn = 1
        vbIMEModeOff = 2
        vbIMEOff = 2
        vbIMEModeDisable = 3
        vbIMEDisable = 3
        vbIMEModeHiragana = 4
        vbIMEHiragana = 4
        vbIMEModeKatakana = 5
        vbIMEKatakanaDbl = 5
        vbIMEModeKatakanaHalf = 6
        vbIMEKatakanaSng = 6
        vbIMEModeAlphaFull = 7
        vbIMEAlphaDbl = 7
        vbIMEModeAlpha = 8
        vbIMEAlphaSng = 8
        vbIMEModeHangulFull = 9
        vbIMEModeHangul = 10
    End Enum

    <VB6ObjectAttribute("VBA.VbCalendar")> _
    Public Enum VbCalendar
        vbCalHijri = 1
        vbCalGreg = 0
    End Enum
End Class
