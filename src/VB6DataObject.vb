' Models a drag-and-drop or clipboard data object whose values are keyed by short format codes,
' and translates it to and from a Windows Forms DataObject. Values live in a dictionary from code
' to object. The file list is a separate, lazily created collection, and creating it adds code 15
' to the dictionary with the collection itself as the value. CreateFromNetDataObject copies a
' Windows Forms object in and GetNetDataObject builds one back out. RequestData raises OLESetData
' on the source for each format whose stored value is still Nothing, so handlers can supply those
' values through SetData.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO

<VB6Object("VBRUN.DataObject")>
Public Class VB6DataObject
    ''' <summary>
    ''' Created on the first read of Files; Clear empties this collection but keeps the same
    ''' instance.
    ''' </summary>
    Private _files As VB6DataObjectFiles
    ''' <summary>
    ''' A Nothing value marks a format that is offered but not yet supplied; RequestData asks the
    ''' source for exactly those formats.
    ''' </summary>
    Private ReadOnly _valueDict As New Dictionary(Of Short, Object)

    Public Sub Clear()
        ' After Clear, code 15 returns only through SetData with format 15, because the Files
        ' getter registers it only at the moment it creates the collection.
        _valueDict.Clear()
        If _files IsNot Nothing Then _files.Clear()
    End Sub

    Friend Shared Function CreateFromNetDataObject(data As IDataObject) As VB6DataObject

        ' When data is not a DataObject, the file-drop name maps to 0 in GetVB6DataFormat and is
        ' skipped, so no files are copied.
        Dim netData As DataObject = TryCast(data, DataObject)

        Dim result As New VB6DataObject

        ' False limits the list to the formats stored natively, leaving out ones that Windows
        ' Forms could only convert to.
        For Each dataFormat As String In data.GetFormats(False)
            Dim vb6Format As Short = GetVB6DataFormat(dataFormat)

            If (netData IsNot Nothing AndAlso dataFormat = DataFormats.FileDrop) Then
                Dim fileList As Specialized.StringCollection = netData.GetFileDropList()

                If (fileList IsNot Nothing) Then
                    For Each file As String In fileList
                        ' Reading Files here creates the collection and registers code 15.
                        result.Files.Add(file)
                    Next
                End If
            ElseIf (vb6Format = 0) Then
                ' Formats with no code are dropped.
                Continue For
            Else
                ' A format whose value fails to load is skipped silently, and the remaining
                ' formats are still copied.
                Try
                    result.SetData(data.GetData(dataFormat, False), vb6Format)
                Catch
                End Try
            End If
        Next

        Return result
    End Function

    Private Sub EnsureDropFileFormat()
        ' Code 15 is the file-drop code in GetNetDataFormat. Storing the Files collection itself
        ' means later changes to the list show through GetData(15).
        Dim format As Short = 15
        If (_valueDict.ContainsKey(format) = False) Then
            Me._valueDict.Add(format, Me.Files)
        End If
    End Sub

    Public Function GetData(ByVal format As Short) As Object
        Dim value As Object = Nothing
        ' An unknown code and a code registered with no value both return Nothing; GetFormat tells
        ' the two apart.
        If (Me._valueDict.TryGetValue(format, value)) Then Return value
        Return Nothing
    End Function

    Public Function GetFormat(ByVal format As Short) As Boolean
        Return Me._valueDict.ContainsKey(format)
    End Function

    ''' <summary>
    ''' Throws for any code outside the nine listed, which is how SetData rejects unsupported
    ''' formats. GetVB6DataFormat is the reverse mapping, except that it has no entry leading back
    ''' to 15.
    ''' </summary>
    Private Shared Function GetNetDataFormat(ByVal format As Short) As String
        Select Case (format)
            Case 1
                Return DataFormats.Text
            Case 2
                Return DataFormats.Bitmap
            Case 3
                Return DataFormats.MetafilePict
            Case 8
                Return DataFormats.Dib
            Case 9
                Return DataFormats.Palette
            Case 14
                Return DataFormats.EnhancedMetafile
            Case 15
                Return DataFormats.FileDrop
            Case -16640
                Return DataFormats.SymbolicLink
            Case -16639
                Return DataFormats.Rtf
            Case Else
                Throw New ArgumentException("Unsupported data format")
        End Select
    End Function

    Friend Function GetNetDataObject() As DataObject
        Dim result As New DataObject()

        For Each kvp As KeyValuePair(Of Short, Object) In Me._valueDict
            ' Every stored key came through SetData, which checks it here first, or through
            ' EnsureDropFileFormat, which stores 15, so this lookup does not throw.
            Dim netDataFormat As String = GetNetDataFormat(kvp.Key)

            result.SetData(netDataFormat, kvp.Value)
        Next

        ' The list is read only when it exists: reading Files would create it and offer format 15.
        If (_files IsNot Nothing AndAlso _files.Count > 0) Then
            result.SetFileDropList(_files)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns 0 for any name it does not list, including the file-drop name; callers treat 0 as
    ''' unsupported.
    ''' </summary>
    Private Shared Function GetVB6DataFormat(ByVal format As String) As Short
        Select Case (format)
            Case DataFormats.Text
                Return 1
            Case DataFormats.Bitmap
                Return 2
            Case DataFormats.MetafilePict
                Return 3
            Case DataFormats.Dib
                Return 8
            Case DataFormats.Palette
                Return 9
            Case DataFormats.EnhancedMetafile
                Return 14
            Case DataFormats.Rtf
                Return -16639
            Case DataFormats.SymbolicLink
                Return -16640
            Case Else
                Return 0
        End Select
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6DataObject) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataObject)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataObject
        Return VB6Variant.ConvertToType(Of VB6DataObject)(var)
    End Operator

    Friend Sub RequestData(ByVal sourceControl As Object)
        Dim requiredFormats As New List(Of Short)

        ' Ask for every format not yet cached
        For Each kvp As KeyValuePair(Of Short, Object) In _valueDict
            If (kvp.Value Is Nothing) Then
                requiredFormats.Add(kvp.Key)
            End If
        Next

        ' The source is tried as a control first and then as a form; any other object raises no
        ' events and leaves those formats Nothing.
        Dim typedSource As IVB6Control = TryCast(sourceControl, IVB6Control)
        Dim typedContainer As VB6Form = TryCast(sourceControl, VB6Form)

        ' The codes are collected first because handlers call SetData, which removes and re-adds
        ' dictionary entries, and a dictionary cannot be changed while it is being enumerated.
        For Each format As Short In requiredFormats
            If (typedSource IsNot Nothing) Then
                VB6Utils.DispatchEvent(typedSource, "OLESetData", Me, format)
            ElseIf (typedContainer IsNot Nothing) Then
                VB6Utils.DispatchEvent(typedContainer, "OLESetData", Me, format)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Short.MinValue stands for an omitted format. Any other code must be one of the nine in
    ''' GetNetDataFormat.
    ''' </summary>
    Public Sub SetData(Optional value As Object = Nothing, Optional format As Short = Short.MinValue)
        ' Auto-detect format
        If (format = Short.MinValue) Then
            ' For example, SetData(aBitmap) stores the value under 2, while SetData("abc") and
            ' SetData(Nothing) store it under 1.
            If TypeOf (value) Is Image Then
                format = 2
            Else
                format = 1
            End If
        End If

        ' Items are appended to Files rather than replacing it. A value that is not enumerable or
        ' holds non-strings is swallowed by the Catch, and any files added before the failure are
        ' kept.
        If (format = 15) Then
            Try
                If value IsNot Nothing Then
                    For Each file As String In DirectCast(value, IEnumerable)
                        Me.Files.Add(file)
                    Next
                End If

                ' This runs even when value is Nothing, so SetData(Nothing, 15) offers an empty
                ' file list.
                EnsureDropFileFormat()

            Catch
            End Try
        Else
            ' Will throw an exception if format is unsupported
            GetNetDataFormat(format)

            ' The last SetData for a code wins, and a Nothing value marks the format as offered
            ' but not yet supplied.
            If (_valueDict.ContainsKey(format)) Then
                _valueDict.Remove(format)
            End If
            _valueDict.Add(format, value)
        End If

    End Sub

    ''' <summary>
    ''' Only the first read registers code 15, so just reading Files makes GetFormat(15) return
    ''' True.
    ''' </summary>
    Public ReadOnly Property Files() As VB6DataObjectFiles
        Get
            If (_files Is Nothing) Then
                _files = New VB6DataObjectFiles()
                EnsureDropFileFormat()
            End If

            Return _files
        End Get
    End Property
End Class

<VB6Object("Threed.SSDataObject")>
<VB6Translate("VB6DataObject", VB6WarningID.None)>
Public Class VB6DataObject10
    Inherits VB6DataObject
End Class

<VB6Object("ActiveScroll.SSDataObject")>
<VB6Translate("VB6DataObject", VB6WarningID.None)>
Public Class VB6DataObject11
    Inherits VB6DataObject
End Class

<VB6Object("MSComctlLib.DataObject")>
<VB6Translate("VB6DataObject", VB6WarningID.None)>
Public Class VB6DataObject2
    Inherits VB6DataObject
End Class

<VB6Object("MSComCtl2.DataObject")>
<VB6Translate("VB6DataObject", VB6WarningID.None)>
Public Class VB6DataObject3
    Inherits VB6DataObject
End Class

<VB6Object("ComCtl3.DataObject")>
<VB6Translate("VB6DataObject", VB6WarningID.None)>
Public Class VB6DataObject4
    Inherits VB6DataObject
End Class

<VB6Object("RichTextLib.DataObject")>
<VB6Translate("VB6DataObject", VB6WarningID.None)>
Public Class VB6DataObject5
    Inherits VB6DataObject
End Class

<VB6Object("MSMask.DataObject")>
<VB6Translate("VB6DataObject", VB6WarningID.None)>
Public Class VB6DataObject7
    Inherits VB6DataObject
End Class

<VB6Object("MSDataListLib.DataObject")>
<VB6Translate("VB6DataObject", VB6WarningID.None)>
Public Class VB6DataObject8
    Inherits VB6DataObject
End Class

<VB6Object("TabDlg.DataObject")>
<VB6Translate("VB6DataObject", VB6WarningID.None)>
Public Class VB6DataObject9
    Inherits VB6DataObject
End Class
