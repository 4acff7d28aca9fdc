' Counts native handles per registered handle type and forces a full garbage collection when a
' type's count passes its threshold. Each collection then raises that threshold in proportion to
' the current count. RegisterType hands out 1-based ids, and Add and Remove index the type table
' with id - 1. The file also holds the picture descriptor classes, which capture a native bitmap,
' metafile or icon handle when constructed, and the sequential structures that SafeNativeMethods
' fills from them before calling OleCreatePictureIndirect.
Imports System
Imports System.Runtime.InteropServices

Namespace Compatibility.VB6

Friend NotInheritable Class NativeMethods
    Private Sub New()
    End Sub

    Friend NotInheritable Class CommonHandles
        ''' <summary>
        ''' Registered once, when CommonHandles is first used. Expense 90 gives a 10 percent growth
        ''' step, and the initial threshold of 50 means the 51st counted handle triggers the first
        ''' collection.
        ''' </summary>
        Public Shared ReadOnly GDI As Integer = HandleCollector.RegisterType("GDI", 90, 50)
        Private Sub New()
        End Sub
    End Class

    Friend NotInheritable Class HandleCollector
        ''' <summary>
        ''' Holds the number of registered types. It is also the next free slot in s_handleTypes
        ''' and, after the increment, the id returned to the caller.
        ''' </summary>
        Private Shared s_handleTypeCount As Integer
        ''' <summary>
        ''' Slot i holds the type whose id is i + 1. The table grows in blocks during registration.
        ''' </summary>
        Private Shared s_handleTypes() As HandleType
        ''' <summary>
        ''' Serializes RegisterType so that concurrent callers never share a slot or an id.
        ''' </summary>
        Private Shared ReadOnly s_syncObject As New Object

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Holds the live count and the collection threshold for one handle type. Every member
        ''' locks on the instance, and that lock is reentrant, so Add can call NeedCollection and
        ''' Collected while it already holds it.
        ''' </summary>
        Private Class HandleType
            Private ReadOnly _deltaPercent As Integer
            Private ReadOnly _name As String
            Private _handleCount As Integer
            Private _threshHold As Integer

            Public Sub New()
            End Sub

            Public Sub New(Name As String, expense As Integer, initialThreshold As Integer)

                Me._name = Name
                Me._threshHold = initialThreshold
                Me._handleCount = 0
                ' Growth step as a percentage of the count. Expense 90 gives 10, and expense 100
                ' gives 0, so the threshold is just reset to the current count.
                Me._deltaPercent = 100 - expense

            End Sub

            ''' <summary>
            ''' The handle value is not used for counting. Only the running total matters, and
            ''' Collected runs only after GC.Collect has returned.
            ''' </summary>
            Public Sub Add(handle As IntPtr)
                SyncLock Me
                    Me._handleCount += 1
                    If NeedCollection() Then
                        GC.Collect()
                        Collected()
                    End If
                End SyncLock
            End Sub

            Public Sub Collected()
                SyncLock Me
                    ' With 60 live handles and a step of 10, the threshold becomes 60 + 6 = 66, so
                    ' the next collection waits for the 67th handle.
                    Me._threshHold = Me._handleCount + CInt(Me._handleCount * Me._deltaPercent / 100)
                End SyncLock
            End Sub

            Public Function NeedCollection() As Boolean
                SyncLock Me
                    ' Strictly greater: with a threshold of 50, the count must reach 51.
                    Return Me._handleCount > Me._threshHold
                End SyncLock
            End Function

            Public Function Remove(handle As IntPtr) As IntPtr
                SyncLock Me
                    ' Only the count drops here. The threshold stays where the last collection put
                    ' it.
                    Me._handleCount -= 1
                End SyncLock
                Return handle
            End Function
        End Class

        ''' <summary>
        ''' The type must be an id returned by RegisterType. The handle comes back unchanged, so the
        ''' call can wrap an expression that produces a handle.
        ''' </summary>
        Friend Shared Function Add(handle As IntPtr, type As Integer) As IntPtr
            s_handleTypes(type - 1).Add(handle)
            Return handle
        End Function

        Friend Shared Function RegisterType(typeName As String, expense As Integer, initialThreshold As Integer) As Integer
            Dim registeredType As Integer
            SyncLock HandleCollector.s_syncObject
                ' On the first call the array is Nothing, and ReDim Preserve creates it with upper
                ' bound 10, which is 11 slots. Once count equals Length, it grows by 11 more
                ' slots, for example from 11 to 22.
                If HandleCollector.s_handleTypeCount = 0 OrElse HandleCollector.s_handleTypeCount = HandleCollector.s_handleTypes.Length Then
                    ReDim Preserve HandleCollector.s_handleTypes(HandleCollector.s_handleTypeCount + 10)
                End If
                HandleCollector.s_handleTypes(HandleCollector.s_handleTypeCount) = New HandleType(typeName, expense, initialThreshold)
                HandleCollector.s_handleTypeCount += 1
                ' Ids start at 1, so the first registered type gets 1 and sits in slot 0.
                registeredType = HandleCollector.s_handleTypeCount
            End SyncLock
            Return registeredType
        End Function

        Friend Shared Function Remove(handle As IntPtr, type As Integer) As IntPtr
            Return s_handleTypes(type - 1).Remove(handle)
        End Function
    End Class

    ''' <summary>
    ''' The OLE picture type for a bitmap is 1. The size field here is not sent as is, because the
    ''' structure's size is recomputed with Marshal.SizeOf when it is marshaled.
    ''' </summary>
    Friend Class PICTDESCbmp
        Friend cbSizeOfStruct As Integer = 20 'PICTDESCbmp length
        Friend picType As Integer = 1
        Friend hbitmap As IntPtr = IntPtr.Zero
        Friend hpalette As IntPtr = IntPtr.Zero
        Friend unused As Integer = 0

        Public Sub New(bmp As System.Drawing.Bitmap)
            ' GetHbitmap creates a new GDI bitmap from the managed bitmap, and the descriptor
            ' keeps that new handle.
            Me.hbitmap = bmp.GetHbitmap()
        End Sub
    End Class

    Friend Class PICTDESCemf
        Friend cbSizeOfStruct As Integer = 20 'PICTDESCemf length
        ''' <summary>
        ''' Picture type 4 is an enhanced metafile.
        ''' </summary>
        Friend picType As Integer = 4
        Friend hmeta As IntPtr = IntPtr.Zero
        Friend unused1 As Integer = 0
        Friend unused2 As Integer = 0

        Public Sub New(metafile As System.Drawing.Imaging.Metafile)
            Me.hmeta = metafile.GetHenhmetafile()
        End Sub
    End Class

    Friend Class PICTDESCicon
        Friend cbSizeOfStruct As Integer = 20 'PICTDESCicon length
        ''' <summary>
        ''' Picture type 3 is an icon.
        ''' </summary>
        Friend picType As Integer = 3
        Friend hicon As IntPtr = IntPtr.Zero
        Friend hpalette As IntPtr = IntPtr.Zero
        Friend unused2 As Integer = 0

        Public Sub New(icon As System.Drawing.Icon)
            ' Type 1 asks CopyImage for an icon copy at the icon's own size with no flags. The
            ' copy is counted under CommonHandles.GDI.
            Me.hicon = SafeNativeMethods.CopyImage(icon.Handle, 1, icon.Size.Width, icon.Size.Height, 0)
        End Sub
    End Class

    ''' <summary>
    ''' Sequential layout keeps the fields in declared order so the structure can be passed to the
    ''' native picture call.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential)> Friend Structure structPICTDESCbmp
        Dim cbSizeOfStruct As Integer
        Dim picType As Integer
        Dim hbitmap As IntPtr
        Dim hpalette As IntPtr
        Dim unused1 As Integer
    End Structure

    <StructLayoutAttribute(LayoutKind.Sequential)> Friend Structure structPICTDESCemf
        Dim cbSizeOfStruct As Integer
        Dim picType As Integer
        Dim hmeta As IntPtr
        Dim unused1 As Integer
        Dim unused2 As Integer
    End Structure

    <StructLayoutAttribute(LayoutKind.Sequential)> Friend Structure structPICTDESCicon
        Dim cbSizeOfStruct As Integer
        Dim picType As Integer
        Dim hicon As IntPtr
        Dim unused1 As Integer
        Dim unused2 As Integer
    End Structure
End Class
End Namespace
