' Maps the VB6 Clipboard object onto My.Computer.Clipboard. Public methods translate VB6
' ClipBoardConstants through two private helpers: one gives a DataFormats name for object data,
' the other a TextDataFormat for text. SetData for vbCFDIB writes the clipboard twice, and the
' second write replaces the first.
Imports VBLibrary.VBRUN
Imports System.Windows.Forms

<VB6ObjectAttribute("VB.Clipboard")> _
Public Class VB6Clipboard

    ' *********************************************************************************
    '  Constructor
    ' *********************************************************************************

    Friend Sub New()

    End Sub

    ' *********************************************************************************
    '  Public methods
    ' *********************************************************************************

    Public Sub Clear()
        My.Computer.Clipboard.Clear()
    End Sub

    ''' <summary>
    ''' The format defaults to vbCFBitmap. A constant the helper does not recognise is looked up
    ''' under an empty format name.
    ''' </summary>
    Public Function GetData(Optional ByVal format As ClipBoardConstants = ClipBoardConstants.vbCFBitmap) _
        As Object
        Return My.Computer.Clipboard.GetData(ClipboardConstant2DataFormat(format))
    End Function

    Public Function GetFormat(ByVal format As ClipBoardConstants) As Boolean
        Return My.Computer.Clipboard.ContainsData(ClipboardConstant2DataFormat(format))
    End Function

    ''' <summary>
    ''' A negative format, which is the default, uses the plain text overload. vbCFRTF reads Rtf,
    ''' and any other value reads Text.
    ''' </summary>
    Public Function GetText(Optional ByVal format As Integer = -1) As String
        If format < 0 Then
            Return My.Computer.Clipboard.GetText
        Else
            Return My.Computer.Clipboard.GetText(ClipboardConstant2TextDataFormat(format))
        End If
    End Function

    Public Sub SetData(ByVal data As Object, Optional ByVal format As ClipBoardConstants = ClipBoardConstants.vbCFBitmap)
        My.Computer.Clipboard.SetData(ClipboardConstant2DataFormat(format), data)
        ' vbCFDIB has just been written under the Bitmap name (see ClipboardConstant2DataFormat).
        ' It is then written again under both the Bitmap and the Dib names in a single data object.
        If format = ClipBoardConstants.vbCFDIB Then
            ' SetDataObject replaces the clipboard contents, so the end result holds the same data
            ' under both Bitmap and Dib.
            Dim dataObj As New System.Windows.Forms.DataObject()
            dataObj.SetData(System.Windows.Forms.DataFormats.Bitmap, data)
            dataObj.SetData(System.Windows.Forms.DataFormats.Dib, data)
            My.Computer.Clipboard.SetDataObject(dataObj)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same format rule as GetText.
    ''' </summary>
    Public Sub SetText(ByVal text As String, Optional ByVal format As Integer = -1)
        If format < 0 Then
            My.Computer.Clipboard.SetText(text)
        Else
            My.Computer.Clipboard.SetText(text, ClipboardConstant2TextDataFormat(format))
        End If
    End Sub

    ' *********************************************************************************
    '  Private methods
    ' *********************************************************************************

    Private Function ClipboardConstant2DataFormat(ByVal format As Integer) As String
        ' vbCFBitmap and vbCFDIB both map to Bitmap, and any unlisted constant yields an empty
        ' string.
        Select Case format
            Case ClipBoardConstants.vbCFBitmap
                Return DataFormats.Bitmap
            Case ClipBoardConstants.vbCFDIB
                Return DataFormats.Bitmap
            Case ClipBoardConstants.vbCFMetafile
                Return DataFormats.MetafilePict
            Case ClipBoardConstants.vbCFPalette
                Return DataFormats.Palette
            Case ClipBoardConstants.vbCFRTF
                Return DataFormats.Rtf
            Case ClipBoardConstants.vbCFText
                Return DataFormats.Text
            Case ClipBoardConstants.vbCFEMetafile
                Return DataFormats.EnhancedMetafile
            Case ClipBoardConstants.vbCFFiles
                Return DataFormats.FileDrop
            Case Else
                Return ""
        End Select
    End Function

    Private Function ClipboardConstant2TextDataFormat(ByVal format As Integer) As TextDataFormat
        ' Only vbCFRTF selects Rtf. Every other value, including invalid ones, falls back to Text.
        If format = ClipBoardConstants.vbCFRTF Then
            Return TextDataFormat.Rtf
        Else
            ' This is returned for all the other formats
            Return TextDataFormat.Text
        End If
    End Function

End Class
