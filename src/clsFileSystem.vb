' Wraps everyday Windows file-system tasks for the rest of the program: creating, copying, moving,
' renaming and deleting files and folders, reading and writing text in a chosen code page,
' guessing a file's text encoding, reading file, folder, version and drive details, and placing
' shell shortcuts. Most methods check existence with CheckFile or CheckFolder before acting and
' again afterwards, and report the outcome as a Boolean instead of throwing. CreateFile,
' CreateFolder, DeleteFile, DeleteFolder and TextFileWrite clear and then fill a shared last-error
' message, and TextFileWrite alone also sets an error number, so callers should read ErrorMessage
' or ErrorNo right after the call that failed. CheckFileCode reads a file's bytes and hands them
' to the shared GetCode scorer.
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.CallType
Imports Microsoft.VisualBasic.ErrObject
Imports Microsoft.VisualBasic.Interaction
Imports Microsoft.VisualBasic.Strings
Imports System.IO
Imports System.IO.File
Imports System.Text
Imports Microsoft.VisualBasic.FileIO.FileSystem

Public Class clsFileSystem
    ''' <summary>
    ''' ショートカットメニューの作成位置
    ''' </summary>
    Public Enum MSCMMM
        ''' <summary>
        ''' MakeShortCutMenu maps each value to a WScript.Shell SpecialFolders name; the numbers are
        ''' only used to pick a case there.
        ''' </summary>
        ALLUSERS_DESKTOP = 0            '(全ユーザー)デスクトップ
        ALLUSERS_STARTMENU = 1          '(全ユーザー)スタートメニュー
        ALLUSERS_PROGRAMS = 2           '(全ユーザー)プログラムメニュー
        ALLUSERS_STARTUP = 3            '(全ユーザー)スタートアップ
        CURRENTUSERS_DESKTOP = 4        '(各ユーザー)デスクトップ
        CURRENTUSERS_FAVORITES = 5      '(各ユーザー)IEお気に入り
        CURRENTUSERS_FONTS = 6          '(各ユーザー)フォント
        CURRENTUSERS_MYDOCUMENTS = 7    '(各ユーザー)マイドキュメント
        CURRENTUSERS_NETHOOD = 8        '(各ユーザー)マイネットワークフォルダ
        CURRENTUSERS_PRINTHOOD = 9      '(各ユーザー)プリンタフォルダ
        CURRENTUSERS_PROGRAMS = 10      '(各ユーザー)プログラムメニュー
        CURRENTUSERS_RECENT = 11        '(各ユーザー)履歴(ファイル名を指定して実行で表示される候補)
        CURRENTUSERS_SENDTO = 12        '(各ユーザー)送るフォルダ
        CURRENTUSERS_STARTMENU = 13     '(各ユーザー)スタートメニュー
        CURRENTUSERS_STARTUP = 14       '(各ユーザー)スタートメニュー_スタートアップ
        CURRENTUSERS_TEMPLATES = 15     '(各ユーザー)テンプレート
    End Enum

    ''' <summary>
    ''' ショートカットメニュー作成
    ''' </summary>
    ''' <param name="MakeMode">作成位置</param>
    ''' <param name="SubPath">下層フォルダパス(無ければ"")</param>
    ''' <param name="Title">ショートカットタイトル</param>
    ''' <param name="AppPath">アプリパス</param>
    ''' <param name="CLine">コマンドライン</param>
    ''' <param name="IconInfo">アイコン情報(アプリのアイコン使用の場合 "")</param>
    ''' <param name="OverWriteFlg">上書きフラグ</param>
    ''' <param name="ResultPath">作成パス(フルパス)</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function MakeShortCutMenu(ByVal MakeMode As MSCMMM, ByVal SubPath As String, ByVal Title As String, _
                                     ByVal AppPath As String, ByVal CLine As String, ByVal IconInfo As String, _
                                     ByVal OverWriteFlg As Boolean, ByRef ResultPath As String) As Boolean
        ' Late-bound COM object, so its members are resolved at run time and a misspelled member
        ' only fails when reached.
        Dim ShellObj As Object 'WScriptShellオブジェクト
        Dim ShortCutPath As String '作成位置
        Dim ShortCutTitle As String 'ショートカット名称
        Dim ShortCutObj As Object

        ' WScript.Shell supplies both the special-folder lookup and the shortcut object used
        ' below.
        ShellObj = CreateObject("WScript.Shell")
        If ShellObj Is Nothing Then
            ResultPath = ""
            Return False
        End If

        ShortCutPath = ""
        ShortCutTitle = ""
        ShortCutObj = Nothing

        '作成位置を設定
        Select Case MakeMode
            ' A MakeMode outside these cases leaves ShortCutPath empty, so the shortcut path would
            ' then start from SubPath alone.
            Case MSCMMM.ALLUSERS_DESKTOP
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("AllUsersDesktop"))
            Case MSCMMM.ALLUSERS_PROGRAMS
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("AllUsersPrograms"))
            Case MSCMMM.ALLUSERS_STARTMENU
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("AllUsersStartMenu"))
            Case MSCMMM.ALLUSERS_STARTUP
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("AllUsersStartup"))
            Case MSCMMM.CURRENTUSERS_DESKTOP
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("Desktop"))
            Case MSCMMM.CURRENTUSERS_FAVORITES
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("Favorites"))
            Case MSCMMM.CURRENTUSERS_FONTS
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("Fonts"))
            Case MSCMMM.CURRENTUSERS_MYDOCUMENTS
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("MyDocuments"))
            Case MSCMMM.CURRENTUSERS_NETHOOD
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("NetHood"))
            Case MSCMMM.CURRENTUSERS_PRINTHOOD
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("PrintHood"))
            Case MSCMMM.CURRENTUSERS_PROGRAMS
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("Programs"))
            Case MSCMMM.CURRENTUSERS_RECENT
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("Recent"))
            Case MSCMMM.CURRENTUSERS_SENDTO
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("SendTo"))
            Case MSCMMM.CURRENTUSERS_STARTMENU
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("StartMenu"))
            Case MSCMMM.CURRENTUSERS_STARTUP
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("Startup"))
            Case MSCMMM.CURRENTUSERS_TEMPLATES
                ShortCutPath = CStr(ShellObj.SpecialFolders().Item("Templates"))
        End Select

        '下層フォルダがある場合
        If SubPath <> "" Then
            ' SubPath may hold several levels, because CreateFolder below creates any missing
            ' parent folders too.
            ShortCutPath = ShortCutPath & "\" & SubPath
        End If

        '下層フォルダの存在を確認
        If CheckFolder(ShortCutPath) = False Then
            '存在しない場合 => 作成
            Call CreateFolder(ShortCutPath)

            '作成したフォルダの存在を確認
            If CheckFolder(ShortCutPath) = False Then
                'フォルダの作成に成功していない
                ResultPath = ""
                Return False
            End If
        End If

        ' For example, CURRENTUSERS_DESKTOP with SubPath "Tools" and Title "App" gives the desktop
        ' path followed by "\Tools\App.lnk".
        ShortCutTitle = ShortCutPath & "\" & Title & ".lnk"
        '既にショートカットが存在する?
        If CheckFile(ShortCutTitle) = True Then
            '上書きフラグはON?
            If OverWriteFlg = False Then
                ' An existing shortcut with overwrite off counts as success, and ResultPath still
                ' points at that existing file, which is left untouched.
                ResultPath = ShortCutTitle
                Return True
            End If
        End If

        'ショートカット作成
        ShortCutObj = ShellObj.CreateShortcut(ShortCutTitle)
        ' A failed CreateShortcut clears ResultPath so callers never get a path for a file that
        ' was not written.
        If ShortCutObj Is Nothing Then
            'ショートカット作成失敗
            ResultPath = ""
            Return False
        End If

        'ショートカット設定
        With ShortCutObj
            ' TargetPath and Arguments are stored separately, so CLine must not repeat the
            ' application path.
            .TargetPath = AppPath
            .Arguments = CLine
            If IconInfo <> "" Then .IconLocation = IconInfo  'アイコンファイル設定 (例: cmd.exe,0)
            ' Nothing is written to disk until Save runs; setting the properties alone has no
            ' effect on the .lnk file.
            .Save()
        End With

        ' Dropping both references lets the COM objects be released; ResultPath is set only after
        ' the save has gone through.
        ShortCutObj = Nothing
        ShellObj = Nothing

        ResultPath = ShortCutTitle

        Return True
    End Function

    ''' <summary>
    ''' ファイル作成
    ''' </summary>
    ''' <param name="FileName">作成ファイル情報(フルパス)</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function CreateFile(ByVal FileName As String) As Boolean
        ' Cleared first so ErrorMessage reflects only this call.
        mstrErrorMessage = ""

        Try
            ' An existing file is kept as it is and reported as success, so this never truncates a
            ' file.
            If CheckFile(FileName) = True Then
                Return True
            End If

            ' File.Create opens a zero-length file and holds its handle; Close releases it at once
            ' so later calls can open or delete the file.
            File.Create(FileName).Close()

            If CheckFile(FileName) = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Some exceptions carry an empty message, so a fixed fallback text keeps ErrorMessage
            ' non-empty whenever False comes from here.
            mstrErrorMessage = ex.Message
            If mstrErrorMessage = "" Then
                mstrErrorMessage = "ファイルの作成で何らかのエラーが発生しました。"
            End If

            Return False
        End Try

    End Function
    ''' <summary>
    ''' Last error text, shared by every method that sets it; methods that do not reset it leave an
    ''' older message in place.
    ''' </summary>
    Private mstrErrorMessage As String = ""
    ''' <summary>
    ''' Zero is not a named ERRORINDEX member and stands for no error; only TextFileWrite changes
    ''' this field.
    ''' </summary>
    Private mintErrorNo As ERRORINDEX = CType(0, ERRORINDEX)
    ''' <summary>
    ''' エラーナンバー
    ''' </summary>
    ''' <remarks></remarks>
    Enum ERRORINDEX
        ''' <summary>
        ''' Set when the write call throws an ArgumentException, such as an empty or malformed path.
        ''' </summary>
        FILENOTSTRING = 1       '指定された変数が文字列としてない。 
        ''' <summary>
        ''' Set when the write call throws a PathTooLongException.
        ''' </summary>
        FILELONGLENGTH = 2      '指定されたパスが指定可能最大長超過
    End Enum
    ''' <summary>
    ''' エラーナンバー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorNo() As ERRORINDEX
        Get
            ' Holds TextFileWrite's last result only; other failing methods do not touch it.
            Return mintErrorNo
        End Get
    End Property
    ''' <summary>
    ''' エラーメッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Reset at the start of CreateFile, CreateFolder, DeleteFile, DeleteFolder and
            ' TextFileWrite; MoveFile, MoveFolder, the copy methods and the readers never change
            ' it.
            Return mstrErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' フォルダ移動
    ''' </summary>
    ''' <param name="BaseFolder">移動元フォルダ</param>
    ''' <param name="NewFolder">移動後格納親フォルダ</param>
    ''' <param name="OverWriteFlg">上書き指定</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function MoveFolder(ByVal BaseFolder As String, ByVal NewFolder As String, ByVal OverWriteFlg As Boolean) As Boolean
        ' retint holds the position of the last backslash and retstr the folder's own name after
        ' it.
        Dim retint As Integer = 0
        Dim retstr As String = ""

        ' Or evaluates both sides, which is harmless here because both are plain string
        ' comparisons.
        If BaseFolder = "" Or NewFolder = "" Then Return False

        If CheckFolder(BaseFolder) = False Then Return False  '移動元のチェック
        If CheckFolder(NewFolder) = False Then Return False  '移動先のチェック

        'フォルダ名の変換
        retint = InStrRev(BaseFolder, "\")
        ' For example, BaseFolder "C:\A\B" gives retint 5 and retstr "B", so the target becomes
        ' NewFolder & "\B"; a BaseFolder ending in a backslash would give an empty name.
        retstr = Mid(BaseFolder, retint + 1)

        '上書きなしが設定されている場合、当該フォルダの存在チェック
        If OverWriteFlg = False Then
            ' With overwrite off, a folder of the same name under NewFolder stops the move before
            ' anything changes.
            If CheckFolder(NewFolder & "\" & retstr) = True Then Return False '既にフォルダがある場合
        End If

        '移動
        My.Computer.FileSystem.MoveDirectory(BaseFolder, NewFolder & "\" & retstr, OverWriteFlg)

        ' Success needs both checks: the source must be gone and the target must exist; exceptions
        ' from the move itself are not caught here.
        If CheckFolder(BaseFolder) = True Then Return False    '移動不可
        If CheckFolder(NewFolder & "\" & retstr) = False Then Return False '移動不可

        Return True
    End Function

    ''' <summary>
    ''' ファイル移動
    ''' </summary>
    ''' <param name="BaseFilename">移動元ファイル情報(フルパス)</param>
    ''' <param name="NewFilename">移動後ファイル情報(フルパス)</param>
    ''' <param name="OverWriteFlg">上書き指定</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function MoveFile(ByVal BaseFilename As String, ByVal NewFilename As String, ByVal OverWriteFlg As Boolean) As Boolean
        ' No path is built here: both arguments are full paths, so this can move and rename in one
        ' step.
        If CheckFile(BaseFilename) = False Then Return False '移動元チェック

        '上書きなしが設定されている場合、当該ファイルの存在チェック
        If OverWriteFlg = False Then
            If CheckFile(NewFilename) = True Then Return False  '既にファイルがある場合
        End If

        ' Exceptions from the move, such as a locked file, propagate to the caller since there is
        ' no handler.
        My.Computer.FileSystem.MoveFile(BaseFilename, NewFilename, OverWriteFlg)

        ' The move is confirmed by the source disappearing and the target appearing.
        If CheckFile(BaseFilename) = True Then Return False '移動失敗
        If CheckFile(NewFilename) = False Then Return False '移動失敗

        Return True
    End Function

    ''' <summary>
    ''' フォルダに対し、ファイルの書き込み・削除、フォルダ作成・削除の動作確認を行う
    ''' </summary>
    ''' <param name="Foldername">対象フォルダ名</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function CheckFileIO(ByVal Foldername As String) As Boolean
        ' The leading backslashes mean Foldername must be given without a trailing "\".
        Dim TempFileName As String = "\_temp.tmp"
        Dim TempFolder As String = "\_temp"
        Dim TempLine As String = "TESTLINE"

        '指定されたフォルダの存在確認
        If CheckFolder(Foldername) = False Then Return False

        'ファイルの書き込み
        If TextFileWrite(Foldername & TempFileName, TempLine, False, FILEENCODETYPE.SHIFTJIS) = False Then Return False
        If CheckFile(Foldername & TempFileName) = False Then Return False
        ' Each step returns at once on failure, so a later cleanup step does not run and the
        ' temporary file or folder may remain.
        If DeleteFile(Foldername & TempFileName, FILEDELETEMODE.NoMessage) = False Then Return False

        ' Folder creation and removal are checked too, so True means files and folders can both be
        ' created and removed here.
        If CreateFolder(Foldername & TempFolder) = False Then Return False
        If DeleteFolder(Foldername & TempFolder) = False Then Return False

        Return True
    End Function
    ''' <summary>
    ''' フォルダ一覧を取得
    ''' </summary>
    ''' <param name="ParentFolder">親フォルダ(フルパス)</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function GetFolderList(ByVal ParentFolder As String) As String()
        ' Starts as an empty array, which is also the result when ParentFolder does not exist.
        Dim ret As String() = {}
        Dim tempWord As String = ""
        Dim index As Integer = 0

        '指定フォルダの存在確認
        If CheckFolder(ParentFolder) = True Then
            '指定フォルダあり
            index = 1

            ' GetDirectories returns full paths of the immediate subfolders only; errors from the
            ' listing, such as denied access, are not caught here.
            For Each tempWord In My.Computer.FileSystem.GetDirectories(ParentFolder)
                ReDim Preserve ret(index - 1)
                ret(index - 1) = tempWord
                index += 1
            Next
        End If

        Return ret
    End Function

    ''' <summary>
    ''' ファイル一覧を取得
    ''' </summary>
    ''' <param name="ParentFolder">親フォルダ(フルパス)</param>
    ''' <param name="FileExt">拡張子</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function GetFileList(ByVal ParentFolder As String, ByVal FileExt As String) As String()
        ' Unlike GetFolderList, a missing folder or any other error returns Nothing, while no
        ' matches returns an empty array, so callers must handle both.
        Dim ret As String() = {}
        Dim tempWord As String = ""
        Dim index As Integer = 0

        Try
            index = 1

            ' FileExt is used as a wildcard pattern (for example "*.txt"), and only the top folder
            ' is searched; results are full paths.
            For Each tempWord In My.Computer.FileSystem.GetFiles(ParentFolder, FileIO.SearchOption.SearchTopLevelOnly, FileExt)
                ReDim Preserve ret(index - 1)
                ret(index - 1) = tempWord
                index += 1
            Next

            Return ret
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' ファイルの文字コードを判別する
    ''' </summary>
    ''' <param name="Filename">対象ファイル</param>
    ''' <returns>文字コード( エラーの場合 Nothing )</returns>
    ''' <remarks></remarks>
    Public Function CheckFileCode(ByVal Filename As String) As Encoding
        ' Resume Next lets the read failure be detected through Err instead of an exception.
        On Error Resume Next
        Dim checkarr As Byte() = {}

        ' The whole file is loaded, so GetCode sees every byte; very large files cost that much
        ' memory.
        checkarr = My.Computer.FileSystem.ReadAllBytes(Filename)
        If Err.Number <> 0 Then Return Nothing

        ' GetCode itself returns Nothing for data it treats as binary, so Nothing here means
        ' either an unreadable file or a binary one.
        Return GetCode(checkarr)
    End Function

    'ファイル操作、作成、削除
    ''' <summary>
    ''' フォルダ作成
    ''' </summary>
    ''' <param name="Folder">フォルダ名(フルパス)</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function CreateFolder(ByVal Folder As String) As Boolean
        mstrErrorMessage = ""

        Try
            ' An existing folder is reported as success without changes.
            If CheckFolder(Folder) = True Then
                Return True
            End If

            ' CreateDirectory also creates any missing parent folders in the path.
            My.Computer.FileSystem.CreateDirectory(Folder)

            If CheckFolder(Folder) = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' An empty exception message is replaced with a fixed text so a False result always
            ' leaves some message.
            mstrErrorMessage = ex.Message
            If mstrErrorMessage = "" Then
                mstrErrorMessage = "フォルダの作成で何らかのエラーが発生しました。"
            End If

            Return False
        End Try

    End Function
    ''' <summary>
    ''' ファイルコピー(2)
    ''' </summary>
    ''' <param name="Filename">元ファイル名(ファイル名.拡張子)</param>
    ''' <param name="NewFilename">作成するファイル名(ファイル名(.拡張子))</param>
    ''' <param name="BasePath">作成元フォルダ(末尾に"\"なし)</param>
    ''' <param name="OverWriteFlg">上書き指定</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function CopyFile2(ByVal Filename As String, ByVal NewFilename As String, _
                                           ByVal BasePath As String, ByVal OverWriteFlg As Boolean) As Boolean
        On Error Resume Next

        ' Source and target share BasePath, so this makes a renamed copy inside the same folder,
        ' e.g. "a.txt" to "a_bak.txt".
        Dim orgname As String = BasePath & "\" & Filename
        Dim newname As String = BasePath & "\" & NewFilename

        ' With overwrite off and the target present, CopyFile throws; Resume Next turns that into
        ' a non-zero Err.Number.
        My.Computer.FileSystem.CopyFile(orgname, newname, OverWriteFlg)

        ' Both the error state and the target's existence must agree before True is returned.
        If Err.Number = 0 And CheckFile(newname) = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' ANSI entry point, so the strings are marshalled as ANSI and names outside the current code
    ''' page may not survive.
    ''' </summary>
    Private Declare Function MoveFileEx Lib "kernel32" Alias "MoveFileExA" _
        (ByVal lpExistingFileName As String, _
         ByVal lpNewFileName As String, _
         ByVal dwFlags As Integer) As Integer

    ''' <summary>
    ''' Only MOVEFILE_DELAY_UNTIL_REBOOT is used in this class; the other flags are declared
    ''' alongside it.
    ''' </summary>
    Private Const MOVEFILE_COPY_ALLOWED As Integer = &H2 '別ボリュームへの移動時はコピー
    Private Const MOVEFILE_DELAY_UNTIL_REBOOT As Integer = &H4 '再起動時削除
    Private Const MOVEFILE_REPLACE_EXISTING As Integer = &H1 '上書き

    ''' <summary>
    ''' ファイル再起動時削除
    ''' </summary>
    ''' <param name="Filename">削除ファイル情報</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function DeleteFileForReboot(ByVal Filename As String) As Boolean
        On Error Resume Next

        Dim ret As Integer = 0
        Dim ret2 As Boolean

        Dim chken As Integer = 0
        ' Any name containing ":\" is refused, so only names without a drive-rooted path reach the
        ' scheduling call below.
        chken = InStr(1, Filename, ":\")
        If chken <> 0 Then
            '指定文字列にドライブ文字がある場合
            Return False
        End If

        '指定文字列にドライブの指定がない場合
        If CheckFile(Filename) = False Then
            Return False
        End If

        Dim newname As String = Nothing
        ' A Nothing target with the delay flag asks Windows to delete the file at the next restart
        ' instead of moving it; a non-zero return means the request was recorded.
        ret = MoveFileEx(Filename, newname, MOVEFILE_DELAY_UNTIL_REBOOT)

        If ret <> 0 Then
            ret2 = True
        Else
            ret2 = False
        End If

        Return ret2
    End Function

    ''' <summary>
    ''' Selects which version field GetFileVersionInfo returns.
    ''' </summary>
    Public Enum GFVIII
        FileVersion = 0           'ファイルのバージョン (例 "1.0.0")
        CompanyName = 1           '登録されている会社
    End Enum

    ''' <summary>
    ''' ファイルの情報を取得
    ''' </summary>
    ''' <param name="FileName">対象ファイル(ファイルパス)</param>
    ''' <param name="InfoIndex">GFVIIIによる設定必須</param>
    ''' <returns>指定情報(エラー = "")</returns>
    ''' <remarks></remarks>
    Public Function GetFileVersionInfo(ByVal FileName As String, ByVal InfoIndex As GFVIII) As Object
        ' Any failure, such as a missing file, jumps to L0 and returns an empty string.
        On Error GoTo L0

        Dim newinfo As System.Diagnostics.FileVersionInfo = _
            System.Diagnostics.FileVersionInfo.GetVersionInfo(FileName)

        ' Results are strings returned as Object; an unlisted InfoIndex also gives "".
        Select Case InfoIndex
            Case GFVIII.FileVersion   'ファイルバージョン
                Return newinfo.FileVersion
            Case GFVIII.CompanyName 'アプリケーションの作成社
                Return newinfo.CompanyName
            Case Else
                Return ""
        End Select

L0:
        Return ""
    End Function

    '●DeleteFileモードの種類
    Public Enum FILEDELETEMODE
        ''' <summary>
        ''' DeleteFile treats values outside these three like SendToRecycleBin.
        ''' </summary>
        DeletePermanently = 0   '完全にファイルを消去
        SendToRecycleBin = 1    'ファイルをゴミ箱に移動
        NoMessage = 2           'ダイアログボックスを表示せずにファイルを消去
    End Enum

    ''' <summary>
    ''' ファイル削除
    ''' </summary>
    ''' <param name="Filename">削除ファイル情報(フルパス)</param>
    ''' <param name="DeleteMode">削除モード</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function DeleteFile(ByVal Filename As String, ByVal DeleteMode As FILEDELETEMODE) As Boolean
        ' index counts existence checks; RTN becomes True only after a delete call returns without
        ' throwing.
        Dim index As Integer = 0
        Dim RTN As Boolean = False

        Try
            mstrErrorMessage = ""
            index = 0

            ' The existence check repeats up to ten times (index 0 to 9) with no wait between
            ' tries; a file never found gives False with an empty ErrorMessage.
            Do
                If CheckFile(Filename) = True Then
                    Select Case DeleteMode
                        Case FILEDELETEMODE.DeletePermanently   'ファイルを消去
                            ' OnlyErrorDialogs means the shell may still show a dialog if the
                            ' delete fails.
                            My.Computer.FileSystem.DeleteFile(Filename, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                        Case FILEDELETEMODE.SendToRecycleBin    'ファイルをゴミ箱に移動
                            My.Computer.FileSystem.DeleteFile(Filename, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                        Case FILEDELETEMODE.NoMessage   'ダイアログなしで削除
                            ' Clearing attributes first lets Kill remove a read-only file without
                            ' any dialog.
                            SetAttr(Filename, FileAttribute.Normal) '読み取り専用属性を取り除く
                            Kill(Filename)
                            If Err.Number <> 0 Then Exit Function
                        Case Else   'それ以外のときはファイルをごみ箱に移動
                            My.Computer.FileSystem.DeleteFile(Filename, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                    End Select

                    RTN = True  '成功を返すフラグ

                    Exit Do
                End If

                index += 1

            Loop While index <= 9

            Return RTN

        Catch ex As Exception
            ' Exceptions from any delete mode land here with their message; ErrorNo is not
            ' changed.
            mstrErrorMessage = ex.Message
            Return False
        End Try

    End Function

    'フォルダ存在確認
    ''' <summary>
    ''' フォルダ存在チェック
    ''' </summary>
    ''' <param name="Folder">存在を確認するフォルダ(フルパス)</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function CheckFolder(ByVal Folder As String) As Boolean
        ' Plain existence wrapper used by most other methods for checks before and after an
        ' operation; an empty or malformed path gives False.
        On Error Resume Next
        '指定されたフォルダの存在を確認する

        If My.Computer.FileSystem.DirectoryExists(Folder) Then
            Return True
        Else
            Return False
        End If
    End Function

    'フォルダを削除(フォルダ内のファイルを問わずすべて)
    ''' <summary>
    ''' フォルダ削除
    ''' </summary>
    ''' <param name="Folder">指定したフォルダ(フルパス)の中身をすべて削除し、削除後存在が確認出来なければTrue</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function DeleteFolder(ByVal Folder As String) As Boolean
        Try
            mstrErrorMessage = ""

            ' A missing folder is treated as a failure here, unlike CreateFolder, which treats an
            ' existing one as success.
            If CheckFolder(Folder) = False Then
                mstrErrorMessage = "指定フォルダが見つかりません。"
                Return False
            End If

            ' DeleteAllContents removes every file and subfolder beneath Folder, not just an empty
            ' folder.
            My.Computer.FileSystem.DeleteDirectory(Folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
            ' Lets pending window messages run before the folder is checked again.
            System.Windows.Forms.Application.DoEvents()

            'R495 フォルダの削除チェックが不足している
            If CheckFolder(Folder) = True Then Return False
            Return True

        Catch ex As Exception
            mstrErrorMessage = ex.Message
            Return False
        End Try
    End Function

    'ファイルをコピー
    ''' <summary>
    ''' ファイルコピー
    ''' </summary>
    ''' <param name="FileName">コピーファイル名(.拡張子)</param>
    ''' <param name="BasePath">コピー元フォルダ</param>
    ''' <param name="CopyPath">コピー先フォルダ</param>
    ''' <param name="OverWriteFlg">上書きフラグ(指定しない場合 既に同一ファイルが存在する場合エラー)</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function CopyFile(ByVal FileName As String, ByVal BasePath As String, ByVal CopyPath As String, ByVal OverWriteFlg As Boolean) As Boolean
        On Error Resume Next

        ' The same file name is used on both sides; only the folder changes. For example, "a.txt",
        ' "C:\In", "C:\Out" copies C:\In\a.txt to C:\Out\a.txt.
        Dim orgname As String = BasePath & "\" & FileName
        Dim newname As String = CopyPath & "\" & FileName

        My.Computer.FileSystem.CopyFile(orgname, newname, OverWriteFlg)

        ' A copy counts as done only if no error was raised and the target exists.
        If Err.Number = 0 And CheckFile(newname) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    'テキストファイル書き込み
    ''' <summary>
    ''' テキスト書込
    ''' </summary>
    ''' <param name="Filename">書込ファイル名(ファイルパス)</param>
    ''' <param name="NewText">書込文字列</param>
    ''' <param name="IsAppendMode">False の場合 新規書込　True の場合 末尾に追記</param>
    ''' <param name="EncodeType">文字コードの種類</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function TextFileWrite(ByVal Filename As String, ByVal NewText As String, ByVal IsAppendMode As Boolean, ByVal EncodeType As FILEENCODETYPE) As Boolean
        Try
            mstrErrorMessage = ""
            ' Both error fields are reset here, so ErrorNo stays zero for failures other than the
            ' two specific exceptions.
            mintErrorNo = CType(0, ERRORINDEX)

            'ファイルへの書込
            My.Computer.FileSystem.WriteAllText(Filename, NewText, IsAppendMode, Encoding.GetEncoding(CInt(EncodeType)))

            Return True
        Catch aex As ArgumentException
            ' Caught before the general handler so a bad path argument gets its own error number.
            mstrErrorMessage = aex.Message
            mintErrorNo = ERRORINDEX.FILENOTSTRING
            Return False
        Catch plex As PathTooLongException
            mstrErrorMessage = plex.Message
            mintErrorNo = ERRORINDEX.FILELONGLENGTH
            Return False
        Catch ex As Exception
            ' Other failures, such as denied access, set only the message.
            mstrErrorMessage = ex.Message
            Return False
        End Try
    End Function

    '文字コードの種類(数値はコードページと同じにしました)
    Public Enum FILEENCODETYPE
        '* Encoding名 ( 符号化方式 ) => コードページ
        SHIFTJIS = 932 'Shift JIS( シフトJIS )・・・・半角／全角かな、(第一、第二水準)漢字
        ''' <summary>
        ''' Each value equals a Windows code page number, so it converts directly to an Encoding in
        ''' TextFileWrite, TextFileReadAll and GetCode.
        ''' </summary>
        UTF16 = 1200 'Unicode( UTF-16 )
        ASCII = 20127 'US-ASCII( ASCII )・・・英数字記号のみ（全角非対応）
        JIS = 50220 '7bit JIS( ISO-2022-JP )・・・JIS X 0201（半角カナを含む）・JIS X 0208（漢字を含む）
        EUC = 51932 'EUC-JP( euc-jp )・・・・・Linuxなどで使われるコード
        UTF8 = 65001 'UTF-8 ( utf-8 ) 　現在使われているUnicodeの一般的な仕様。ほぼWeb標準
    End Enum

    ''' <summary>
    ''' ファイルのテキストを全て取得
    ''' </summary>
    ''' <param name="Filename">取得ファイル情報(フルパス)</param>
    ''' <param name="EncodeType">文字型指定</param>
    ''' <returns>処理結果(エラー = "")</returns>
    ''' <remarks></remarks>
    Public Function TextFileReadAll(ByVal Filename As String, ByVal EncodeType As FILEENCODETYPE) As String
        ' Resume Next makes a read failure fall through to returning the empty retstr.
        On Error Resume Next

        Dim retstr As String = ""

        'ファイル存在チェック
        If My.Computer.FileSystem.FileExists(Filename) = False Then Return ""

        retstr = My.Computer.FileSystem.ReadAllText(Filename, Encoding.GetEncoding(CInt(EncodeType)))

        Return retstr
    End Function

    ''' <summary>
    ''' ファイル名変更
    ''' </summary>
    ''' <param name="OrgName">元ファイル名</param>
    ''' <param name="NewName">変更後ファイル名</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function Rename(ByVal OrgName As String, ByVal NewName As String) As Boolean
        On Error Resume Next
        Dim orgfile As String = ""
        Dim newfile As String = ""

        '指定ファイルの存在確認
        If CheckFile(OrgName) = False Then Return False
        ' An empty new name is refused before any file information is read.
        If Len(NewName) = 0 Then Return False

        ' Only the folder of OrgName and the name part of NewName are used, so any directory in
        ' NewName is ignored; "C:\D\a.txt" with "X:\y\b.txt" renames to C:\D\b.txt.
        orgfile = CStr(GetFileInfo(OrgName, GFIII.FolderName))
        newfile = CStr(GetFileInfo(NewName, GFIII.Name))

        If orgfile = "" Then Return False
        ' Refuses to rename over an existing file in the same folder.
        If CheckFile(orgfile & "\" & newfile) = True Then Return False

        My.Computer.FileSystem.RenameFile(OrgName, newfile)

        ' True needs the new name present and the old name gone.
        If CheckFile(orgfile & "\" & newfile) = True Then
            If CheckFile(OrgName) = False Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' フォルダの各情報を取得
    ''' </summary>
    ''' <param name="FolderName">フォルダ名(フルパス)</param>
    ''' <param name="InfoIndex">GFIIIによる設定必須</param>
    ''' <returns>指定情報(エラー = Nothing)</returns>
    ''' <remarks></remarks>
    Public Function GetFolderInfo(ByVal FolderName As String, ByVal InfoIndex As GFIII) As Object
        On Error Resume Next
        Dim dinfo As DirectoryInfo = Nothing

        ' An empty name returns Nothing before any lookup.
        If FolderName = "" Then Return Nothing

        dinfo = My.Computer.FileSystem.GetDirectoryInfo(FolderName)

        ' GFIII.Length has no case here and falls to Case Else, so folder size is never returned.
        Select Case InfoIndex
            Case GFIII.LastWriteTime
                Return dinfo.LastWriteTime
            Case GFIII.Name
                Return dinfo.Name
            Case GFIII.Attributes
                Return dinfo.Attributes
            Case GFIII.FolderName
                ' A root folder has no parent, so FolderName then gives Nothing.
                If dinfo.Parent Is Nothing Then
                    Return Nothing
                Else
                    Return dinfo.Parent.FullName
                End If
            Case Else
                Return Nothing
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Shared by GetFileInfo and GetFolderInfo; Length is meaningful only for files.
    ''' </summary>
    Public Enum GFIII       'Get FileInfo Index
        LastWriteTime = 0       '最終更新(変更)日時
        Length = 1              'ファイルサイズ
        FolderName = 2          'フォルダ名
        Name = 3                'ファイル名(.拡張子)
        Attributes = 4          '属性
    End Enum

    ''' <summary>
    ''' ファイルの各情報を取得
    ''' </summary>
    ''' <param name="FileName">ファイル名(フルパス)</param>
    ''' <param name="InfoIndex">GFIIIによる設定必須</param>
    ''' <returns>指定情報(エラー = Nothing)</returns>
    ''' <remarks></remarks>
    Public Function GetFileInfo(ByVal FileName As String, ByVal InfoIndex As GFIII) As Object
        On Error Resume Next
        ' FileInfo can be built for a path that does not exist; then reading some of its values
        ' fails instead of the constructor.
        Dim pinfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(FileName)

        Select Case InfoIndex
            Case GFIII.LastWriteTime
                Return pinfo.LastWriteTime
            Case GFIII.Length
                ' Length is the size in bytes as a Long, not in megabytes.
                Return pinfo.Length
            Case GFIII.FolderName
                ' DirectoryName is the full path of the containing folder; Rename relies on this.
                Return pinfo.DirectoryName
            Case GFIII.Name
                Return pinfo.Name
            Case GFIII.Attributes
                Return pinfo.Attributes
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' ファイル存在チェック
    ''' </summary>
    ''' <param name="Filename">存在を確認するファイル(フルパス)</param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Public Function CheckFile(ByVal Filename As String) As Boolean
        On Error Resume Next
        '指定されたファイルの存在を確認する

        If My.Computer.FileSystem.FileExists(Filename) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ドライブの空き容量を取得する
    ''' </summary>
    ''' <param name="DriveName">ドライブ文字( 例 "D", "F", "f:" のどれでも可 )</param>
    ''' <returns>指定ドライブの空き容量(MB)</returns>
    ''' <remarks></remarks>
    Public Function GetDriveFreeSpace(ByVal DriveName As String) As Integer
        On Error Resume Next

        Dim drive As DriveInfo
        Dim space As Integer = 0
        Dim drvName As String = ""

        drvName = DriveName
        '1文字以外ならば、1文字目を取得
        If 1 <> Len(drvName) Then drvName = Left(drvName, 1)

        drive = My.Computer.FileSystem.GetDriveInfo(drvName)
        ' TotalFreeSpace is in bytes; dividing by 1024 twice gives megabytes and CInt rounds, e.g.
        ' 5,368,709,120 bytes becomes 5120. An unknown drive leaves space at 0.
        space = CInt(drive.TotalFreeSpace / 1024 / 1024)

        Return space
    End Function
    ''' <summary>
    ''' ファイルの文字コードを返す
    ''' </summary>
    ''' <param name="byts">取得コード</param>
    ''' <returns>エラーの際 Nothing</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCode(ByVal byts As Byte()) As Encoding
        ' An empty array skips every loop below and ends at the Shift JIS default.
        Dim length As Integer = byts.Length
        Dim i As Integer

        Dim nulls As Integer = 0
        Dim nullsUnicode As Integer = 0
        ' Counts control bytes 0 to 6, 127 and 255, plus zero bytes that are neither first nor
        ' last and follow a byte of 127 or less, as in UTF-16 text.
        For i = 0 To length - 1
            '印字不可の文字が0x06以下ならnull
            If (byts(i) <= 6 OrElse byts(i) = 127 OrElse byts(i) = 255) Then
                nulls += 1
                If (length - 1 > i AndAlso byts(i) = 0 AndAlso i > 0) AndAlso byts(i - 1) <= 127 Then
                    nullsUnicode += 1
                End If
            End If
        Next

        '１つでもnullがあればUnicodeまたはバイナリ
        If nulls > 0 Then
            ' For example, 41 00 42 00 has a zero at index 1 after 0x41, so nullsUnicode is 1 and
            ' UTF-16 is returned; control bytes without such zeros mean binary and give Nothing.
            If nullsUnicode > 0 Then
                Return Encoding.Unicode
            Else
                Return Nothing 'バイナリファイルの場合は判別しない
            End If
        End If

        ''jis
        For i = 0 To length - 2
            Dim now As Byte = byts(i)
            Dim nextb As Byte = byts(i + 1)
            If now = &H1B Then
                'esc
                If nextb >= 128 Then
                    ' ESC followed by a byte of 128 or more is reported as ASCII rather than JIS.
                    Return Encoding.ASCII
                ElseIf length - 2 > i AndAlso nextb = &H24 AndAlso byts(i + 2) = &H40 Then
                    Return Encoding.GetEncoding(FILEENCODETYPE.JIS) '$@
                ElseIf length - 2 > i AndAlso nextb = &H24 AndAlso byts(i + 2) = &H42 Then
                    Return Encoding.GetEncoding(FILEENCODETYPE.JIS) '$B
                ElseIf length - 5 > i AndAlso nextb = &H26 AndAlso byts(i + 2) = &H40 AndAlso
                    byts(i + 3) = &H1B AndAlso byts(i + 4) = &H24 AndAlso byts(i + 5) = &H42 Then
                    Return Encoding.GetEncoding(FILEENCODETYPE.JIS) '&@ESC$B
                ElseIf length - 3 > i AndAlso nextb = &H24 AndAlso byts(i + 2) = &H28 AndAlso byts(i + 3) = &H44 Then
                    Return Encoding.GetEncoding(FILEENCODETYPE.JIS)
                ElseIf (length - 2 > i AndAlso nextb = &H28) AndAlso (byts(i + 2) = &H42 OrElse byts(i + 2) = &H4A) Then
                    Return Encoding.GetEncoding(FILEENCODETYPE.JIS)
                ElseIf length - 2 > i AndAlso nextb = &H28 AndAlso byts(i + 2) = &H49 Then
                    Return Encoding.GetEncoding(FILEENCODETYPE.JIS)
                End If
            End If
        Next

        Dim sjis_val As Integer = 0
        Dim euc_val As Integer = 0
        Dim utf8_val As Integer = 0

        ''shift jis
        For i = 0 To length - 2
            Dim now As Byte = byts(i)
            Dim nextb As Byte = byts(i + 1)

            If (&H81 <= now AndAlso now <= &H9F) OrElse (&HE0 <= now AndAlso now <= &HFC) Then
                If (&H40 <= nextb AndAlso nextb <= &H7E) OrElse (&H80 <= nextb AndAlso nextb <= &HFC) Then
                    sjis_val += 2
                    i += 1
                    Continue For
                End If
            End If
        Next

        ''euc-jp
        For i = 0 To length - 2
            Dim now As Byte = byts(i)
            Dim nextb As Byte = byts(i + 1)

            ' AndAlso binds tighter than OrElse, so this is either two bytes in A1 to FE, or 8E
            ' followed by A1 to DF; each scores 2.
            If (&HA1 <= now AndAlso now <= &HFE) AndAlso (&HA1 <= nextb AndAlso nextb <= &HFE) OrElse
                (now = &H8E AndAlso (&HA1 <= nextb AndAlso nextb <= &HDF)) Then

                euc_val += 2
                i += 1
                Continue For

            ElseIf length - 2 > i AndAlso now = &H8F AndAlso (&HA1 <= nextb AndAlso nextb <= &HFE) AndAlso
                        (&HA1 <= byts(i + 2) AndAlso byts(i + 2) <= &HFE) Then

                euc_val += 3
                i += 2
                Continue For
            End If
        Next

        ''utf-8
        For i = 0 To length - 2
            Dim now As Byte = byts(i)
            Dim nextb As Byte = byts(i + 1)

            If (&HC0 <= now AndAlso now <= &HDF) AndAlso (&H80 <= nextb AndAlso nextb <= &HBF) Then
                utf8_val += 2
                i += 1
                Continue For
            ElseIf length - 2 > i AndAlso
                    (&HE0 <= now AndAlso now <= &HEF) AndAlso (&H80 <= nextb AndAlso nextb <= &HBF) AndAlso
                    (&H80 <= byts(i + 2) AndAlso byts(i + 2) <= &HBF) Then
                utf8_val += 3
                i += 2
                Continue For
            End If
        Next

        ' A strict maximum wins. For UTF-8 "E3 81 82", Shift JIS scores 2 (E3 81 looks like a
        ' pair), EUC 0 and UTF-8 3, so UTF-8 is returned.
        If euc_val > sjis_val AndAlso euc_val > utf8_val Then
            Return Encoding.GetEncoding(FILEENCODETYPE.EUC)
        ElseIf sjis_val > euc_val AndAlso sjis_val > utf8_val Then
            Return Encoding.GetEncoding(FILEENCODETYPE.SHIFTJIS)
        ElseIf utf8_val > euc_val AndAlso utf8_val > sjis_val Then
            Return Encoding.UTF8 'utf8
        End If

        ' Ties and all-zero scores, such as plain ASCII text, fall back to Shift JIS.
        Return Encoding.GetEncoding(FILEENCODETYPE.SHIFTJIS) 'sjis
    End Function

End Class
