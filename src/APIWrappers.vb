' Wraps Win32 calls from kernel32, user32, gdi32, comctl32, winmm and the HTML Help control behind
' small managed methods that forms and controls call directly. Most wrappers forward one call with
' fixed constants. The drawing methods borrow a device context from a Graphics, do GDI work on it,
' and must restore selected objects and release the context before returning. Module state is
' small: ACM_OPEN is chosen once in the module constructor, ShowHelp keeps the time of its last
' call to drop repeated requests, and PlayWaveResource keeps the pinned buffer of its last sound
' in _waveHandle. ShowHelp picks WinHelpShow or HtmlHelpShow by the help file's extension, and the
' animation methods send messages to a control of the animation class that LoadCommonControlsLib
' registers.
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Provides generically useful APIs.
''' </summary>
Friend Module APIWrappers

#Region "API DLL Entries"
   'Kernel32
   <DllImport("kernel32", EntryPoint:="GetShortPathNameA", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function GetShortPathName(<MarshalAs(UnmanagedType.AnsiBStr)> ByRef lpszLongPath As String, ByVal lpszShortPath As StringBuilder, ByVal cchBuffer As Integer) As Integer
   End Function

   ''' <summary>
   ''' Only the serial number is wanted by GetSerialNumber, so the two name buffers may be passed as
   ''' Nothing while the ByRef integers receive the volume data.
   ''' </summary>
   <DllImport("kernel32", EntryPoint:="GetVolumeInformationA", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function GetVolumeInformation(<MarshalAs(UnmanagedType.AnsiBStr)> ByRef lpRootPathName As String, ByVal lpVolumeNameBuffer As StringBuilder, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As StringBuilder, ByVal nFileSystemNameSize As Integer) As Boolean
   End Function

   <DllImport("kernel32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function IsDBCSLeadByte(ByVal TestChar As Byte) As Boolean
   End Function

   ' Comctl32
   <DllImport("comctl32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function InitCommonControlsEx(ByRef iccex As tagINITCOMMONCONTROLSEX) As Boolean
   End Function

   'User32
   <DllImport("user32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function AttachThreadInput(ByVal idAttach As Integer, ByVal idAttachTo As Integer, ByVal fAttach As Integer) As Integer
   End Function

   <DllImport("user32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function DestroyIcon(ByVal handle As IntPtr) As Boolean
   End Function

   <DllImport("user32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function GetActiveWindow() As Integer
   End Function

   <DllImport("user32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function GetAsyncKeyState(ByVal vKey As Keys) As Short
   End Function

   <DllImport("user32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function GetComboBoxInfo(ByVal hwndCombo As IntPtr, ByRef pcbi As COMBOBOXINFO) As Integer
   End Function

   <DllImport("user32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function GetForegroundWindow() As Integer
   End Function

   <DllImport("user32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function GetWindow(ByVal hWnd As Integer, ByVal uCmd As Integer) As Integer
   End Function

   <DllImport("user32", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Function GetWindowRect(ByVal hWndCaller As IntPtr, ByRef lpRect As RECT) As Boolean
   End Function

   <DllImport("user32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function GetWindowThreadProcessId(ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer
   End Function

   <DllImport("hhctrl.ocx", EntryPoint:="HtmlHelp", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Function HTMLHelp(ByVal hWndCaller As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
   End Function

   ''' <summary>
   ''' Same HtmlHelp entry point as HTMLHelp, but dwData is a ByRef HH_POPUP so the popup
   ''' description is passed by reference for HH_DISPLAY_TEXT_POPUP.
   ''' </summary>
   <DllImport("hhctrl.ocx", EntryPoint:="HtmlHelp", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Function HTMLHelpPopUp(ByVal hWndCaller As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszFile As String, ByVal uCommand As Integer, ByRef dwData As HH_POPUP) As Integer
   End Function

   <DllImport("user32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function IsIconic(ByVal hWnd As Integer) As Integer
   End Function

   <DllImport("user32", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Boolean
   End Function

   <DllImport("user32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function SetForegroundWindow(ByVal hwnd As Integer) As Integer
   End Function

   <DllImport("user32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function ShowWindow(ByVal hWnd As Integer, ByVal nCmdShow As Integer) As Integer
   End Function

   <DllImport("user32", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Function WinHelp(ByVal handle As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszHelp As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Boolean
   End Function

   ''' <summary>
   ''' Overload whose dwData is a StringBuilder, so a keyword string can be handed to WinHelp as a
   ''' pointer for key-based commands.
   ''' </summary>
   <DllImport("user32", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Function WinHelp(ByVal handle As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszHelp As String, ByVal uCommand As Integer, ByVal dwData As StringBuilder) As Boolean
   End Function

   'GDI32
   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function BitBlt(ByVal hdcDest As Integer, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As Integer, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Integer
   End Function

   ''' <summary>
   ''' IntPtr overload used by GetFormImage; CopyGraphics calls the Integer overload above with
   ''' ToInt32 handles.
   ''' </summary>
   <DllImport("gdi32", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
   End Function

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function CreatePen(ByVal enPenStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As IntPtr
   End Function

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function CreateRectRgn(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer) As IntPtr
   End Function

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function CreateSolidBrush(ByVal crColor As Integer) As IntPtr
   End Function

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function DeleteObject(ByVal hObject As IntPtr) As Boolean
   End Function

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function FillRgn(ByVal hdc As IntPtr, ByVal hRgn As IntPtr, ByVal hBrush As IntPtr) As Integer
   End Function

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function GetPixel(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer) As Integer
   End Function

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function GetStockObject(ByVal brStyle As Integer) As IntPtr
   End Function

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function LineTo(ByVal hdc As IntPtr, ByVal nXEnd As Integer, ByVal nYEnd As Integer) As Boolean
   End Function

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function MoveToEx(ByVal hdc As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal oldp As Integer) As Boolean
   End Function

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Sub Rectangle(ByVal hdc As IntPtr, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer)
   End Sub

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function SelectObject(ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
   End Function

   <DllImport("gdi32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function SetROP2(ByVal hdc As IntPtr, ByVal enDrawMode As Integer) As Integer
   End Function

   'Winmm
   <DllImport("winmm", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Function PlaySound(<MarshalAs(UnmanagedType.TBStr)> ByRef name As String, ByVal hmod As Integer, ByVal flags As Integer) As Integer
   End Function

   ''' <summary>
   ''' Byte-array overload used for SND_MEMORY, where the sound data itself is passed instead of a
   ''' name.
   ''' </summary>
   <DllImport("winmm", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Function PlaySound(ByVal name() As Byte, ByVal hmod As Integer, ByVal flags As Integer) As Integer
   End Function

   <DllImport("user32", EntryPoint:="SendMessageA", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
   End Function
   ''' <summary>
   ''' HandleRef overload keeps the managed owner of the handle alive for the duration of the call,
   ''' used by the animation methods.
   ''' </summary>
   <DllImport("user32", EntryPoint:="SendMessageA", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Function SendMessage(ByVal hWnd As HandleRef, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
   End Function

   ''' <summary>
   ''' Unicode SendMessage that passes the string by reference, used by LoadAnimation to send a file
   ''' name.
   ''' </summary>
   <DllImport("user32", CharSet:=CharSet.Unicode, ExactSpelling:=True, SetLastError:=True)> _
   Private Function SendMessageW(ByVal hwnd As HandleRef, ByVal wMsg As Integer, ByVal wParam As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lParam As String) As Integer
   End Function

   <DllImport("kernel32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
   Private Function GetSystemPowerStatus(ByVal systemPowerStatus As SYSTEM_POWER_STATUS) As Boolean
   End Function

#End Region

#Region "API Constants"


   Private Const GW_OWNER As Integer = 4

   Private Const HELP_COMMAND As Integer = &H102
   Private Const HELP_CONTENTS As Integer = &H3
   Private Const HELP_CONTEXT As Integer = &H1
   Private Const HELP_CONTEXTMENU As Integer = &HA
   Private Const HELP_CONTEXTPOPUP As Integer = &H8
   Private Const HELP_FINDER As Integer = &HB
   Private Const HELP_FORCEFILE As Integer = &H9
   Private Const HELP_HELPONHELP As Integer = &H4
   Private Const HELP_INDEX As Integer = &H3
   Private Const HELP_KEY As Integer = &H101
   Private Const HELP_MULTIKEY As Integer = &H201
   Private Const HELP_PARTIALKEY As Integer = &H105
   Private Const HELP_QUIT As Integer = &H2
   Private Const HELP_SETCONTENTS As Integer = &H5
   Private Const HELP_SETINDEX As Integer = &H5
   Private Const HELP_SETPOPUP_POS As Integer = &HD
   Private Const HELP_SETWINPOS As Integer = &H203

   Private Const HH_CLOSE_ALL As Integer = &H12
   Private Const HH_DISPLAY_INDEX As Integer = &H2
   Private Const HH_DISPLAY_SEARCH As Integer = &H3
   Private Const HH_DISPLAY_TEXT_POPUP As Integer = &HE
   Private Const HH_DISPLAY_TOC As Integer = &H1
   Private Const HH_DISPLAY_TOPIC As Integer = &H0
   Private Const HH_HELP_CONTEXT As Integer = &HF
   Private Const HH_HELP_CONTEXTMENU As Integer = &H10

   Private Const ICC_ANIMATE_CLASS As Short = 128

   Private Const LB_SETCARETINDEX As Integer = &H19E

   Private Const SC_CONTEXTHELP As Integer = &HF180

   'Sndmsg.h
   Private Const SND_FILENAME As Integer = &H20000
   Private Const SND_SYNC As Integer = &H0
   Private Const SND_ALIAS As Integer = &H10000
   Private Const SND_ASYNC As Integer = &H1
   Private Const SND_NODEFAULT As Integer = &H2
   Private Const SND_MEMORY As Integer = &H4
   Private Const SND_RESOURCE As Integer = &H40004

   Private Const SRCCOPY As Integer = &HCC0020
   Private Const SW_RESTORE As Integer = 9
   Private Const SW_SHOW As Integer = 5
   Private Const UIS_CLEAR As Integer = 2
   Private Const UIS_INITIALIZE As Integer = 3
   Private Const UIS_SET As Integer = 1

   Private Const UISF_HIDEACCEL As Short = &H2
   Private Const UISF_HIDEFOCUS As Short = &H1

   Private Const WM_CHANGEUISTATE As Int32 = &H127
   Private Const WM_QUERYUISTATE As Int32 = &H129

   Private Const WM_SETREDRAW As Integer = 11
   Private Const WM_SYSCOMMAND As Integer = &H112
   Private Const WM_USER As Integer = &H400

#End Region
   ''' <summary>
   ''' Set only in the module constructor below, because the message number depends on the platform
   ''' character size.
   ''' </summary>
   Private ReadOnly ACM_OPEN As Integer
   Private Const ACM_PLAY As Integer = WM_USER + 101
   Private Const ACM_STOP As Integer = WM_USER + 102
   ''' <summary>
   ''' Starts at MinValue so the first ShowHelp call is never inside the 250 ms window.
   ''' </summary>
   Private _lastCallTime As DateTime = DateTime.MinValue
   ''' <summary>
   ''' Holds the pin on the buffer of the last resource sound so it stays in place while
   ''' asynchronous playback may still read it.
   ''' </summary>
   Private _waveHandle As GCHandle

   ''' <summary>
   ''' Module constructor, run once before first use: a one-byte system character size selects
   ''' WM_USER + 100 (the ANSI open message), otherwise WM_USER + 103 (the Unicode one).
   ''' </summary>
   Sub New()
      If Marshal.SystemDefaultCharSize = 1 Then
         ACM_OPEN = WM_USER + 100
      Else
         ACM_OPEN = WM_USER + 103
      End If
   End Sub

#Region "API-based structures"

   ''' <summary>
   ''' Filled by GetComboBoxInfo; cbSize must hold the structure size before the call, and the
   ''' window handles are kept as 32-bit integers.
   ''' </summary>
   Private Structure COMBOBOXINFO
      Public cbSize As Integer
      Public rcItem As RECT
      Public rcButton As RECT
      Public stateButton As Integer
      Public hWndCombo As Integer
      Public hWndItem As Integer
      Public hWndList As Integer
   End Structure

   ''' <summary>
   ''' Popup description for HTML Help; field order matters because it is marshaled by position, and
   ''' cbStruct is set from Marshal.SizeOf only after the other fields are filled.
   ''' </summary>
   Private Structure HH_POPUP
      Public cbStruct As Integer       '  sizeof this structure
      Public hinst As Integer          '  instance handle for string resource
      Public idString As Integer       '  string resource id, or text id if pszText is not NULL
      Public pszText As String         '  used if idString is 0
      Public pt As POINTAPI            '  top center of popup window
      Public clrForeground As VBRUN.ColorConstants
      Public clrBackground As VBRUN.ColorConstants
      Public rcMargins As RECT             '  amount of space between edges of window and text, -1 for each member to ignore
      Public pszFont As String         '  facename, e.g. "MS Sans Serif"
   End Structure

   Private Structure POINTAPI
      Public X As Integer
      Public Y As Integer
   End Structure

   ''' <summary>
   ''' Four integers filled positionally by the API; GetPopupPosition reads the third and fourth
   ''' fields by these names.
   ''' </summary>
   Private Structure RECT
      Public Left As Integer
      Public Top As Integer
      Public Width As Integer
      Public Height As Integer
   End Structure

   ''' <summary>
   ''' Two 4-byte fields, which is why LoadCommonControlsLib sets dwSize to 8.
   ''' </summary>
   Public Structure tagINITCOMMONCONTROLSEX
      Public dwSize As Integer
      Public dwICC As Integer
   End Structure
   ''' <summary>
   ''' Declared as a class with sequential layout, so GetSystemPowerStatus receives a reference to
   ''' one instance and GetPowerInfo can return that same object.
   ''' </summary>
   <StructLayout(LayoutKind.Sequential)> _
   Public Class SYSTEM_POWER_STATUS
      Public ACLineStatus As Byte
      Public BatteryFlag As Byte
      Public BatteryLifePercent As Byte
      Public Reserved1 As Byte
      Public BatteryLifeTime As Integer
      Public BatteryFullLifeTime As Integer
   End Class
#End Region

#Region "API Wrappers"

   ''' <summary>
   ''' Verifies whether the window associated with the specified handle has its accelerator visible.
   ''' </summary>
   ''' <remarks>
   ''' One should be aware that accelerators may also be show pressing parent shortcuts.
   ''' </remarks>
   Public Function AcceleratorsAreVisible(ByVal handle As IntPtr) As Boolean
      ' The reply is a set of UISF flags. Accelerators count as visible whenever the
      ' UISF_HIDEACCEL bit is not set, whatever the other flags are.
      Return (SendMessage(handle, WM_QUERYUISTATE, 0, 0) And UISF_HIDEACCEL) = 0
   End Function

   ''' <summary>
   ''' x and y are screen coordinates; each candidate form's Bounds are compared with them directly,
   ''' and they are converted to client coordinates at every level of the descent.
   ''' </summary>
   Friend Function ControlFromPoint(ByVal x As Integer, ByVal y As Integer) As Control

      ' The visible top-level form under the screen point, then its deepest visible, enabled child
      ' there. The result is Nothing when no open form of this program is under the point.
      For Each f As Form In Application.OpenForms
         ' Forms are tried in Application.OpenForms order, and the first visible top-level form
         ' containing the point wins even if another form lies above it.
         If f.Visible AndAlso f.TopLevel AndAlso f.Bounds.Contains(x, y) Then
            Dim ctrl As Control = f
            Do
               ' Invisible and disabled children are skipped, so the search stops at the deepest
               ' control that could actually take input at that point.
               Dim child As Control = ctrl.GetChildAtPoint(ctrl.PointToClient(New Point(x, y)), GetChildAtPointSkip.Invisible Or GetChildAtPointSkip.Disabled)
               If child Is Nothing Then Return ctrl
               ctrl = child
            Loop
         End If
      Next
      Return Nothing

   End Function

   ''' <summary>
   ''' Copies an area of a Graphics into another Graphics.
   ''' </summary>
   ''' <param name="rect">The rectangle to copy</param>
   Public Sub CopyGraphics(ByVal source As Graphics, ByVal dest As Graphics, ByVal rect As Rectangle)

      ' Both handles start at Zero so the Catch and Finally blocks can tell which device contexts
      ' were really acquired.
      Dim sourceHDC As IntPtr = System.IntPtr.Zero
      Dim destHDC As IntPtr = System.IntPtr.Zero
      Try
         sourceHDC = source.GetHdc
         destHDC = dest.GetHdc

         ' The same rectangle coordinates are used in source and destination, so the area is
         ' copied to the same position in dest.
         BitBlt(destHDC.ToInt32, rect.X, rect.Y, rect.Width, rect.Height, sourceHDC.ToInt32, rect.X, rect.Y, SRCCOPY)

      Catch
         ' If the source context was never obtained nothing was drawn; Exit Sub still runs the
         ' Finally block.
         If sourceHDC.Equals(IntPtr.Zero) Then
            Trace.WriteLine("CopyGraphics: error while acquiring source hDC")
            Exit Sub
         End If

         If destHDC.Equals(IntPtr.Zero) Then Trace.WriteLine("CopyGraphics: error while acquiring destination hDC")
      Finally
         ' Each context is released only if it was obtained, so a failure on the second GetHdc
         ' still releases the first.
         If Not sourceHDC.Equals(IntPtr.Zero) Then source.ReleaseHdc(sourceHDC)
         If Not destHDC.Equals(IntPtr.Zero) Then dest.ReleaseHdc(destHDC)
      End Try

   End Sub

   ''' <summary>
   ''' Counts characters whose encoding in the system ANSI code page starts with a DBCS lead byte;
   ''' e.g. a string of three single-byte characters returns 0, and an empty string returns 0.
   ''' </summary>
   Public Function DBCSCharCount(ByVal value As String) As Integer
      Dim count As Integer = 0
      For idx As Integer = 0 To value.Length - 1
         If IsDBCSLeadingByte(Encoding.Default.GetBytes(value.Chars(idx))(0)) Then count += 1
      Next
      Return count
   End Function

   Public Sub DestroyIconHandle(ByVal handle As IntPtr)
      DestroyIcon(handle)
   End Sub

   ''' <summary>
   ''' Draws a line with some attributes not found on the Graphics.DrawLine method. 
   ''' </summary>
   Public Sub DrawLine(ByVal grp As Graphics, ByVal p1 As Point, ByVal p2 As Point, ByVal netColor As Color, ByVal drawMode As Integer, ByVal penStyle As Integer, ByVal options As VBRUN.GraphicsOptions, Optional ByVal penSize As Integer = 1)

      ' The Graphics is locked while its HDC is out; all GDI work below must finish before
      ' ReleaseHdc at the end.
      Dim hDC As IntPtr = grp.GetHdc
      Dim olecolor As Integer = VB6Support.ToOleColor6(netColor)

      ' SetROP2 returns the previous mix mode, kept so it can be put back after drawing.
      Dim currDraw As Integer = SetROP2(hDC, drawMode)
      Dim hPen As IntPtr = CreatePen(penStyle, penSize, olecolor)
      ' SelectObject returns the pen that was selected before, restored before the created pen is
      ' deleted.
      Dim hOrgPen As IntPtr = SelectObject(hDC, hPen)

      ' BoxFilled is checked first, so if both BoxFilled and Box are set the filled rectangle is
      ' drawn.
      If ((options And VBRUN.GraphicsOptions.BoxFilled) <> 0) Then
         Dim hBrush As IntPtr = CreateSolidBrush(olecolor)
         Dim hOrgBrush As IntPtr = SelectObject(hDC, hBrush)
         ' The region spans p1 to p2 and is filled with a brush of the same color as the pen.
         Dim hRgn As IntPtr = CreateRectRgn(p1.X, p1.Y, p2.X, p2.Y)

         FillRgn(hDC, hRgn, hBrush)

         ' The region and the brush are freed only after the original brush is selected back,
         ' since a selected object should not be deleted.
         DeleteObject(hRgn)
         SelectObject(hDC, hOrgBrush)
         DeleteObject(hBrush)

      ElseIf ((options And VBRUN.GraphicsOptions.Box) <> 0) Then
         ' A stock object is selected as the brush for the outline-only box and the original brush
         ' is put back right after; stock objects are not deleted.
         Dim hOrgBrush As IntPtr = SelectObject(hDC, GetStockObject(5))

         Rectangle(hDC, p1.X, p1.Y, p2.X, p2.Y)

         SelectObject(hDC, hOrgBrush)
      Else
         ' Plain line case: move the current position to p1, then draw to p2 with the selected pen
         ' and mix mode.
         MoveToEx(hDC, p1.X, p1.Y, 0)
         LineTo(hDC, p2.X, p2.Y)
      End If

      ' Cleanup runs in reverse order of setup: original pen back, created pen deleted, mix mode
      ' restored, then the HDC released.
      SelectObject(hDC, hOrgPen)
      DeleteObject(hPen)
      SetROP2(hDC, currDraw)

      grp.ReleaseHdc(hDC)
   End Sub

   ''' <summary>
   ''' Draws a line with some attributes not found on the Graphics.DrawLine method. 
   ''' </summary>
   Public Sub DrawLine(ByVal handle As IntPtr, ByVal p1 As Point, ByVal p2 As Point, ByVal netColor As Color, ByVal drawMode As Integer, ByVal penStyle As Integer, ByVal options As VBRUN.GraphicsOptions, Optional ByVal penSize As Integer = 1)
      ' The Graphics made from the window handle is disposed after the drawing overload has
      ' released its HDC.
      Using grp As Graphics = Graphics.FromHwnd(handle)
         DrawLine(grp, p1, p2, netColor, drawMode, penStyle, options, penSize)
      End Using
   End Sub

   ''' <summary>
   ''' Forces focus to move to a form with the specified handle.
   ''' </summary>
   ''' <param name="hWnd">The window handle to move focus to</param>
   ''' <returns>Boolean indicating success</returns>
   Friend Function ForceForegroundWindow(ByVal hWnd As Integer) As Boolean

      ' Nothing to do when the window is already in front; this returns True without restoring or
      ' showing it.
      If hWnd = GetForegroundWindow() Then Return True

      Dim fgThread As Integer = GetForegroundWindow()

      ' GetWindowThreadProcessId returns the owning thread id, so these are the threads of the
      ' foreground window and of the target window.
      Dim foregroundID As Integer = GetWindowThreadProcessId(fgThread, 0)
      Dim thisID As Integer = GetWindowThreadProcessId(hWnd, 0)

      Dim i As Integer

      ' When the threads differ, the foreground thread's input is attached to the target's thread
      ' around SetForegroundWindow and detached right after; for the same thread the call is made
      ' directly.
      If foregroundID <> thisID Then
         AttachThreadInput(foregroundID, thisID, True)
         i = SetForegroundWindow(hWnd)
         AttachThreadInput(foregroundID, thisID, False)
      Else
         i = SetForegroundWindow(hWnd)
      End If

      ' A minimized window is restored; otherwise it is just shown. This happens whether or not
      ' SetForegroundWindow succeeded.
      If IsIconic(hWnd) > 0 Then
         ShowWindow(hWnd, SW_RESTORE)
      Else
         ShowWindow(hWnd, SW_SHOW)
      End If

      ' The result reflects only SetForegroundWindow, which returns nonzero on success.
      Return i > 0

   End Function

   Public Function GetComboBoxListAreaHandle(ByVal comboboxHwnd As IntPtr) As IntPtr
      Dim cbcInfo As New COMBOBOXINFO
      ' The size must be set before the call; if GetComboBoxInfo fails, hWndList stays 0 and
      ' IntPtr.Zero is returned.
      cbcInfo.cbSize = Len(cbcInfo)
      GetComboBoxInfo(comboboxHwnd, cbcInfo)
      Return New IntPtr(cbcInfo.hWndList)
   End Function

   Public Function GetF4KeyState() As Boolean
      ' Any nonzero state counts, so this is True when F4 is down or has been pressed since the
      ' previous query.
      Return GetAsyncKeyState(Keys.F4) <> 0
   End Function

   Public Function GetForegroundForm() As Integer
      Return GetForegroundWindow()
   End Function

   ''' <summary>
   ''' The ID of the current foreground process.
   ''' </summary>
   Public Function GetForegroundProcessID() As Integer
      ' The function's own return variable is passed ByRef, so the process id written by the API
      ' becomes the result; the thread id returned by the call is discarded.
      GetWindowThreadProcessId(GetForegroundWindow, GetForegroundProcessID)
   End Function

   Public Function GetFormImage(ByVal frm As Form) As Bitmap

      Using grp As System.Drawing.Graphics = frm.CreateGraphics()

         ' Bitmap the size of the client area, created with the form's Graphics so it matches that
         ' surface.
         Dim formImage As Bitmap = New Bitmap(frm.ClientSize.Width, frm.ClientSize.Height, grp)

         Using formGraphics As Graphics = Graphics.FromImage(formImage)
            Dim dcDest As IntPtr = formGraphics.GetHdc
            Dim dcScource As IntPtr = grp.GetHdc()
            ' Copies the client area from the form's device context into the bitmap's context,
            ' both starting at 0,0.
            BitBlt(dcDest, 0, 0, frm.ClientSize.Width, frm.ClientSize.Height, dcScource, 0, 0, SRCCOPY)
            ' Both contexts are released before the Using blocks dispose the Graphics objects; the
            ' returned bitmap is not disposed and belongs to the caller.
            grp.ReleaseHdc(dcScource)
            formGraphics.ReleaseHdc(dcDest)

            Return formImage
         End Using
      End Using

   End Function

   Public Function GetInsKeyState() As Boolean
      Return GetAsyncKeyState(Keys.Insert) <> 0
   End Function

   Public Function GetMouseLeftKeyState() As Boolean
      ' Uses the managed mouse button state instead of an API call.
      Return (Control.MouseButtons And MouseButtons.Left) <> 0
   End Function

   Friend Function GetOwnerWindowHandle(ByVal hWnd As Integer) As Integer
      Return GetWindow(hWnd, GW_OWNER)
   End Function

   Public Function GetPixelColor(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer) As Integer
      Return GetPixel(hdc, x, y)
   End Function

   Private Function GetPopupPosition(ByVal hWndCaller As IntPtr) As POINTAPI

      Dim windowRect As New RECT
      Dim pos As New POINTAPI

      ' Left is used as X; Y is Top + 5 + (Height - Top) \ 2, e.g. Top 100 and Height 300 give 100
      ' + 5 + 100 = 205. If GetWindowRect fails the point stays at 0,0.
      If GetWindowRect(hWndCaller, windowRect) Then
         pos.X = windowRect.Left
         pos.Y = windowRect.Top + 5 + ((windowRect.Height - windowRect.Top) \ 2)
      End If

      Return pos

   End Function

   Public Function GetPowerInfo() As SYSTEM_POWER_STATUS
      Dim status As New SYSTEM_POWER_STATUS
      ' Returns Nothing instead of a partly filled object when the API reports failure.
      If GetSystemPowerStatus(status) Then
         Return status
      Else
         Return Nothing
      End If

   End Function

   ''' <summary>
   ''' Returns the volume serial number of a drive
   ''' </summary>
   ''' <param name="path">The drive or folder path</param>
   Public Function GetSerialNumber(ByVal path As String) As Integer

      ' A bare drive such as "C:" becomes "C:\"; other paths are passed through unchanged.
      If Regex.IsMatch(path, "^\w:$") Then path &= "\"

      Dim serialNumber As Integer = 0
      Dim maxComponentLength As Integer = 0
      Dim fileSystemFlag As Integer = 0

      Const MAX_VOLUME_NAME As Integer = 256
      Const MAX_FILESYSTEM_NAME As Integer = 256

      ' serialNumber keeps its initial 0 if the call fails, so 0 is returned in that case.
      GetVolumeInformation(path, Nothing, MAX_VOLUME_NAME, serialNumber, maxComponentLength, fileSystemFlag, Nothing, MAX_FILESYSTEM_NAME)

      Return serialNumber

   End Function

   Public Function GetShortFileName(ByVal fileName As String) As String
      Dim shortFileName As New StringBuilder(512)

      ' The API returns the number of characters written, which is used to cut the result; a
      ' return of 0 yields an empty string.
      Dim fullPathNameLen As Integer = GetShortPathName(fileName, shortFileName, shortFileName.Capacity)

      Return shortFileName.ToString.Substring(0, fullPathNameLen)
   End Function

   Public Sub HtmlHelpShow(ByVal handle As IntPtr, ByVal helpCommand As Integer, ByVal helpFile As String, ByVal contextID As Integer)
      HTMLHelp(handle, helpFile, helpCommand, contextID)
   End Sub

   Public Function IsDBCSLeadingByte(ByVal testChar As Byte) As Boolean
      Return IsDBCSLeadByte(testChar)
   End Function

   Public Function IsDBCSString(ByVal value As String) As Boolean
      For idx As Integer = 0 To value.Length - 1
         ' Returns True at the first character whose ANSI encoding starts with a lead byte; an
         ' empty string returns False.
         If IsDBCSLeadingByte(Encoding.Default.GetBytes(value.Chars(idx))(0)) Then Return True
      Next

      Return False
   End Function

   ''' <summary>
   ''' Loads an animation file into an animation control
   ''' </summary>
   Public Sub LoadAnimation(ByVal hWnd As HandleRef, ByVal fileName As String)
      ' The file name is sent as a Unicode string with the open message chosen in the module
      ' constructor.
      SendMessageW(hWnd, ACM_OPEN, 0, fileName)
   End Sub

   Public Sub LoadCommonControlsLib()
      ' Static keeps its value across calls, so the class is registered at most once per run.
      Static common As Boolean

      If Not common Then 'Only perform the check once at runtime

         Dim ICCEX As New tagINITCOMMONCONTROLSEX
         ICCEX.dwSize = 8 '(4 bytes) * 2 fields
         ICCEX.dwICC = ICC_ANIMATE_CLASS
         ' Registers only the animation control class; the return value is not checked and the
         ' flag is set regardless.
         InitCommonControlsEx(ICCEX)

         common = True

      End If

   End Sub

   ''' <summary>
   ''' Plays a Wave file given its full pathname
   ''' </summary>
   Public Sub PlayWaveFile(ByVal fileWaveFullPath As String)
      ' No SND_ASYNC flag is given, so playback runs synchronously and this call returns only
      ' after the sound ends.
      PlaySound(fileWaveFullPath, 0, SND_FILENAME)
   End Sub

   ''' <summary>
   ''' Plays a Wave resource
   ''' </summary>
   ''' <remarks>The sound must be located in the same namespace as the running assembly</remarks>
   Public Sub PlayWaveResource(ByVal WaveResourceName As String)
      Dim rName As String = System.Reflection.Assembly.GetExecutingAssembly.GetName().Name.ToString
      ' Resource names are looked up as "<assembly name>.<WaveResourceName>"; a missing resource
      ' gives Nothing and nothing is played.
      Dim mystream As IO.Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(rName + "." + WaveResourceName)
      If mystream IsNot Nothing Then
         Dim bytes(mystream.Length) As Byte
         mystream.Read(bytes, 0, CInt(mystream.Length))
         mystream.Close()
         ' The new buffer is pinned and stored before playback starts, and the previous pin is
         ' freed only afterwards, since starting a new sound replaces the one still playing from
         ' the old buffer.
         Dim previous As GCHandle = _waveHandle
         _waveHandle = GCHandle.Alloc(bytes, GCHandleType.Pinned)
         ' SND_MEMORY with SND_ASYNC returns at once while the sound keeps reading the pinned
         ' array.
         PlaySound(bytes, 0, SND_MEMORY Or SND_ASYNC)
         If previous.IsAllocated Then previous.Free()
      End If

   End Sub
   ''' <summary>
   ''' Plays sounds from the WIN.INI file
   ''' </summary>
   ''' <param name="SystemWaveName">Should be Asterisk, Exclamation, Question or Hand</param>
   Public Sub PlayWaveSystem(ByVal SystemWaveName As String)
      ' Asynchronous, and with SND_NODEFAULT an unknown alias plays nothing instead of the default
      ' sound.
      PlaySound(SystemWaveName, 0, SND_ALIAS Or SND_NODEFAULT Or SND_ASYNC)
   End Sub

   Public Sub RedrawControl(ByVal ctrl As Control, ByVal redraw As Boolean)
      ' The Boolean becomes the wParam integer, True as -1 (nonzero, redraw on) and False as 0;
      ' Nothing becomes 0 for lParam.
      SendMessage(ctrl.Handle, WM_SETREDRAW, redraw, Nothing)
   End Sub

   ''' <summary>
   ''' Sets an specific form to the foreground from any active window.
   ''' </summary>
   ''' <param name="handle">Form handle (unmanaged handle, not .NET handle).</param>
   Public Sub SetForegroundForm(ByVal handle As Integer)
      SetForegroundWindow(handle)
   End Sub

   Friend Sub SetListBoxFocusedIndex(ByVal listboxHwnd As IntPtr, ByVal index As Integer)

      ' wParam carries the zero-based item index that gets the focus rectangle.
      SendMessage(listboxHwnd, LB_SETCARETINDEX, index, 1)

   End Sub

   Public Sub ShowAccelerators(ByVal handle As IntPtr, ByVal show As Boolean)

      ' wParam packs the flag in the high word and the action in the low word; e.g. show True
      ' gives (2 << 16) Or 2 = &H20002, show False gives &H20001.
      SendMessage(handle, WM_CHANGEUISTATE, CInt(UISF_HIDEACCEL) << 16 Or If(show, UIS_CLEAR, UIS_SET), Nothing)
      ' Focus rectangles are always made visible, whatever show is: (1 << 16) Or 2 = &H10002.
      SendMessage(handle, WM_CHANGEUISTATE, CInt(UISF_HIDEFOCUS) << 16 Or UIS_CLEAR, Nothing)

   End Sub

   ''' <summary>
   ''' Provides a common point to show help in an uniformed way throught the application
   ''' </summary>
   ''' <param name="handle">The parent handle of the form or window where the command will be issued</param>
   ''' <param name="helpFile">The name of the help file to be used</param>
   ''' <param name="helpContextID">The Help Context Identifier, which can be a number or an enumeration</param>
   ''' <param name="whatsThisHelpID">The Whats This help Context Identifier, which can be a number or an enumeration</param>
   ''' <param name="showWhatsThisHelp">Indicates if the .hlp should be called in .What's This</param>
   Public Sub ShowHelp(ByVal handle As IntPtr, ByVal helpFile As String, ByVal helpContextID As Integer, ByVal whatsThisHelpID As Integer, ByVal showWhatsThisHelp As Boolean)

      ''Not interested in multiple and fast help calls (and possible unwanted dups)
      If (DateTime.Now.Subtract(_lastCallTime).TotalMilliseconds < 250) Then Exit Sub

      ' The time is stored before any other check, so even a call that exits early for an empty
      ' file name restarts the 250 ms window.
      _lastCallTime = DateTime.Now

      ''Verify all scenarios
      If helpFile.Length = 0 Then Exit Sub

      ''Traditional WinHelp
      If Functions.EndsWithAnyOf(helpFile, ".hlp") Then

         ' What's This on a .hlp file shows a context popup and does nothing when no id is given;
         ' normal help opens the finder for id 0, otherwise the given context topic.
         If showWhatsThisHelp Then
            If whatsThisHelpID = 0 Then
               Exit Sub
            End If
            WinHelpShow(handle, HELP_CONTEXTPOPUP, helpFile, whatsThisHelpID)

         Else
            If helpContextID = 0 Then
               WinHelpShow(handle, HELP_FINDER, helpFile, 0)
            Else
               WinHelpShow(handle, HELP_CONTEXT, helpFile, helpContextID)
            End If

         End If

         ''HtmlHelp
      ElseIf Regex.IsMatch(helpFile, "\.chm(\s*::/.+)?$", RegexOptions.IgnoreCase) Then

         If Not showWhatsThisHelp Then
            ' A zero context id shows the table of contents; any other id opens that context
            ' topic.
            HtmlHelpShow(handle, If(helpContextID = 0, HH_DISPLAY_TOC, HH_HELP_CONTEXT), helpFile, helpContextID)
            Exit Sub
         End If
         If whatsThisHelpID = 0 Then Exit Sub

         ' The popup text comes from idString with no pszText, has 5-unit margins on all sides,
         ' and is placed by GetPopupPosition next to the calling window.
         Dim hWatsThis As New HH_POPUP
         hWatsThis.rcMargins.Top = 5
         hWatsThis.rcMargins.Left = 5
         hWatsThis.rcMargins.Width = 5
         hWatsThis.rcMargins.Height = 5
         hWatsThis.idString = whatsThisHelpID
         hWatsThis.pt = GetPopupPosition(handle)
         hWatsThis.cbStruct = Marshal.SizeOf(hWatsThis)

         HTMLHelpPopUp(handle, helpFile, HH_DISPLAY_TEXT_POPUP, hWatsThis)

      Else
         ' Any file name that is not .hlp or .chm raises this exception after _lastCallTime has
         ' already been updated.
         Throw New Exception("Unsupported help file extension")
      End If

   End Sub

   ''' <summary>
   ''' Starts playing an animation using the Animation Window Class of the Common Controls
   ''' </summary>
   Public Sub StartPlay(ByVal hWnd As HandleRef, Optional ByVal repeat As Integer = -1, Optional ByVal startPos As Integer = 0, Optional ByVal endPos As Integer = -1)
      ' lParam holds startPos in the low word and endPos in the high word; the defaults give -1 *
      ' 65536 + 0 = -65536, high word &HFFFF and low word 0. For startPos 2 and endPos 10 it is
      ' 655362.
      SendMessage(hWnd, ACM_PLAY, repeat, endPos * 65536 + startPos)
   End Sub

   ''' <summary>
   ''' Stops playing an animation using the Animation Window Class of the Common Controls
   ''' </summary>
   Public Sub StopPlay(ByVal hWnd As HandleRef)
      SendMessage(hWnd, ACM_STOP, 0, 0)
   End Sub

   ''' <summary>
   ''' Stops playing an animation using the Animation Window Class of the Common Controls
   ''' </summary>
   Public Sub UnloadAnimation(ByVal hWnd As HandleRef)
      StopPlay(hWnd)
      ' Sending the open message with a zero lParam closes the clip that is loaded in the control.
      SendMessage(hWnd, ACM_OPEN, 0, 0)
   End Sub

   ''' <summary>
   ''' Waits until focussed moves to the current process application.
   ''' </summary>
   ''' <remarks>This method pauses the current thread for 500 milisec. It is used to avoid possible race condition</remarks>
   Public Sub WaitUntilInputFocus()
      ' Returns at once if this thread's active window is already the foreground window; otherwise
      ' checks again every 500 ms for as long as they differ.
      Do Until GetActiveWindow() = GetForegroundWindow()
         Thread.Sleep(500)
      Loop
   End Sub

   Public Sub WhatsThisMode(ByVal handle As IntPtr)
      ' PostMessage queues the command and returns without waiting for the window to enter What's
      ' This mode.
      PostMessage(handle, WM_SYSCOMMAND, SC_CONTEXTHELP, 0)
   End Sub

   Public Sub WinHelpShow(ByVal handle As IntPtr, ByVal helpCommand As Integer, ByVal helpFile As String, ByVal contextID As Integer)
      Try
         ' Any exception from the call is caught and discarded, so a failing help request never
         ' reaches the caller.
         WinHelp(handle, helpFile, helpCommand, contextID)
      Catch
      End Try
   End Sub

   Public Sub WinHelpShow(ByVal handle As IntPtr, ByVal helpCommand As Integer, ByVal helpFile As String, ByVal key As String)
      Try
         ' The key string is copied into a StringBuilder so it is marshaled as a pointer in
         ' dwData; exceptions are discarded as in the integer overload.
         WinHelp(handle, helpFile, helpCommand, New StringBuilder(key))
      Catch
      End Try
   End Sub

#End Region


End Module
