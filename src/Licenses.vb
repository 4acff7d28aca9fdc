''' <summary>VB6 object implemented to facilitate porting of existing applications to .NET. Not recommended for new .NET applications.</summary>

<VB6Object("VBRUN.LicenseInfo")> _
Public Class VB6LicenseInfo

    ''' <summary>
    ''' Both values are set once in the constructor and never change.
    ''' </summary>
    Readonly _licenseKey As String
    ReadOnly _progId As String

    ''' <summary>
    ''' Friend, so instances are created only inside the library, for example by VB6Licenses.Add.
    ''' </summary>
    Friend Sub New(ByVal key As String, ByVal progId As String)
        _licenseKey = key
        _progId = progId
    End Sub

    ''' <summary>
    ''' Conversions to and from VB6Variant go through ConvertFromType and ConvertToType.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6LicenseInfo) As VBLibrary.VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6LicenseInfo)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VBLibrary.VB6LicenseInfo
        Return VB6Variant.ConvertToType(Of VB6LicenseInfo)(var)
    End Operator

    Public ReadOnly Property LicenseKey() As String
        Get
            Return _licenseKey
        End Get
    End Property

    Public ReadOnly Property ProgId() As String
        Get
            Return _progId
        End Get
    End Property

End Class

''' <summary>VB6 object implemented to facilitate porting of existing applications to .NET. Not recommended for new .NET applications.</summary>

<VB6Object("VBRUN.Licenses")> _
Public Class VB6Licenses
    Inherits System.Collections.Generic.List(Of VB6LicenseInfo)

    ''' <summary>
    ''' Add a license to the registry.
    ''' </summary>
    ''' <param name="licenseKey">.NET does not implement licenses like VB6, so the return value of this method varies. It should not be used.</param>
    ''' <param name="progID">Not used in .NET.</param>
    ''' <remarks>
    ''' The VB6 runtime checks the License key on the client side to allow usage of a controls that requires a license.
    ''' </remarks>
    Public Function Add(ByVal licenseKey As String, Optional ByVal progID As String = "") As String
        ' There is no validation or duplicate check; each call appends a new entry, and progID
        ' defaults to an empty string.
        MyBase.Add(New VB6LicenseInfo(licenseKey, progID))

        ' Returns the key exactly as it was passed in.
        Return licenseKey
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6Licenses) As VBLibrary.VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Licenses)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VBLibrary.VB6Licenses
        Return VB6Variant.ConvertToType(Of VB6Licenses)(var)
    End Operator

#Region "Methods"
    ''' <summary>Remove a license from the Licenses collection.</summary>
    ''' <param name="index">Index in the collection.</param>
    Public Sub Remove(ByVal index As Integer)
        ' The index is zero-based as in List.RemoveAt; an out-of-range index throws
        ' ArgumentOutOfRangeException.
        MyBase.RemoveAt(index)
    End Sub
#End Region
End Class
