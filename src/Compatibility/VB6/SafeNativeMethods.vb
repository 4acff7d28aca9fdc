' Wraps two native calls: OleCreatePictureIndirect for building OLE picture objects and CopyImage
' for duplicating image handles. OleCreateIPictureIndirect takes one of the descriptor classes
' from NativeMethods and reads its picture type. It copies the handle fields into the matching
' sequential structure, with the size set from Marshal.SizeOf, and returns the picture object that
' the native call writes back. CopyImage also counts every copied handle in HandleCollector, so
' heavy copying can trigger garbage collections.
Imports System
Imports System.Runtime.InteropServices

Namespace Compatibility.VB6

Friend NotInheritable Class SafeNativeMethods
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Three declarations bind the same export, each with a different ByRef structure, so each
    ''' descriptor is marshaled with its own layout. The out parameter comes back as a COM interface
    ''' object.
    ''' </summary>
    <DllImport("oleaut32", EntryPoint:="OleCreatePictureIndirect", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function API_OleCreateIPictureIndirect_Bitmap(<[In]()> ByRef pictdesc As NativeMethods.structPICTDESCbmp, ByRef iid As Guid, ByVal fOwn As Boolean, <Out(), MarshalAs(UnmanagedType.Interface)> ByRef ipict As Object) As Integer
    End Function

    <DllImport("oleaut32", EntryPoint:="OleCreatePictureIndirect", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function API_OleCreateIPictureIndirect_Emf(<[In]()> ByRef pictdesc As NativeMethods.structPICTDESCemf, ByRef iid As Guid, ByVal fOwn As Boolean, <Out(), MarshalAs(UnmanagedType.Interface)> ByRef ipict As Object) As Integer
    End Function

    <DllImport("oleaut32", EntryPoint:="OleCreatePictureIndirect", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function API_OleCreateIPictureIndirect_Icon(<[In]()> ByRef pictdesc As NativeMethods.structPICTDESCicon, ByRef iid As Guid, ByVal fOwn As Boolean, <Out(), MarshalAs(UnmanagedType.Interface)> ByRef ipict As Object) As Integer
    End Function

    <DllImport("user32", EntryPoint:="CopyImage", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function IntCopyImage(ByVal hImage As IntPtr, ByVal uType As Integer, ByVal cxDesired As Integer, ByVal cyDesired As Integer, ByVal fuFlags As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' The copied handle is registered under the GDI type before it is returned. This may run
    ''' GC.Collect when the GDI count passes its threshold.
    ''' </summary>
    Friend Shared Function CopyImage(ByVal hImage As IntPtr, ByVal uType As Integer, ByVal cxDesired As Integer, ByVal cyDesired As Integer, ByVal fuFlags As Integer) As IntPtr
        Dim imh As IntPtr = SafeNativeMethods.IntCopyImage(hImage, uType, cxDesired, cyDesired, fuFlags)
        Return NativeMethods.HandleCollector.Add(imh, NativeMethods.CommonHandles.GDI)
    End Function

    ''' <summary>
    ''' Maps a descriptor object to its picType field. Any other object, including Nothing, gives 0
    ''' because the TypeOf checks all fail.
    ''' </summary>
    Private Shared Function GetPicType(ByRef objPictDesc As Object) As Integer
        Try
            If TypeOf objPictDesc Is NativeMethods.PICTDESCbmp Then
                Return CType(objPictDesc, NativeMethods.PICTDESCbmp).picType
            ElseIf TypeOf objPictDesc Is NativeMethods.PICTDESCicon Then
                Return CType(objPictDesc, NativeMethods.PICTDESCicon).picType
            ElseIf TypeOf objPictDesc Is NativeMethods.PICTDESCemf Then
                Return CType(objPictDesc, NativeMethods.PICTDESCemf).picType
            End If
            Return 0
        Catch
            Return 0
        End Try
    End Function

    Friend Shared Function OleCreateIPictureIndirect(ByRef objPictDesc As Object, ByRef iid As Guid, ByVal fOwn As Boolean) As Object
        Dim ipict As Object = Nothing
        Dim picType As Integer = SafeNativeMethods.GetPicType(objPictDesc)
        ' The picType fields are writable, so the value read here decides the branch. Types 0 and
        ' -1 return Nothing directly, and type 2 and any unlisted value return ipict while it is
        ' still Nothing.
        Select Case picType
            Case -1, 0
                Return Nothing
            Case 1
                Dim dpbmp As NativeMethods.PICTDESCbmp = CType(objPictDesc, NativeMethods.PICTDESCbmp)
                Dim spbmp As New NativeMethods.structPICTDESCbmp()
                ' The size comes from the marshaled structure, not from the class's cbSizeOfStruct
                ' field.
                spbmp.cbSizeOfStruct = Marshal.SizeOf(spbmp)
                spbmp.picType = dpbmp.picType
                spbmp.hbitmap = dpbmp.hbitmap
                ' Only the bitmap path passes a palette. The icon structure has no palette field,
                ' so PICTDESCicon.hpalette is never sent.
                spbmp.hpalette = dpbmp.hpalette
                ' iid and fOwn pass straight through from the caller. The result is whatever
                ' object the native call stored in ipict.
                SafeNativeMethods.API_OleCreateIPictureIndirect_Bitmap(spbmp, iid, fOwn, ipict)
                Return ipict
            Case 2
                Return ipict
            Case 3
                Dim dpi As NativeMethods.PICTDESCicon = CType(objPictDesc, NativeMethods.PICTDESCicon)
                Dim spi As New NativeMethods.structPICTDESCicon()
                spi.cbSizeOfStruct = Marshal.SizeOf(spi)
                spi.picType = dpi.picType
                spi.hicon = dpi.hicon
                SafeNativeMethods.API_OleCreateIPictureIndirect_Icon(spi, iid, fOwn, ipict)
                Return ipict
            Case 4
                Dim dpmf As NativeMethods.PICTDESCemf = CType(objPictDesc, NativeMethods.PICTDESCemf)
                Dim spmf As New NativeMethods.structPICTDESCemf()
                spmf.cbSizeOfStruct = Marshal.SizeOf(spmf)
                spmf.picType = dpmf.picType
                spmf.hmeta = dpmf.hmeta
                SafeNativeMethods.API_OleCreateIPictureIndirect_Emf(spmf, iid, fOwn, ipict)
                Return ipict
            Case Else
                Return ipict
        End Select
    End Function
End Class
End Namespace
