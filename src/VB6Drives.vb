Option Strict On
Option Explicit On

<VB6Object("Scripting.Drives", DefaultMember:="Item")>
Public Class VB6Drives
    Inherits VB6CaseInsensitiveReadOnlyCollection(Of VB6Drive)

    ''' <summary>
    ''' Adds one entry per logical drive reported by the system, each keyed by the drive's root name
    ''' as returned (for example "C:\").
    ''' </summary>
    Friend Sub New()
        For Each DriveName As String In System.Environment.GetLogicalDrives()
            Me.Add(DriveName, New VB6Drive(DriveName))
        Next
    End Sub

#Region "Conversion Operators"
    Public Shared Widening Operator CType(ByVal obj As VB6Drives) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Drives)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Drives
        Return VB6Variant.ConvertToType(Of VB6Drives)(var)
    End Operator
#End Region

#Region "Properties"
    Default Public Overloads ReadOnly Property Item(ByVal key As Object) As VB6Drive
        Get
            ' Strings go to the name lookup; any other key is converted with CInt and used as a
            ' position, so a non-numeric object fails in that conversion.
            If TypeOf key Is String Then
                Return Me.Item(CStr(key))
            Else
                Return Me.Item(CInt(key))
            End If
        End Get
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal key As String) As VB6Drive
        Get
            Const VB6_COLLECTION_ERRNUM_WHEN_KEY_NOT_FOUND As Integer = 35601

            ' Lowercasing both the key and each path makes the match ignore case.
            key = FixNullString(key).ToLower

            If key.Length > 0 Then
                ' Only the first two characters are compared, so "C:\Windows" becomes "c:" and
                ' matches "C:\", while "c" alone also matches it as a prefix.
                If key.Length > 2 Then
                    key = key.Substring(0, 2)
                End If

                For Each drive As VB6Drive In Me
                    If drive.Path.ToLower.StartsWith(key) = True Then
                        Return drive
                    End If
                Next

                ' Reached only when no drive path starts with the key.
                Err.Raise(VB6_COLLECTION_ERRNUM_WHEN_KEY_NOT_FOUND, , "Element not found")
            End If

            ' An empty key returns Nothing instead of raising an error.
            Return Nothing
        End Get
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As VB6Drive
        Get
            Item = MyBase.Item(index)
        End Get
    End Property
#End Region
End Class
