''' <summary>
''' Finds the mail application's install folder and home directory from per-user registry settings,
''' reads and writes a few of its configuration values, and finds or closes its windows and dialogs
''' through Win32 calls. CheckTK runs the installation checks in a fixed order and leaves the reason
''' for any failure in ErrorMessage, which CheckTurukameSplit also writes. Most window searches walk
''' the top-level windows from the desktop's first child with GetWindow and GW_HWNDNEXT, matching
''' captions, owners or child window classes; GetAddressBookHandle scans processes instead.
''' CheckErrorDlg and its callback CheckCMDErrorDlg share mbolCMDErrorFlg, so the flag only means
''' something during one child enumeration. The setting properties that go through the shared
''' pclsREG object set its HKEY and SubKey to the Config key before every read or write, because
''' that object keeps its target between calls.
''' </summary>
Public Class clsTuruKame
#Region "API関連"

    ''' <summary>
    ''' Command values passed as uCmd to GetWindow; GW_HWNDNEXT and GW_CHILD drive the window walks,
    ''' and GW_OWNER fetches a window's owner.
    ''' </summary>
    Private Const GW_HWNDFIRST As Int16 = 0

    Private Const GW_HWNDLAST As Int16 = 1

    Private Const GW_HWNDNEXT As Int16 = 2

    Private Const GW_HWNDPREV As Int16 = 3

    Private Const GW_OWNER As Int16 = 4
    Private Const GW_CHILD As Int16 = 5

    ''' <summary>
    ''' Standard window message asking a window to close, sent to the error dialogs found by
    ''' CheckErrorDlg.
    ''' </summary>
    Private Const WM_CLOSE As Integer = &H10

#End Region

#Region "レジストリ（キー）"

    '*** レジストリのキー文字列
    '** 「Software」直下
    Private Const REGKEY_SOFTWARE As String = "Software"
    '*** －「秀丸」
    Private Const REGKEY_HIDEMARUO As String = REGKEY_SOFTWARE & "\Hidemaruo"
    '*** －－「TuruKame」
    Private Const REGKEY_TURUKAME = REGKEY_HIDEMARUO & "\TuruKame"
    '*** －－－「Config」
    Private Const REGKEY_TURUKAME_CONF As String = REGKEY_TURUKAME & "\Config"


#End Region

#Region "変数定義"

    ''' <summary>
    ''' Backing field for ExecFilename; the getter recomputes it on every read.
    ''' </summary>
    Private mstrExecFilename As String = ""

    ''' <summary>
    ''' Reason for the last failed CheckTK or CheckTurukameSplit call, cleared at the start of each;
    ''' exposed through ErrorMessage.
    ''' </summary>
    Private mstrErrorMessage As String = ""

    ''' <summary>
    ''' Set to True by CheckCMDErrorDlg when a dialog child shows the command-line failure text;
    ''' CheckErrorDlg resets it before each enumeration, since the callback only ever sets it.
    ''' </summary>
    Private mbolCMDErrorFlg As Boolean = False

#End Region

#Region "クラスメソッド"
    ''' <summary>
    ''' Returns False at the first failed check, with the reason in ErrorMessage. AppPath must come
    ''' first because ExecFilename and the later checks build paths on it; then the executable must
    ''' exist, the HomeDir setting must be non-empty, and that folder must exist.
    ''' </summary>
    Public Function CheckTK() As Boolean

        mstrErrorMessage = ""

        If AppPath() = "" Then
            mstrErrorMessage &= "　秀丸メールがインストールされていません。" & vbCrLf & vbCrLf
            mstrErrorMessage &= "　秀丸アドレス帳シンクロナイザの動作には、Ver5.79以上の秀丸メールが必要です。"
            Return False
        End If
        If ExecFilename = "" Then
            mstrErrorMessage &= "　秀丸メールがインストールされていません。" & vbCrLf & vbCrLf
            mstrErrorMessage &= "　秀丸アドレス帳シンクロナイザの動作には、Ver5.79以上の秀丸メールが必要です。"
            Return False
        End If

        Dim strHomeDir As String = HomeDir()
        If strHomeDir = "" Then
            mstrErrorMessage &= "　秀丸メールのホームディレクトリが取得できませんでした。" & vbCrLf & vbCrLf
            mstrErrorMessage &= "　秀丸アドレス帳シンクロナイザの動作には、Ver5.79以上の秀丸メールが必要です。"
            Return False
        End If

        If pclsFS.CheckFolder(strHomeDir) = False Then
            mstrErrorMessage &= "　秀丸メールのホームディレクトリとして指定されている" & vbCrLf & vbCrLf
            mstrErrorMessage &= "「" & strHomeDir & "」" & vbCrLf & vbCrLf
            mstrErrorMessage &= "を見つけることができませんでした。" & vbCrLf & vbCrLf
            mstrErrorMessage &= "　秀丸アドレス帳シンクロナイザの動作には、Ver5.79以上の秀丸メールが必要です。"
            Return False
        End If

        Return True

    End Function

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return mstrErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Returns the first top-level window whose caption contains the searched title and that owns a
    ''' child of class TuruKameSplit. If that window has an active popup, the popup's handle is used
    ''' instead. A result that is not visible becomes 0, so callers get 0 both when nothing matches
    ''' and when the match is hidden.
    ''' </summary>
    Public Function GetMainHandle() As Integer
        ' 秀丸メインウインドウのハンドルを返す

        'エラーが発生しても無視する
        On Error Resume Next

        Dim strClassName As String
        Dim strCaption As String
        Dim lngNotUseHandle As Integer
        Dim lngGetHandle As Integer

        lngNotUseHandle = GetDesktopWindow()
        lngGetHandle = GetWindow(lngNotUseHandle, GW_CHILD)

        Do While lngGetHandle <> 0

            ' GetWindowText needs a writable buffer; the padding spaces stay in the string, which
            ' is harmless for the InStr test that follows.
            strCaption = Space(256)

            Call GetWindowText(lngGetHandle, strCaption, 255)

            If InStr(1, strCaption, "秀丸メール", vbTextCompare) <> 0 Then

                Dim lngSplitHandle As Integer

                ' Requiring the TuruKameSplit child tells the main window apart from other windows
                ' whose captions happen to contain the same text.
                lngSplitHandle = FindWindowEx(lngGetHandle, 0, "TuruKameSplit", "")

                If lngSplitHandle <> 0 Then

                    Dim lngPopupHandle As Integer

                    lngPopupHandle = GetLastActivePopup(lngGetHandle)
                    If lngPopupHandle <> 0 Then
                        lngGetHandle = lngPopupHandle
                    End If

                    If IsWindowVisible(lngGetHandle) = 0 Then
                        lngGetHandle = 0
                    End If

                    Return lngGetHandle
                End If
            End If

            lngGetHandle = GetWindow(lngGetHandle, GW_HWNDNEXT)

        Loop

        Return 0

    End Function
    ''' <summary>
    ''' Scans running processes, not windows: the first process whose main window is titled exactly
    ''' with the address book title and whose executable file name is one of the two names
    ''' ExecFilename recognises (compared in lower case) wins. Returns 0 if there is none; errors
    ''' are ignored.
    ''' </summary>
    Public Function GetAddressBookHandle() As Integer
        '秀丸メールのアドレス帳のウインドウが見つかり次第ハンドルを返す

        'エラーが発生しても無視する
        On Error Resume Next

        Dim p() As Process
        Dim nest As Boolean = False

        Dim exefile As String

        p = System.Diagnostics.Process.GetProcesses
        For Each All As Process In p
            If All.MainWindowHandle.Equals(System.IntPtr.Zero) = False Then
                If All.MainWindowTitle = "アドレス帳" Then
                    exefile = pclsFS.GetFileInfo(All.MainModule.FileName, clsFileSystem.GFIII.Name)
                    If LCase(exefile) = "turukame.exe" Or LCase(exefile) = "promail.exe" Then
                        Return CType(All.MainWindowHandle, Integer)
                    End If
                End If
            End If
        Next

        Return 0

    End Function

    ''' <summary>
    ''' With CheckFlg False, or when this assembly is raltelio, the handle is not inspected at all.
    ''' Otherwise the message set on failure tells the user to start from the mail application.
    ''' </summary>
    Public Function CheckTurukameSplit(ByVal CheckFlg As Boolean, ByVal Handle As Integer) As Boolean

        mstrErrorMessage = ""

        '*** チェックしない場合は、そのまま返す（アドレス帳だけの場合）
        If CheckFlg = False Then Return True

        '*** 自アプリケーション＝「秀丸アドレス帳シンクロナイザ」の場合
        If "raltelio" = My.Application.Info.AssemblyName Then
            Return True
        End If

        ' Otherwise Handle must have a TuruKameSplit child. Running as raltelio itself skips this
        ' check.
        If FindWindowEx(Handle, 0, "TuruKameSplit", "") <> 0 Then
            Return True
        End If

        mstrErrorMessage = "秀丸メールからご利用ください。"
        Return False

    End Function

    ''' <summary>
    ''' True only when the Config value bookNote3Template reads as 1; 0 is passed as the default, so
    ''' a missing value gives False.
    ''' </summary>
    Public ReadOnly Property IsBookNote3Template() As Boolean
        Get
            Dim intIsBookNote3Template As Integer = 0

            pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            Call pclsREG.GetValue("bookNote3Template", 0, intIsBookNote3Template)
            If intIsBookNote3Template = 1 Then Return True

            Return False
        End Get
    End Property

    ''' <summary>
    ''' The getter checks the AppPath folder for TuruKame.exe first, then ProMail.exe, and returns
    ''' the lower-case name of the first one found, or "" if neither exists. It overwrites the
    ''' backing field on every read, so a value written through the setter is replaced at the next
    ''' read.
    ''' </summary>
    Public Property ExecFilename() As String
        Get
            mstrExecFilename = ""
            If CheckFile(AppPath() & "\TuruKame.exe") = True Then
                mstrExecFilename = "turukame.exe"
            ElseIf CheckFile(AppPath() & "\ProMail.exe") = True Then
                mstrExecFilename = "promail.exe"
            End If
            Return mstrExecFilename
        End Get
        Set(ByVal value As String)
            mstrExecFilename = value
        End Set
    End Property

    ''' <summary>
    ''' FileExists is used with errors ignored, so a malformed path simply yields False.
    ''' </summary>
    Private Function CheckFile(Filename As String) As Boolean
        'エラーが発生しても無視する
        On Error Resume Next

        If My.Computer.FileSystem.FileExists(Filename) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Turns the executable's comma-separated FileVersion into one integer by trimming and joining
    ''' its four parts, with the last part padded to two digits. Example: "1, 2, 3, 4" becomes
    ''' "1","2","3","04" and then 12304; "1, 2, 3, 12" gives 12312. Returns 0 when the file is
    ''' missing, the version has other than four parts, or the result is not positive.
    ''' </summary>
    Public Function VersionInt() As Integer
        Dim strApplicationName As String = ""
        strApplicationName = AppPath() & "\" & ExecFilename
        If CheckFile(strApplicationName) = False Then Return 0

        Dim strItem() As String
        strItem = Split(FileVersionInfo.GetVersionInfo(strApplicationName).FileVersion, ",")
        If strItem.Length <> 4 Then Return 0

        ' 空白の除去
        Dim intCnt As Integer = 0
        For intCnt = 0 To strItem.Length - 1
            strItem(intCnt) = Trim(strItem(intCnt))
        Next

        '*** サイドライン（リビジョン）の頭に「0」を追記
        If strItem(3).Length = 1 Then strItem(3) = "0" & strItem(3)

        intCnt = CInt(Join(strItem, ""))
        If intCnt > 0 Then
            Return intCnt
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Reads TuruKameDir from the Config key. Registry.GetValue returns Nothing when the key is
    ''' missing, which CStr turns into "", so callers can test for "". A trailing backslash is
    ''' dropped so callers can append "\name"; for example "C:\Mail\" becomes "C:\Mail".
    ''' </summary>
    Public Function AppPath() As String
        Dim strKey As String = ""

        Dim result As String = ""
        strKey = "HKEY_CURRENT_USER\" & REGKEY_TURUKAME_CONF
        result = CStr(My.Computer.Registry.GetValue(strKey, "TuruKameDir", ""))

        ' 最後のバックスラッシュを除去する
        If result <> "" Then
            If "\" = Right(result, 1) Then
                result = Mid(result, 1, Len(result) - 1)
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns the first top-level window whose caption starts with the address book title and does
    ''' not contain the waiting text, and only when its owner's title is one of the three reminder
    ''' dialog titles or begins with the body-edit title. Returns 0 otherwise.
    ''' </summary>
    Public Function GetAddbookHandle() As Integer

        'エラーが発生しても無視する
        On Error Resume Next

        Dim lngNotUseHandle As Integer
        Dim lngGetHandle As Integer
        Dim strCaption As String

        Dim strChildText As String = ""

        lngNotUseHandle = GetDesktopWindow()
        lngGetHandle = GetWindow(lngNotUseHandle, GW_CHILD)

        Do While lngGetHandle <> 0

            strCaption = Space(256)
            Call GetWindowText(lngGetHandle, strCaption, 255)

            If InStr(1, strCaption, "待ち", vbTextCompare) = 0 Then
                If "アドレス帳" = Left(strCaption, Len("アドレス帳")) Then

                    strChildText = GetWindowTitle(GetWindow(lngGetHandle, GW_OWNER))
                    If "リマインダの設定" = strChildText Then
                        Return lngGetHandle
                    ElseIf "リマインダの作成" = strChildText Then
                        Return lngGetHandle
                    ElseIf "リマインダの詳細" = strChildText Then
                        Return lngGetHandle
                    ElseIf "本文の編集" = Mid(strChildText, 1, 5) Then
                        Return lngGetHandle
                    End If
                End If
            End If

            lngGetHandle = GetWindow(lngGetHandle, GW_HWNDNEXT)

        Loop

        Return 0
    End Function

    ''' <summary>
    ''' EnumChildWindows callback. Returning False stops the enumeration as soon as a child shows
    ''' the command-line failure text; True continues with the next child.
    ''' </summary>
    Public Function CheckCMDErrorDlg(DlgHandle As IntPtr, Param As Integer) As Boolean

        Dim strCaption As String = ""
        strCaption = GetWindowTitle(DlgHandle)
        If strCaption <> "" Then
            If InStr(1, strCaption, "コマンドラインの処理が実行できません", vbTextCompare) <> 0 Then
                mbolCMDErrorFlg = True
                Return False
            End If
        End If
        Return True

    End Function
    ''' <summary>
    ''' Keeps closing error-log dialogs and dialogs titled with the application name, pausing one
    ''' second between passes, until a pass finds neither; then it returns 0. It returns 1 at once
    ''' after closing an application dialog whose children contain the command-line failure text, so
    ''' the caller can handle that case.
    ''' </summary>
    Public Function CheckErrorDlg() As Integer

        Dim lngDialogHandle1 As Integer = 0
        Dim lngDialogHandle2 As Integer = 0

        Do
            ' 新方式の送受信エラーの記録ダイアログを検索する
            lngDialogHandle1 = FindWindowEx(0, 0, "#32770", "送受信エラーの記録")
            If lngDialogHandle1 <> 0 Then
                ' The dialog is brought to the front and this process's messages are pumped before
                ' WM_CLOSE is sent; the same order is used for every dialog closed here.
                SetForegroundWindow(lngDialogHandle1)
                Call System.Windows.Forms.Application.DoEvents()
                SendMessage(lngDialogHandle1, WM_CLOSE, 0, 0)
            End If

            ' 秀丸コマンドがエラーになり、「コマンドラインの処理が実行できません」が出ている場合は1、後処理を行うためreturn
            lngDialogHandle2 = FindWindowEx(0, 0, "#32770", "秀丸メール")
            If lngDialogHandle2 <> 0 Then

                mbolCMDErrorFlg = False
                EnumChildWindows(lngDialogHandle2, AddressOf CheckCMDErrorDlg, 0)
                If mbolCMDErrorFlg = True Then
                    SetForegroundWindow(lngDialogHandle2)
                    Call System.Windows.Forms.Application.DoEvents()
                    SendMessage(lngDialogHandle2, WM_CLOSE, 0, 0)
                    Return 1
                Else
                    SetForegroundWindow(lngDialogHandle2)
                    Call System.Windows.Forms.Application.DoEvents()
                    SendMessage(lngDialogHandle2, WM_CLOSE, 0, 0)
                End If
            End If

            If lngDialogHandle1 = 0 And lngDialogHandle2 = 0 Then Exit Do

            Call System.Windows.Forms.Application.DoEvents()
            Call System.Threading.Thread.Sleep(1000)

        Loop

        Return 0

    End Function

    ''' <summary>
    ''' The getter returns "" when pclsREG.GetValue reports failure; the setter writes the string to
    ''' the same Config value.
    ''' </summary>
    Public Property LastError() As String
        Get
            Dim result As String = ""

            pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            If pclsREG.GetValue("LastError", "", result) = False Then Return ""

            Return result
        End Get
        Set(value As String)
            pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            pclsREG.SetValue("LastError", value)
        End Set
    End Property
    ''' <summary>
    ''' Stored in the registry as the integer 1 or 0; the getter returns True only for 1 and False
    ''' when the read fails.
    ''' </summary>
    Public Property TransErrClose() As Boolean
        Get
            Dim intTransErrClose As Integer = 0

            pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            If pclsREG.GetValue("TransErrClose", "", intTransErrClose) = False Then Return False

            If intTransErrClose = 1 Then Return True
            Return False

        End Get
        Set(value As Boolean)
            Dim intTransErrClose As Integer = 0

            pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            If value = True Then
                intTransErrClose = 1
            Else
                intTransErrClose = 0
            End If
            pclsREG.SetValue("TransErrClose", intTransErrClose)

        End Set

    End Property
    ''' <summary>
    ''' Returns "" when the HomeDir value cannot be read, which CheckTK and GetAccountList treat as
    ''' not installed.
    ''' </summary>
    Public ReadOnly Property HomeDir() As String
        Get
            Dim strHomeDir As String = ""

            pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            If pclsREG.GetValue("HomeDir", "", strHomeDir) = False Then Return ""

            Return strHomeDir
        End Get
    End Property

    ''' <summary>
    ''' Fills ArrAccountList with the names of HomeDir subfolders that contain account.bin and a
    ''' receive folder, in the order listed in subdir.bin first, then any others in directory order.
    ''' It returns the index of the last filled entry, one less than the count; three accounts give
    ''' 2. The caller's array must be large enough for every account.
    ''' </summary>
    Public Function GetAccountList(ByRef ArrAccountList() As String) As Integer

        Dim intCnt As Integer = 0
        Dim intCnt2 As Integer = 0
        Dim intCnt3 As Integer = 0
        Dim lngOffset As Integer = 0

        Dim arrSubDir(1000) As String
        Dim arrList(1000) As String
        Dim strDummy As String = ""
        Dim arrHome() As String

        Dim strSubDir As String = ""
        Dim lngFound1 As Integer = 0
        Dim lngFound2 As Integer = 0

        ' 引数のクリア
        For intCnt = 0 To ArrAccountList.Length - 1
            If ArrAccountList(intCnt) Is Nothing Then Exit For
            ArrAccountList(intCnt) = Nothing
        Next

        '*** 秀丸8ホームディレクトリを取得する
        strSubDir = HomeDir()
        If strSubDir = "" Then Return 0

        '*** ホームディレクトリの存在確認
        If pclsFS.CheckFolder(strSubDir) = False Then Return 0

        '*** 一度配列にセット
        intCnt2 = 0
        For Each strDir As String In My.Computer.FileSystem.GetDirectories(strSubDir,
                                                                           FileIO.SearchOption.SearchTopLevelOnly, "*")
            arrSubDir(intCnt2) = strDir
            intCnt2 += 1
        Next

        If intCnt2 = 0 Then Return 0

        '*** 終了ポイントを設定
        arrSubDir(intCnt2) = "LOOPEND"

        intCnt = 0
        intCnt2 = 0
        intCnt3 = 0

        '*** ループスタート
        For intCnt = 0 To 999

            '*** 終了判定
            If arrSubDir(intCnt) = "LOOPEND" Then Exit For

            '*** アカウントが登録されていない
            If pclsFS.CheckFile(arrSubDir(intCnt) & "\account.bin") = False Then Continue For

            '*** 受信フォルダがない
            If pclsFS.CheckFolder(arrSubDir(intCnt) & "\受信") = False Then Continue For

            ' The account name is the text after the last backslash of the folder path; a path
            ' without a backslash is skipped.
            lngOffset = InStrRev(arrSubDir(intCnt), "\")
            If lngOffset = 0 Then Continue For

            '*** アカウント名の格納
            arrList(intCnt2) = Mid(arrSubDir(intCnt), lngOffset + 1)

            '*** カウンタより
            intCnt2 = intCnt2 + 1

        Next

        '*** 1件も存在しない場合
        If arrList(0) = "" Then Return 0

        '*** 秀丸8デフォルトユーザを取得
        strDummy = ""

        ' HOME配下に存在するフォルダより作成したユーザリストと
        ' 秀丸8デフォルトユーザリストの取り合わせ

        lngFound1 = 0
        lngFound2 = 0
        strDummy = pclsFS.TextFileReadAll(pclsTK.HomeDir() & "\subdir.bin", clsFileSystem.FILEENCODETYPE.SHIFTJIS)
        If strDummy <> "" Then
            arrHome = Split(strDummy, vbCrLf)

            ' 秀丸デフォルトリストに存在していればそれに従う
            For intCnt = 0 To arrHome.Length - 2
                For intCnt2 = 0 To arrList.Length - 1
                    If arrHome(intCnt) = arrList(intCnt2) Then
                        ArrAccountList(lngFound2) = arrList(intCnt2)
                        lngFound2 = lngFound2 + 1
                        arrList(intCnt2) = ""
                        Exit For
                    End If
                Next
                lngFound1 = 0

            Next

        End If

        '*** 残りを突っ込む
        For intCnt = 0 To arrList.Length - 1
            If arrList(intCnt) Is Nothing Then Exit For
            If arrList(intCnt) <> "" Then
                ArrAccountList(lngFound2) = arrList(intCnt)
                lngFound2 = lngFound2 + 1
            End If
        Next

        Return lngFound2 - 1

    End Function
    ''' <summary>
    ''' The read result is not checked, so the value is whatever pclsREG.GetValue leaves in result,
    ''' starting from "".
    ''' </summary>
    Public ReadOnly Property DefaultUser() As String
        Get
            Dim result As String = ""

            pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            pclsREG.GetValue("DefaultUser", "", result)

            Return result
        End Get

    End Property
    ''' <summary>
    ''' The buffer starts as 256 null characters, and the title is cut at the first null. An empty
    ''' title gives "", because the null is then at position 1; a buffer with no null at all also
    ''' gives "".
    ''' </summary>
    Public Function GetWindowTitle(WindowHandle As Integer) As String
        Dim result As String = ""
        Dim lngRet As Integer = 0
        result = New String(Chr(0), 256)
        lngRet = GetWindowText(WindowHandle, result, Len(result))
        lngRet = InStr(1, result, Chr(0), vbTextCompare)
        If lngRet <> 0 Then
            Return Left(result, lngRet - 1)
        Else
            Return ""
        End If
    End Function

#Region "API関連"
    ''' <summary>
    ''' ANSI declarations with handles passed as Integer; the window searches and WM_CLOSE calls
    ''' above go through these.
    ''' </summary>
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" _
        (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function GetWindow Lib "user32.dll" (ByVal hwnd As Integer, ByVal uCmd As Integer) As Integer
    Private Declare Function GetDesktopWindow Lib "user32" () As Integer

    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" _
        (ByVal hwnd As Integer, ByVal wMsg As Integer, _
         ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' Signature of the EnumChildWindows callback, which CheckCMDErrorDlg matches; returning False
    ''' ends the enumeration early.
    ''' </summary>
    Private Delegate Function EnumChildProc(hwnd As IntPtr, lParam As Integer) As Boolean
    Private Declare Function EnumChildWindows Lib "User32.dll" (ByVal hWndParent As Integer, ByVal Proc As EnumChildProc, ByVal lParam As Integer) As Boolean
    Private Declare Function IsWindowVisible Lib "user32" (
    ByVal hwnd As Integer) As Integer
    Private Declare Function GetLastActivePopup Lib "user32" (ByVal hwndOwnder As Integer) As Integer

#End Region

#End Region


End Class
