' Runs the settings dialog. On load it fills the controls from shared state: psttMainConfig,
' pstrActiveAccount and the SWAP registry value. A four-node tree chooses which of four stacked
' panels is visible. OK checks the error-log folder, writes each option to the registry under
' REGKEY_CONF and to psttMainConfig, updates the Startup shortcut and may rebuild the address-book
' file. Cancel, and the window's close box, only recompute Result. Both buttons hide the form
' rather than close it, and leave Result and CloseFlg set; PanelResize lays out each panel
' whenever it is resized.
Imports System

Public Class SetupWin
    ''' <summary>
    ''' Win32 call that fills lpRect with the screen coordinates of the window whose handle is
    ''' passed; ShowCenter uses it to read the bounds of ParentHandle.
    ''' </summary>
    Private Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer

    ''' <summary>
    ''' Window that ShowCenter centers the dialog on; 0 makes it use the screen's working area
    ''' instead.
    ''' </summary>
    Public ParentHandle As Integer = 0
    ''' <summary>
    ''' Set by both buttons to whether GetGoogleAccount returned a non-empty account, not to which
    ''' button was pressed.
    ''' </summary>
    Public Result As Boolean = False
    ''' <summary>
    ''' Records which button ended the dialog: -1 until one runs, 0 after OK, and 1 after Cancel or
    ''' the close box.
    ''' </summary>
    Public CloseFlg As Integer = -1

    Private mfrmParentForm As Form = Nothing        ' 親のフォームハンドルを保存しておく変数

    ''' <summary>
    ''' Set True at the end of either button handler. Until then FormClosing cancels every close and
    ''' routes it through CancelKey_Click. Nothing in this class sets it back to False.
    ''' </summary>
    Private mbolClickButtonFlg As Boolean = False   ' ボタンがクリックされたかを示すフラグ

    ''' <summary>
    ''' Field order Left, Top, Right, Bottom matches the Win32 RECT layout that GetWindowRect writes
    ''' into.
    ''' </summary>
    Private Structure RECT
        Dim Left, Top, Right, Bottom As Integer
    End Structure

    Private Const GWL_HWNDPARENT As Short = (-8)

    ''' <summary>
    ''' Keys given to the four tree nodes in SetupWin_Load. SetupTree_AfterSelect maps them to
    ''' Panel1 to Panel4, and OkKey_Click and HelpKey_Click look nodes up by them.
    ''' </summary>
    Private Const TREEKEY_GOOGLEACCOUNT As String = "TREEKEY_GOOGLEACCOUNT"
    Private Const TREEKEY_VIEWITEMLIST As String = "TREEKEY_VIEWITEMLIST"
    Private Const TREEKEY_RUNOPT As String = "TREEKEY_RUNOPT"
    Private Const TREEKEY_DEBUG As String = "TREEKEY_DEBUG"

    '==============================================================================
    '　機能：フォームを閉じる際の処理
    '　引数：sender As System.Object ,e As System.Windows.Forms.FormClosingEventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub SetupWin_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The selected node's index is saved first, so the next SetupWin_Load reopens the same
        ' page. Indices follow the order in which the nodes are added: Google account 0, run
        ' options 1, view items 2, other 3.
        With pclsREG
            .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = REGKEY_CONF
            .SetValue("SWAP", SetupTree.SelectedNode.Index)
        End With

        ' ボタンがクリックされていなければ(×ボタンで閉じられた時は)
        If mbolClickButtonFlg = False Then ' ただ、閉じられたら困るので、キャンセルお 
            ' Cancelling keeps the form alive so it can be shown again. CancelKey_Click then hides
            ' it and sets CloseFlg to 1 and the button flag, so a later close is let through.
            e.Cancel = True                ' 渡してあげないと!
            CancelKey_Click(sender, New System.EventArgs)
        End If
    End Sub

    '==============================================================================
    '　機能：キャンセルボタンクリック時の処理
    '　引数：sender As System.Object ,e As System.EventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub CancelKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelKey.Click
        ' Result reflects only whether an account is registered, so cancelling after a successful
        ' sign-in still reports True.
        If "" <> GetGoogleAccount() Then
            Result = True
        Else
            Result = False
        End If
        '========================================================
        'ユーザーがキャンセルしても、その旨を表すメッセージを表示する
        '========================================================
        Me.Hide() ' これを呼ばないと非表示にならないっぽい、hide してから msgbox
        Dim strMsg As String = ""
        ' The summary message appears only while pbolShowSetupFlg is set, and the flag is cleared
        ' right after, so it is shown at most once per raise of the flag. The wording depends on
        ' Result and on English mode.
        If pbolShowSetupFlg Then
            If Result Then
                strMsg = ""
                If psttMainConfig.EnglishModeOpt Then
                    strMsg &= "Access to google contacts succeeded."
                    strMsg &= vbCrLf
                    strMsg &= pstrMyName & " will stay resident at task tray when you boot windows."
                    strMsg &= vbCrLf
                Else
                    strMsg &= "　Googleアカウントへのアクセス許可は正常に行えました。"
                    strMsg &= vbCrLf
                    strMsg &= "　" & pstrMyName & "は、起動されるとタスクトレーに常駐します。"
                    strMsg &= vbCrLf
                End If
                MsgBox(strMsg, MsgBoxStyle.Information, pstrMyName)
                pbolShowSetupFlg = False
            Else
                strMsg = ""
                If psttMainConfig.EnglishModeOpt Then
                    strMsg &= "Access to google contacts failed."
                    strMsg &= vbCrLf
                    strMsg &= pstrMyName & " will stay resident at task tray when you boot windows."
                    strMsg &= vbCrLf
                    strMsg &= "You can Right-button click the tray icon and show menu, "
                    strMsg &= "Select 'setup' for sign-in again."
                    strMsg &= vbCrLf
                Else
                    strMsg &= "　Googleアカウントへのアクセス許可は正常に行えませんでした。"
                    strMsg &= vbCrLf
                    strMsg &= "　" & pstrMyName & "は、起動されるとタスクトレーに常駐します。"
                    strMsg &= vbCrLf
                    strMsg &= "　常駐アイコンを右クリックするとメニューが表示され、「設定」"
                    strMsg &= "を選択することで、設定ダイアログを表示できます。"
                    strMsg &= vbCrLf
                End If
                MsgBox(strMsg, MsgBoxStyle.Information, pstrMyName)
                pbolShowSetupFlg = False
            End If
        End If
        ' 1 marks a cancel, and OkKey_Click sets 0 at the same point. Setting the button flag lets
        ' the next FormClosing proceed instead of being cancelled again.
        CloseFlg = 1
        mbolClickButtonFlg = True
    End Sub

    '==============================================================================
    '　機能：ＯＫボタンクリック時の処理
    '　引数：sender As System.Object ,e As System.EventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub OkKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkKey.Click
        Dim strHold As String = ""

        Dim bolUpdate As Boolean = False
        Dim strErrLog As String ' エラーログフォルダ
        ' The log folder is checked only when logging is ticked. Each failure shows a message,
        ' switches the tree to the Other page so the field is visible, focuses it and leaves
        ' before any setting is written.
        If InfoErrorLogOpt.CheckState = CheckState.Checked Then
            strErrLog = InfoErrorLogFolder.Text
            ' An empty folder is rejected only with logging on; with logging off, any text, even
            ' none, is saved as is.
            If strErrLog = "" Then
                MsgBox("" & _
                    "　" & "エラーログの出力先が指定されていません。" & vbCrLf _
                    , MsgBoxStyle.Critical, pstrMyName)
                SetupTree.SelectedNode = SetupTree.Nodes(TREEKEY_DEBUG)
                InfoErrorLogFolder.Focus()
                Exit Sub
            End If
            ' A missing folder is created, and the handler stops only if creation fails.
            ' CheckFileIO then confirms that files can be written there, whether the folder is new
            ' or already existed.
            If pclsFS.CheckFolder(strErrLog) = False Then
                If pclsFS.CreateFolder(strErrLog) = False Then
                    MsgBox("" & _
                        "　" & "エラーログの出力先に指定されたフォルダが作成できません。" & vbCrLf _
                        , MsgBoxStyle.Critical, pstrMyName)
                    SetupTree.SelectedNode = SetupTree.Nodes(TREEKEY_DEBUG)
                    InfoErrorLogFolder.Focus()
                    Exit Sub
                End If
            End If
            If pclsFS.CheckFileIO(strErrLog) = False Then
                MsgBox("" & _
                    "　" & "エラーログの出力先に指定されたフォルダはファイルの作成ができません。" & vbCrLf _
                    & "　" & "フォルダへのアクセス権がない可能性があります。" & vbCrLf _
                    & "　" & "別のフォルダに変更してください。" _
                    , MsgBoxStyle.Critical, pstrMyName)
                SetupTree.SelectedNode = SetupTree.Nodes(TREEKEY_DEBUG)
                InfoErrorLogFolder.Focus()
                Exit Sub
            End If
        End If

        ' The seven combo indices are joined with commas in ViewItemList1 to ViewItemList7 order,
        ' for example "0,1,4,0,0,7,0". SetupWin_Load splits this string back by position, so the
        ' order must match on both sides.
        strHold &= ViewItemList1.SelectedIndex & ","
        strHold &= ViewItemList2.SelectedIndex & ","
        strHold &= ViewItemList3.SelectedIndex & ","
        strHold &= ViewItemList4.SelectedIndex & ","
        strHold &= ViewItemList5.SelectedIndex & ","
        strHold &= ViewItemList6.SelectedIndex & ","
        strHold &= ViewItemList7.SelectedIndex
        ' Each option is written to the registry and to psttMainConfig together, so the running
        ' program sees the new values without rereading the registry.
        With pclsREG
            .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = REGKEY_CONF
            .SetValue("ViewItemOpt", strHold)
            ' The comparison is made before the assignment below overwrites the old value.
            ' bolUpdate later decides whether to offer rebuilding the address-book file.
            If psttMainConfig.ViewItemOpt <> strHold Then
                bolUpdate = True

            End If
            psttMainConfig.ViewItemOpt = strHold
            ' CheckState converts to Integer as Unchecked 0, Checked 1 and Indeterminate 2.
            ' SetupWin_Load casts these integers straight back to CheckState.
            .SetValue("TKRunSyncOpt", CType( _
                TKRunSyncOpt.CheckState, Integer))
            psttMainConfig.TKRunSyncOpt = CType( _
                TKRunSyncOpt.CheckState, Integer)
            .SetValue("GoogleSyncOpt", CType( _
                GoogleSyncOpt.CheckState, Integer))
            psttMainConfig.GoogleSyncOpt = CType( _
                GoogleSyncOpt.CheckState, Integer)
            ' Only an exact 1 (Checked) counts as on. When on, an interval under 10 minutes is
            ' raised to 10 before saving, so 5 is stored as 10. When off, the stored interval is
            ' removed and the config holds 0.
            If psttMainConfig.GoogleSyncOpt = 1 Then
                If GoogleSyncTimeOpt.Value < 10 Then
                    GoogleSyncTimeOpt.Value = 10
                End If
                .SetValue("GoogleSyncTimeOpt", _
                    Convert.ToInt32(GoogleSyncTimeOpt.Value))
                psttMainConfig.GoogleSyncTimeOpt = _
                    Convert.ToInt32(GoogleSyncTimeOpt.Value)
            Else
                .DeleteKey("GoogleSyncTimeOpt")
                psttMainConfig.GoogleSyncTimeOpt = 0
            End If
            .SetValue("StartUpOpt", CType( _
                StartUpOpt.CheckState, Integer))
            psttMainConfig.StartUpOpt = CType( _
                StartUpOpt.CheckState, Integer)
            ' With auto start off, the sync-at-start value is removed and zeroed. With it on, the
            ' registry keeps StartUpSyncOpt only while it is checked, but the config still
            ' receives its integer state.
            If CType(StartUpOpt.CheckState, Integer) = 0 Then
                .DeleteKey("StartUpSyncOpt")
                psttMainConfig.StartUpSyncOpt = 0
            Else
                If StartUpSyncOpt.CheckState = CheckState.Checked Then
                    .SetValue("StartUpSyncOpt", _
                        CType(StartUpSyncOpt.CheckState, Integer))
                Else
                    .DeleteKey("StartUpSyncOpt")
                End If
                psttMainConfig.StartUpSyncOpt = _
                    CType(StartUpSyncOpt.CheckState, Integer)
            End If
            ' Boolean options are written to the registry as Boolean values, unlike the CheckState
            ' integers above.
            If GroupSortOpt.CheckState = CheckState.Checked Then
                psttMainConfig.GroupSortOpt = True
            Else
                psttMainConfig.GroupSortOpt = False
            End If
            .SetValue("GroupSortOpt", psttMainConfig.GroupSortOpt)
            If InfoErrorLogOpt.CheckState = CheckState.Checked Then
                psttMainConfig.InfoErrorLogOpt = True
            Else
                psttMainConfig.InfoErrorLogOpt = False
            End If
            .SetValue("InfoErrorLogOpt", psttMainConfig.InfoErrorLogOpt)
            If HttpLogOpt.CheckState = CheckState.Checked Then
                psttMainConfig.HttpLogOpt = True
            Else
                psttMainConfig.HttpLogOpt = False
            End If
            .SetValue("HttpLogOpt", psttMainConfig.HttpLogOpt)
            ' The folder is stored even with logging off, so it is still there when logging is
            ' next turned on.
            psttMainConfig.InfoErrorLogFolder = InfoErrorLogFolder.Text
            ' Registry value names are case-insensitive on Windows, so this casing does not create
            ' a separate value.
            .SetValue("InfoErrorLogFOlder", psttMainConfig.InfoErrorLogFolder)
            ' This is set even when logging is off. For example, folder "C:\Logs" gives
            ' "C:\Logs\raltelio.err", and an empty folder gives "\raltelio.err".
            pstrErrorLogFilename = psttMainConfig.InfoErrorLogFolder & "\raltelio.err"
            ' pstrMyName switches with the language here, so the messages later in this handler
            ' already use the new name and language.
            If EnglishModeOpt.CheckState = CheckState.Checked Then
                psttMainConfig.EnglishModeOpt = True
                pstrMyName = "Hidemaru Address-book synchronizer"
            Else
                psttMainConfig.EnglishModeOpt = False
                pstrMyName = "秀丸アドレス帳シンクロナイザ"
            End If
            .SetValue("EnglishModeOpt", psttMainConfig.EnglishModeOpt)
        End With

        ' Same rule as CancelKey_Click: Result is True whenever an account is registered.
        If "" <> GetGoogleAccount() Then
            Result = True
        Else
            Result = False
        End If
        ' Rebuilding is offered only when the view-item string changed and an account exists.
        ' ViewItemOpt has already been saved above, so MakeAddressKey_Click finds no difference
        ' and skips its own save prompt.
        If bolUpdate And Result Then
            Dim strMsg2 As String = ""
            strMsg2 = ""
            If psttMainConfig.EnglishModeOpt Then
                strMsg2 &= "View item updated."
                strMsg2 &= vbCrLf
                strMsg2 &= "Are you OK to updates Address-book file now?"
            Else
                strMsg2 &= "　表示アイテムの設定が変更されています。"
                strMsg2 &= vbCrLf
                strMsg2 &= "　外部アドレス帳用のファイルを更新してもよろしいですか？"
            End If
            If MsgBoxResult.Yes = _
                    MsgBox(strMsg2, _
                        MsgBoxStyle.YesNo Or MsgBoxStyle.Question, pstrMyName) Then
                MakeAddressKey_Click(sender, New System.EventArgs)
            End If
        End If
        ' Runs after the settings are stored, because SetStartupIcon may reset StartUpOpt and
        ' StartUpSyncOpt to 0 in both the registry and the config when the shortcut cannot be
        ' made.
        SetStartupIcon()

        '========================================================
        'ユーザーがやったけど、その旨を表すメッセージを表示する
        '========================================================
        Me.Hide() ' これを呼ばないと非表示にならないっぽい、hide してから msgbox
        ' Same one-shot summary as in CancelKey_Click, again gated by pbolShowSetupFlg and
        ' clearing it afterwards.
        If pbolShowSetupFlg Then
            Dim strMsg As String = ""
            If Result Then
                strMsg = ""
                If psttMainConfig.EnglishModeOpt Then
                    strMsg &= "Google sign-in is succeeded."
                    strMsg &= vbCrLf
                    strMsg &= "　" & pstrMyName & " is staying resident at task tray."
                    strMsg &= vbCrLf
                Else
                    strMsg &= "　Googleアカウントへのアクセス許可は正常に行えました。"
                    strMsg &= vbCrLf
                    strMsg &= "　" & pstrMyName & "は、起動されるとタスクトレーに常駐します。"
                    strMsg &= vbCrLf
                End If
                MsgBox(strMsg, MsgBoxStyle.Information, pstrMyName)
                pbolShowSetupFlg = False
            Else
                strMsg = ""
                If psttMainConfig.EnglishModeOpt Then
                    strMsg &= "　Google sign-in failed."
                    strMsg &= vbCrLf
                    strMsg &= "　" & pstrMyName & " is staying resident at task tray."
                    strMsg &= vbCrLf
                    strMsg &= "Right button click then show menu. Select 'Setup' "
                    strMsg &= "for retry sign-in."
                    strMsg &= vbCrLf
                Else
                    strMsg &= "　Googleアカウントへのアクセス許可は正常に行えませんでした。"
                    strMsg &= vbCrLf
                    strMsg &= "　" & pstrMyName & "は、起動されるとタスクトレーに常駐します。"
                    strMsg &= vbCrLf
                    strMsg &= "　常駐アイコンを右クリックするとメニューが表示され、「設定」"
                    strMsg &= "を選択することで、設定ダイアログを表示できます。"
                    strMsg &= vbCrLf
                End If
                MsgBox(strMsg, MsgBoxStyle.Information, pstrMyName)
                pbolShowSetupFlg = False
            End If
        End If
        ' 0 marks OK; the flag lets the following close pass through FormClosing without being
        ' cancelled.
        CloseFlg = 0
        mbolClickButtonFlg = True

        Exit Sub

    End Sub
    ''' <summary>
    ''' Creates or removes the current user's Startup shortcut to raltelio.exe. The link name comes
    ''' from the executable's file description, and "/s" is passed when sync at start is chosen. The
    ''' created path is saved as StartupPath so that removal finds the link even if the description
    ''' changes later.
    ''' </summary>
    Private Sub SetStartupIcon()
        Dim strStartupLnk As String = ""
        ' The same text is also the .lnk file name that the removal branch rebuilds when no
        ' StartupPath was saved.
        Dim strLinkName As String = pclsSYS.GetMyFileInfo(clsSystem.GMFI.gmfiFileDescription) ' "秀丸シンクロナイザ"
        Dim strTargetPath As String = My.Application.Info.DirectoryPath & "\raltelio.exe"
        Dim strIconPath As String = My.Application.Info.DirectoryPath & "\raltelio.ico"
        Dim strArgument As String = ""
        Dim strMessage As String = ""

        ' Creation is attempted on every OK press while auto start is ticked, not only when the
        ' option changes. The "/s" argument follows the sync-at-start box at that moment.
        If StartUpOpt.CheckState = CheckState.Checked Then
            If StartUpSyncOpt.CheckState = CheckState.Checked Then
                strArgument = "/s"
            End If
            If pclsFS.MakeShortCutMenu(clsFileSystem.MSCMMM.CURRENTUSERS_STARTUP, "", _
                    strLinkName, strTargetPath, _
                    strArgument, strIconPath, True, strStartupLnk) = False Then
                ' リンク作成失敗
                psttMainConfig.StartUpOpt = 0
                ' On failure the auto-start options are zeroed in the config and removed from the
                ' registry, so the saved state matches the missing shortcut. The early exit skips
                ' storing StartupPath.
                psttMainConfig.StartUpSyncOpt = 0
                With pclsREG
                    .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
                    .SubKey = REGKEY_CONF
                    .DeleteKey("StartUpOpt")
                    .DeleteKey("StartUpSyncOpt")
                End With
                strMessage = ""
                strMessage &= "　Windowsのスタートアップへの登録に失敗しました。" & vbCrLf
                MsgBox(strMessage, MsgBoxStyle.Critical, pstrMyName)
                Exit Sub
            End If
            With pclsREG
                .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
                .SubKey = REGKEY_CONF
                .SetValue("StartupPath", strStartupLnk)
            End With
        Else
            ' Removal first tries the path saved at creation, then falls back to the Startup
            ' folder plus the current link name.
            With pclsREG
                .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
                .SubKey = REGKEY_CONF
                .GetValue("StartupPath", "", strStartupLnk)
            End With
            If strStartupLnk = "" Then
                strStartupLnk = pclsSYS.GetSpecialFolder(clsSystem.GSF.Startup, True) & _
                     "\" & strLinkName & ".lnk"
            End If
            If strStartupLnk <> "" Then
                ' DeleteFile runs in NoMessage mode, so success is judged by checking for the file
                ' again. If it is still there, the user is told, StartupPath is kept and
                ' DeleteBadStartupIcon is not reached.
                If pclsFS.CheckFile(strStartupLnk) = True Then
                    pclsFS.DeleteFile(strStartupLnk, clsFileSystem.FILEDELETEMODE.NoMessage)
                    If pclsFS.CheckFile(strStartupLnk) = True Then
                        strMessage = ""
                        strMessage &= "　" & "Windowsのスタートアップにあるショートカットが削除でき" & _
                                "ませんでした。"
                        MsgBox(strMessage, MsgBoxStyle.Critical, _
                            pstrMyName)
                        Exit Sub
                    End If
                    ' StartupPath is removed only after the link is confirmed gone, so a failed
                    ' delete can be retried with the same path next time.
                    With pclsREG
                        .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
                        .SubKey = REGKEY_CONF
                        .DeleteKey("StartupPath")
                    End With
                End If
                ' デフォルトの秀丸アドレス帳シンクロナイザがあったら消しておく
                DeleteBadStartupIcon()
            End If
        End If

    End Sub
    '==============================================================================
    '　機能：スタートアップにある「秀丸アドレス帳シンクロナイサ」
    '     ：という名前のショートカットがあれば削除する
    '　引数：なし
    '  戻値：なし
    '==============================================================================
    Private Sub DeleteBadStartupIcon()
        ' Reached only from the removal branch of SetStartupIcon. It looks for one fixed file name
        ' in the Startup folder, independent of the current file description, and ignores a failed
        ' delete.
        Dim strStartupLnk As String = ""
        ' デフォルトの秀丸アドレス帳シンクロナイザがあったら消しておく
        strStartupLnk = pclsSYS.GetSpecialFolder(clsSystem.GSF.Startup, True) & _
            "\秀丸アドレス帳シンクロナイサ.lnk"
        If pclsFS.CheckFile(strStartupLnk) = True Then
            pclsFS.DeleteFile(strStartupLnk, clsFileSystem.FILEDELETEMODE.NoMessage)
            ' わざわざ消してるのだから失敗を知らせなくてもよろしかろう。。。
        End If
    End Sub

    '==============================================================================
    '　機能：上下左右にComboBox等がちゃんと並ぶ様に、サイズを再設定する
    '　引数：sender As System.Object ,e As System.EventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub PanelResize(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Attached in SetupWin_Load to the Resize event of every Panel on the form, so each panel
        ' lays out its own children when it is sized. The sender's Name picks the layout.
        Dim objHold As System.Windows.Forms.Panel = CType(sender, System.Windows.Forms.Panel)
        With pclsCTL
            Select Case objHold.Name
                Case "Panel1"
                    ' DLablel takes the button caption, and its width plus FORMMARGIN becomes the
                    ' width of both account buttons.
                    DLablel.Text = SetupIDKey.Text ' 文字の幅はボタンやラベル共通
                    SetupIDKey.Width = DLablel.Width + .FORMMARGIN
                    ' Height comes from pclsCTL.BUTTONHEIGHT, the same value SetupWin_Load gives
                    ' the OK, Cancel and Help buttons.
                    SetupIDKey.Height = .BUTTONHEIGHT
                    MakeAddressKey.Width = DLablel.Width + .FORMMARGIN
                    MakeAddressKey.Height = .BUTTONHEIGHT
                    .Move(Label2, 0, 0, -1, -1)
                    ' Controls stack from top to bottom: Label2, the account box at full panel
                    ' width, the two buttons, then RegInfoLabel. Each sits below the previous
                    ' one's bottom plus FORMMARGIN_H.
                    .Move(GoogleAccount, Label2.Left, Label2.Top + _
                            Label2.Height + .FORMMARGIN_H, _
                            Panel1.ClientRectangle.Width, -1)
                    .Move(SetupIDKey, GoogleAccount.Left, GoogleAccount.Top + _
                            GoogleAccount.Height + .FORMMARGIN_H, GoogleAccount.Width, -1)
                    .Move(MakeAddressKey, SetupIDKey.Left, SetupIDKey.Top + _
                            SetupIDKey.Height + .FORMMARGIN_H, SetupIDKey.Width, -1)
                    ' RegInfoLabel gets whatever height remains below MakeAddressKey. For example,
                    ' a panel 250 high with the button's bottom at 120 and a margin of 5 leaves
                    ' 250 - 125 = 125.
                    .Move(RegInfoLabel, GoogleAccount.Left, MakeAddressKey.Top + _
                            MakeAddressKey.Height + .FORMMARGIN_H, GoogleAccount.Width, _
                            Panel1.ClientRectangle.Height - _
                                (MakeAddressKey.Top + _
                                MakeAddressKey.Height + .FORMMARGIN_H))
                    ' The explanatory text is rebuilt on every resize, so it follows pstrMyName
                    ' and the language in effect at that moment.
                    Dim strtemp As String = ""
                    If psttMainConfig.EnglishModeOpt Then
                        strtemp &= "For use " & pstrMyName & vbCrLf
                        strtemp &= "Sign-in your Google account and retrieve permission of access to your contacts."
                        strtemp &= vbCrLf
                        strtemp &= "For further details, Please push Help button."
                    Else
                        strtemp &= "　" & pstrMyName & "を利用するには、Googleアカウント"
                        strtemp &= "にアクセス許可する必要があります。" & vbCrLf
                        strtemp &= "　アクセス許可とは、" & pstrMyName & "がGoogleアカウント"
                        strtemp &= "の連絡先情報にアクセスすることを許可するという事です。" & vbCrLf
                        strtemp &= "　アクセス許可の詳細な方法は、下のヘルプボタンを押して"
                        strtemp &= "表示されるヘルプで確認してください。"
                    End If
                    RegInfoLabel.Text = strtemp
                Case "Panel2"
                    ' Combos start to the right of a label slot measured by ViewItemLabel6's width
                    ' plus FORMMARGIN_H, and fill the rest of the panel width.
                    .Move(ViewItemList1, ViewItemLabel6.Width + .FORMMARGIN_H, 0, _
                        objHold.ClientRectangle.Width - (ViewItemLabel6.Width + .FORMMARGIN_H), -1)
                    ' Each label is centered vertically on its combo. A combo 21 high with a label
                    ' 13 high puts the first label's top at (21 - 13) / 2 = 4, and each later
                    ' label keeps that same offset from its own combo.
                    .Move(ViewItemLabel1, 0, (ViewItemList1.Height - ViewItemLabel1.Height) / 2, -1, -1)
                    .Move(ViewItemList2, ViewItemList1.Left, ViewItemList1.Top + ViewItemList1.Height + .FORMMARGIN_H, ViewItemList1.Width, -1)
                    .Move(ViewItemLabel2, 0, ViewItemList2.Top + (ViewItemLabel1.Top - ViewItemList1.Top), -1, -1)
                    .Move(ViewItemList3, ViewItemList2.Left, ViewItemList2.Top + ViewItemList2.Height + .FORMMARGIN_H, ViewItemList2.Width, -1)
                    .Move(ViewItemLabel3, 0, ViewItemList3.Top + (ViewItemLabel2.Top - ViewItemList2.Top), -1, -1)
                    .Move(ViewItemList4, ViewItemList3.Left, ViewItemList3.Top + ViewItemList3.Height + .FORMMARGIN_H, ViewItemList3.Width, -1)
                    .Move(ViewItemLabel4, 0, ViewItemList4.Top + (ViewItemLabel3.Top - ViewItemList3.Top), -1, -1)
                    .Move(ViewItemList5, ViewItemList4.Left, ViewItemList4.Top + ViewItemList4.Height + .FORMMARGIN_H, ViewItemList4.Width, -1)
                    .Move(ViewItemLabel5, 0, ViewItemList5.Top + (ViewItemLabel4.Top - ViewItemList4.Top), -1, -1)
                    .Move(ViewItemList6, ViewItemList5.Left, ViewItemList5.Top + ViewItemList5.Height + .FORMMARGIN_H, ViewItemList5.Width, -1)
                    .Move(ViewItemLabel6, 0, ViewItemList6.Top + (ViewItemLabel5.Top - ViewItemList5.Top), -1, -1)
                    .Move(ViewItemList7, ViewItemList6.Left, ViewItemList6.Top + ViewItemList6.Height + .FORMMARGIN_H, ViewItemList6.Width, -1)
                    .Move(ViewItemLabel7, 0, ViewItemList7.Top + (ViewItemLabel6.Top - ViewItemList6.Top), -1, -1)
                Case "Panel3"
                    .Move(StartUpOpt, 0, 0, -1, -1)
                    ' StartUpSyncOpt sits indented by FORMMARGIN_W under StartUpOpt; the remaining
                    ' check boxes go back to StartUpOpt's left edge.
                    .Move(StartUpSyncOpt, StartUpOpt.Left + .FORMMARGIN_W, StartUpOpt.Top + StartUpOpt.Height + .FORMMARGIN_H, -1, -1)
                    .Move(TKRunSyncOpt, StartUpOpt.Left, StartUpSyncOpt.Top + StartUpSyncOpt.Height + .FORMMARGIN_H, -1, -1)
                    .Move(GoogleSyncOpt, TKRunSyncOpt.Left, TKRunSyncOpt.Top + TKRunSyncOpt.Height + .FORMMARGIN_H, -1, -1)
                    ' GoogleSyncTimeOpt is placed first, leaving a gap to its left as wide as
                    ' Label4. Label4 is then moved into that gap and centered on the spinner's
                    ' height, and Label5 follows to the right on Label4's row.
                    .Move(GoogleSyncTimeOpt, GoogleSyncOpt.Left + .FORMMARGIN_W + Label4.Width, GoogleSyncOpt.Top + GoogleSyncOpt.Height + .FORMMARGIN_H, -1, -1)
                    .Move(Label4, GoogleSyncTimeOpt.Left - (Label4.Width + .FORMMARGIN_H), (GoogleSyncTimeOpt.Height - Label4.Height) / 2 + GoogleSyncTimeOpt.Top, -1, -1)
                    .Move(Label5, GoogleSyncTimeOpt.Left + GoogleSyncTimeOpt.Width + .FORMMARGIN_H, Label4.Top, -1, -1)
                    .Move(GroupSortOpt, GoogleSyncOpt.Left, GoogleSyncTimeOpt.Top + GoogleSyncTimeOpt.Height + .FORMMARGIN_H, -1, -1)
                Case "Panel4"
                    .Move(InfoErrorLogOpt, 0, 0, -1, -1)
                    .Move(InfoErrorLogLabel, InfoErrorLogOpt.Left + .FORMMARGIN_W, (InfoErrorLogFolder.Height - InfoErrorLogLabel.Height) / 2 + InfoErrorLogOpt.Top + InfoErrorLogOpt.Height + .FORMMARGIN_H, -1, -1)
                    ' The folder box gets the width left after the label, SKey and two margins.
                    ' This places SKey's right edge exactly on the panel's right edge.
                    .Move(InfoErrorLogFolder, InfoErrorLogLabel.Left + InfoErrorLogLabel.Width + .FORMMARGIN_H, InfoErrorLogOpt.Top + InfoErrorLogOpt.Height + .FORMMARGIN_H, objHold.ClientRectangle.Width - (InfoErrorLogLabel.Left + InfoErrorLogLabel.Width + .FORMMARGIN_H + SKey.Width + .FORMMARGIN_H), -1)
                    .Move(SKey, InfoErrorLogFolder.Left + InfoErrorLogFolder.Width + .FORMMARGIN_H, InfoErrorLogFolder.Top, -1, -1)
                    .Move(HttpLogOpt, InfoErrorLogLabel.Left, InfoErrorLogFolder.Top + InfoErrorLogFolder.Height + .FORMMARGIN_H, -1, -1)
                    .Move(EnglishModeOpt, InfoErrorLogOpt.Left, HttpLogOpt.Bottom + .FORMMARGIN, -1, -1)
            End Select
        End With
    End Sub
    '==============================================================================
    '　機能：フォームロード時の処理
    '　引数：sender As System.Object ,e As System.EventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub SetupWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The title is set before layout; the end of this method sets it again along with the
        ' other English captions.
        If psttMainConfig.EnglishModeOpt Then
            Me.Text = pstrMyName & " setup"
        Else
            Me.Text = pstrMyName & "の設定"
        End If
        ' Handlers are attached before any panel is moved, so the panel sizing below raises Resize
        ' and runs PanelResize for each panel.
        For Each objControl As Object In Me.Controls
            If TypeOf objControl Is Panel Then
                AddHandler CType(objControl, Panel).Resize, AddressOf Me.PanelResize
            End If
        Next

        With pclsCTL
            ' 表示倍率を ScaleLabel の幅(既定 60)から求める
            Dim dblSizeParam As Double = 1.0#
            ' For example, a ScaleLabel 90 wide gives 90 / 60 = 1.5, so the form becomes 750 by
            ' 495. At width 60 the factor stays 1.0 and the form is 500 by 330.
            If ScaleLabel.Width <> 60 Then
                dblSizeParam = ScaleLabel.Width / 60
            End If
            ' SIZEPARAM is stored on pclsCTL before any control is sized.
            .SIZEPARAM = dblSizeParam
            Me.Width = CType(500 * .SIZEPARAM, Integer)
            Me.Height = CType(330 * .SIZEPARAM, Integer)

            OkKey.Width = .BUTTONWIDTH
            OkKey.Height = .BUTTONHEIGHT
            CancelKey.Width = .BUTTONWIDTH
            CancelKey.Height = .BUTTONHEIGHT
            HelpKey.Width = .BUTTONWIDTH
            HelpKey.Height = .BUTTONHEIGHT
            DLablel.Text = MakeAddressKey.Text

            .Move(Label1, .FORMMARGIN, .FORMMARGIN, -1, -1)
            ' The tree takes a third of the client width and the height left after Label1 and the
            ' button row. A client area 480 wide gives a tree 160 wide.
            .Move(SetupTree, Label1.Left, Label1.Top + Label1.Height + .FORMMARGIN_H, _
                  Me.ClientRectangle.Width / 3, _
                  Me.ClientRectangle.Height - (OkKey.Height + Label1.Top + _
                  Label1.Height + .FORMMARGIN_W))
            For Each objControl As Object In Me.Controls
                If TypeOf objControl Is Panel Then
                    Dim objPanel As Panel = CType(objControl, Panel)
                    ' Every panel gets the same rectangle to the right of the tree, so they
                    ' overlap, and SetupTree_AfterSelect decides which one is visible.
                    .Move(objPanel, SetupTree.Left + SetupTree.Width + .FORMMARGIN_H, SetupTree.Top, Me.ClientRectangle.Width - (SetupTree.Left + SetupTree.Width + .FORMMARGIN_H * 3), SetupTree.Height)
                End If
            Next
            ' Label3 lines up with Panel1 on Label1's row and serves as the page title that
            ' SetupTree_AfterSelect fills with the node text.
            .Move(Label3, Panel1.Left, Label1.Top, Panel1.Width, Label1.Height + 2)
            ' Buttons are right-aligned under the panels: Help at the right margin, Cancel to its
            ' left and OK to the left of Cancel, separated by FORMMARGIN_H.
            .Move(HelpKey, (Me.ClientRectangle.Width) - (.FORMMARGIN + CancelKey.Width), Panel1.Top + Panel1.Height + .FORMMARGIN_H, -1, -1)
            .Move(CancelKey, HelpKey.Left - (.FORMMARGIN_H + HelpKey.Width), HelpKey.Top, -1, -1)
            .Move(OkKey, CancelKey.Left - (.FORMMARGIN_H + OkKey.Width), CancelKey.Top, -1, -1)
        End With
        For Each objControl As Object In Me.Controls
            If TypeOf objControl Is Panel Then
                CType(objControl, Panel).BackColor = System.Drawing.SystemColors.Control
            End If
        Next
        '秀丸メールが表示されている画面の中央にダイアログを表示します。
        ShowCenter()
        ' TreeView の初期化
        With SetupTree
            ' Nodes are added in the same order in both languages, so the SWAP index saved in
            ' FormClosing selects the same page in either mode.
            If psttMainConfig.EnglishModeOpt Then
                .Nodes.Add(TREEKEY_GOOGLEACCOUNT, "Google Account")
                .Nodes.Add(TREEKEY_RUNOPT, "Detail setup")
                .Nodes.Add(TREEKEY_VIEWITEMLIST, "View setup")
                .Nodes.Add(TREEKEY_DEBUG, "Other")
            Else
                .Nodes.Add(TREEKEY_GOOGLEACCOUNT, "Googleアカウント")
                .Nodes.Add(TREEKEY_RUNOPT, "詳細な動作設定")
                .Nodes.Add(TREEKEY_VIEWITEMLIST, "表示アイテムの設定")
                .Nodes.Add(TREEKEY_DEBUG, "その他")
            End If
        End With
        ' With no active account, the box shows a placeholder text instead and the rebuild button
        ' starts disabled.
        GoogleAccount.Text = pstrActiveAccount
        If GoogleAccount.Text = "" Then
            MakeAddressKey.Enabled = False
            If psttMainConfig.EnglishModeOpt Then
                GoogleAccount.Text = "No account setuped yet."
            Else
                GoogleAccount.Text = "アクセス許可済みのアカウントはありません"
            End If
        Else
            MakeAddressKey.Enabled = True
        End If
        Dim strview() As String
        ' ViewItemOpt is read in the form OkKey_Click writes, seven comma-separated indices; the
        ' first entry goes to ViewItemList1, and so on.
        strview = Split(psttMainConfig.ViewItemOpt, ",")
        ' Every combo in Panel2 gets the same eight entries, indices 0 to 7. This is why a stored
        ' index above 7 is reset to 0, so "9" shows the first entry; -1 leaves the combo with
        ' nothing selected.
        For Each objControl As Object In Panel2.Controls
            If TypeOf objControl Is ComboBox Then
                Dim objCombo As ComboBox = CType(objControl, ComboBox)
                Dim iHold As Integer
                If psttMainConfig.EnglishModeOpt Then
                    objCombo.Items.Add("not use")
                    objCombo.Items.Add("furigana")
                    objCombo.Items.Add("mail-address2")
                    objCombo.Items.Add("mail-address3")
                    objCombo.Items.Add("tel number")
                    objCombo.Items.Add("tel number2")
                    objCombo.Items.Add("tel number3")
                    objCombo.Items.Add("street-address")
                Else
                    objCombo.Items.Add("使用しない")
                    objCombo.Items.Add("ふりがな")
                    objCombo.Items.Add("メールアドレス2")
                    objCombo.Items.Add("メールアドレス3")
                    objCombo.Items.Add("電話番号")
                    objCombo.Items.Add("電話番号2")
                    objCombo.Items.Add("電話番号3")
                    objCombo.Items.Add("住所")
                End If
                Select Case objCombo.Name
                    Case "ViewItemList1"
                        iHold = CType(strview(0), Integer)
                    Case "ViewItemList2"
                        iHold = CType(strview(1), Integer)
                    Case "ViewItemList3"
                        iHold = CType(strview(2), Integer)
                    Case "ViewItemList4"
                        iHold = CType(strview(3), Integer)
                    Case "ViewItemList5"
                        iHold = CType(strview(4), Integer)
                    Case "ViewItemList6"
                        iHold = CType(strview(5), Integer)
                    Case "ViewItemList7"
                        iHold = CType(strview(6), Integer)
                End Select
                If iHold > 7 Then
                    iHold = 0
                End If
                objCombo.SelectedIndex = iHold
            End If
        Next
        ' When the third note slot is reserved for a template, its combo is disabled and replaced
        ' by a single entry selected at index 0, so OK stores 0 in the third position.
        If pbolBookNote3Template Then
            ViewItemLabel3.Enabled = False
            ViewItemList3.Enabled = False
            ViewItemList3.Items.Clear()
            If psttMainConfig.EnglishModeOpt Then
                ViewItemList3.Items.Add("Use for template")
            Else
                ViewItemList3.Items.Add("テンプレート指定用に使用")
            End If
            ViewItemList3.SelectedIndex = 0
        Else
            ViewItemLabel3.Enabled = True
            ViewItemList3.Enabled = True
        End If
        ' The integers saved by OkKey_Click are cast straight back to CheckState.
        TKRunSyncOpt.CheckState = CType(psttMainConfig.TKRunSyncOpt, _
            System.Windows.Forms.CheckState)
        GoogleSyncOpt.CheckState = CType(psttMainConfig.GoogleSyncOpt, _
            System.Windows.Forms.CheckState)
        ' The interval controls are enabled here as well as in GoogleSyncOpt_CheckStateChanged,
        ' because that event fires only when the state actually changes.
        If GoogleSyncOpt.CheckState = CheckState.Checked Then
            Label4.Enabled = True
            GoogleSyncTimeOpt.Enabled = True
            Label5.Enabled = True
        Else
            Label4.Enabled = False
            GoogleSyncTimeOpt.Enabled = False
            Label5.Enabled = False
        End If
        ' In debug mode the spinner's Minimum is 1; GoogleSyncTimeOpt_ValueChanged separately
        ' raises any value under 10 to 10.
        If pbolDebugFlg = True Then
            GoogleSyncTimeOpt.Minimum = 1
        End If
        ' The stored interval is clamped to the spinner's range before Value is assigned, because
        ' NumericUpDown throws for values outside Minimum to Maximum. A stored 0 becomes Minimum.
        If psttMainConfig.GoogleSyncTimeOpt > GoogleSyncTimeOpt.Maximum Then
            psttMainConfig.GoogleSyncTimeOpt = _
                Convert.ToInt32(GoogleSyncTimeOpt.Maximum)
        ElseIf psttMainConfig.GoogleSyncTimeOpt < GoogleSyncTimeOpt.Minimum Then
            psttMainConfig.GoogleSyncTimeOpt = _
                Convert.ToInt32(GoogleSyncTimeOpt.Minimum)
        End If
        GoogleSyncTimeOpt.Value = psttMainConfig.GoogleSyncTimeOpt

        ' StartUpOpt is set before StartUpSyncOpt, so StartUpOpt_CheckStateChanged, if it fires,
        ' runs before the sub-option receives its stored state.
        StartUpOpt.CheckState = CType(psttMainConfig.StartUpOpt, _
            System.Windows.Forms.CheckState)
        StartUpSyncOpt.CheckState = CType(psttMainConfig.StartUpSyncOpt, _
            System.Windows.Forms.CheckState)

        If psttMainConfig.GroupSortOpt Then
            GroupSortOpt.CheckState = CheckState.Checked
        Else
            GroupSortOpt.CheckState = CheckState.Unchecked
        End If

        Dim iSelect As Integer = 0
        With pclsREG
            .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = REGKEY_CONF
            ' SWAP defaults to 0, the Google account page. Assigning SelectedNode raises
            ' AfterSelect, which shows the matching panel and sets the title.
            .GetValue("SWAP", 0, iSelect)
        End With
        SetupTree.SelectedNode = SetupTree.Nodes(iSelect)
        If psttMainConfig.InfoErrorLogOpt Then
            InfoErrorLogOpt.CheckState = CheckState.Checked
        Else
            InfoErrorLogOpt.CheckState = CheckState.Unchecked
        End If
        If psttMainConfig.HttpLogOpt Then
            HttpLogOpt.CheckState = CheckState.Checked
        Else
            HttpLogOpt.CheckState = CheckState.Unchecked
        End If
        InfoErrorLogFolder.Text = psttMainConfig.InfoErrorLogFolder
        If psttMainConfig.EnglishModeOpt Then
            EnglishModeOpt.CheckState = CheckState.Checked
        Else
            EnglishModeOpt.CheckState = CheckState.Unchecked
        End If
        Dim strTemp As String = ""
        ' The popup texts registered on HP are what the HelpRequested handlers at the end of this
        ' class display. SetShowHelp False stops the provider from showing its own help on F1.
        With HP
            .SetHelpString(CType(SetupTree, Control), "設定項目が表示されています。")
            strTemp = ""
            strTemp &= "　アクセス許可済みのGoogleアカウントが存在する場合は、"
            strTemp &= "アクセス許可済みのGoogleアカウントが表示されます。"
            .SetHelpString(GoogleAccount, strTemp)
            .SetShowHelp(GoogleAccount, False)
            strTemp = ""
            strTemp &= "　ボタンを押すと、Googleアカウントにアクセス許可するための"
            strTemp &= "ダイアログが表示されます。"
            .SetHelpString(SetupIDKey, strTemp)
            .SetShowHelp(SetupIDKey, False)
            strTemp = ""
            strTemp &= "　秀丸メールのアドレス帳情報の備考1～備考7までの部分に、"
            strTemp &= "表示する情報を設定します。"
            .SetHelpString(ViewItemList1, strTemp)
            .SetHelpString(ViewItemList2, strTemp)
            .SetHelpString(ViewItemList3, strTemp)
            .SetHelpString(ViewItemList4, strTemp)
            .SetHelpString(ViewItemList5, strTemp)
            .SetHelpString(ViewItemList6, strTemp)
            .SetHelpString(ViewItemList7, strTemp)
            .SetShowHelp(ViewItemList1, False)
            .SetShowHelp(ViewItemList2, False)
            .SetShowHelp(ViewItemList3, False)
            .SetShowHelp(ViewItemList4, False)
            .SetShowHelp(ViewItemList5, False)
            .SetShowHelp(ViewItemList6, False)
            .SetShowHelp(ViewItemList7, False)
            strTemp = ""
            strTemp &= "　このオプションをチェックすると、秀丸メールが終了されると、"
            strTemp &= pstrMyName & "も一緒に終了します。"
            .SetHelpString(TKRunSyncOpt, strTemp)
            .SetShowHelp(TKRunSyncOpt, False)

            strTemp = ""
            strTemp &= "　このオプションをチェックすると、" & pstrMyName & "が起動されている"
            strTemp &= "間、定期的にGoogle連絡先をチェックして変更されていれば同期処理を行います。"
            .SetHelpString(GoogleSyncOpt, strTemp)
            .SetShowHelp(GoogleSyncOpt, False)

            strTemp = ""
            strTemp &= "　このオプションは、定期的にGoogle連絡先と同期する間隔を分単位で設定します。"
            .SetHelpString(GoogleSyncTimeOpt, strTemp)
            .SetShowHelp(GoogleSyncTimeOpt, False)

            strTemp = ""
            strTemp &= "　このオプションをチェックすると、Windows起動時に" & pstrMyName & "が自動起動されます。"
            .SetHelpString(StartUpOpt, strTemp)
            .SetShowHelp(StartUpOpt, False)

            strTemp = ""
            strTemp &= "　このオプションをチェックすると、自動起動と同時に同期処理も行います。"
            .SetHelpString(StartUpSyncOpt, strTemp)
            .SetShowHelp(StartUpSyncOpt, False)

            strTemp = ""
            strTemp &= "　このオプションをチェックすると、グループ情報をソートしてアドレス帳用のファイルに保存します。"
            .SetHelpString(GroupSortOpt, strTemp)
            .SetShowHelp(GroupSortOpt, False)

            strTemp = ""
            ' Captions are switched only for English mode; otherwise they are left as they are.
            ' The help strings above stay the same in both modes.
            If psttMainConfig.EnglishModeOpt Then
                Me.Text = pstrMyName & " setup"
                MakeAddressKey.Text = "Update external address-book now(&A)"
                SetupIDKey.Text = "Google account sign-in"
                Label2.Text = "Signed-in Google account:"
                OkKey.Text = "OK"
                CancelKey.Text = "Cancel"
                HelpKey.Text = "&Help"
                Label1.Text = "&List"
                ViewItemLabel7.Text = "note7(&7):"
                ViewItemLabel6.Text = "note6(&6):"
                ViewItemLabel5.Text = "note5(&5):"
                ViewItemLabel4.Text = "note4(&4):"
                ViewItemLabel3.Text = "note3(&3):"
                ViewItemLabel2.Text = "note2(&2):"
                ViewItemLabel1.Text = "note(&1):"
                GroupSortOpt.Text = "Sort contacts group at save(&G)"
                StartUpSyncOpt.Text = "Synchronize at Startup"
                StartUpOpt.Text = "Auto start with Windows login(&W)"
                Label5.Text = "min"
                Label4.Text = "Synchronize Interval Min(&M):"
                GoogleSyncOpt.Text = "Syncronize background"
                TKRunSyncOpt.Text = "Auto exit with Hidemaru-mail(&E)"
                InfoErrorLogLabel.Text = "Dest:"
                InfoErrorLogOpt.Text = "Output error log"
                HttpLogOpt.Text = "Output http log"
                EnglishModeOpt.Text = "English mode"
            End If
        End With


    End Sub

    '==============================================================================
    '　機能：ノードに対応したパネルのみ顔出しをする
    '　引数：sender As System.Object ,e As System.Windows.Forms.TreeViewEventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub SetupTree_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SetupTree.AfterSelect
        ' Label3 shows the node text as the page title. A node name that matches no case leaves
        ' strHold empty, and then every panel is hidden.
        Dim strHold As String = ""
        Label3.Text = e.Node.Text
        Select Case e.Node.Name
            Case TREEKEY_GOOGLEACCOUNT
                strHold = "Panel1"

            Case TREEKEY_VIEWITEMLIST
                strHold = "Panel2"

            Case TREEKEY_RUNOPT
                strHold = "Panel3"

            Case TREEKEY_DEBUG
                strHold = "Panel4"

        End Select
        For Each objControl As Object In Me.Controls
            If TypeOf objControl Is Panel Then
                Dim objPanel As Panel = CType(objControl, Panel)
                If objPanel.Name = strHold Then
                    objPanel.Visible = True
                Else
                    objPanel.Visible = False
                End If
            End If
        Next
    End Sub

    '==============================================================================
    '　機能：中央表示の為のコード
    '　引数：なし
    '  戻値：なし
    '==============================================================================
    Private Function ShowCenter() As Boolean
        ' The rectangle is either the working area or the parent window. Its size is clamped
        ' between 400 by 266 and three quarters of the primary screen before centering.
        Dim r As RECT = Nothing

        ' ローカル変数定義       
        Dim l As Integer = 0
        Dim t As Integer = 0
        Dim w As Integer = 0
        Dim h As Integer = 0

        ' Any runtime error in this function is skipped and execution continues with the next
        ' statement.
        On Error Resume Next

        If ParentHandle = 0 Then
            '秀丸オブジェクト未生成の場合はディスプレイ全体を設定する
            r.Top = My.Computer.Screen.WorkingArea.Top
            r.Left = My.Computer.Screen.WorkingArea.Left
            r.Right = My.Computer.Screen.WorkingArea.Right
            r.Bottom = My.Computer.Screen.WorkingArea.Bottom

        Else
            GetWindowRect(ParentHandle, r)
        End If

        ' Worked example: a 1920 by 1080 parent on a 1920 by 1080 screen is clamped to 1440 by
        ' 810. A 750 by 495 form then lands at (1440 - 750) / 2 = 345 across and (810 - 495) / 3 =
        ' 105 down from the rectangle's top-left corner.
        l = r.Left
        t = r.Top
        w = r.Right - r.Left
        ' The cap uses the primary screen even when the parent window is on another monitor. The
        ' Double result of the division is rounded when stored in the Integer.
        If w > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 3 / 4 Then
            w = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 3 / 4
        End If
        '最小幅を設定する
        If w < 400 Then
            w = 400
        End If

        ' Height is clamped the same way. The placement below divides the spare height by 3
        ' instead of 2, so the dialog sits in the upper part of the rectangle.
        h = r.Bottom - r.Top
        If h > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 3 / 4 Then
            h = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 3 / 4
        End If
        '最小の高さを設定する
        If h < 266 Then
            h = 266
        End If


        '中央表示

        Me.SetBounds((((w - Me.Width) / 2) + l), (((h - Me.Height) / 3) + t), Me.Width, Me.Height)


        ' The return value is fixed at True.
        ShowCenter = True

    End Function

    '==============================================================================
    '　機能：ヘルプボタン押下時の処理
    '　引数：sender As System.Object ,e As System.EventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub HelpKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpKey.Click
        ' Each page maps to a topic path inside pstrHelpFileName, which is opened as a topic.
        Dim strHold As String = ""
        Select Case SetupTree.SelectedNode.Name
            Case TREEKEY_GOOGLEACCOUNT
                strHold = "/html/setupwin_google.html"

            Case TREEKEY_VIEWITEMLIST
                strHold = "/html/setupwin_item.html"

            Case TREEKEY_RUNOPT
                strHold = "/html/setupwin_run.html"

        End Select
        System.Windows.Forms.Help.ShowHelp(New Control, pstrHelpFileName, _
                System.Windows.Forms.HelpNavigator.Topic, strHold)
    End Sub

    '==============================================================================
    '　機能：Googleアカウントにアクセス許可を行うボタンのクリック時の処理
    '　引数：sender As System.Object ,e As System.EventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub SetupIDKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetupIDKey.Click
        ' InfoErrorLog records each step, so the sign-in sequence can be traced in the error log.
        InfoErrorLog("SetupIDKey_Click")

        Dim strMessage As String = ""
        Dim strError As String = ""

        ' If an account is already stored, the user must confirm. Yes deletes the GoogleAccount
        ' registry subkey and clears the account before signing in again; No leaves everything
        ' unchanged and exits.
        If pstrActiveAccount <> "" Then
            strMessage = ""
            If psttMainConfig.EnglishModeOpt Then
                strMessage &= "Google account already signed-in."
                strMessage &= vbCrLf
                strMessage &= "Are you OK to revoke it and sign-in?"
            Else
                strMessage &= "　すでにアクセス許可されたアカウントが登録されています。"
                strMessage &= vbCrLf
                strMessage &= "　アクセス許可をやり直しますか？"
            End If
            If MsgBoxResult.Yes = _
                MsgBox(strMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                pstrMyName) Then
                ' キーを消す
                With pclsREG
                    .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
                    ' This subkey path is written out here, separate from REGKEY_CONF used for the
                    ' other settings.
                    .SubKey = "Software\Evdeza\raltelio"
                    .DeleteSubKey("GoogleAccount")
                    pstrActiveAccount = ""
                    GoogleAccount.Text = ""
                End With
                If GoogleAccount.Text = "" Then
                    MakeAddressKey.Enabled = False
                    If psttMainConfig.EnglishModeOpt Then
                        GoogleAccount.Text = "No google account sign-in"
                    Else
                        GoogleAccount.Text = "アクセス許可済みのアカウントはありません"
                    End If
                Else
                    MakeAddressKey.Enabled = True
                End If
            Else
                Exit Sub
            End If
        End If
        ' InitObjectNoMessage must succeed before GetGoogleAccount runs; when it returns False,
        ' the handler ends with no message and no change. The account read next is stored in
        ' pstrActiveAccount, which SetupWin_Load also reads.
        If pclsGC.InitObjectNoMessage() = True Then
            InfoErrorLog("SetupIDKey_Click: will GetGoogleAccount()")
            pstrActiveAccount = GetGoogleAccount()
            InfoErrorLog("SetupIDKey_Click: done GetGoogleAccount()")
            If pstrActiveAccount <> "" Then
                GoogleAccount.Text = pstrActiveAccount
                InfoErrorLog("SetupIDKey_Click: will RefreshAddressFile()")
                ' After sign-in the address-book file is built right away, passing this form's
                ' handle. The last argument is False here and True in MakeAddressKey_Click.
                If RefreshAddressFile(CType(Me.Handle, Integer), pbolBookNote3Template, _
                        strError, False) = True Then
                    strMessage = ""
                    If psttMainConfig.EnglishModeOpt Then
                        strMessage &= pstrMyName & " Signed-in and Permission retrieved."
                        strMessage &= vbCrLf
                        strMessage &= "Your google contacts retrieved and Saved as Hidemaru-mail's external address-book."
                        strMessage &= vbCrLf
                        strMessage &= vbCrLf
                    Else
                        strMessage &= "　" & pstrMyName & "がGoogleアカウントに正常に"
                        strMessage &= "アクセス許可されました。" & vbCrLf
                        strMessage &= "　連絡先情報を取得して、秀丸メールの外部アドレス帳"
                        strMessage &= "として登録可能なファイル形式で保存しました。" & vbCrLf
                        strMessage &= vbCrLf
                    End If
                    strMessage &= pstrAddressFileName
                    MsgBox(strMessage, _
                        MsgBoxStyle.Information, pstrMyName)

                Else
                    strMessage = ""
                    If psttMainConfig.EnglishModeOpt Then
                        strMessage &= pstrMyName & " Signed-in and Permission retrieved."
                        strMessage &= vbCrLf
                        strMessage &= "Your google contacts retrieved but failed to save as Hidemaru-mail's external address-book."
                        strMessage &= vbCrLf
                        strMessage &= "Error detected."
                        strMessage &= vbCrLf
                    Else
                        strMessage &= "　" & pstrMyName & "がGoogleアカウントに正常に"
                        strMessage &= "アクセス許可されました。" & vbCrLf
                        strMessage &= "　連絡先情報を取得して、秀丸メールの外部アドレス帳"
                        strMessage &= "として登録可能なファイル形式で保存使用としましたが、"
                        strMessage &= "エラーが発生しました。" & vbCrLf
                    End If
                    MsgBox(strMessage, _
                        MsgBoxStyle.Information, pstrMyName)
                End If
                ' The rebuild button is enabled whenever an account was obtained, whether or not
                ' the file was written.
                MakeAddressKey.Enabled = True
            Else
                ' This branch runs when GetGoogleAccount returned an empty account after
                ' InitObjectNoMessage succeeded. The user gets the unknown-error message and the
                ' rebuild button is disabled.
                InfoErrorLog("SetupIDKey_Click: " & _
                        "InitObjectNoMessage failed")
                strMessage = ""
                If psttMainConfig.EnglishModeOpt Then
                    strMessage &= "Unknown error detected."
                Else
                    strMessage &= "未知のエラーが発生しました。" & vbCrLf
                    strMessage &= "時間を置いて再度実行してください。" & vbCrLf
                    strMessage &= vbCrLf
                    strMessage &= "何度、実行してもこのメッセージが表示される場合は"
                    strMessage &= "お問い合わせください。"
                End If
                MsgBox(strMessage, MsgBoxStyle.Critical, pstrMyName)
                MakeAddressKey.Enabled = False
            End If
        End If
    End Sub

    '==============================================================================
    '　機能：「外部アドレス帳用のファイル更新」ボタンのクリック時の処理
    '　引数：sender As System.Object ,e As System.EventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub MakeAddressKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakeAddressKey.Click
        Dim strMessage As String = ""
        Dim strError As String = ""
        Dim strHold As String = ""

        ' A non-zero handle means the address-book window is open. The file is then left alone and
        ' that window's last active popup is brought to the front.
        If pclsTK.GetAddressBookHandle() <> 0 Then
            strMessage = ""
            strMessage &= "　秀丸メールがアドレス帳を編集してる最中です。"
            strMessage &= "アドレス帳を閉じてから実行しなおしてください。"
            MsgBox(strMessage, MsgBoxStyle.Information, _
                    pstrMyName)
            SetForegroundWindow(GetLastActivePopup(pclsTK.GetAddressBookHandle()))
            Exit Sub
        End If
        ' Same seven-index string as in OkKey_Click; a difference from the saved value means the
        ' combos were changed without pressing OK.
        strHold &= ViewItemList1.SelectedIndex & ","
        strHold &= ViewItemList2.SelectedIndex & ","
        strHold &= ViewItemList3.SelectedIndex & ","
        strHold &= ViewItemList4.SelectedIndex & ","
        strHold &= ViewItemList5.SelectedIndex & ","
        strHold &= ViewItemList6.SelectedIndex & ","
        strHold &= ViewItemList7.SelectedIndex
        If psttMainConfig.ViewItemOpt <> strHold Then
            strMessage = ""
            strMessage &= "表示アイテムの設定が変更されています。"
            strMessage &= vbCrLf
            strMessage &= "変更内容を保存してからファイルを作成しますか？"
            ' Yes saves only the view-item string, to the registry and the config. The other
            ' options on the form stay unsaved until OK.
            If MsgBoxResult.Yes = _
                MsgBox(strMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                    pstrMyName) Then
                With pclsREG
                    .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
                    .SubKey = REGKEY_CONF
                    .SetValue("ViewItemOpt", strHold)
                    psttMainConfig.ViewItemOpt = strHold
                End With
            End If
        End If

        RefreshAddressFile(CType(Me.Handle, Integer), pbolBookNote3Template, strError, True)
        ' A non-empty strError is shown instead of the success message, which appears only if
        ' the address file exists.
        If strError <> "" Then
            MsgBox(strError, MsgBoxStyle.Information, pstrMyName)
        Else
            If pclsFS.CheckFile(pstrAddressFileName) Then
                strMessage = ""
                strMessage &= "　" & "Googleの連絡先情報を取得して、"
                strMessage &= "秀丸メールの外部アドレス帳として登録可能なファイル形式で保存しました。" _
                    & vbCrLf
                strMessage &= pstrAddressFileName
                MsgBox(strMessage, MsgBoxStyle.Information, pstrMyName)

            End If
        End If

    End Sub

    '==============================================================================
    '　機能：Google連絡先と定期的に同期するオプションボタンの値が 変更されたときの処理
    '　引数：sender As System.Object ,e As System.EventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub GoogleSyncOpt_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoogleSyncOpt.CheckStateChanged
        ' Keeps the interval label, spinner and unit label enabled only while periodic sync is
        ' ticked. SetupWin_Load applies the same rule for the initial state.
        If GoogleSyncOpt.CheckState = CheckState.Checked Then
            Label4.Enabled = True
            GoogleSyncTimeOpt.Enabled = True
            Label5.Enabled = True
        Else
            Label4.Enabled = False
            GoogleSyncTimeOpt.Enabled = False
            Label5.Enabled = False
        End If
    End Sub

    '==============================================================================
    '　機能：Windows起動時に自動起動のオプションボタンの値が変更されたときの処理
    '　引数：sender As System.Object ,e As System.EventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub StartUpOpt_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartUpOpt.CheckStateChanged
        ' Turning auto start off also disables and unchecks sync-at-start. The Checked test avoids
        ' raising its CheckStateChanged when it is already clear.
        If StartUpOpt.CheckState = CheckState.Checked Then
            StartUpSyncOpt.Enabled = True
        Else
            StartUpSyncOpt.Enabled = False
            If StartUpSyncOpt.CheckState = CheckState.Checked Then
                StartUpSyncOpt.CheckState = CheckState.Unchecked
            End If
        End If
    End Sub

    '==============================================================================
    '　機能：エラーログの出力先を指定するボタンのクリック時の処理
    '　引数：sender As System.Object ,e As System.EventArgs
    '  戻値：なし
    '==============================================================================
    Private Sub SKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SKey.Click
        ' The dialog opens at the current folder when one is entered. Its result is not checked:
        ' after Cancel, SelectedPath keeps the preset folder, which equals the text, so nothing
        ' changes.
        With FBD
            If InfoErrorLogFolder.Text <> "" Then
                .SelectedPath = InfoErrorLogFolder.Text
            End If
            .ShowNewFolderButton = True
            .ShowDialog()
            If .SelectedPath <> "" Then
                ' The comparison ignores case, as Windows paths do, so picking the same folder in
                ' other casing leaves the typed text unchanged.
                If LCase(InfoErrorLogFolder.Text) <> LCase(.SelectedPath) Then
                    InfoErrorLogFolder.Text = .SelectedPath
                End If
            End If
        End With
    End Sub

    Private Sub GoogleSyncTimeOpt_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles GoogleSyncTimeOpt.HelpRequested
        ' Shows the text registered on HP for this control, and Handled stops further help
        ' processing for the key press.
        pclsCTL.ShowPopupHelp(HP, GoogleSyncTimeOpt)
        hlpevent.Handled = True
    End Sub

    Private Sub GoogleSyncTimeOpt_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoogleSyncTimeOpt.ValueChanged
        ' Whatever Minimum is, any value below 10 is raised to 10, so stepping down from 10 to 9
        ' snaps back to 10. Setting Value inside its own ValueChanged raises the event once more,
        ' which then finds 10 and stops.
        If GoogleSyncTimeOpt.Value < 10 Then
            GoogleSyncTimeOpt.Value = 10
        End If
    End Sub

    Private Sub GoogleAccount_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles GoogleAccount.HelpRequested
        ' Same pattern as the spinner: the popup text comes from the SetHelpString calls in
        ' SetupWin_Load.
        pclsCTL.ShowPopupHelp(HP, GoogleAccount)
        hlpevent.Handled = True
    End Sub

    Private Sub SetupIDKey_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles SetupIDKey.HelpRequested
        pclsCTL.ShowPopupHelp(HP, SetupIDKey)
        hlpevent.Handled = True
    End Sub


    Private Sub MakeAddressKey_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MakeAddressKey.HelpRequested
        pclsCTL.ShowPopupHelp(HP, MakeAddressKey)
        hlpevent.Handled = True
    End Sub


    Private Sub StartUpOpt_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
              Handles StartUpOpt.HelpRequested
        pclsCTL.ShowPopupHelp(HP, StartUpOpt)
        hlpevent.Handled = True
    End Sub

    Private Sub StartUpSyncOpt_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles StartUpSyncOpt.HelpRequested
        pclsCTL.ShowPopupHelp(HP, StartUpSyncOpt)
        hlpevent.Handled = True
    End Sub

    Private Sub TKRunSyncOpt_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles TKRunSyncOpt.HelpRequested
        pclsCTL.ShowPopupHelp(HP, TKRunSyncOpt)

        hlpevent.Handled = True
    End Sub
    '==============================================================================
    '　名称：GoogleSyncOpt_HelpRequested
    '　機能：「Google連絡先と定期的に同期する」に関するヘルプ表示
    '　引数：sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs
    '　戻値：なし
    '　備考：なし
    Private Sub GoogleSyncOpt_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles GoogleSyncOpt.HelpRequested
        pclsCTL.ShowPopupHelp(HP, GoogleSyncOpt)
        hlpevent.Handled = True
    End Sub

    Private Sub Label4_HelpRequested(ByVal sender As System.Object, _
            ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
            Handles Label4.HelpRequested
        pclsCTL.ShowPopupHelp(HP, Label4)
        hlpevent.Handled = True
    End Sub
    '==============================================================================
    '　名称：ViewItemList1_HelpRequested
    '　機能：「備考1」に関するヘルプ表示
    '　引数：sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs
    '　戻値：なし
    '　備考：なし
    Private Sub ViewItemList1_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles ViewItemList1.HelpRequested
        pclsCTL.ShowPopupHelp(HP, ViewItemList1)
        hlpevent.Handled = True
    End Sub
    '==============================================================================
    '　名称：ViewItemList2_HelpRequested
    '　機能：「備考2」に関するヘルプ表示
    '　引数：sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs
    '　戻値：なし
    '　備考：なし
    Private Sub ViewItemList2_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles ViewItemList2.HelpRequested
        ' ViewItemList2 to ViewItemList7 reuse the first list's handler, which shows the popup for
        ' ViewItemList1; all seven lists share one text.
        ViewItemList1_HelpRequested(sender, hlpevent)
        hlpevent.Handled = True
    End Sub
    '==============================================================================
    '　名称：ViewItemList3_HelpRequested
    '　機能：「備考3」に関するヘルプ表示
    '　引数：sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs
    '　戻値：なし
    '　備考：なし
    Private Sub ViewItemList3_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles ViewItemList3.HelpRequested
        ViewItemList1_HelpRequested(sender, hlpevent)
        hlpevent.Handled = True
    End Sub
    '==============================================================================
    '　名称：ViewItemList4_HelpRequested
    '　機能：「備考4」に関するヘルプ表示
    '　引数：sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs
    '　戻値：なし
    '　備考：なし
    Private Sub ViewItemList4_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles ViewItemList4.HelpRequested
        ViewItemList1_HelpRequested(sender, hlpevent)
        hlpevent.Handled = True
    End Sub
    '==============================================================================
    '　名称：ViewItemList5_HelpRequested
    '　機能：「備考5」に関するヘルプ表示
    '　引数：sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs
    '　戻値：なし
    '　備考：なし
    Private Sub ViewItemList5_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles ViewItemList5.HelpRequested
        ViewItemList1_HelpRequested(sender, hlpevent)

        hlpevent.Handled = True
    End Sub
    '==============================================================================
    '　名称：ViewItemList6_HelpRequested
    '　機能：「備考6」に関するヘルプ表示
    '　引数：sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs
    '　戻値：なし
    '　備考：なし
    Private Sub ViewItemList6_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles ViewItemList6.HelpRequested
        ViewItemList1_HelpRequested(sender, hlpevent)
        hlpevent.Handled = True
    End Sub
    '==============================================================================
    '　名称：ViewItemList7_HelpRequested
    '　機能：「備考7」に関するヘルプ表示
    '　引数：sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs
    '　戻値：なし
    '　備考：なし
    Private Sub ViewItemList7_HelpRequested(ByVal sender As System.Object, _
                ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
                Handles ViewItemList7.HelpRequested
        ViewItemList1_HelpRequested(sender, hlpevent)
        hlpevent.Handled = True
    End Sub
    
    Private Sub GroupSortOpt_HelpRequested(ByVal sender As System.Object, _
            ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
            Handles GroupSortOpt.HelpRequested
        ' Shows the group-sort text registered in SetupWin_Load, as for the other check boxes.
        pclsCTL.ShowPopupHelp(HP, GroupSortOpt)
        hlpevent.Handled = True
    End Sub


End Class
