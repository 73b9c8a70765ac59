' Controls a running Winamp instance by finding its main window through the window class and
' sending that window WM_COMMAND messages that carry menu command IDs. Each control method looks
' the window up again on every call. No handle is kept between calls, so the methods can run in
' any order and still work after the player restarts.
Imports VB = Microsoft.VisualBasic
Imports System
#If CONFIG = "Debug" Then
Imports System.Diagnostics
#End If


Namespace WinampController

Public Class winampcontroller
    '
    'This class can be used to controll Winamp
    'It is a wrapper around the WinAmp API
    'See http://www.winamp.com/nsdn/winamp2x for more info
    '
    Private Structure COPYDATASTRUCT
        Dim dwData As IntPtr
        Dim cbData As Int32
        Dim lpData As String
    End Structure
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As IntPtr
    ''' <summary>
    ''' Overload that passes a structure by reference as lParam, for messages whose argument points
    ''' to data rather than being a plain number.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, _
       ByVal wMsg As Int32, _
       ByVal wParam As Int32, _
       ByRef lParam As COPYDATASTRUCT) As Int32
    ''' <summary>
    ''' Overload with a plain integer lParam; each control method below sends its command through
    ''' this one.
    ''' </summary>
    Private Declare Function SendMessageA Lib "user32" (ByVal hwnd As IntPtr, _
       ByVal wMsg As Int32, _
       ByVal wParam As Int32, _
       ByVal lParam As Int32) As Int32

    Private Declare Function SetLayeredWindowAttributes Lib "user32" _
(ByVal Handle As IntPtr, ByVal crKey As Int32, ByVal bAlpha As Byte, _
ByVal dwFlags As Int32) As Boolean

    Private Declare Function GetWindowLong Lib "user32" Alias _
    "GetWindowLongA" (ByVal Handle As IntPtr, _
    ByVal nIndex As Int32) As Int32

    Private Declare Function SetWindowLong Lib "user32" Alias _
    "SetWindowLongA" (ByVal Handle As IntPtr, _
    ByVal nIndex As Int32, _
    ByVal dwNewLong As Int32) As IntPtr
    ''' <summary>
    ''' Message for menu and button commands; wParam carries which command to run.
    ''' </summary>
    Private Const WM_COMMAND As Int32 = &H111
    Private Const WM_USER As Int32 = &H400
    ''' <summary>
    ''' Menu command IDs, each sent as the wParam of WM_COMMAND.
    ''' </summary>
    Private Const WA_PLAY As Int32 = 40045
    Private Const WA_STOP As Int32 = 40047
    Private Const WA_PAUSE As Int32 = 40046
    Private Const WA_PREVTRACK As Int32 = 40044
    Private Const WA_NEXTTRACK As Int32 = 40048
    Private Const WA_GETSTATUS As Int32 = 104
    Private Const WA_PLAYLISTLEN As Int32 = 124
    Private Const WA_SETVOLUME As Int32 = 122
    Private Const WA_GETVOLUME As Int32 = -666
    Private Const WA_SETPLAYLISTPOS As Int32 = 121
    Private Const WA_WRITEPLAYLIST As Int32 = 120
    Private Const WA_VOLUMEUP As Int32 = 40058
    Private Const WA_VOLUMEDOWN As Int32 = 40059
    Private Const WA_CLEARPLAYLIST As Int32 = 101
    Private Const WA_NOTHING = 0
    Private Const WA_RESTART = 135
    Private Const WA_REFRESHPLCACHE = 247
    Private Const WA_GETSHUFFLESTATUS = 250
    Private Const WA_GETREPEATSTATUS = 251
    Private Const WA_SETSHUFFLESTATUS = 252
    Private Const WA_SETREPEATSTATUS = 253
    ''' <summary>
    ''' FindWindow matches the window on this class name alone, because the title is passed as a
    ''' null string.
    ''' </summary>
    Protected m_windowClass As String = "Winamp v1.x"
    Protected m_winampPath As String
    Protected m_playlistFile As String
    '
    Sub New()
        ' Resolves to the machine's Program Files folder, for example C:\Program Files, which
        ' gives C:\Program Files\Winamp\winamp.m3u on the next line.
        Me.m_winampPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
        Me.m_playlistFile = m_winampPath & "\Winamp\winamp.m3u"
    End Sub
    '
    Sub wStop()
        ' If no window has this class, the handle is zero. The send that follows then does
        ' nothing, and no error is raised because its result is not checked.
        Dim hwnd As IntPtr = FindWindow(m_windowClass, vbNullString)
        ' lParam is zero because these commands take no argument.
        SendMessageA(hwnd, WM_COMMAND, WA_STOP, 0)
    End Sub
    Sub wPlay()
        Dim hwnd As IntPtr = FindWindow(m_windowClass, vbNullString)
        SendMessageA(hwnd, WM_COMMAND, WA_PLAY, 0)
    End Sub
    Sub wPause()
        Dim hwnd As IntPtr = FindWindow(m_windowClass, vbNullString)
        SendMessageA(hwnd, WM_COMMAND, WA_PAUSE, 0)
    End Sub
    ''' <summary>
    ''' Same lookup-then-send pattern as above, with only the command ID changing.
    ''' </summary>
    Sub wNextTrack()
        Dim hwnd As IntPtr = FindWindow(m_windowClass, vbNullString)
        SendMessageA(hwnd, WM_COMMAND, WA_NEXTTRACK, 0)
    End Sub
    Sub wPreviousTrack()
        Dim hwnd As IntPtr = FindWindow(m_windowClass, vbNullString)
        SendMessageA(hwnd, WM_COMMAND, WA_PREVTRACK, 0)
    End Sub
End Class

End Namespace
