' Collects Win32 interop in one module: window-message, hit-test, style, sound, MAPI and file-move
' constants, P/Invoke declarations for user32, kernel32, advapi32, dwmapi, winmm, urlmon, MAPI32,
' mpr and gdi32, and the structures and enums those signatures marshal. HideModuleName lets code
' in the API namespace use the members without the module prefix. Most members are plain
' declarations. ExitWindows enables the shutdown privilege on the process token and then asks
' Windows to exit. SetTranslucent makes a window layered and sets its alpha, RECT converts to and
' from Drawing.Rectangle, and SendRedrawMessage is marked obsolete as an error.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security

Namespace API
<HideModuleName()> _
Public Module mod_API
#Region "Deklarácie - Konštanty"
    ''' <summary>
    ''' The HT constants repeat the values of the matching NCHITTEST enum members (HTCAPTION 2,
    ''' HTLEFT 10 through HTBORDER 18), so a WM_NCHITTEST handler gets the same integer from either
    ''' form.
    ''' </summary>
    Public Const HTBORDER As Int32 = 18
    Public Const HTBOTTOM As Int32 = 15
    Public Const HTBOTTOMLEFT As Int32 = 16
    Public Const HTBOTTOMRIGHT As Int32 = 17
    Public Const HTCAPTION As Int32 = 2
    Public Const HTLEFT As Int32 = 10
    Public Const HTRIGHT As Int32 = 11
    Public Const HTTOP As Int32 = 12
    Public Const HTTOPLEFT As Int32 = 13
    Public Const HTTOPRIGHT As Int32 = 14
    ''' <summary>
    ''' WM_NCLBUTTONDOWN and WM_NCLBUTTONUP are written in decimal; 161 and 162 are &amp;HA1 and
    ''' &amp;HA2, next to the hex-written non-client messages below.
    ''' </summary>
    Public Const WM_NCLBUTTONDOWN As Int32 = 161
    Public Const WM_NCLBUTTONUP As Int32 = 162
    Public Const WM_NCCALCSIZE As Int32 = &H83
    Public Const WM_NCHITTEST As Int32 = &H84
    Public Const WM_NCPAINT As Int32 = &H85
    Public Const WM_NCMOUSEMOVE As Int32 = &HA0
    Public Const WM_NCMOUSELEAVE As Int32 = &H2A2
    Public Const WM_SYSCOMMAND As Int32 = &H112
    Public Const WM_WINDOWPOSCHANGED As Int32 = &H47
    Public Const WM_ENTERSIZEMOVE As Int32 = &H231
    Public Const WM_EXITSIZEMOVE As Int32 = &H232
    Public Const WM_ERASEBKGND As Int32 = &H14
    Public Const WM_ACTIVATE As Int32 = &H6
    Public Const WM_ACTIVATEAPP As Int32 = &H1C
    Public Const WM_NCACTIVATE As Int32 = &H86
    Public Const WM_MDIACTIVATE As Int32 = &H222
    Public Const WM_DESTROY As Int32 = &H2
    ''' <summary>
    ''' WM_SETREDRAW has the value 11, as HTRIGHT does; one is a message number and the other a
    ''' hit-test result, so they never share an argument.
    ''' </summary>
    Public Const WM_SETREDRAW As Int32 = 11
    ''' <summary>
    ''' LWA_BOTH is 3, the LWA_ALPHA bit 2 plus bit 1, so it turns on both layered-window modes at
    ''' once.
    ''' </summary>
    Public Const LWA_ALPHA As Int16 = 2
    Public Const LWA_BOTH As Int16 = 3
    Public Const CS_DROPSHADOW As Int32 = &H20000
    Public Const SC_MOVE As Int32 = &HF010&
    Public Const SC_CLOSE As Int32 = &HF060 '61536
    Public Const SC_MAXIMIZE As Int32 = &HF030 '61488
    Public Const SC_RESTORE As Int32 = &HF120 '61728
    Public Const SC_MINIMIZE As Int32 = &HF020 '61472
    ''' <summary>
    ''' WS_EX_LAYERED and WS_SYSMENU share &amp;H80000; the first belongs with GWL_EXSTYLE and the
    ''' second with GWL_STYLE, so each must be applied through its matching index.
    ''' </summary>
    Public Const WS_EX_LAYERED As Int32 = &H80000
    ''' <summary>
    ''' 33554432 is &amp;H2000000, written in decimal unlike the other style bits.
    ''' </summary>
    Public Const WS_EX_COMPOSITED As Int32 = 33554432
    Public Const WS_EX_TRANSPARENT As Int32 = &H20
    Public Const WS_SYSMENU As Int32 = &H80000
    ''' <summary>
    ''' GWL_EXSTYLE is Int16 while GWL_STYLE is Int32; both widen to the Int32 nIndex parameter of
    ''' GetWindowLong and SetWindowLong, so -20 and -16 arrive unchanged.
    ''' </summary>
    Public Const GWL_STYLE As Int32 = (-16)
    Public Const GWL_EXSTYLE As Int16 = (-20)
    Public Const FLASHW_STOP As Int32 = 0
    Public Const FLASHW_CAPTION As Int32 = &H1
    Public Const FLASHW_TRAY As Int32 = &H2
    ''' <summary>
    ''' FLASHW_ALL is the OR of the caption and tray bits, 1 Or 2 = 3, and FLASHW_TIMERNOFG
    ''' (&amp;HC) already contains the FLASHW_TIMER bit &amp;H4.
    ''' </summary>
    Public Const FLASHW_ALL As Int32 = (&H1 Or &H2)
    Public Const FLASHW_TIMER As Int32 = &H4
    Public Const FLASHW_TIMERNOFG As Int32 = &HC
    ''' <summary>
    ''' KE_ flags go into the dwFlags argument of keybd_event; KE_KEYDOWN is 0, so a press is sent
    ''' with no flag and a release needs KE_KEYUP.
    ''' </summary>
    Public Const KE_KEYDOWN As Int32 = &H0
    Public Const KE_KEYUP As Int32 = &H2
    Public Const KE_EXTENDEDKEY As Int32 = &H1
    Public Const VK_CAPITAL As Int32 = &H14
    Public Const VK_NUMLOCK As Int32 = &H90
    Public Const VK_SCROLL As Int32 = &H91
    Public Const VK_RMENU As Int32 = &HA5
    Public Const VK_CONTROL As Int32 = &H11
    Public Const VK_LBUTTON As Int32 = &H1
    Public Const VK_RBUTTON As Int32 = &H2
    Public Const ULW_COLORKEY As Int32 = &H1
    Public Const ULW_ALPHA As Int32 = &H2
    Public Const ULW_OPAQUE As Int32 = &H4
    Public Const AC_SRC_OVER As Byte = 0
    Public Const AC_SRC_ALPHA As Byte = 1
    Public Const WH_MOUSE As Int32 = 7
    ''' <summary>
    ''' 522 is &amp;H20A, placed beside the other mouse messages written in hex.
    ''' </summary>
    Public Const WM_MOUSEWHEEL As Int32 = 522
    Public Const WM_MOUSEMOVE As Int32 = &H200
    Public Const WM_LBUTTONDOWN As Int32 = &H201
    Public Const WM_LBUTTONUP As Int32 = &H202
    ''' <summary>
    ''' These dwFlags bits for MoveFileEx can be ORed, e.g. 1 Or 4 = 5 replaces an existing target
    ''' at the next restart.
    ''' </summary>
    Public Const MOVEFILE_REPLACE_EXISTING As Int32 = &H1
    Public Const MOVEFILE_DELAY_UNTIL_REBOOT As Int32 = &H4
    'PlaySound
    Public Const SND_SYNC As Int32 = &H0 ' play synchronously (default) 
    Public Const SND_ASYNC As Int32 = &H1 ' play asynchronously 
    Public Const SND_MEMORY As Int32 = &H4 ' lpszSoundName points to a memory file 
    Public Const SND_ALIAS As Int32 = &H10000 ' name is a WIN.INI [sounds] entry 
    Public Const SND_NODEFAULT As Int32 = &H2 ' silence not default, if sound not found 
    Public Const SND_FILENAME As Int32 = &H20000 ' name is a file name 
    ''' <summary>
    ''' SND_RESOURCE (&amp;H40004) contains the SND_MEMORY bit &amp;H4, so a test with And &amp;H4
    ''' also matches SND_RESOURCE.
    ''' </summary>
    Public Const SND_RESOURCE As Int32 = &H40004 ' name is a resource name or atom 
    'SetSilentNavigation
    Public Const FEATURE_DISABLE_NAVIGATION_SOUNDS As Int32 = 21
    ''' <summary>
    ''' The SET_FEATURE_ bits choose the scope passed as dwFlags to CoInternetSetFeatureEnabled
    ''' together with FEATURE_DISABLE_NAVIGATION_SOUNDS.
    ''' </summary>
    Public Const SET_FEATURE_ON_THREAD As Int32 = &H1
    Public Const SET_FEATURE_ON_PROCESS As Int32 = &H2
    Public Const SET_FEATURE_IN_REGISTRY As Int32 = &H4
    Public Const SET_FEATURE_ON_THREAD_LOCALMACHINE As Int32 = &H8
    Public Const SET_FEATURE_ON_THREAD_INTRANET As Int32 = &H10
    Public Const SET_FEATURE_ON_THREAD_TRUSTED As Int32 = &H20
    Public Const SET_FEATURE_ON_THREAD_INTERNET As Int32 = &H40
    Public Const SET_FEATURE_ON_THREAD_RESTRICTED As Int32 = &H80

    'MAPI
    Public Const MAPI_LOGON_UI As Int32 = &H1
    Public Const MAPI_DIALOG As Int32 = &H8
    Public Const MAPI_EXTENDED As Int32 = &H20
    ''' <summary>
    ''' Upper bound on attachments for code that builds the files array of cls_MAPI_Message; nothing
    ''' in this module enforces it.
    ''' </summary>
    Public Const C_MAPI_MaxAttachments As Integer = 20


#End Region


#Region "Deklarácie"

    Public ReadOnly IntPtr_TRUE As IntPtr
    Public ReadOnly IntPtr_FALSE As IntPtr

    ''' <summary>
    ''' GetLastInputInfo fills plii only when its cbSize is set to the structure size first; dwTime
    ''' is then the tick count of the last input, so idle time is the current tick count minus
    ''' dwTime.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Function GetLastInputInfo(ByRef plii As LASTINPUTINFO) As Boolean
    End Function

    ''' <summary>
    ''' pInputs passes one INPUT by reference, so each call sends a single event with cInputs = 1
    ''' and cbSize equal to the marshalled INPUT size; the result counts inserted events, and 0
    ''' leaves the reason in Marshal.GetLastWin32Error.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True)> _
    Public Function SendInput(ByVal cInputs As Int32, ByRef pInputs As INPUT, ByVal cbSize As Int32) As Int32
    End Function
    ''' <summary>
    ''' Private, so it is reached only through ExitWindows, which prepares the token privilege
    ''' first.
    ''' </summary>
    Private Declare Function ExitWindowsEx Lib "user32.dll" (ByVal uFlags As Int32, ByVal dwReserved As Int32) As Boolean
    ''' <summary>
    ''' Declare Auto picks the Unicode or ANSI entry point at run time, whereas a Declare without
    ''' Auto, or with an explicit A alias, marshals strings as ANSI.
    ''' </summary>
    Declare Auto Function FindWindowEx Lib "user32.dll" (ByVal parentHandle As IntPtr, ByVal childAfter As IntPtr, ByVal lclassName As String, ByVal windowTitle As String) As IntPtr
    Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    Declare Auto Function PostMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
    ''' <summary>
    ''' Returns a message number tied to the string for the session, so two processes that register
    ''' the same text can PostMessage to each other.
    ''' </summary>
    Declare Function RegisterWindowMessage Lib "user32.dll" Alias "RegisterWindowMessageA" (ByVal lpString As String) As Int32

    ''' <summary>
    ''' cbSize of pwi must hold the WINDOWINFO size before the call; SetLastError True keeps the
    ''' Win32 error of a failure for Marshal.GetLastWin32Error.
    ''' </summary>
    <DllImport("User32.dll", SetLastError:=True)> _
    Public Function GetWindowInfo(ByVal hwnd As IntPtr, ByRef pwi As WINDOWINFO) As Boolean
    End Function
    <DllImport("User32")> _
    Public Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Int32) As Boolean
    End Function
    <DllImport("user32.dll")> _
    Public Function ReleaseCapture() As Boolean
    End Function
    ''' <summary>
    ''' A set high bit in the result, i.e. a negative Int32, means the key is down at the moment of
    ''' the call.
    ''' </summary>
    Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As System.Windows.Forms.Keys) As Int32
    Declare Function SetLayeredWindowAttributes Lib "user32" (ByVal hwnd As Int32, ByVal color As Int32, ByVal x As Byte, ByVal alpha As Int32) As Boolean
    Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Int32, ByVal nIndex As Int32, ByVal dwNewLong As Int32) As Int32
    Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Int32, ByVal nIndex As Int32) As Int32
    ''' <summary>
    ''' Fills rect with the screen coordinates of the whole window, frame included; the RECT helpers
    ''' below turn it into a Drawing.Rectangle.
    ''' </summary>
    Declare Function GetWindowRect Lib "user32" (ByVal hwnd As IntPtr, ByRef rect As RECT) As Int32
    Declare Function RedrawWindow Lib "user32" (ByVal hwnd As IntPtr, ByRef lprcUpdate As RECT, ByVal hrgnUpdate As IntPtr, ByVal fuRedraw As RedrawWindowOptions) As Int32
    <DllImport("user32")> _
    Public Function FlashWindow(ByVal hwnd As Int32, ByVal bInvert As Int32) As Int32
    End Function
    ''' <summary>
    ''' FLASHWINFO.cbSize must be set to the structure size; dwFlags takes the FLASHW_ constants
    ''' above, and uCount and dwTimeout give the repeat count and rate.
    ''' </summary>
    Declare Function FlashWindowEx Lib "user32" (ByRef pflashwininfo As FLASHWINFO) As Int64
    <DllImport("user32.dll")> _
    Public Function LoadCursorFromFile(ByVal lpFileName As String) As IntPtr
    End Function
    ''' <summary>
    ''' ExactSpelling stops the runtime from searching for an A or W suffixed export, since
    ''' keybd_event has none.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Unicode, ExactSpelling:=True, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
    Public Sub keybd_event(ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Int32, ByVal dwExtraInfo As Int32)
    End Sub

    Declare Function SetActiveWindow Lib "user32" (ByVal hwnd As Int64) As IntPtr
    Declare Function GetActiveWindow Lib "user32" () As IntPtr
    Declare Function GetForegroundWindow Lib "user32" () As IntPtr
    Declare Function GetKeyNameText Lib "user32" Alias "GetKeyNameTextA" (ByVal lParam As Int32, ByVal lpBuffer As String, ByVal nSize As Int32) As Int32
    Declare Function MapVirtualKey Lib "user32" Alias "MapVirtualKeyA" (ByVal wCode As Int32, ByVal wMapType As Int32) As Int32
    Declare Function GetKeyboardLayout Lib "user32" (ByVal dwIDThread As Int32) As Int32

    ''' <summary>
    ''' Returns the id of the thread that created the window and writes the owning process id into
    ''' lpdwProcessId.
    ''' </summary>
    Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As IntPtr, ByRef lpdwProcessId As Int32) As Int32
    Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Int32) As Int32
    Declare Function GetWindowDC Lib "user32" (ByVal hWnd As IntPtr) As IntPtr
    <DllImport("user32.dll")> _
    Public Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndAfter As IntPtr, ByVal x As Int32, ByVal y As Int32, ByVal cx As Int32, ByVal cy As Int32, ByVal uFlags As SetWindowPosOptions) As Int32
    End Function
    Declare Auto Function GetDC Lib "user32.dll" (ByVal hWnd As IntPtr) As IntPtr
    <DllImport("user32.dll")> _
    Public Function ReleaseDC(ByVal hwnd As IntPtr, ByVal hDC As IntPtr) As Int32
    End Function
    ''' <summary>
    ''' Point and Size here bind to the module's own Int32 structures, not the System.Drawing types,
    ''' because unqualified names inside the module resolve to its members; the result comes back as
    ''' the Bool enum.
    ''' </summary>
    Declare Auto Function UpdateLayeredWindow Lib "user32.dll" _
        (ByVal hwnd As IntPtr, ByVal hdcDst As IntPtr, ByRef pptDst As Point, ByRef psize As Size, ByVal hdcSrc As IntPtr, _
         ByRef pprSrc As Point, ByVal crKey As Int32, ByRef pblend As BLENDFUNCTION, ByVal dwFlags As Int32) As Bool

    ''' <summary>
    ''' The returned Int32 is the hook handle taken by CallNextHookEx and UnhookWindowsHookEx; the
    ''' caller must keep the WindowsHookCallBack delegate referenced until unhooking, or the garbage
    ''' collector can free it while Windows still calls it.
    ''' </summary>
    <DllImport("User32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> _
    Public Function SetWindowsHookEx(ByVal idHook As Int32, ByVal HookProc As WindowsHookCallBack, ByVal hInstance As IntPtr, ByVal wParam As Int32) As Int32
    End Function
    <DllImport("User32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> _
    Public Function CallNextHookEx(ByVal idHook As Int32, ByVal nCode As Int32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Int32
    End Function
    <DllImport("User32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> _
    Public Function UnhookWindowsHookEx(ByVal idHook As Int32) As Boolean
    End Function
    ''' <summary>
    ''' Stops Windows from replacing a non-responding window with a ghost window for the rest of the
    ''' process.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Sub DisableProcessWindowsGhosting()
    End Sub
    Declare Function GetCurrentProcess Lib "kernel32.dll" () As IntPtr
    Declare Function CloseHandle Lib "kernel32.dll" (ByVal hObject As IntPtr) As Boolean

    ''' <summary>
    ''' Blocks the calling thread; on the UI thread the window does not repaint during the wait.
    ''' </summary>
    Declare Function Sleep Lib "kernel32" (ByVal dwMilliseconds As Int32) As Int32

    <DllImport("kernel32.dll", SetLastError:=True)> _
    Public Function WritePrivateProfileString(ByVal lpSection As String, _
        ByVal lpKey As String, ByVal lpValue As String, ByVal lpFileName As String) As Boolean
    End Function

    ''' <summary>
    ''' lpReturnedString needs a capacity of at least nSize characters; the result is the number of
    ''' characters copied, and lpDefault is copied when the key is missing.
    ''' </summary>
    <DllImport("kernel32.dll", SetLastError:=True)> _
    Public Function GetPrivateProfileString(ByVal lpSection As String, _
        ByVal lpKey As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, _
        ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    End Function

    <DllImport("kernel32.dll")> _
    Public Function GetCurrentThreadId() As Int32
    End Function
    ''' <summary>
    ''' With MOVEFILE_DELAY_UNTIL_REBOOT the move is only recorded and carried out at the next
    ''' restart, which lets a file in use be replaced; Nothing as the new name schedules a deletion
    ''' instead.
    ''' </summary>
    Declare Function MoveFileEx Lib "kernel32" Alias "MoveFileExA" (ByVal lpExistingFileName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpNewFileName As String, ByVal dwFlags As Int32) As Int32


    ''' <summary>
    ''' NewState takes the LUID structure below, whose layout matches a token privilege list with
    ''' one entry.
    ''' </summary>
    Public Declare Function AdjustTokenPrivileges Lib "advapi32.dll" (ByVal TokenHandle As IntPtr, ByVal DisableAllPrivileges As Boolean, ByRef NewState As LUID, ByVal BufferLength As Int32, ByVal PreviousState As IntPtr,
  ByVal ReturnLength As IntPtr) As Boolean
    ''' <summary>
    ''' OpenProcessToken and LookupPrivilegeValue are declared as Subs, so they give no success
    ''' flag; failure shows only as an unset handle or a zero LUID.
    ''' </summary>
    Public Declare Sub OpenProcessToken Lib "advapi32.dll" (ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Int32, ByRef TokenHandle As IntPtr)
    Public Declare Sub LookupPrivilegeValue Lib "advapi32.dll" Alias "LookupPrivilegeValueA" (ByVal lpSystemName As String, ByVal lpName As String, ByRef lpLuid As Int64)

    Public Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Int32) As Int32
    <DllImport("dwmapi.dll")> _
    Public Function DwmExtendFrameIntoClientArea(ByVal hWnd As IntPtr, ByRef pMarinset As MARGINS) As Int32
    End Function
    <DllImport("dwmapi")> _
    Public Function DwmSetWindowAttribute(ByVal hwnd As IntPtr, ByVal attr As Int32, ByRef attrValue As Int32, ByVal attrSize As Int32) As Int32
    End Function
    ''' <summary>
    ''' Writes the composition state into urf_Enabled; the Int32 result is an HRESULT, 0 for
    ''' success.
    ''' </summary>
    <DllImport("dwmapi.dll")> _
    Public Function DwmIsCompositionEnabled(ByRef urf_Enabled As Boolean) As Int32
    End Function

    ''' <summary>
    ''' The String overload takes a file name or alias chosen by SND_FILENAME or SND_ALIAS; the Byte
    ''' array overload takes an in-memory wave image used with SND_MEMORY.
    ''' </summary>
    Declare Auto Function PlaySound Lib "winmm.dll" Alias "PlaySound" (ByVal name As String, ByVal hmod As Int32, ByVal flags As Int32) As Int32
    Declare Auto Function PlaySound Lib "winmm.dll" Alias "PlaySound" (ByVal name() As Byte, ByVal hmod As Int32, ByVal flags As Int32) As Int32
    ''' <summary>
    ''' Used with FEATURE_DISABLE_NAVIGATION_SOUNDS to silence the navigation click of hosted
    ''' browser controls; 0 means success.
    ''' </summary>
    <DllImport("urlmon.dll", ExactSpelling:=True)> _
    <Security.SuppressUnmanagedCodeSecurity()> _
    <Security.SecurityCritical()> _
    Public Function CoInternetSetFeatureEnabled(ByVal featureEntry As Int32, ByVal dwFlags As Int32, ByVal fEnable As Boolean) As Int32
    End Function

#Region "MAPI stuff"
    ''' <summary>
    ''' Because this is a class with sequential layout, passing it ByVal to MAPISendMail marshals a
    ''' pointer to the structure.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
Public Class cls_MAPI_Message
        Public reserved As Int32
        Public subject As String 'Get/Set the subject of the message
        Public noteText As String 'Get/Set the message body
        Public messageType As String 'Get/Set the type of the message, left blank for a normal message.
        Public dateReceived As String 'The time the message was received, only valid with retrieved messages.
        Public conversationID As String 'Length of 256, Message thread ID, only valid with retrieved messages.
        Public flags As Int32 'Option flags.
        Public originator As System.IntPtr 'MapiRecipDesc array of recipients
        ''' <summary>
        ''' recipCount and fileCount must equal the number of entries at recips and files.
        ''' </summary>
        Public recipCount As Int32 'Recipient count.
        Public recips As System.IntPtr 'MapiRecipDesc array of recipients;
        Public fileCount As Int32 'File attachment count
        Public files As System.IntPtr 'MapiFileDesc array of attachments
    End Class

    ''' <summary>
    ''' hwnd parents any dialog shown when flg contains MAPI_DIALOG or MAPI_LOGON_UI; a zero result
    ''' means the mail was sent or handed to the mail client.
    ''' </summary>
    <DllImport("MAPI32.DLL")> _
    Public Function MAPISendMail(ByVal sess As IntPtr, ByVal hwnd As IntPtr, ByVal message As cls_MAPI_Message, ByVal flg As Int32, ByVal rsv As Int32) As Int32
    End Function
#End Region

    ''' <summary>
    ''' Mirrors the NETRESOURCE layout used by WNetAddConnection2A; sLocalName is a drive such as
    ''' "Z:" and sRemoteName a UNC share path.
    ''' </summary>
    Public Structure stc_NetResource
        Public iScope As Int32
        Public iType As Int32
        Public iDisplayType As Int32
        Public iUsage As Int32
        Public sLocalName As String
        Public sRemoteName As String
        Public sComment As String
        Public sProvider As String
    End Structure
    ''' <summary>
    ''' Maps the share described by pstNetRes with the given credentials; 0 means success, any other
    ''' value is a Win32 error code.
    ''' </summary>
    <DllImport("mpr.dll")> _
    Public Function WNetAddConnection2A(ByRef pstNetRes As stc_NetResource, ByVal psPassword As String, ByVal psUsername As String, ByVal piFlags As Int32) As Int32
    End Function
    <DllImport("mpr.dll")> _
    Public Function WNetCancelConnection2A(ByVal psName As String, ByVal piFlags As Int32, ByVal pfForce As Int32) As Int32
    End Function
    <DllImport("mpr.dll")> _
    Public Function WNetConnectionDialog(ByVal phWnd As Int32, ByVal piType As Int32) As Int32
    End Function
    <DllImport("mpr.dll")> _
    Public Function WNetDisconnectDialog(ByVal phWnd As Int32, ByVal piType As Int32) As Int32
    End Function
    <DllImport("mpr.dll", CharSet:=CharSet.Unicode)> _
    Public Function WNetRestoreConnectionW(ByVal phWnd As Int32, ByVal psLocalDrive As String) As Int32
    End Function


    ''' <summary>
    ''' The GDI calls below work as a set: CreateCompatibleDC and CreateCompatibleBitmap create
    ''' objects, SelectObject returns the object it displaced, and that object goes back in before
    ''' DeleteObject and DeleteDC free the created ones.
    ''' </summary>
    <Runtime.InteropServices.DllImport("gdi32.dll")> _
    Public Function BitBlt(ByVal hObject As IntPtr, ByVal nXDest As Int32, ByVal nYDest As Int32, ByVal nWidth As Int32, ByVal nHeight As Int32, _
                          ByVal hObjSource As IntPtr, ByVal nXSrc As Int32, ByVal nYSrc As Int32, ByVal dwRop As TernaryRasterOperations) As Boolean
    End Function
    <Runtime.InteropServices.DllImport("gdi32.dll")> _
    Public Function CreateCompatibleDC(ByVal hDC As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("gdi32.dll")> _
    Public Function CreateCompatibleBitmap(ByVal hDC As IntPtr, ByVal nWidth As Int32, ByVal nHeight As Int32) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("gdi32.dll")> _
    Public Function SelectObject(ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("gdi32.dll")> _
    Public Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function

    <Runtime.InteropServices.DllImport("gdi32.dll")> _
    Public Function DeleteDC(ByVal hDC As IntPtr) As Boolean
    End Function
#End Region


#Region "Štruktúry"

    ''' <summary>
    ''' Three rectangles followed by window position data, as carried by WM_NCCALCSIZE when wParam
    ''' is nonzero.
    ''' </summary>
    Public Structure NCCALCSIZE_PARAMS
        Dim rectProposed As RECT
        Dim rectBeforeMove As RECT
        Dim rectClientBeforeMove As RECT
        Dim lpPos As WINDOWPOS
    End Structure

    Public Structure WINDOWPOS
        Friend hwnd As IntPtr
        Friend hWndInsertAfter As IntPtr
        Friend x As Int32
        Friend y As Int32
        Friend cx As Int32
        Friend cy As Int32
        Friend flags As UInt32
    End Structure

    ''' <summary>
    ''' Pixel widths for DwmExtendFrameIntoClientArea; -1 on every side turns the whole window into
    ''' glass.
    ''' </summary>
    Structure MARGINS
        Dim cxLeftWidth As Int32
        Dim cxRightWidth As Int32
        Dim cyTopHeight As Int32
        Dim cyButtomHeight As Int32
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
    Structure LASTINPUTINFO
        ''' <summary>
        ''' Must be set to the structure size, 8 bytes, before GetLastInputInfo.
        ''' </summary>
        Dim cbSize As UInteger
        Dim dwTime As UInteger
    End Structure

    ''' <summary>
    ''' Native rectangle whose Right and Bottom edges are exclusive, so Width and Height are plain
    ''' differences.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
    Public Structure RECT
        Public Left As Int32
        Public Top As Int32
        Public Right As Int32
        Public Bottom As Int32

        Public Sub New(ByVal pLeft As Int32, ByVal pTop As Int32, ByVal pRight As Int32, ByVal pBottom As Int32)
            Left = pLeft
            Top = pTop
            Right = pRight
            Bottom = pBottom
        End Sub

        ''' <summary>
        ''' Example: New RECT(10, 20, 110, 70) gives Height 70 - 20 = 50 and Width 110 - 10 = 100;
        ''' an inverted rectangle yields negative values, since nothing checks the edge order.
        ''' </summary>
        ReadOnly Property Height() As Integer
            Get
                Return Bottom - Top
            End Get
        End Property

        ReadOnly Property Width() As Integer
            Get
                Return Right - Left
            End Get
        End Property

        ReadOnly Property Location() As Drawing.Point
            Get
                Return New Drawing.Point(Left, Top)
            End Get
        End Property

        ''' <summary>
        ''' Built from Width and Height, so the example above gives Size(100, 50) and Location(10,
        ''' 20).
        ''' </summary>
        ReadOnly Property Size() As Drawing.Size
            Get
                Return New Drawing.Size(Width, Height)
            End Get
        End Property


        ''' <summary>
        ''' FromLTRB keeps the edges as they are, so converting to a Rectangle and back through
        ''' FromRectangle returns the same four numbers.
        ''' </summary>
        Public Function ToRectangle() As Drawing.Rectangle
            Return Drawing.Rectangle.FromLTRB(Left, Top, Right, Bottom)
        End Function
        Public Shared Function ToRectangle(ByVal sourceRect As RECT) As Drawing.Rectangle
            Return Drawing.Rectangle.FromLTRB(sourceRect.Left, sourceRect.Top, sourceRect.Right, _
                sourceRect.Bottom)
        End Function


        Public Shared Function FromRectangle(ByVal r As System.Drawing.Rectangle) As RECT
            Return New RECT(r.Left, r.Top, r.Right, r.Bottom)
        End Function

    End Structure
    ''' <summary>
    ''' Return values for WM_NCHITTEST; HTTRANSPARENT passes the hit to the window underneath, and
    ''' HTCAPTION lets a borderless form be dragged.
    ''' </summary>
    Public Enum NCHITTEST As Int32
        HTERROR = -2
        HTTRANSPARENT = -1
        HTNOWHERE = 0
        HTCLIENT = 1
        HTCAPTION = 2
        HTSYSMENU = 3
        HTGROWBOX = 4
        HTMENU = 5
        HTHSCROLL = 6
        HTVSCROLL = 7
        HTMINBUTTON = 8
        HTMAXBUTTON = 9
        HTLEFT = 10
        HTRIGHT = 11
        HTTOP = 12
        HTTOPLEFT = 13
        HTTOPRIGHT = 14
        HTBOTTOM = 15
        HTBOTTOMLEFT = 16
        HTBOTTOMRIGHT = 17
        HTBORDER = 18
        HTOBJECT = 19
        HTCLOSE = 20
        HTHELP = 21
    End Enum
    ''' <summary>
    ''' Set cbSize to the structure size before calling GetWindowInfo.
    ''' </summary>
    Public Structure WINDOWINFO
        Public cbSize As UInt32
        Public rcWindow As RECT
        Public rcClient As RECT
        Public dwStyle As UInt32
        Public dwExStyle As UInt32
        Public dwWindowStatus As UInt32
        Public cxWindowBorders As UInt32
        Public cyWindowBorders As UInt32
        Public atomWindowType As UInt16
        Public wCreatorVersion As UInt16
    End Structure
    Public Structure FLASHWINFO
        Dim cbSize As Int32
        Dim hwnd As IntPtr
        Dim dwFlags As Int32
        Dim uCount As Int32
        Dim dwTimeout As Int32
    End Structure

    ''' <summary>
    ''' Only the mouse member of the native input union is spelled out, so dwType must select mouse
    ''' input for these fields to be read.
    ''' </summary>
    Public Structure INPUT
        Dim dwType As Int32
        Dim Mousedx As Int32
        Dim Mousedy As Int32
        Dim MousemouseData As Int32
        Dim MousedwFlags As Int32
        Dim Mousetime As Int32
        Dim MousedwExtraInfo As IntPtr
    End Structure

    ''' <summary>
    ''' Matches a one-entry token privilege list: Count holds the entry count, b the LUID, Attribute
    ''' the privilege flags. Pack 1 puts them at offsets 0, 4 and 12 for 16 bytes in all; default
    ''' packing would move b to offset 8.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Structure LUID
        Dim Count As Int32
        Dim b As Int64 'pomocna premenna, ktora je kvoli LookupPrivilegeValue, ktore vracia Int64 hodnotu
        Dim Attribute As Int32
    End Structure

    ''' <summary>
    ''' Four single bytes for UpdateLayeredWindow: BlendOp takes AC_SRC_OVER, AlphaFormat takes
    ''' AC_SRC_ALPHA for per-pixel alpha, and SourceConstantAlpha scales the whole image from 0
    ''' transparent to 255 opaque.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure BLENDFUNCTION
        Public BlendOp As Byte
        Public BlendFlags As Byte
        Public SourceConstantAlpha As Byte
        Public AlphaFormat As Byte
    End Structure

    Public Structure Size
        Public Sub New(ByVal cx As Int32, ByVal cy As Int32)
            Me.cx = cx
            Me.cy = cy
        End Sub
        Public cx As Int32
        Public cy As Int32
    End Structure
    Public Structure Point
        Public Sub New(ByVal x As Int32, ByVal y As Int32)
            Me.x = x
            Me.y = y
        End Sub
        Public x As Int32
        Public y As Int32
    End Structure
    ''' <summary>
    ''' Data handed to a WH_MOUSE hook through lParam; pt is the cursor position in screen
    ''' coordinates.
    ''' </summary>
    Public Structure MouseHookStruct
        Dim pt As Point
        Dim hwnd As Int32
        Dim wHitTestCode As Int32
        Dim dwExtraInfo As Int32
    End Structure

    ''' <summary>
    ''' Adds mouseData to MouseHookStruct, which carries the wheel delta for WM_MOUSEWHEEL.
    ''' </summary>
    Public Structure MouseHookStructEx
        Dim MOUSEHOOKSTRUCT As MouseHookStruct
        Dim mouseData As Int32
    End Structure

    ''' <summary>
    ''' Actions for ExitWindowsEx; ExitWindows can OR another flag bit onto them.
    ''' </summary>
    Enum ExitWindowsAction As Int32
        LogOff = &H0
        Shutdown = &H1
        Restart = &H2
        PowerOff = &H8
    End Enum

    ''' <summary>
    ''' Gives MOVEFILE_DELAY_UNTIL_REBOOT a typed enum form for parameters that take this enum.
    ''' </summary>
    Public Enum enm_API_Const_File_Copy_Flag As Int32
        MOVEFILE_DELAY_UNTIL_REBOOT = mod_API.MOVEFILE_DELAY_UNTIL_REBOOT
    End Enum

#End Region


    <Flags()> _
    Enum RedrawWindowOptions As Int32
        RDW_INVALIDATE = &H1
        RDW_INTERNALPAINT = &H2
        RDW_ERASE = &H4
        RDW_VALIDATE = &H8
        RDW_NOINTERNALPAINT = &H10
        RDW_NOERASE = &H20
        RDW_NOCHILDREN = &H40
        RDW_ALLCHILDREN = &H80
        RDW_UPDATENOW = &H100
        RDW_ERASENOW = &H200
        RDW_FRAME = &H400
        RDW_NOFRAME = &H800
    End Enum
    ''' <summary>
    ''' 32-bit BOOL as returned by UpdateLayeredWindow; a nonzero native value other than 1 still
    ''' means success but has no named member.
    ''' </summary>
    Enum Bool As Int32
        [False] = 0
        [True] = 1
    End Enum
    <Flags()> _
    Enum SetWindowPosOptions As Int32
        SWP_NOSIZE = &H1
        SWP_NOMOVE = &H2
        SWP_NOZORDER = &H4
        SWP_NOACTIVATE = &H10
        SWP_FRAMECHANGED = &H20  ' The frame changed: send WM_NCCALCSIZE
        SWP_SHOWWINDOW = &H40
        SWP_HIDEWINDOW = &H80
        SWP_NOCOPYBITS = &H100
        SWP_NOOWNERZORDER = &H200  ' Don't do owner Z ordering
        SWP_NOSENDCHANGING = &H400  ' Don't send WM_WINDOWPOSCHANGING
    End Enum

    Public Enum TernaryRasterOperations As Int32
        SRCCOPY = &HCC0020 'dest = source
        SRCPAINT = &HEE0086 'dest = source OR dest
        SRCAND = &H8800C6 'dest = source AND dest
        SRCINVERT = &H660046 'dest = source XOR dest
        SRCERASE = &H440328 'dest = source AND (NOT dest )
        NOTSRCCOPY = &H330008 'dest = (NOT source)
        NOTSRCERASE = &H1100A6 'dest = (NOT src) AND (NOT dest)
        MERGECOPY = &HC000CA 'dest = (source AND pattern)
        MERGEPAINT = &HBB0226 'dest = (NOT source) OR dest
        PATCOPY = &HF00021 'dest = pattern
        PATPAINT = &HFB0A09 'dest = DPSnoo
        PATINVERT = &H5A0049 'dest = pattern XOR dest
        DSTINVERT = &H550009 'dest = (NOT dest)
        BLACKNESS = &H42   'dest = BLACK
        WHITENESS = &HFF0062 'dest = WHITE
    End Enum
    ''' <summary>
    ''' Hook procedure signature for SetWindowsHookEx; a call with a negative nCode is meant to go
    ''' on to CallNextHookEx unchanged.
    ''' </summary>
    Delegate Function WindowsHookCallBack(ByVal nCode As Int32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Int32
    ''' <summary>
    ''' Enables the shutdown privilege on the current process token, then requests the exit. Under
    ''' On Error Resume Next every step runs even after an earlier one fails, so the method never
    ''' reports failure. u_Forced defaults to True and ORs &amp;H4 onto the action, e.g. Restart (2)
    ''' becomes 6.
    ''' </summary>
    Public Sub ExitWindows(ByVal u_ExitWindowsAction As ExitWindowsAction, Optional ByVal u_Forced As Boolean = True)
        On Error Resume Next
        Dim hHandle As IntPtr = GetCurrentProcess()
        Dim tHandle As IntPtr = IntPtr.Zero
        ' tHandle stays IntPtr.Zero if the token cannot be opened, since the declaration returns
        ' no result.
        OpenProcessToken(hHandle, 40, tHandle)
        Dim tLUID As LUID
        ' Count 1 declares a single privilege; Attribute holds the flag value written for it.
        tLUID.Count = 1
        tLUID.b = 0
        tLUID.Attribute = 2
        ' The privilege identifier is written straight into tLUID.b, which is why that field is
        ' Int64.
        LookupPrivilegeValue(Nothing, "SeShutdownPrivilege", tLUID.b)
        ' Buffer length 0 and the two null pointers mean the previous privilege state is not
        ' returned.
        AdjustTokenPrivileges(tHandle, False, tLUID, 0, IntPtr.Zero, IntPtr.Zero)
        If u_Forced Then
            ExitWindowsEx(u_ExitWindowsAction Or &H4, 0)
        Else
            ExitWindowsEx(u_ExitWindowsAction, 0)
        End If
        ' Only the token handle is closed; the handle from GetCurrentProcess is a pseudo-handle.
        CloseHandle(tHandle)
    End Sub


    ''' <summary>
    ''' Nefunguje enaozna so suspend, obcas nic nerobi, neobnovi, treba najist nieco lepsie
    ''' </summary>
    <Obsolete("Nefunguje korektne, treba nájsť niečo lepšie, občas neobnoví kreslenie, control sa už nikdy neprekreslí.", True)> _
    Public Sub SendRedrawMessage(ByVal u_Control As Windows.Forms.Control, _
                                        ByVal u_SuspendDrawing As Boolean)

        ' Obsolete with True makes any call a compile error. The null check comes before On Error
        ' Resume Next, so this exception still reaches the caller.
        If u_Control Is Nothing Then Throw New ArgumentNullException
        On Error Resume Next

        Dim Msg As New Windows.Forms.Message()

        ' WM_SETREDRAW with wParam 0 stops redrawing, and with 1 resumes it.
        If u_SuspendDrawing Then
            Msg = Windows.Forms.Message.Create(u_Control.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
        Else
            Msg = Windows.Forms.Message.Create(u_Control.Handle, WM_SETREDRAW, _
                                               New IntPtr(1), IntPtr.Zero)
        End If
        ' FromHandle returns the NativeWindow registered for the handle or Nothing; in the second
        ' case the next two calls fail and the error is swallowed.
        Dim W As Windows.Forms.NativeWindow = Windows.Forms.NativeWindow.FromHandle(u_Control.Handle)
        W.DefWndProc(Msg)
        W.ReleaseHandle()

    End Sub

    ''' <summary>
    ''' Reads the extended style, adds the layered bit, then sets a whole-window alpha; errors are
    ''' ignored, so a bad handle simply leaves the window unchanged.
    ''' </summary>
    Public Sub SetTranslucent(ByRef ThehWnd As Int32, ByRef nTrans As Int16)
        'Požadovaný efekt transparentnoti
        On Error Resume Next
        Dim nIndex As Int32
        ' The OR keeps every existing extended style and only adds WS_EX_LAYERED; the window must
        ' be layered before SetLayeredWindowAttributes has any effect.
        nIndex = GetWindowLong(ThehWnd, GWL_EXSTYLE)
        SetWindowLong(ThehWnd, GWL_EXSTYLE, nIndex Or WS_EX_LAYERED)
        ' The third argument is the alpha and the fourth the flag; with LWA_ALPHA alone the colour
        ' key is ignored, and nTrans 128 gives about half opacity (128/255). nTrans is narrowed to
        ' Byte, so a value outside 0 to 255 overflows and On Error Resume Next skips the call.
        SetLayeredWindowAttributes(ThehWnd, RGB(255, 255, 0), nTrans, LWA_ALPHA)

    End Sub


End Module
End Namespace
