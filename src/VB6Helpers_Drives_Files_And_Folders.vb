' Wraps the VB6 file statements and functions that work on numbered files. Most members pass their
' arguments unchanged to VB6FileMethods or VB6Methods, and a few call
' Microsoft.VisualBasic.FileSystem directly. A file number taken from FreeFile is given to
' FileOpen and then to the reading, writing, positioning and locking calls, and FileClose or
' FileReset releases it; that number is the only state these calls share here. The many FileGet
' and FileInput overloads differ only in the ByRef type they fill, so the caller's variable type
' picks the overload. The 32-bit variants of Loc, LOF and FileSeek narrow 64-bit results.
Imports System.Runtime.CompilerServices

Partial Public Class VB6Helpers

#Region " Method "

#Region " Dir "

    Public Shared Function Dir() As String
      Return VB6Methods.Dir6()
    End Function

    ''' <summary>
    ''' attributes defaults to FileAttribute.Normal. objPathName is an Object so that a
    ''' Variant-typed path from converted code binds here without a cast.
    ''' </summary>
    Public Shared Function Dir(ByVal objPathName As Object,
                               Optional ByVal attributes As FileAttribute = FileAttribute.Normal) As String
      Return VB6Methods.Dir6(objPathName, attributes)
    End Function

#End Region

#Region " EOF / Loc / LOF "

    ''' <summary>
    ''' Pass a number already opened with FileOpen; EOF, Loc and LOF all take only that number.
    ''' </summary>
    Public Shared Function EOF(ByVal fileNumber As Integer) As Boolean
      Return VB6FileMethods.EOF6(fileNumber)
    End Function

    Public Shared Function Loc(ByVal fileNumber As Integer) As Integer
      ' CInt on the Long from Loc6 throws OverflowException once the position exceeds
      ' Integer.MaxValue (2,147,483,647). Loc64 below returns the full value.
      Return CInt(VB6FileMethods.Loc6(fileNumber))
    End Function

    Public Shared Function Loc64(ByVal fileNumber As Integer) As Long
      Return VB6FileMethods.Loc6(fileNumber)
    End Function

    Public Shared Function LOF(ByVal fileNumber As Integer) As Integer
      ' Same narrowing as Loc: a length above 2,147,483,647 makes CInt throw OverflowException, so
      ' large files need LOF64.
      Return CInt(VB6FileMethods.LOF6(fileNumber))
    End Function

    Public Shared Function LOF64(ByVal fileNumber As Integer) As Long
      Return VB6FileMethods.LOF6(fileNumber)
    End Function

#End Region

#Region " FileAttr "

    Public Shared Function FileAttr(ByVal fileNumber As Int32) As OpenMode
      Return VB6FileMethods.FileAttr6(fileNumber)
    End Function

#End Region

#Region " FileClose "

    Public Shared Sub FileClose(ByVal ParamArray fileNumbers As Int32())
      ' With no numbers given, the ParamArray is an empty array, and it is handed to FileClose6 as
      ' is.
      VB6FileMethods.FileClose6(fileNumbers)
    End Sub

#End Region

#Region " FileCopy "

    Public Shared Sub FileCopy(
        ByVal source As String,
        ByVal destination As String)

      VB6FileMethods.FileCopy6(source, destination)
    End Sub

#End Region

#Region " FileDateTime "

    ''' <summary>
    ''' Returns a Date value indicating the date and time that a file was created or last modified.
    ''' </summary>
    ''' <param name="pathName">String that specifies a file name — may include directory or folder, and drive. </param>
    ''' <remarks>
    ''' <para>Compatibility equivalent: Microsoft.VisualBasic.FileSystem.FileDateTime.</para>
    ''' <para>.NET equivalent: System.IO.File.GetLastWriteTime.</para>
    ''' </remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Function FileDateTime(ByVal pathName As Object) As DateTime
      ' The Object overload lets a Variant path bind without conversion. Both overloads pass the
      ' path to FileDateTime6 as given.
      Return VB6Methods.FileDateTime6(pathName)
    End Function

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Function FileDateTime(ByVal pathName As String) As DateTime
      Return VB6Methods.FileDateTime6(pathName)
    End Function

#End Region

#Region " FileGet "

    ''' <summary>
    ''' recordNumber -1 follows Microsoft.VisualBasic's FileGet convention for reading at the
    ''' current position rather than at a given record. arrayIsDynamic and stringIsFixedLength are
    ''' passed on unchanged to FileGet6.
    ''' </summary>
    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As IVB6FixedString,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As System.Array,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      ' System.Array takes any array the typed FileGetArray overloads don't. Because value is
      ' ByRef, FileGet6 can replace the caller's array.
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As Boolean,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As Byte,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As Char,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As Date,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(Of T)(ByVal fileNumber As Int32,
                                    ByRef value As VB6Array(Of T),
                                    Optional ByVal recordNumber As Int64 = -1L,
                                    Optional ByVal arrayIsDynamic As Boolean = False,
                                    Optional ByVal stringIsFixedLength As Boolean = False)
      ' The explicit (Of T) passes the element type on to FileGet6.
      VB6FileMethods.FileGet6(Of T)(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As Decimal,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As Double,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As Int16,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As Int32,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As Object,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      ' ByRef Object is the Variant form: a caller's Object variable is filled with whatever
      ' FileGet6 stores.
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As Single,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(ByVal fileNumber As Int32,
                              ByRef value As String,
                              Optional ByVal recordNumber As Int64 = -1L,
                              Optional ByVal arrayIsDynamic As Boolean = False,
                              Optional ByVal stringIsFixedLength As Boolean = False)
      ' stringIsFixedLength defaults to False here; FileGetFixedString below is the route that
      ' passes True.
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGet(Of T As IVB6FixedString)(ByVal fileNumber As Int32,
                                                       ByRef value As T,
                                                       Optional ByVal recordNumber As Int64 = -1L,
                                                       Optional ByVal arrayIsDynamic As Boolean = False,
                                                       Optional ByVal stringIsFixedLength As Boolean = False)
      ' Constrained generic form. T keeps the caller's exact fixed-string type, so FileGet6
      ' receives it typed rather than as the interface, unlike the IVB6FixedString overload above.
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGetArray(Of T)(ByVal fileNumber As Integer, ByRef value As T(), Optional ByVal recordNumber As Long = -1L, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
      ' FileGetArray overloads take typed arrays of rank one to three. The array is ByRef, so
      ' FileGet6 can size or replace it for the caller.
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGetArray(Of T)(ByVal fileNumber As Integer, ByRef value As T(,), Optional ByVal recordNumber As Long = -1L, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGetArray(Of T)(ByVal fileNumber As Integer, ByRef value As T(,,), Optional ByVal recordNumber As Long = -1L, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FileGetArrayHeader(Of T)(ByVal fileNumber As Integer, ByRef array As T())
      ' The header readers cover ranks one to four and mirror the FilePutArrayHeader writers
      ' below, rank for rank.
      VB6FileMethods.FileGetArrayHeader6(Of T)(fileNumber, array)
    End Sub

    Public Shared Sub FileGetArrayHeader(Of T)(ByVal fileNumber As Integer, ByRef array As T(,))
      VB6FileMethods.FileGetArrayHeader6(Of T)(fileNumber, array)
    End Sub

    Public Shared Sub FileGetArrayHeader(Of T)(ByVal fileNumber As Integer, ByRef array As T(,,))
      VB6FileMethods.FileGetArrayHeader6(Of T)(fileNumber, array)
    End Sub

    Public Shared Sub FileGetArrayHeader(Of T)(ByVal fileNumber As Integer, ByRef array As T(,,,))
      VB6FileMethods.FileGetArrayHeader6(Of T)(fileNumber, array)
    End Sub

    Public Shared Function FileGetEnum(Of T)(ByVal fileNumber As Integer, ByVal enumValue As T, Optional ByVal recordNumber As Long = -1L) As T
      ' The value is read as an Integer into this local, then boxed and converted to T. enumValue
      ' is never read; it only lets the compiler infer T, so FileGetEnum(1, MyEnum.First) returns
      ' a MyEnum.
      Dim intValue As Integer
      ' Passes False for both arrayIsDynamic and stringIsFixedLength, since a plain Integer needs
      ' neither flag.
      FileGet(fileNumber, intValue, recordNumber, False, False)
      Return CType(CObj(intValue), T)
    End Function

    Public Shared Function FileGetFixedString(ByVal fileNumber As Integer, ByVal value As String, Optional ByVal recordNumber As Long = -1L) As String
      ' value is ByVal in this function, so FileGet fills only this local copy, which is then
      ' returned; the caller's string is never changed. True marks the string as fixed-length.
      FileGet(fileNumber, value, recordNumber, False, True)
      Return value
    End Function

    Public Shared Sub FileGetUDT(Of T As IVB6FileGetPut)(ByVal fileNumber As Integer, ByRef value As T, Optional ByVal recordNumber As Long = -1L, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
      ' The IVB6FileGetPut constraint is what sets user-defined types apart from the other generic
      ' overloads; the arguments pass straight through.
      VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

#End Region

#Region " FileInput "

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As VB6Variant)
      ' FileInput overloads fill a ByRef variable of each primitive type, VB6Variant or Object,
      ' and the caller's variable type chooses the overload.
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As Boolean)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As Byte)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As Char)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As DateTime)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As Decimal)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As Double)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As Short)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As Int32)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As Int64)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As Object)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As Single)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32,
                                ByRef value As String)
      VB6FileMethods.FileInput6(fileNumber, value)
    End Sub

    Public Shared Sub FileInput(ByVal fileNumber As Int32, ByRef value As String, ByVal dbcsSupport As Boolean)
      ' dbcsSupport is forwarded only by this String overload and by FileInputString below; the
      ' other overloads take no such flag.
      VB6FileMethods.FileInput6(fileNumber, value, dbcsSupport)
    End Sub

#End Region

#Region " FileInputString "

    Public Shared Function FileInputString(ByVal fileNumber As Int32, ByVal charCount As Int32) As String
      ' charCount counts characters; compare InputB below, which takes a byte count.
      Return VB6FileMethods.FileInputString6(fileNumber, charCount)
    End Function

    Public Shared Function FileInputString(ByVal fileNumber As Int32, ByVal charCount As Int32, ByVal dbcsSupport As Boolean) As String
      Return VB6FileMethods.FileInputString6(fileNumber, charCount, dbcsSupport)
    End Function

    ''' <summary>
    ''' NoInlining and NoOptimization keep this method as its own unoptimized frame for the JIT;
    ''' Rename carries the same pair.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    <Obsolete("A função InputB não é suportada. A função InputB6 se comporta como InputString, exceto que considera o comprimento em bytes e não em caracteres.")>
    Public Shared Function InputB(ByVal number As Integer, ByVal filenum As Integer) As String
      ' number counts bytes, so integer division by 2 turns it into characters: InputB(7, f) reads
      ' 3 characters and InputB(1, f) reads none. The argument order is VB6's (count, file),
      ' reversed for FileSystem.InputString.
      Return FileSystem.InputString(filenum, number \ 2)
    End Function

#End Region

#Region " FileLen "

    Public Shared Function FileLen(ByVal path As String) As Int64
      ' Returns Int64, so nothing is narrowed here, unlike LOF.
      Return VB6FileMethods.FileLen6(path)
    End Function

#End Region

#Region " FileLineInput "

    Public Shared Function FileLineInput(ByVal fileNumber As Int32) As String
      ' Takes only the file number and returns the line as its value, unlike the ByRef FileInput
      ' overloads.
      Return VB6FileMethods.FileLineInput6(fileNumber)
    End Function

#End Region

#Region " FileLock "

    Public Shared Sub FileLock(ByVal fileNumber As Int32)
      VB6FileMethods.FileLock6(fileNumber)
    End Sub

    Public Shared Sub FileLock(ByVal fileNumber As Int32, ByVal record As Int64)
      ' The record overloads lock one record or the range fromRecord through toRecord. The bare
      ' file-number form passes no range at all.
      VB6FileMethods.FileLock6(fileNumber, record)
    End Sub

    Public Shared Sub FileLock(ByVal fileNumber As Int32, ByVal fromRecord As Int64, ByVal toRecord As Int64)
      VB6FileMethods.FileLock6(fileNumber, fromRecord, toRecord)
    End Sub

#End Region

#Region " FileOpen "

    ''' <summary>
    ''' Opens a disk file for input or output.
    ''' </summary>
    ''' <param name="fileNumber">Required. Integer expression whose value is a valid file number in the range
    ''' 0 through 255. Use the FreeFile function to get the next available file number.</param>
    ''' <param name="fileName">Required. String expression that specifies a file name — may include directory
    ''' or folder, and drive.</param>
    ''' <param name="mode">Required. Constant that specifies the file mode: Append, Binary, Input, Output,
    ''' or Random. If unspecified, the file is opened for Random access.</param>
    ''' <param name="access">Optional Constant  Operations permitted on the open file: Read, Write, or Read
    ''' Write. The default is Read Write.</param>
    ''' <param name="share">Optional Constant  Operations permitted on this file by other processes. Shared,
    ''' Lock Read, Lock Write, and Lock Read Write. The default is Shared unless the file access is set to
    ''' Read Write and the open mode is not Output. In that case the default is Lock Read Write</param>
    ''' <param name="recordLength">Optional. Integer value that is less than or equal to 32,767 (bytes). For files
    ''' opened for Random access, this value is the record length. For sequential files, this value is the number of
    ''' buffered characters.</param>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Sub FileOpen(
      ByVal fileNumber As Int32,
      ByVal fileName As String,
      ByVal mode As OpenMode,
      Optional ByVal access As OpenAccess = OpenAccess.Default,
      Optional ByVal share As OpenShare = OpenShare.Default,
      Optional ByVal RecordLength As Int32 = -1)

      ' RecordLength -1 is Microsoft.VisualBasic's own default for an omitted record length. All
      ' six arguments go to FileOpen6 in declaration order.
      VB6FileMethods.FileOpen6(fileNumber, fileName, mode, access, share, RecordLength)
    End Sub


#End Region

#Region " FilePrint "

    Public Shared Sub FilePrint(ByVal fileNumber As Int32, ByVal ParamArray args() As Object)
      ' args can hold SPC and TAB results from the functions below among the values to print.
      VB6FileMethods.FilePrint6(fileNumber, args)
    End Sub

#End Region

#Region " FilePrintLine "

    Public Shared Sub FilePrintLine(ByVal fileNumber As Int32, ByVal ParamArray args() As Object)
      VB6FileMethods.FilePrintLine6(fileNumber, args)
    End Sub

#End Region

#Region " FilePut "

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")>
    Public Shared Sub FilePut(
      ByVal fileNumber As Int32,
      ByVal value As Object,
      Optional ByVal recordNumber As Int64 = -1,
      Optional ByVal arrayIsDynamic As Object = False,
      Optional ByVal stringIsFixedLength As Boolean = False)

      ' Unlike FileGet, arrayIsDynamic is an Object here and defaults to a boxed False. value is
      ' ByVal because writing does not change it.
      VB6FileMethods.FilePut6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
    End Sub

    Public Shared Sub FilePutArrayHeader(Of T)(ByVal fileNumber As Integer, ByVal array As T())
      ' The header writers take the array ByVal since writing leaves it unchanged, while the
      ' FileGetArrayHeader readers take it ByRef.
      VB6FileMethods.FilePutArrayHeader6(fileNumber, array)
    End Sub

    Public Shared Sub FilePutArrayHeader(Of T)(ByVal fileNumber As Integer, ByVal array As T(,))
      VB6FileMethods.FilePutArrayHeader6(fileNumber, array)
    End Sub

    Public Shared Sub FilePutArrayHeader(Of T)(ByVal fileNumber As Integer, ByVal array As T(,,))
      VB6FileMethods.FilePutArrayHeader6(fileNumber, array)
    End Sub

    Public Shared Sub FilePutArrayHeader(Of T)(ByVal fileNumber As Integer, ByVal array As T(,,,))
      VB6FileMethods.FilePutArrayHeader6(fileNumber, array)
    End Sub

#End Region

#Region " FileReset "

    Public Shared Sub FileReset()
      ' FileReset takes no file number, so it acts on the open files as a whole rather than on
      ' one.
      VB6FileMethods.FileReset6()
    End Sub

#End Region

#Region " FileWidth "

    Public Shared Sub FileWidth(ByVal fileNumber As Int32, ByVal recordWidth As Int32)
      ' recordWidth is passed as given; in VB's Width statement a width of 0 means no line-length
      ' limit.
      VB6FileMethods.FileWidth6(fileNumber, recordWidth)
    End Sub

#End Region

#Region " FileWrite "

    Public Shared Sub FileWrite(ByVal fileNumber As Int32,
                                ByVal ParamArray args() As Object)
      ' Strings are quoted and items separated by commas, so FileInput can read them back.
      VB6FileMethods.FileWrite6(fileNumber, args)
    End Sub

#End Region

#Region " FileWriteLine "

    Public Shared Sub FileWriteLine(ByVal fileNumber As Int32,
                                    ByVal ParamArray args() As Object)
      VB6FileMethods.FileWriteLine6(fileNumber, args)
    End Sub

#End Region

#Region " FreeFile "

    ''' <param name="rangeNumber">Optional. Argument in the range 0-255, indicating which free file number to return.
    ''' The default is 0 (zero) — a number in the range 1-255, inclusive.</param>
    Public Shared Function FreeFile(Optional ByVal rangeNumber As Int32 = 0) As Short
      ' The result is narrowed with CShort, which throws OverflowException outside -32,768 to
      ' 32,767. The file numbers described above lie well inside that range.
      Return CShort(VB6FileMethods.FreeFile6(rangeNumber))
    End Function

#End Region

#Region " GetAttr "

    Public Shared Function GetAttr(ByVal path As String) As FileAttribute
      Return VB6FileMethods.GetAttr6(path)
    End Function

#End Region

#Region " Kill "

    Public Shared Sub Kill(ByVal path As String)
      VB6FileMethods.Kill6(path)
    End Sub

#End Region

#Region " Rename "

    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Public Shared Sub Rename(ByVal oldName As String, ByVal newName As String)
      ' Calls Microsoft.VisualBasic's FileSystem.Rename directly rather than a VB6FileMethods
      ' wrapper. It throws if oldName does not exist or newName already exists.
      FileSystem.Rename(oldName, newName)
    End Sub

#End Region

#Region " SetAttr "

    Public Shared Sub SetAttr(ByVal path As String, ByVal attributes As FileAttribute)
      VB6FileMethods.SetAttr6(path, attributes)
    End Sub

#End Region

#Region " SPC / TAB "

    Public Shared Function SPC(ByVal count As Short) As SpcInfo
      ' SPC and TAB build the SpcInfo and TabInfo markers that FilePrint and FilePrintLine accept
      ' among their args. count is Short, so an Integer count must be narrowed by the caller.
      Return FileSystem.SPC(count)
    End Function

    Public Shared Function TAB() As TabInfo
      ' TAB with no count moves output to the start of the next print zone.
      Return FileSystem.TAB()
    End Function

    Public Shared Function TAB(ByVal count As Short) As TabInfo
      Return FileSystem.TAB(count)
    End Function

#End Region

#Region " FileSeek "

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214")>
    Public Shared Function FileSeek(ByVal fileNumber As Int32) As Int32
      ' Same Int64-to-Int32 narrowing as Loc: positions above 2,147,483,647 throw
      ' OverflowException, so FileSeek64 is needed for large files.
      Return CInt(VB6FileMethods.FileSeek6(fileNumber))
    End Function

    Public Shared Function FileSeek64(ByVal fileNumber As Int32) As Int64
      Return VB6FileMethods.FileSeek6(fileNumber)
    End Function

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214")>
    Public Shared Sub FileSeek(ByVal fileNumber As Int32, ByVal position As Int64)
      ' This Sub overload sets the position, while the Function overloads of the same name read
      ' it. position is Int64 even though the 32-bit getter returns Int32.
      VB6FileMethods.FileSeek6(fileNumber, position)
    End Sub

#End Region

#Region " FileSetEOF "

    Public Shared Sub FileSetEOF(ByVal fileNumber As Int32)
      VB6FileMethods.FileSetEOF6(fileNumber)
    End Sub

#End Region

#Region " FileUnlock "

    Public Shared Sub FileUnlock(ByVal fileNumber As Int32)
      ' FileUnlock mirrors FileLock's three forms. A lock is released with the same record or
      ' range it was taken with.
      VB6FileMethods.FileUnlock6(fileNumber)
    End Sub

    Public Shared Sub FileUnlock(ByVal fileNumber As Int32, ByVal record As Int64)
      VB6FileMethods.FileUnlock6(fileNumber, record)
    End Sub

    Public Shared Sub FileUnlock(ByVal fileNumber As Int32, ByVal fromRecord As Int64, ByVal toRecord As Int64)
      VB6FileMethods.FileUnlock6(fileNumber, fromRecord, toRecord)
    End Sub

#End Region

#End Region

  End Class
