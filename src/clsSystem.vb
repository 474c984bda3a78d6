Option Strict Off
Option Explicit On

''' <summary>
''' Facts about the running program and the desktop: its version information, special folders
''' and the task bar. Where the Windows calls are missing, the task bar methods give 0 or False
''' and do nothing.
''' </summary>
Public Class clsSystem
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Private Const GWL_EXSTYLE As Integer = -20
    Private Const WS_EX_TOPMOST As Integer = &H8
    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOACTIVATE As Integer = &H10

    Public Enum GMFI
        gmfiFileDescription = 0
    End Enum

    Public Enum GSF
        Startup = 0
    End Enum

    ''' <summary>
    ''' One item of the running program's version information.
    ''' </summary>
    Public Function GetMyFileInfo(ByVal Index As GMFI) As String
        Return FileVersionInfo.GetVersionInfo(GetType(clsSystem).Assembly.Location).FileDescription
    End Function

    ''' <summary>
    ''' The folder as WScript.Shell names it: the current user's when CurrentUser is True, else
    ''' the one for all users.
    ''' </summary>
    Public Function GetSpecialFolder(ByVal Folder As GSF, ByVal CurrentUser As Boolean) As String
        Dim strName As String = "Startup"
        If Not CurrentUser Then strName = "AllUsers" & strName
        Return CStr(CreateObject("WScript.Shell").SpecialFolders().Item(strName))
    End Function

    Public Function GetTaskBarHwnd() As Integer
        Try
            Return FindWindow("Shell_TrayWnd", Nothing)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function CheckTaskBarTopMost(ByVal Hwnd As Integer) As Boolean
        Try
            Return (GetWindowLong(Hwnd, GWL_EXSTYLE) And WS_EX_TOPMOST) <> 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub SetTopMost(ByVal Hwnd As Integer, ByVal TopMost As Boolean)
        Try
            SetWindowPos(Hwnd, If(TopMost, HWND_TOPMOST, HWND_NOTOPMOST), 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE Or SWP_NOACTIVATE)
        Catch ex As Exception
        End Try
    End Sub
End Class
