' Keeps a local text address file and a Google contacts account in step. Synchronized compares the
' file's write time and Google's update markers with the values stored at the last rebuild. When
' the file changed, SyncAddressFile parses it with SetFileContactParam, pushes group and contact
' creations, edits and queued deletions, and rewrites each touched line through LineSave. Any push
' or Google-side change ends with ReMakeAddressFile, which regenerates the file through
' MakeAddressFile and stores fresh markers. RestoreGoogleContacts marks an older file so the next
' sync makes Google match it, and CheckSyncFlg brackets each operation with a nested registry busy
' counter and the tray animation.
Option Strict Off
Option Explicit On

Imports Google.GData.Contacts
Imports Google.GData.Client
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports System.Threading



Module basGoogleContacts

    ''' <summary>
    ''' Frame counter for the tray animation. AniIcon shows picoWorking at this index and then
    ''' advances it, wrapping back to 0 once it reaches 5, so frames 0 to 4 are used in turn.
    ''' </summary>
    Private mintAniIconNo As Integer 'アニメーションアイコンのコマ番号
    ''' <summary>
    ''' Receives the error text that IsUpdate returns while Synchronized checks the file and Google
    ''' for changes.
    ''' </summary>
    Private mstrEMes As String = "" 'エラー内容格納用
    ''' <summary>
    ''' Holds the lines of the pending-deletion file that SyncAddressFile reads. SyncContactFunction
    ''' and SyncGroupFunction in DELETE mode blank each entry they handle. SyncAddressFile then
    ''' writes the non-blank remainder back, so IDs that were not handled survive for the next run.
    ''' </summary>
    Private marrstrDeleteList() As String = Nothing 'アドレス帳ファイルから削除された物の連絡先ID一覧
    Private mstrLogString As String = "" 'ログ情報
    ''' <summary>
    ''' Set True by every successful push to Google, and by Synchronized when only Google changed.
    ''' Synchronized rebuilds the address file from Google only when this is True at the end of the
    ''' push phase.
    ''' </summary>
    Private mbolSyncFlg As Boolean = False 'True=アドレス帳情報が更新された
    ''' <summary>
    ''' Selects the branch run by SyncGroupFunction and SyncContactFunction.
    ''' </summary>
    Private Enum SGFM 'SyncGroupFunctionのMode
        ADD = 1
        EDIT = 2
        [DELETE] = 3
    End Enum

    ''' <summary>
    ''' Reads only the group lines of an address file into Groups, in file order, and skips contact
    ''' lines. It returns the index of the last group found, so an empty result and a single group
    ''' both return 0, and callers must test Groups for Nothing. MakeAddressFile uses it to carry
    ''' each group's sort field over from the old file. Cancellation and errors also return 0.
    ''' </summary>
    Private Function SetFileGroupParam(ByVal TargetFileName As String, ByRef Groups() As CPG) As Integer
        'アドレス帳用ファイルに記載されているグループ情報を取得する
        'TargetFileName:取得元のファイル名
        'Groups():取得したグループ情報
        'ファイルに記述されているグループの数を戻す

        Try
            InfoErrorLog("SFGP(Start)")
            ' Groups is cleared first, so a caller never sees a previous array when the file holds
            ' no group lines.
            Groups = Nothing

            Dim arrstrData() As String
            ' When CheckFileCode cannot name the encoding, the file is read with the SHIFTJIS code
            ' page from clsFileSystem.
            Dim ntEncode As System.Text.Encoding = pclsFS.CheckFileCode(TargetFileName)
            If ntEncode Is Nothing Then
                ntEncode = System.Text.Encoding.GetEncoding(clsFileSystem.FILEENCODETYPE.SHIFTJIS)
            End If

            ' Lines are split on CR+LF only, so a file that uses bare LF is treated as a single
            ' line.
            arrstrData = Split(pclsFS.TextFileReadAll(TargetFileName, ntEncode.CodePage), vbCrLf)
            InfoErrorLog("SFGP(End SplitBuffer)")
            If arrstrData Is Nothing Then
                Return 0
            End If
            If arrstrData.Length < 1 Then
                Return 0
            End If

            InfoErrorLog("SFGP(Start AnalyzeFunction)")

            Dim intLineCounter As Integer = 0
            Dim intCntrValue As Integer = 0
            Dim GroupCounter As Integer = 0
            Dim bolEndFlg As Boolean = False

            For intLineCounter = 0 To arrstrData.Length - 1 '連絡先及びグループ情報を分離し記載されている順に回る
                Dim strTemp As String = ""
                ' Blank lines are skipped but still pass through the cancel check below.
                If arrstrData(intLineCounter) <> "" Then 'ブランク行でない場合
                    If arrstrData(intLineCounter) Is Nothing Then
                        Exit For
                    End If
                    ' The pattern accepts G, g or a space, then exactly one digit, then a space.
                    ' "G1 Work" and "g1 Work" therefore match, while "G10 Work" and "Gx Work" fall
                    ' through as non-group lines.
                    If arrstrData(intLineCounter) Like "[G g]# *" Then '指定された行はグループ情報らしい
                        ' Takes the characters between the first character and the first space.
                        ' Given the pattern above this is the single digit: "G1 Work" gives
                        ' Mid(line, 2, 1) = "1". Only 0 and 1 are acted on, and other digits are
                        ' ignored.
                        intCntrValue = Val(Mid(arrstrData(intLineCounter), 2, InStr(1, arrstrData(intLineCounter), " ", vbTextCompare) - 2))
                        ' G0 is the header line that MakeAddressFile writes ahead of the ungrouped
                        ' contacts, and it carries no group data.
                        If intCntrValue = 0 Then
                            '何もしない(アドレス帳用ファイルの先頭行に記述されたアドレス帳呼び出し名称?)
                            strTemp = ""
                        ElseIf intCntrValue = 1 Then '連絡先グループ格納
                            Dim intStart As Integer = 0 '先頭空白ポインタ
                            intStart = InStr(1, arrstrData(intLineCounter), " ", vbTextCompare)
                            ' Everything after the first space is the group payload: either a bare
                            ' title, or title, sort field and ID separated by tabs.
                            strTemp = Mid(arrstrData(intLineCounter), intStart + 1)
                            ' The array grows by one element per group line, so its length always
                            ' equals the number of G1 lines read so far.
                            ReDim Preserve Groups(GroupCounter)
                            ' With no tab the payload is taken whole as the title, and the group
                            ' gets no Google ID.
                            If InStr(1, strTemp, vbTab, vbTextCompare) = 0 Then 'タブなし=Ver4.0beta3以前の古い形式
                                'グループ名のみ格納
                                Groups(GroupCounter).Title = ConvTKSPChar(CONVTKSP_MODE.DECODE, strTemp)
                                Groups(GroupCounter).ID = ""
                                Groups(GroupCounter).SortInfo = ""
                                ' Source keeps the raw line text so the line can be found again by
                                ' exact comparison.
                                Groups(GroupCounter).Source = arrstrData(intLineCounter)

                            Else '正しい形式
                                'グループ名及びGoogleグループID/ソート用項目格納
                                Dim arrstrGroups() As String = Split(strTemp, vbTab)
                                ' Tab-separated payloads are read by field count. One field is a
                                ' title only. Two fields put the second into both ID and SortInfo.
                                ' Three fields are title, sort field and ID, the layout
                                ' MakeAddressFile writes. Any other count leaves the element's
                                ' fields unset.
                                Select Case arrstrGroups.Length
                                    Case 1
                                        Groups(GroupCounter).Title = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrGroups(0))
                                        Groups(GroupCounter).ID = ""
                                        Groups(GroupCounter).SortInfo = ""
                                        Groups(GroupCounter).Source = arrstrData(intLineCounter)

                                    Case 2
                                        Groups(GroupCounter).Title = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrGroups(0))
                                        Groups(GroupCounter).ID = arrstrGroups(1)
                                        Groups(GroupCounter).SortInfo = arrstrGroups(1)
                                        Groups(GroupCounter).Source = arrstrData(intLineCounter)

                                    Case 3
                                        Groups(GroupCounter).Title = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrGroups(0))
                                        Groups(GroupCounter).ID = arrstrGroups(2)
                                        Groups(GroupCounter).SortInfo = arrstrGroups(1)
                                        Groups(GroupCounter).Source = arrstrData(intLineCounter)

                                End Select
                            End If

                            strTemp = Groups(GroupCounter).Title
                            Dim G_ID As String = Groups(GroupCounter).ID
                            GroupCounter = GroupCounter + 1
                            If G_ID = "" Then
                                '2個目のグループチェック
                            End If
                        End If
                    Else
                        '連絡先グループ名に一致したものを探す
                    End If
                End If

                ' A cancel request discards the partial array and reports 0.
                If pbolCancelFlg = True Then
                    Groups = Nothing
                    Return 0
                End If

                ' DoEvents lets the UI run between lines, which is how a cancel click can set
                ' pbolCancelFlg during the loop.
                Application.DoEvents()

                If bolEndFlg Then
                    Groups = Nothing
                    Return 0
                End If
            Next

            ' Or evaluates both sides, which does no harm here because IsArray(Nothing) is simply
            ' False.
            If Groups Is Nothing Or Not IsArray(Groups) Then
                InfoErrorLog("SFGP(End(0))")
                Return 0
            Else
                InfoErrorLog("SFGP(End(" & Groups.Length - 1 & "))")
                ' Returns the last index, not the count. For example, three G1 lines give 2.
                Return Groups.Length - 1
            End If

        Catch ex As Exception
            ' Any exception is logged and reported as 0, and Groups keeps whatever had been parsed
            ' before it.
            InfoErrorLog("SFGP(ERR:" & ex.Source & ")")
            InfoErrorLog("SFGP(ERR:" & ex.Message & ")")
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Renders the Google group and contact JSON arrays into address-file text. User groups come
    ''' first, sorted by title when GroupSortOpt is set, and system groups follow. Each contact line
    ''' is placed under every listed group it belongs to, or under the G0 header when none of its
    ''' groups is listed. Sort fields are copied from the current address file by group ID. An
    ''' exception returns False with Buffer set to "".
    ''' </summary>
    Public Function MakeAddressFile(ByVal GroupFeed As JArray, ByVal ContactFeed As JArray, ByVal bookNote3Template As Boolean, ByRef Buffer As String) As Boolean
        '送信された連絡先、グループ情報を基にアドレス帳保存用テキスト形式に変換し返す
        '戻り:成功(True)失敗(False)
        '引数:GroupFeed=連絡先グループ
        '    ContactFeed=連絡先
        '    bookNote3Template=テンプレート使用有無
        '    Buffer=作成内容

        Try
            InfoErrorLog("MA(Start)")
            '作業用格納
            Dim Groups As Integer = GroupFeed.Count() '連絡先グループの数

            Dim strGroupID() As String = New String(Groups) {}
            Dim strGroupTitle() As String = New String(Groups) {}
            Dim intCounter As Integer = 0
            ' Raises the sync counter while rendering. The success path and the exception path
            ' below both lower it again.
            CheckSyncFlg(True)

            InfoErrorLog("MA(OK Group(" & Groups & "))")


            ' System groups are held apart so they can be appended after the user groups and stay
            ' out of the title sort.
            Dim strGroupSystemID() As String = New String(Groups) {}
            Dim strGroupSystemTitle() As String = New String(Groups) {}
            Dim intSystemCounter As Integer = 0

            '連絡先グループの情報を配列類に分解
            For intGroupCnt As Integer = 0 To GroupFeed.Count - 1
                Dim entry As JObject = GroupFeed(intGroupCnt)
                Dim groupType As String = CStr(entry("groupType"))
                Dim formattedName As String = CStr(entry("formattedName"))
                Dim resourceName As String = CStr(entry("resourceName"))

                ' Group IDs go through AddIDHttp because SetContactParam does the same to
                ' membership IDs. Array.IndexOf below needs both forms to match exactly.
                resourceName = pclsGC.AddIDHttp(resourceName)

                ' A group title must fit on its single G1 line, so embedded line feeds are
                ' dropped.
                If InStr(1, formattedName, vbLf) <> 0 Then
                    formattedName = formattedName.Replace(vbLf, "")
                End If

                ' System groups keep their Google name behind a "System Group: " prefix, and
                ' SyncGroupFunction EDIT uses that prefix to leave them alone. The built-in groups
                ' named below get no G1 line at all. A membership in one of them therefore finds
                ' no index later, and the contact is also written to the ungrouped section.
                If groupType = "SYSTEM_CONTACT_GROUP" Then
                    formattedName = "System Group: " + formattedName
                    Dim groupName = CStr(entry("name"))
                    If groupName = "chatBuddies" Or groupName = "all" Or groupName = "blocked" Or groupName = "starred" Or groupName = "family" Or groupName = "coworkers" Or groupName = "friends" Then
                        Continue For
                    End If
                    strGroupSystemID(intSystemCounter) = resourceName
                    strGroupSystemTitle(intSystemCounter) = formattedName
                    intSystemCounter = intSystemCounter + 1

                Else
                    strGroupID(intCounter) = resourceName
                    strGroupTitle(intCounter) = formattedName
                    intCounter = intCounter + 1
                End If
                ' Cancellation returns False and leaves Buffer as the caller passed it.
                If pbolCancelFlg = True Then
                    Return False
                End If

                Application.DoEvents()
            Next

            Dim sort() As String

            ' Title and ID are joined with Chr(0) so each pair moves together through Array.Sort
            ' and can be split apart again afterwards. With no user groups the bound is -1, and
            ' both loops run zero times.
            If psttMainConfig.GroupSortOpt Then
                ReDim sort(intCounter - 1)
                For intCntr = 0 To intCounter - 1
                    sort(intCntr) = strGroupTitle(intCntr) + Chr(0) + strGroupID(intCntr)
                Next
                Array.Sort(sort)
                For intCntr = 0 To intCounter - 1
                    Dim tmp() As String = Split(sort(intCntr), Chr(0))
                    strGroupTitle(intCntr) = tmp(0)
                    strGroupID(intCntr) = tmp(1)
                Next
            End If

            ' A non-zero count converts to True. System groups are copied into the slots after the
            ' user groups: for example, 3 user groups and 2 kept system groups fill indices 0 to
            ' 4.
            If intSystemCounter Then
                For i = 0 To intSystemCounter - 1
                    strGroupID(intCounter) = strGroupSystemID(i)
                    strGroupTitle(intCounter) = strGroupSystemTitle(i)
                    intCounter = intCounter + 1
                Next
            End If

            InfoErrorLog("MA(End SplitGroup)")

            Dim buff As String = "" '連絡先グループなしの連絡先を格納
            ' One accumulator per group index, parallel to strGroupID, that collects the contact
            ' lines to write under that group.
            Dim strGroupContactLine(Groups) As String '連絡先グループから連絡先1行分の内容を格納
            Dim ContactParameter As ContactParam = Nothing
            Dim strContactLine As String = "" 'アドレス帳1行分の内容
            Dim intGroupNumber As Integer = -1
            Dim strViewItemOptArr = Split(psttMainConfig.ViewItemOpt, ",")

            intCounter = 0
            ' Each contact is converted once by SetContactParam and MakeContactLine, and the same
            ' line is then appended wherever it belongs. A contact in two listed groups appears
            ' twice. A contact in a listed group and in a dropped built-in group appears once
            ' under the group and once in the ungrouped section.
            For intContactCnt = 0 To ContactFeed.Count - 1
                Dim entry As JObject = ContactFeed(intContactCnt)

                ContactParameter = Nothing '連絡先のパラメータ1個分消去
                strContactLine = "" '連絡先1行分の情報を消去

                ' SetContactParam takes group titles from pobjGroupFeed, not from the GroupFeed
                ' argument.
                SetContactParam(entry, ContactParameter) '連絡先をパラメータ化

                strContactLine = MakeContactLine(ContactParameter) '連絡先を書式化

                '作成した内容を連絡先グループへ振り分け
                If Not (ContactParameter.Group Is Nothing) Then
                    For intGroupCnt2 = 0 To ContactParameter.Group.Length - 1
                        intGroupNumber = -1


                        ' The lookup takes the first match in strGroupID. Unfilled trailing slots
                        ' are Nothing and never match a real ID.
                        intGroupNumber = Array.IndexOf(strGroupID, ContactParameter.Group(intGroupCnt2).ID)


                        If Not intGroupNumber = -1 Then
                            strGroupContactLine(intGroupNumber) &= strContactLine & vbCrLf

                        Else
                            ' A membership whose group has no slot sends the line to the ungrouped
                            ' section, once for each such membership.
                            buff &= strContactLine & vbCrLf
                        End If
                    Next
                Else '連絡先グループなし
                    buff &= strContactLine & vbCrLf
                End If


            Next
            InfoErrorLog("MA(End SplitContact)")

            Dim strSaveBuffer As String = "" '保存内情格納
            Dim GroupSortInfo() As CPG = Nothing

            ' The existing file is read before it is replaced so each group keeps its sort field.
            ' Without a file, every sort field is written empty.
            If pclsFS.CheckFile(pstrAddressFileName) = True Then    'ファイルが存在する場合
                SetFileGroupParam(pstrAddressFileName, GroupSortInfo)
            End If

            '書式化された内容をバッファに格納
            InfoErrorLog("MA(Start MakeBuffer)")

            ' The G0 header comes first and is followed directly by the contacts that have no
            ' listed group.
            strSaveBuffer &= "G0 アドレス帳" & vbCrLf & buff 'アドレス帳呼び出し名格納

            ' Only the first Groups slots are scanned. Slots left Nothing by dropped built-in
            ' groups are skipped, so no empty G1 line is written.
            For intGroupCnt = 0 To Groups - 1
                If strGroupID(intGroupCnt) Is Nothing Then
                Else
                    ' Writes the three-field layout (title, sort field, ID) that SetFileGroupParam
                    ' and SetFileContactParam read back in their three-field case, followed by
                    ' that group's contact lines.
                    strSaveBuffer &= "G1 " & strGroupTitle(intGroupCnt).Replace(vbLf, "") & vbTab & GetGroupSortInfo(GroupSortInfo, strGroupID(intGroupCnt)) & vbTab & strGroupID(intGroupCnt) & vbCrLf '呼び出し名格納

                    If Not (strGroupContactLine(intGroupCnt) = "") Then '連絡先グループに連絡先あり
                        strSaveBuffer = strSaveBuffer & strGroupContactLine(intGroupCnt)

                    End If
                End If

            Next
            InfoErrorLog("MA(End MakeBuffer)")

            CheckSyncFlg(False)

            '成功
            Buffer = strSaveBuffer
            Return True

        Catch ex As Exception
            InfoErrorLog("MA:" & ex.Message)
            CheckSyncFlg(False)

            Buffer = ""
        End Try

        ' Reached only after an exception, with Buffer already set to "".
        Return False '失敗時
    End Function


    ''' <summary>
    ''' Runs one full sync cycle. Without an address file it just builds one from Google. Otherwise
    ''' it checks the file and Google for changes, pushes file edits and pending deletions through
    ''' SyncAddressFile, and rebuilds the file from Google whenever anything was pushed or Google
    ''' changed. The cancel flag is checked between phases, and the Exit Function paths return the
    ''' default False.
    ''' </summary>
    Public Function Synchronized() As Boolean
        '同期を行う
        '戻り:成功(True)失敗(False)

        Dim bolResult As Boolean = False
        Dim bolFileSyncFlg As Boolean = False
        Dim bolDeleteListFlg As Boolean = False

        ' Raises the sync counter. The no-file exit lowers it by one. Every other exit calls
        ' CheckSyncFlg with ClearFlg, which deletes the counter outright.
        CheckSyncFlg(True)
        InfoErrorLog("同期開始")
        pbolSilentMode = True '自動記録停止

        mstrLogString = "" '同期履歴クリア
        mbolSyncFlg = False '同期状況クリア
        ' The cancel flag is reset here, but SetInfoWinMessage runs DoEvents, so a cancel click
        ' can set it again before the check that follows.
        pbolCancelFlg = False '中断フラグクリア
        pstrNowMessage = ""

        SetInfoWinMessage("同期処理の準備中...", ToolTipIcon.Info, False)
        If Not (pbolCancelFlg = True) Then
            ' A first run has nothing to compare against, so the file is simply built from Google,
            ' and RefreshAddressFile stores the markers that later runs compare.
            If Not pclsFS.CheckFile(pstrAddressFileName) Then '初期状態(アドレス帳ファイルがない場合)時は更新チェックを行わない
                SetInfoWinMessage("Google連絡先より最新情報を取得中...", ToolTipIcon.Info, False)
                bolResult = ReMakeAddressFile(pintHMMHandle, "") 'アドレス帳用ファイルを再作成
                SetInfoWinMessage("同期処理が終了しました。", ToolTipIcon.Info, False)
                pbolSilentMode = False '自動記録再開
                CheckSyncFlg(False)
                Return bolResult
            End If

            If pbolCancelFlg = True Then
                SetInfoWinMessage("同期処理が中断されました。", ToolTipIcon.Info, True)
                pbolSilentMode = False '自動記録再開
                CheckSyncFlg(False, True)
                Return False
            End If

            Dim bolErrorFlg As Boolean = False

            ' ForFile compares the file's last write time with the one RefreshAddressFile stored
            ' after the previous rebuild.
            Dim bolUpFlg As Boolean = IsUpdate(IUMode.ForFile, bolErrorFlg, mstrEMes)

            If bolErrorFlg Then
                SetInfoWinMessage("同期処理が中断されました。", ToolTipIcon.Info, True)
                pbolSilentMode = False '自動記録再開
                CheckSyncFlg(False, True)
                Return False
            End If
            SetInfoWinMessage("Google連絡先より最新情報を取得中...", ToolTipIcon.Info, False)
            ' ForGoogle compares Google's current update markers with the ones stored at the
            ' previous rebuild. A failed read aborts the sync instead of counting as a change.
            Dim bolGoogleUpFlg As Boolean = IsUpdate(IUMode.ForGoogle, bolErrorFlg, mstrEMes)

            If bolErrorFlg Then
                SetInfoWinMessage("同期処理が中断されました。", ToolTipIcon.Info, True)
                pbolSilentMode = False '自動記録再開
                CheckSyncFlg(False, True)
                Return False
            End If


            InfoErrorLog("SN(" & bolUpFlg.ToString & ":" & bolGoogleUpFlg.ToString & ")")

            If pbolCancelFlg = True Then
                SetInfoWinMessage("同期処理が中断されました。", ToolTipIcon.Info, True)
                pbolSilentMode = False '自動記録再開
                CheckSyncFlg(False, True)
                Return False
            End If

            ' Decision table. If nothing changed, the result is True and no rebuild is flagged. If
            ' only Google changed, the rebuild flag is set and the result comes from the rebuild.
            ' If the file changed, with or without a Google change, the file is first pushed
            ' through SyncAddressFile and then rebuilt.
            If bolUpFlg = False And bolGoogleUpFlg = False Then '双方に更新なし
                mbolSyncFlg = False '同期状況クリア
                bolResult = True
            ElseIf bolUpFlg = False And bolGoogleUpFlg = True Then 'Googleのみ変更
                mbolSyncFlg = True '同期状況フラグ

            ElseIf bolUpFlg = True And bolGoogleUpFlg = False Then 'ファイルのみ変更
                bolResult = SyncAddressFile()
                If bolResult = False Then
                    SetInfoWinMessage("同期処理が中断されました。", ToolTipIcon.Info, True)
                    pbolSilentMode = False '自動記録再開
                    CheckSyncFlg(False, True)
                    ' Exit Function returns the default False.
                    Exit Function
                End If
                mbolSyncFlg = True '同期状況フラグ

                bolFileSyncFlg = True '処理後の再読み込みフラグ

            ElseIf bolUpFlg = True And bolGoogleUpFlg = True Then '双方に変更あり
                bolResult = SyncAddressFile()

                If bolResult = False Then
                    SetInfoWinMessage("同期処理が中断されました。", ToolTipIcon.Info, True)
                    pbolSilentMode = False '自動記録再開
                    CheckSyncFlg(False, True)
                    Exit Function
                End If
                mbolSyncFlg = True '同期状況フラグ

                bolFileSyncFlg = True '処理後の再読み込みフラグ
            End If

            ' A pending-deletion file forces a push even when neither side changed. This happens,
            ' for example, after RestoreGoogleContacts queued IDs or after an earlier run stopped
            ' partway.
            If bolFileSyncFlg = False Then
                If pclsFS.CheckFile(pstrOrgDataFilename) Then '前回更新情報あり
                    bolResult = SyncAddressFile()
                    If bolResult = False Then
                        SetInfoWinMessage("同期処理が中断されました。", ToolTipIcon.Info, True)
                        pbolSilentMode = False '自動記録再開
                        CheckSyncFlg(False, True)
                        Exit Function
                    End If
                    mbolSyncFlg = True '同期状況フラグ
                    bolDeleteListFlg = True '処理後の再読み込みフラグ
                End If
            End If

            If pbolCancelFlg = True Then
                SetInfoWinMessage("同期処理が中断されました。", ToolTipIcon.Info, True)
                pbolSilentMode = False '自動記録再開
                CheckSyncFlg(False, True)
                Return False
            End If

            ' Write times taken before and after the rebuild decide whether the completion balloon
            ' is shown. A missing file leaves the default DateTime.
            Dim dtBeforeRebuild As DateTime = Nothing
            Dim dtAfterRebuild As DateTime = Nothing


            If pclsFS.CheckFile(pstrAddressFileName) Then
                dtBeforeRebuild = pclsFS.GetFileInfo(pstrAddressFileName, clsFileSystem.GFIII.LastWriteTime)

            End If

            If mbolSyncFlg = True Then
                SetInfoWinMessage("Google連絡先より最新情報を取得中...", ToolTipIcon.Info, False)

                ' The rebuild also re-stores the markers that IsUpdate compares, so the next cycle
                ' sees no change unless something new happens.
                bolResult = ReMakeAddressFile(pintHMMHandle, "")

                ' A failed rebuild that was not cancelled falls through and is returned as False
                ' below.
                If bolResult = False Then
                    If pbolCancelFlg = True Then
                        SetInfoWinMessage("同期処理が中断されました。", ToolTipIcon.Info, True)
                        pbolSilentMode = False '自動記録再開
                        CheckSyncFlg(False, True)
                        Return False
                    End If
                End If

            End If

            If pclsFS.CheckFile(pstrAddressFileName) = True Then
                dtAfterRebuild = pclsFS.GetFileInfo(pstrAddressFileName, clsFileSystem.GFIII.LastWriteTime)

            End If

            pbolSilentMode = False '自動記録再開
            ' ClearFlg removes the counter outright, which ends the busy state even when nested
            ' calls raised it more than once.
            CheckSyncFlg(False, True)
            If bolResult = True Then
                ' After a pending-deletion file was processed, the balloon always appears.
                ' Otherwise it appears only when the rebuild actually rewrote the file.
                If bolDeleteListFlg Then
                    ShowBalloonTip(1000, pstrMyName, "同期処理が終了しました。", ToolTipIcon.Info)
                Else
                    If dtBeforeRebuild.ToString <> dtAfterRebuild.ToString Then
                        ShowBalloonTip(1000, pstrMyName, "同期処理が終了しました。", ToolTipIcon.Info)
                    End If
                End If
            End If

            Return bolResult
        Else
            ' Reached when a cancel request arrived during the first SetInfoWinMessage call.
            SetInfoWinMessage("同期処理が中断されました。", ToolTipIcon.Info, True)
            CheckSyncFlg(False, True)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Turns a saved address file into the active one, marked so the next sync makes Google match
    ''' it. The current Google state is rendered and parsed alongside the saved file. Groups and
    ''' changed contacts still on Google get an ID prefix rewritten to HTTP or HTTPS so the next
    ''' parse flags them for editing. Items Google lacks lose their ID so they are created again.
    ''' IDs that Google has but the saved file lacks go to the pending-deletion file. Failures show
    ''' a message box and return False.
    ''' </summary>
    Public Function RestoreGoogleContacts(ByVal TargetFileName As String) As Boolean
        '指定されたアドレス帳用ファイルを基に連絡先グループ/連絡先情報を復元する
        '戻り:成功(True)失敗(False)


        If TargetFileName = "" Then
            MsgBox("復元元となる拡張アドレス帳用のファイルが指定されていません。", MsgBoxStyle.Critical, pstrMyName)
            Return False
        End If

        If pclsFS.CheckFile(TargetFileName) = False Then
            MsgBox("復元元に指定された拡張アドレス帳用のファイルが見つかりません。", MsgBoxStyle.Critical, pstrMyName)
            Return False
        End If

        Dim CP_TEMP() As ContactParam = Nothing
        Dim CPG_TEMP() As CPG = Nothing

        '戻す

        Dim ntEncode As System.Text.Encoding = pclsFS.CheckFileCode(TargetFileName)
        If ntEncode Is Nothing Then
            ntEncode = System.Text.Encoding.GetEncoding(clsFileSystem.FILEENCODETYPE.SHIFTJIS)
        End If
        ' The original text is kept as one string so each change below can be made by replacing a
        ' line's exact text.
        Dim strORG_BUF As String = pclsFS.TextFileReadAll(TargetFileName, ntEncode.CodePage)

        ' Only the parsed arrays are used here; the update mask returned through intDummy is not
        ' needed.
        Dim intDummy = 0
        SetFileContactParam(TargetFileName, CP_TEMP, CPG_TEMP, intDummy)
        ' Empty arrays let the comparison loops below run zero times instead of failing on
        ' Nothing.
        If CP_TEMP Is Nothing Then CP_TEMP = {}
        If CPG_TEMP Is Nothing Then CPG_TEMP = {}

        '現在の情報取得及び一覧化
        Dim bolResult As Boolean = GetGroup()
        If bolResult = False Then
            MsgBox("現在のGoogle連絡先情報が取得できませんでした。", MsgBoxStyle.Critical, pstrMyName)
            Return False
        End If

        bolResult = GetContact()
        If bolResult = False Then
            MsgBox("現在のGoogle連絡先情報が取得できませんでした。", MsgBoxStyle.Critical, pstrMyName)
            Return False
        End If

        'ファイル形式変換
        Dim strSaveBuffer As String = ""

        ' The current Google state is rendered by the same writer as the address file and saved to
        ' a randomly named file in pstrDataFolder, deleted once parsed. This lets
        ' SetFileContactParam parse both sides the same way.
        bolResult = MakeAddressFile(pobjGroupFeed, pobjContactFeed, pbolBookNote3Template, strSaveBuffer)

        If bolResult = False Then
            MsgBox("現在のGoogle連絡先情報が取得できませんでした。", MsgBoxStyle.Critical, pstrMyName)
            Return False
        End If

        '保存ファイル名を作成
        Dim strSaveFilename As String = pstrDataFolder & "\" & System.IO.Path.GetRandomFileName

        '現在の連絡先情報格納(更新判断用)
        pclsFS.TextFileWrite(strSaveFilename, strSaveBuffer, False, clsFileSystem.FILEENCODETYPE.UTF16)

        Dim CP_GOOGLE() As ContactParam = Nothing
        Dim CPG_GOOGLE() As CPG = Nothing
        intDummy = 0
        ' Parsing the rendered Google state with the same reader gives both sides identical ID and
        ' update-time text to compare.
        SetFileContactParam(strSaveFilename, CP_GOOGLE, CPG_GOOGLE, intDummy)
        pclsFS.DeleteFile(strSaveFilename, clsFileSystem.FILEDELETEMODE.NoMessage)
        If CP_GOOGLE Is Nothing Then CP_GOOGLE = {}
        If CPG_GOOGLE Is Nothing Then CPG_GOOGLE = {}

        ''戻すデータとそれにより作成された保存データを比較


        Dim Counter01 As Integer = 0
        Dim Counter02 As Integer = 0
        Dim flg As Boolean = False

        Dim NextID As String = ""
        Dim RESULT As String = ""

        ' Each saved group is matched to a Google group by exact ID. System groups are neither
        ' restored nor queued for deletion.
        For Counter01 = 0 To CPG_TEMP.Length - 1
            If IsSystemGroup(CPG_TEMP(Counter01).ID) Then
                Continue For
            End If
            flg = False

            For Counter02 = 0 To CPG_GOOGLE.Length - 1
                If CPG_GOOGLE(Counter02).ID = CPG_TEMP(Counter01).ID Then
                    ' The ID is located case-insensitively in the raw line, and its first four
                    ' characters are replaced by "HTTP". SetFileContactParam sets the group-edit
                    ' bit for such IDs, and SyncGroupFunction EDIT then updates the title if it
                    ' differs. String.Replace changes every identical copy of the line.
                    Dim intKPos As Integer = InStr(1, CPG_TEMP(Counter01).Source, CPG_TEMP(Counter01).ID, vbTextCompare)
                    NextID = Mid(CPG_TEMP(Counter01).Source, 1, intKPos - 1) & "HTTP" & Mid(CPG_TEMP(Counter01).Source, intKPos + 4)   'ソート順取得後にID書き換え

                    strORG_BUF = strORG_BUF.Replace(CPG_TEMP(Counter01).Source, NextID)
                    flg = True '比較対象が見つかった

                    ' Marks the Google group as matched so it is not queued for deletion below.
                    CPG_GOOGLE(Counter02).Flg = True

                    Exit For
                End If
            Next
            If flg = False Then '現状のアドレスファイルに情報なし
                ' Cutting the line at the ID leaves an empty ID field, so the next parse flags the
                ' group for creation.
                Dim intKPos As Integer = InStr(1, CPG_TEMP(Counter01).Source, CPG_TEMP(Counter01).ID, vbTextCompare)
                NextID = Mid(CPG_TEMP(Counter01).Source, 1, intKPos - 1)

                strORG_BUF = strORG_BUF.Replace(CPG_TEMP(Counter01).Source, NextID)

            End If
        Next
        '追加された物は消す
        For Counter02 = 0 To CPG_GOOGLE.Length - 1
            If IsSystemGroup(CPG_GOOGLE(Counter02).ID) Then
                Continue For
            End If
            If CPG_GOOGLE(Counter02).Flg = False Then
                RESULT &= CPG_GOOGLE(Counter02).ID & vbCrLf

            End If
        Next

        '削除されたものは追加
        For Counter01 = 0 To CP_TEMP.Length - 1
            flg = False
            ' Contacts are matched by exact ID, and the UpDate text decides whether the saved copy
            ' differs from Google's.
            For Counter02 = 0 To CP_GOOGLE.Length - 1
                If CP_GOOGLE(Counter02).ID = CP_TEMP(Counter01).ID Then
                    '同じID場合の比較

                    If CP_GOOGLE(Counter02).UpDate <> CP_TEMP(Counter01).UpDate Then '情報が変わっている場合はHTTPS変換

                        Dim intKPos As Integer = InStr(1, CP_TEMP(Counter01).Source, CP_TEMP(Counter01).ID, vbTextCompare)
                        NextID = Mid(CP_TEMP(Counter01).Source, 1, intKPos - 1) & "HTTPS" & Mid(CP_TEMP(Counter01).Source, intKPos + 5)   'ソート順取得後にID書き換え
                        strORG_BUF = strORG_BUF.Replace(CP_TEMP(Counter01).Source, NextID)

                        flg = True '見つかりました
                        CP_GOOGLE(Counter02).Flg = True
                        Exit For
                    Else
                        flg = True '見つかりました
                        CP_GOOGLE(Counter02).Flg = True
                        Exit For
                    End If
                End If
            Next
            If flg = False Then 'ID/Updateが異なる=手動追加分?
                '見つからなかった
                Dim intKPos As Integer = InStr(1, CP_TEMP(Counter01).Source, CP_TEMP(Counter01).ID, vbTextCompare)
                ' A contact Google no longer has loses its ID here and is created again on the
                ' next sync. Only its first line is cut, so it is created once, in its first group.
                NextID = Mid(CP_TEMP(Counter01).Source, 1, intKPos - 1)

                ' A binary, case-sensitive search for the exact line, so only its first occurrence
                ' is edited.
                intKPos = InStr(1, strORG_BUF, CP_TEMP(Counter01).Source, vbBinaryCompare)
                strORG_BUF = Mid(strORG_BUF, 1, intKPos - 1) & NextID & Mid(strORG_BUF, intKPos + Len(CP_TEMP(Counter01).Source))
            End If
        Next
        ' Google contacts that no saved contact matched are queued for deletion.
        ' SyncContactFunction DELETE acts on the entries that contain people/.
        For Counter02 = 0 To CP_GOOGLE.Length - 1

            If CP_GOOGLE(Counter02).Flg = False Then 'ID/Updateが異なる=手動追加分?
                RESULT &= CP_GOOGLE(Counter02).ID & vbCrLf

            End If
        Next

        ' With nothing to delete, the pending file is left as it is, so a list from an earlier run
        ' is kept. Otherwise that list is replaced, not extended.
        If RESULT <> "" Then
            pclsFS.TextFileWrite(pstrOrgDataFilename, RESULT, False, clsFileSystem.FILEENCODETYPE.UTF16)

        End If


        ' The edited text replaces the active address file in UTF-16, whatever encoding the saved
        ' file used. Its new write time normally differs from the stored one, so the next
        ' Synchronized treats the file as changed and pushes the marks.
        pclsFS.TextFileWrite(pstrAddressFileName, strORG_BUF, False, clsFileSystem.FILEENCODETYPE.UTF16)

        Return True

    End Function
    ''' <summary>
    ''' Returns True only when ID matches a group in pobjGroupFeed whose groupType is
    ''' SYSTEM_CONTACT_GROUP. User groups and IDs missing from the feed give False. Both sides
    ''' pass through AddIDHttp before comparing. pobjGroupFeed must already be loaded.
    ''' </summary>
    Private Function IsSystemGroup(ID As String) As Boolean
        Dim retval As Boolean
        ID = pclsGC.AddIDHttp(ID)
        For intGroupCnt = 0 To pobjGroupFeed.Count - 1
            Dim entry As JObject = pobjGroupFeed(intGroupCnt)
            Dim resourceName As String = CStr(entry("resourceName"))
            resourceName = pclsGC.AddIDHttp(resourceName)
            If resourceName = ID Then
                If CStr(entry("groupType")) = "SYSTEM_CONTACT_GROUP" Then
                    retval = True
                Else
                    retval = False
                End If
                Exit For
            End If
        Next
        Return retval
    End Function
    '実際にアニメーション処理を行う
    Public Sub AniIcon()

        ' Wrapping before the lookup keeps the index within 0 to 4, even though the counter is
        ' left at 5 after the fifth frame.
        If mintAniIconNo = 5 Then mintAniIconNo = 0
        pfrmMainWin.NotifyIcon.Icon = picoWorking(mintAniIconNo)
        mintAniIconNo = mintAniIconNo + 1

        ' Lets the icon change be processed before returning.
        Application.DoEvents()
    End Sub

    'バルーンチップを表示(複数表示エラー回避)
    Private Sub ShowBalloonTip(STime As Integer, Title As String, Message As String, SIcon As ToolTipIcon)
        Dim intTaskBar As Integer = 0
        Dim bolSaveSetting As Boolean = False

        ' NotifyIcon.ShowBalloonTip stores its text in BalloonTipText. This check therefore skips
        ' a message identical to the last one shown, even after that balloon has closed.
        If pfrmMainWin.NotifyIcon.BalloonTipText = Message Then
            'すでに表示中の場合表示をスキップ

        Else
            ' When the taskbar is not already topmost, it is made topmost for the duration of the
            ' call and restored afterwards.
            intTaskBar = pclsSYS.GetTaskBarHwnd
            bolSaveSetting = pclsSYS.CheckTaskBarTopMost(intTaskBar)
            If bolSaveSetting = False Then
                pclsSYS.SetTopMost(intTaskBar, True)
            End If
            pfrmMainWin.NotifyIcon.ShowBalloonTip(STime, Title, Message, SIcon)
            If bolSaveSetting = False Then
                pclsSYS.SetTopMost(intTaskBar, False)
            End If
        End If

    End Sub

    '同期中フラグの取得
    'True=同期中
    Public Function GetSyncFlg() As Boolean
        ' WorkingFlg is the counter that CheckSyncFlg keeps in the current user's registry. A
        ' missing value reads as 0 and means no sync is running; any other value means one is.
        Dim intFlg As Integer = 0
        With pclsREG
            .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = REGKEY_CONF

            .GetValue("WorkingFlg", 0, intFlg)
            If intFlg = 0 Then
                Return False
            End If
        End With
        Return True
    End Function
    'Syncの状態表示
    'Mode=True:同期中 False:同期処理終了
    'ClearFlg=True 強制的に状態を解除する=異常同期終了時
    Public Sub CheckSyncFlg(ByVal Mode As Boolean, Optional ByVal ClearFlg As Boolean = False)
        '同期中状態の表示を変更
        Dim intFlg As Integer = 0
        ' Keeps a nested busy counter. Each Mode True call adds one and switches the tray to the
        ' busy text, menu and animation. Each Mode False call subtracts one and restores the idle
        ' tray only at 1 or below. For example, Synchronized raises it to 1, MakeAddressFile
        ' inside the rebuild raises it to 2 and lowers it back to 1, and Synchronized's final
        ' ClearFlg call deletes it. ClearFlg ignores the count and restores the idle tray at once.
        If ClearFlg = True Then
            With pclsREG
                .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
                .SubKey = REGKEY_CONF
                .DeleteKey("WorkingFlg")


                pfrmMainWin.NotifyIcon.Text = pstrMyName
                pfrmMainWin.NotifyIcon.ContextMenuStrip = pfrmMainWin.PopupMenu
                pfrmMainWin.AniTimer.Enabled = False

                pfrmMainWin.NotifyIcon.Icon = pfrmMainWin.Icon
                pbolRecvSyncMessage = False
                pstrNowMessage = ""
                InfoErrorLog("End Sync(Clear)")
            End With
        Else
            With pclsREG
                .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
                .SubKey = REGKEY_CONF

                If Mode = True Then '同期中表示
                    InfoErrorLog("Start Sync")
                    ' A missing value reads as 0, so the first start writes 1.
                    .GetValue("WorkingFlg", 0, intFlg)
                    .SetValue("WorkingFlg", intFlg + 1)

                    pfrmMainWin.NotifyIcon.Text = pstrMyName & " [同期処理中]"
                    'アニメーション削除用コントロール消去
                    pfrmMainWin.NotifyIcon.ContextMenuStrip.Close()
                    'アニメーション削除用コントロール設定
                    pfrmMainWin.NotifyIcon.ContextMenuStrip = pfrmMainWin.PopupMenu2
                    'IconをWorkingに置換
                    pfrmMainWin.AniTimer.Enabled = True

                    pfrmMainWin.NotifyIcon.Icon = picoWorking(0)

                    Application.DoEvents()
                Else
                    '同期中フラグの消去

                    .GetValue("WorkingFlg", 0, intFlg)
                    InfoErrorLog("End Sync(" & intFlg & ")")
                    ' A value of 1 or below marks the outermost end, so the value is deleted
                    ' rather than set to 0. GetSyncFlg reads a deleted value as idle too.
                    If intFlg <= 1 Then


                        .DeleteKey("WorkingFlg")
                        pfrmMainWin.NotifyIcon.Text = pstrMyName
                        'Icon差し替え
                        'アニメーション削除用コントロール消去
                        pfrmMainWin.NotifyIcon.ContextMenuStrip.Close()
                        'アニメーション削除用コントロール設定
                        pfrmMainWin.NotifyIcon.ContextMenuStrip = pfrmMainWin.PopupMenu
                        'アニメーション終了
                        pfrmMainWin.AniTimer.Enabled = False


                        'IconをBlankに置換
                        pfrmMainWin.NotifyIcon.Icon = pfrmMainWin.Icon
                        pbolRecvSyncMessage = False
                        pstrNowMessage = ""
                    Else
                        .SetValue("WorkingFlg", intFlg - 1)
                    End If
                End If
            End With
        End If

    End Sub

    Public Function Update2() As Boolean
        '処理の内容はすべてInfoWinのStartメソッド内で行われる


        pbolCancelFlg = False '中断フラグクリア
        ' Shows InfoWin modally, and the sync runs inside that dialog. While InfoWin exists,
        ' SetInfoWinMessage writes to its label instead of showing balloons.
        With InfoWin
            .Title = pstrMyName
            .Message = "同期処理の準備中..."
            .Mode = InfoWin.IWMODE.SYNCHRONIZED
            .ShowDialog()

            If Not .Result Then
                ErrorMessage("同期処理中にエラーが発生しました。")
                .Close()
                ' InfoWin is set to Nothing on both paths so later messages go back to tray
                ' balloons.
                InfoWin = Nothing

                Return False
            End If
        End With
        InfoWin.Close()

        InfoWin = Nothing

        Return True
    End Function

    Public Sub SetInfoWinMessage(ByVal Message As String, ByVal IconType As ToolTipIcon, ByVal ShowBalloonTipFlg As Boolean)
        'SyncWorking中のInfoWinContorol変更
        InfoErrorLog("SetInfoWinMessage " & Message)
        Try

            ' With the dialog open, the text goes to its label whatever the flag says. Otherwise
            ' the text is remembered in pstrNowMessage, and a balloon is shown only for a new text
            ' and only when ShowBalloonTipFlg is set. A repeated text is dropped even if the
            ' earlier one showed no balloon.
            If InfoWin IsNot Nothing Then
                InfoWin.Label1.Text = Message

            ElseIf Not pstrNowMessage = Message Then
                pstrNowMessage = Message
                If ShowBalloonTipFlg = True Then
                    ShowBalloonTip(5000, pstrMyName, Message, IconType)
                End If
            End If


            ' This DoEvents is what lets a cancel click reach pbolCancelFlg during long syncs, and
            ' callers check the flag right after their messages.
            Application.DoEvents()

        Catch ex As Exception
            ' Failures are only logged, so messaging never stops a sync.
            InfoErrorLog("SWM(ERR:" & Message & ")")

        End Try
    End Sub

    ''' <summary>
    ''' Pushes local edits in a fixed order: group creation, group edits, contact creation, contact
    ''' edits, then deletions from the pending file. Deletions run contacts first, then a fresh
    ''' group feed, then groups. Groups come first because new contacts take their group ID from the
    ''' Groups array that group creation fills. A failed step returns False and leaves the pending
    ''' file as it was, for a retry.
    ''' </summary>
    Private Function SyncAddressFile() As Boolean
        '更新差異を調べ同期を行う
        '戻り:成功(True)失敗(False)
        InfoErrorLog("SAF Start")
        SetInfoWinMessage("更新情報をチェック中...", ToolTipIcon.Info, False)

        If Not pclsFS.CheckFile(pstrAddressFileName) Then
            Return False

        End If

        Dim ContactParameter() As ContactParam = Nothing
        Dim GroupSortInfo() As CPG = Nothing
        Dim Updates As Integer = 0

        ' Updates comes back as a bit mask: 1 for a new group, 2 for a group to edit, 8 for a new
        ' contact, 16 for a contact to edit. For example, a file with one new contact and one
        ' marked contact gives 24.
        SetFileContactParam(pstrAddressFileName, ContactParameter, GroupSortInfo, Updates)
        ' The push is abandoned only when both arrays are empty, so a file with groups but no
        ' contacts still proceeds.
        If ContactParameter Is Nothing And GroupSortInfo Is Nothing Then

            Return False
        End If

        'グループ追加
        If (Updates And 1) Then
            ' SyncGroupFunction receives this same array, so the IDs it fills in are seen by the
            ' contact steps that follow.
            If Not SyncGroupFunction(SGFM.ADD, GroupSortInfo) Then
                Return False
            End If
        End If

        'グループ更新
        If (Updates And 2) Then
            If Not SyncGroupFunction(SGFM.EDIT, GroupSortInfo) Then
                Return False
            End If
        End If

        '連絡先追加
        If (Updates And 8) Then
            If Not SyncContactFunction(SGFM.ADD, ContactParameter, GroupSortInfo) Then
                Return False
            End If
        End If

        '連絡先更新
        If (Updates And 16) Then
            If Not SyncContactFunction(SGFM.EDIT, ContactParameter, GroupSortInfo) Then
                Return False
            End If

        End If
        ' Without a pending-deletion file there is nothing more to do.
        If Not pclsFS.CheckFile(pstrOrgDataFilename) Then Return True

        '連絡先削除
        Dim ntEncode As System.Text.Encoding = pclsFS.CheckFileCode(pstrOrgDataFilename)
        If ntEncode Is Nothing Then
            ntEncode = System.Text.Encoding.GetEncoding(clsFileSystem.FILEENCODETYPE.SHIFTJIS)
        End If
        Dim tmp As String

        'Read file
        tmp = pclsFS.TextFileReadAll(pstrOrgDataFilename, ntEncode.CodePage)


        ' An empty pending file is removed so Synchronized stops forcing pushes for it.
        If tmp = "" Then
            '対象ファイルなし
            pclsFS.DeleteFile(pstrOrgDataFilename, clsFileSystem.FILEDELETEMODE.NoMessage)
            Return True
        End If

        marrstrDeleteList = Split(tmp, vbCrLf)
        If marrstrDeleteList Is Nothing Then
            '対象ファイルなし
            pclsFS.DeleteFile(pstrOrgDataFilename, clsFileSystem.FILEDELETEMODE.NoMessage)
            Return True
        End If

        If Not IsArray(marrstrDeleteList) Then
            '対象ファイルなし
            pclsFS.DeleteFile(pstrOrgDataFilename, clsFileSystem.FILEDELETEMODE.NoMessage)
            Return True
        End If
        ' The cancel check comes before deletions, so nothing is removed from Google after a
        ' cancel request.
        If (pbolCancelFlg) Then Return False
        If Not SyncContactFunction(SGFM.DELETE, ContactParameter, GroupSortInfo) Then
            Return False
        End If

        ' The group feed is reloaded after the contact deletions and before the group deletions
        ' run.
        If Not GetGroup() Then
            Return False
        End If

        If pbolCancelFlg = True Then
            Return False
        End If


        'グループ削除
        If Not SyncGroupFunction(SGFM.DELETE, GroupSortInfo) Then
            Return False
        End If


        Dim Counter As Integer = 0
        tmp = ""

        '削除が行われず残った連絡先IDをファイルに書き込む
        For Counter = 0 To marrstrDeleteList.Length - 1
            If marrstrDeleteList(Counter) <> "" Then tmp &= marrstrDeleteList(Counter) & vbCrLf
        Next

        If tmp = "" Then
            pclsFS.DeleteFile(pstrOrgDataFilename, clsFileSystem.FILEDELETEMODE.NoMessage)
        Else
            pclsFS.TextFileWrite(pstrOrgDataFilename, tmp, False, ntEncode.CodePage)

        End If
        InfoErrorLog("SAF End")
        Return True
    End Function
    ''' <summary>
    ''' Group half of the push, one mode per call. ADD creates each group that has no ID and writes
    ''' the new ID into both the array and the address file. EDIT handles IDs that start with HTTP:
    ''' it updates the Google title when it differs and rewrites the line with the looked-up ID.
    ''' DELETE removes each pending entry containing contactGroups/. Every mode ends with a short
    ''' pause, and an exception returns False.
    ''' </summary>
    Private Function SyncGroupFunction(ByVal Mode As SGFM, ByVal Groups() As CPG) As Boolean
        'Googleグループ情報の内容チェックを行う

        Try
            InfoErrorLog("SGF Start")

            Dim intCounter As Integer = 0
            Dim strLine As String = ""

            Select Case Mode
                Case SGFM.ADD
                    InfoErrorLog("SGFA Start")
                    SetInfoWinMessage("更新情報をチェック中...", ToolTipIcon.Info, False)

                    'Google Contactへ追加を行う

                    If Groups IsNot Nothing Then

                        For intCounter = 0 To Groups.Length - 1
                            If Groups(intCounter).ID = "" Then 'グループ情報を追加
                                SetInfoWinMessage("Google連絡先にグループを追加中...", ToolTipIcon.Info, False)
                                Dim strID As String = ""
                                ' CreateGroup2 returns False when Google gives no ID, which aborts
                                ' the whole push.
                                If CreateGroup2(Groups(intCounter).Title, strID) = False Then
                                    Return False
                                End If
                                ' Writing into the shared array lets SyncContactFunction give this
                                ' group's ID to new contacts through their No index.
                                Groups(intCounter).ID = strID

                                mbolSyncFlg = True '同期状況フラグ

                                '追加されたグループIDを追加
                                strLine = "G1 " & Groups(intCounter).Title & vbTab & Groups(intCounter).SortInfo & vbTab & strID
                                LineSave(Groups(intCounter).Source, strLine)
                            End If

                            If pbolCancelFlg = True Then
                                Return False
                            End If

                            Application.DoEvents()
                        Next
                        'ファイルへ反映
                    End If
                    InfoErrorLog("SGFA End")
                Case SGFM.EDIT
                    '更新
                    InfoErrorLog("SGFE Start")
                    SetInfoWinMessage("更新情報をチェック中...", ToolTipIcon.Info, False)

                    If Groups IsNot Nothing Then
                        ' The feed is reloaded so the title comparison below uses Google's current
                        ' names.
                        If Not GetGroup() Then
                            Return False
                        End If
                        For intCounter = 0 To Groups.Length - 1
                            ' System groups are recognised by the prefix MakeAddressFile put on
                            ' their titles and are never edited.
                            If Groups(intCounter).ID <> "" And Not (Mid(Groups(intCounter).Title, 1, 14) = "System Group: ") Then
                                If Mid(Groups(intCounter).ID, 1, 4) = "HTTP" Then

                                    ' The marked ID is passed through DeleteIDHttp and then
                                    ' AddIDHttp so it can be compared with the feed IDs, which
                                    ' also pass through AddIDHttp.
                                    Dim idInUrl = pclsGC.AddIDHttp(pclsGC.DeleteIDHttp(Groups(intCounter).ID))
                                    Dim TitleNameDifference = False
                                    For Each group As JObject In pobjGroupFeed

                                        Dim idInFeed As String = CStr(group.SelectToken("resourceName"))
                                        idInFeed = pclsGC.AddIDHttp(idInFeed)

                                        ' When the group is absent from the feed or its name
                                        ' already matches, nothing is sent and the line keeps its
                                        ' marked ID.
                                        If idInFeed = idInUrl Then
                                            If CStr(group.SelectToken("formattedName")) = Groups(intCounter).Title Then
                                                Exit For

                                            Else
                                                TitleNameDifference = True
                                                Exit For
                                            End If

                                        End If
                                    Next

                                    If TitleNameDifference = True Then
                                        SetInfoWinMessage("Google連絡先のグループを更新中...", ToolTipIcon.Info, False)

                                        If UpdateGroup(idInUrl, Groups(intCounter).Title) = False Then
                                            Return False
                                        End If

                                        mbolSyncFlg = True '同期状況フラグ

                                        '更新されたグループIDを格納
                                        strLine = "G1 " & Groups(intCounter).Title & vbTab
                                        If Not Groups(intCounter).SortInfo = "" Then
                                            strLine &= Groups(intCounter).SortInfo
                                        End If
                                        strLine &= vbTab & idInUrl

                                        LineSave(Groups(intCounter).Source, strLine)
                                    End If
                                End If
                            End If

                            If pbolCancelFlg = True Then
                                Return False
                            End If

                            Application.DoEvents()
                        Next
                        'ファイルへ反映
                    End If
                    InfoErrorLog("SGFE End")
                Case SGFM.DELETE

                    InfoErrorLog("SGFD Start")
                    SetInfoWinMessage("更新情報をチェック中...", ToolTipIcon.Info, False)
                    ' Relies on SyncAddressFile having filled marrstrDeleteList. Entries
                    ' containing contactGroups/, in any letter case, are deleted; other entries
                    ' are left for the contact pass or kept.
                    For intCounter = 0 To marrstrDeleteList.Length - 1
                        'Google Contactから削除
                        If InStr(1, marrstrDeleteList(intCounter), "contactGroups/", vbTextCompare) > 0 Then
                            Dim strID As String = marrstrDeleteList(intCounter)
                            SetInfoWinMessage("Google連絡先から削除中...", ToolTipIcon.Info, False)

                            If DeleteGroup(strID) = False Then
                                Return False
                            End If

                            mbolSyncFlg = True '同期状況フラグ
                            ' A blanked entry is dropped when SyncAddressFile writes the pending
                            ' file back.
                            marrstrDeleteList(intCounter) = ""
                        End If

                        If pbolCancelFlg = True Then
                            Return False
                        End If
                        Application.DoEvents()
                    Next
                    InfoErrorLog("SGFD End")
            End Select
            ' A 100 ms pause follows every mode, and the UI keeps running during it.
            RequestSleep()
            InfoErrorLog("SGF End")
            Return True
        Catch ex As Exception
            InfoErrorLog("SGF Error(" & ex.Message & ")")

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Replaces the first line of the address file that exactly equals OrgLine. If no line matches,
    ''' the lines are joined back unchanged. Empty lines are then collapsed and the file is written
    ''' as UTF-16, converting any other original encoding. Every error is swallowed, so callers
    ''' cannot tell whether the line was saved.
    ''' </summary>
    Private Sub LineSave(ByVal OrgLine As String, ByVal NewLine As String)
        'アドレス帳ファイル上の行を置換する
        Try
            ' A missing file is left absent; nothing is created.
            If pclsFS.CheckFile(pstrAddressFileName) = False Then Exit Sub
            Dim ntEncode As System.Text.Encoding = pclsFS.CheckFileCode(pstrAddressFileName)
            If ntEncode Is Nothing Then
                ntEncode = System.Text.Encoding.GetEncoding(clsFileSystem.FILEENCODETYPE.SHIFTJIS)
            End If

            Dim strLinePacket As String = pclsFS.TextFileReadAll(pstrAddressFileName, ntEncode.CodePage)
            Dim strLine() As String = Split(strLinePacket, vbCrLf)
            If strLine Is Nothing Then Exit Sub

            Dim intCnt As Integer = 0
            strLinePacket = ""

            ' Only the first equal line changes. A contact listed under several groups has one
            ' identical line per group, and the later copies keep the old text.
            intCnt = Array.IndexOf(strLine, OrgLine)

            If intCnt = -1 Then
                '古い行が見つかりませんでした
                For intCnt = 0 To strLine.Length - 1
                    If strLine(intCnt) = OrgLine Then
                        strLinePacket = strLinePacket & NewLine & vbCrLf

                    Else
                        strLinePacket = strLinePacket & strLine(intCnt) & vbCrLf
                    End If
                Next
            Else
                strLine(intCnt) = NewLine
                strLinePacket = Join(strLine, vbCrLf)
            End If
            ' One Replace pass halves runs of empty lines rather than removing them all. For
            ' example, three CR+LF in a row become two, leaving one blank line.
            strLinePacket = strLinePacket.Replace(vbCrLf & vbCrLf, vbCrLf)
            pclsFS.TextFileWrite(pstrAddressFileName, strLinePacket, False, clsFileSystem.FILEENCODETYPE.UTF16)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Waits at least 100 ms without freezing the window, sleeping in 50 ms steps and running
    ''' DoEvents between them.
    ''' </summary>
    Public Sub RequestSleep()

        '指定された時間スリープする(100)
        Dim intTick As Integer = Environment.TickCount

        While (Environment.TickCount - intTick) < 100
            Thread.Sleep(50)
            Application.DoEvents()
        End While
    End Sub
    ''' <summary>
    ''' Same as RequestSleep but for at least 1000 ms; the contact-add wait polls at this rate.
    ''' </summary>
    Public Sub RequestSleep1000()
        '指定された時間スリープする(1000)
        Dim intTick As Integer = Environment.TickCount

        While (Environment.TickCount - intTick) < 1000
            Thread.Sleep(50)
            Application.DoEvents()
        End While
    End Sub
    ''' <summary>
    ''' Contact half of the push. ADD creates each contact that has no ID, rewrites its line with
    ''' the new ID and update time, and then waits for Google's contact count to change. EDIT sends
    ''' each contact whose ID starts with HTTPS through UpdateContacts2 and rewrites its line.
    ''' DELETE removes each pending people/ entry that Google still returns. It returns False on the
    ''' first failure, on cancel or on an exception.
    ''' </summary>
    Private Function SyncContactFunction(ByVal Mode As SGFM, ByVal Contacts() As ContactParam, ByVal Groups() As CPG) As Boolean
        'Google Contactへの反映
        Dim sw As Stopwatch = New Stopwatch()
        InfoErrorLog("SCF Start")


        Try

            Dim intCounter As Integer = 0
            Dim strLine As String = ""

            Select Case Mode
                Case SGFM.ADD
                    InfoErrorLog("SCFA Start")
                    sw.Start()
                    SetInfoWinMessage("更新情報をチェック中...", ToolTipIcon.Info, False)
                    'Google Contactへ追加を行う

                    For intCounter = 0 To Contacts.Length - 1
                        If Contacts(intCounter).ID = "" Then '連絡先を追加
                            SetInfoWinMessage("Google連絡先に新規追加中...", ToolTipIcon.Info, False)

                            ' The count is read before the create so the wait below can tell when
                            ' the new contact is visible. A value of -1 means the count could not
                            ' be read.
                            Dim intStartCount As Integer = GetGoogleContactCount()

                            ' A contact whose group was created in this run still has an empty
                            ' group ID. It takes the ID from Groups at index No, which
                            ' SyncGroupFunction ADD has just filled. A contact under G0 has an
                            ' empty group title. Group(0) always exists for parsed contacts.
                            If Contacts(intCounter).Group(0).ID = "" And Contacts(intCounter).Group(0).Title <> "" Then
                                Contacts(intCounter).Group(0).ID = Groups(Contacts(intCounter).Group(0).No).ID
                            End If

                            ' The array element is passed by reference, so CreateContacts writes
                            ' the new ID and update time straight into it before the line is
                            ' rebuilt.
                            If Not CreateContacts(Contacts(intCounter)) Then
                                Return False
                            End If

                            mbolSyncFlg = True '同期状況フラグ

                            '追加された連絡先IDを追加

                            strLine = MakeContactLine(Contacts(intCounter))
                            LineSave(Contacts(intCounter).Source, strLine)

                            ' Polls once a second for up to 30 seconds until the count moves away
                            ' from its starting value, then carries on either way. An unreadable
                            ' starting count skips the wait.
                            If intStartCount >= 0 Then
                                SetInfoWinMessage("追加の結果待ち...", ToolTipIcon.Info, False)
                                Dim intTick As Integer = Environment.TickCount

                                While GetGoogleContactCount() = intStartCount
                                    If (Environment.TickCount - intTick) >= 30000 Then
                                        SetInfoWinMessage("追加確認できず続行", ToolTipIcon.Info, False)
                                        Exit While
                                    End If
                                    RequestSleep1000()
                                End While
                            End If
                        End If

                        If pbolCancelFlg = True Then
                            Return False
                        End If

                        Application.DoEvents()
                    Next

                    sw.Stop()
                    InfoErrorLog("SCFA End(" & sw.Elapsed.ToString() & ")")
                Case SGFM.EDIT
                    '更新
                    InfoErrorLog("SCFE Start")
                    sw.Start()
                    SetInfoWinMessage("更新情報をチェック中...", ToolTipIcon.Info, False)

                    For intCounter = 0 To Contacts.Length - 1
                        If Contacts(intCounter).ID <> "" Then
                            '更新を行う

                            If Mid(Contacts(intCounter).ID, 1, 5) = "HTTPS" Then '変更あり
                                ' As in ADD, a group created in this run gives its new ID.
                                If Contacts(intCounter).Group(0).ID = "" And Contacts(intCounter).Group(0).Title <> "" Then
                                    Contacts(intCounter).Group(0).ID = Groups(Contacts(intCounter).Group(0).No).ID
                                End If
                                SetInfoWinMessage("Google連絡先の更新中...", ToolTipIcon.Info, False)
                                If Not UpdateContacts2(Contacts(intCounter)) Then
                                    Return False
                                End If

                                mbolSyncFlg = True '同期状況フラグ

                                ' The ID is passed through AddIDHttp before MakeContactLine writes
                                ' it, and the rebuilt line replaces the contact's stored Source
                                ' line.
                                Contacts(intCounter).ID = pclsGC.AddIDHttp(Contacts(intCounter).ID)
                                '更新された連絡先IDを格納

                                strLine = MakeContactLine(Contacts(intCounter))
                                LineSave(Contacts(intCounter).Source, strLine)
                            End If
                        End If

                        If pbolCancelFlg = True Then
                            Return False
                        End If

                        Application.DoEvents()
                    Next
                    sw.Stop()
                    InfoErrorLog("SCFE End(" & sw.Elapsed.ToString() & ")")
                Case SGFM.DELETE
                    InfoErrorLog("SCFD Start")
                    SetInfoWinMessage("更新情報をチェック中...", ToolTipIcon.Info, False)
                    For intCounter = 0 To marrstrDeleteList.Length - 1
                        If InStr(1, marrstrDeleteList(intCounter), "people/", vbTextCompare) > 0 Then

                            ' A contact that Google no longer returns is not deleted, but its
                            ' entry is still blanked, so it is not retried.
                            If pclsGC.Retrieve(marrstrDeleteList(intCounter)) IsNot Nothing Then
                                SetInfoWinMessage("Google連絡先から削除中...", ToolTipIcon.Info, False)
                                If DeleteContacts(marrstrDeleteList(intCounter)) = False Then
                                    Return False
                                End If

                                mbolSyncFlg = True '同期状況フラグ
                                marrstrDeleteList(intCounter) = ""
                            End If
                            marrstrDeleteList(intCounter) = ""

                        End If
                        If pbolCancelFlg = True Then
                            Return False
                        End If
                        Application.DoEvents()
                    Next
                    InfoErrorLog("SCFD End")
            End Select
            ' The same 100 ms pause as the group pass.
            RequestSleep()
            Return True

        Catch ex As Exception
            InfoErrorLog("SCF Error(" & ex.Message & ")")
            Return False
        End Try
    End Function
    Private Function SetFileContactParam(ByVal TargetFileName As String, ByRef ContactValue() As ContactParam, ByRef Groups() As CPG, Optional ByRef UpDateFlg As Integer = 0) As Integer
        'アドレス帳用ファイルに記載されている連絡先パラメータを取得する
        'TargetFileName:取得元のファイル名
        'ContactValue():TargetFileNameから連絡先をパラメータ化した値
        'Groups():取得したグループ情報
        'ファイルに記述されている連絡先の数
        'UpdateFlag:更新有無

        Try
            Dim bolEndFlg As Boolean = False
            InfoErrorLog("SFCP(Start)")
            ' Both output arrays are cleared first. UpDateFlg is not cleared, so bits the caller
            ' passes in stay set.
            ContactValue = Nothing
            Groups = Nothing
            Dim ntEncode As System.Text.Encoding = pclsFS.CheckFileCode(TargetFileName)
            If ntEncode Is Nothing Then
                ntEncode = System.Text.Encoding.GetEncoding(clsFileSystem.FILEENCODETYPE.SHIFTJIS)
            End If

            Dim arrstrData() As String
            arrstrData = Split(pclsFS.TextFileReadAll(TargetFileName, ntEncode.CodePage), vbCrLf)
            InfoErrorLog("SFCP(End SplitBuffer)")
            If arrstrData Is Nothing Then Return 0
            If arrstrData.Length < 1 Then Return 0
            Dim intLineCounter As Integer = 0
            Dim intCntrValue As Integer = 0
            Dim strGLastValue As String = ""
            Dim intACounterOrg As Integer = 0
            Dim strHeaderNameList() As String = Split(psttMainConfig.ViewItemOpt, ",")
            Dim iMPos As Integer = 0
            Dim GroupCounter As Integer = 0
            Dim strGIDLastValue As String = ""
            Dim intListLastValue As Integer = 0


            InfoErrorLog("SFCP(Start AnalyzeFunction)")


            ' Lines are processed top to bottom because a contact belongs to the nearest group
            ' line above it.
            For intLineCounter = 0 To arrstrData.Length - 1 '連絡先及びグループ情報を分離し記載されている順に回る
                If arrstrData(intLineCounter) <> "" Then 'ブランク行でない場合
                    If arrstrData(intLineCounter) Is Nothing Then
                        Exit For
                    End If

                    If arrstrData(intLineCounter) Like "[G g]# *" Then '指定された行はグループ情報らしい
                        intCntrValue = Val(Mid(arrstrData(intLineCounter), 2, InStr(1, arrstrData(intLineCounter), " ", vbTextCompare) - 2))
                        ' After G0 the tracked group is reset to an empty title and ID with index
                        ' 0. This is how contacts in the ungrouped section get a group entry with
                        ' an empty title.
                        If intCntrValue = 0 Then
                            '何もしない(アドレス帳用ファイルの先頭行に記述されたアドレス帳呼び出し名称?)
                            strGLastValue = ""
                            strGIDLastValue = ""
                            intListLastValue = 0
                        ElseIf intCntrValue = 1 Then '連絡先グループ格納
                            Dim intStart As Integer = 0 '先頭空白ポインタ
                            intStart = InStr(1, arrstrData(intLineCounter), " ", vbTextCompare)
                            strGLastValue = Mid(arrstrData(intLineCounter), intStart + 1)
                            ReDim Preserve Groups(GroupCounter)
                            If InStr(1, strGLastValue, vbTab, vbTextCompare) = 0 Then 'タブなし=Ver4.0beta3以前の古い形式
                                'グループ名のみ格納
                                Groups(GroupCounter).Title = ConvTKSPChar(CONVTKSP_MODE.DECODE, strGLastValue)
                                Groups(GroupCounter).ID = ""
                                Groups(GroupCounter).SortInfo = ""
                                Groups(GroupCounter).Source = arrstrData(intLineCounter)
                                ' The test is true only while bit 1 is clear, and Xor then sets
                                ' it, so bits are only ever added. For example, a mask of 16
                                ' becomes 17.
                                If ((Not UpDateFlg) And 1) <> 0 Then
                                    UpDateFlg = UpDateFlg Xor 1
                                End If
                            Else '正しい形式
                                'グループ名及びGoogleグループID/ソート用項目格納
                                Dim arrstrGroups() As String = Split(strGLastValue, vbTab)
                                Select Case arrstrGroups.Length
                                    Case 1
                                        Groups(GroupCounter).Title = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrGroups(0))
                                        Groups(GroupCounter).ID = ""
                                        Groups(GroupCounter).SortInfo = ""
                                        Groups(GroupCounter).Source = arrstrData(intLineCounter)
                                        If ((Not UpDateFlg) And 1) <> 0 Then
                                            UpDateFlg = UpDateFlg Xor 1
                                        End If
                                    ' With two fields the second is used as both ID and sort
                                    ' field. An ID starting with HTTP, compared case-sensitively,
                                    ' sets the group-edit bit.
                                    Case 2
                                        Groups(GroupCounter).Title = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrGroups(0))
                                        Groups(GroupCounter).ID = arrstrGroups(1)
                                        Groups(GroupCounter).SortInfo = arrstrGroups(1)
                                        Groups(GroupCounter).Source = arrstrData(intLineCounter)
                                        If Mid(Groups(GroupCounter).ID, 1, 4) = "HTTP" Then
                                            If ((Not UpDateFlg) And 2) <> 0 Then
                                                UpDateFlg = UpDateFlg Xor 2
                                            End If
                                        End If
                                    Case 3 '※ソート項目, GoogleID
                                        Groups(GroupCounter).Title = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrGroups(0))
                                        Groups(GroupCounter).ID = arrstrGroups(2)
                                        Groups(GroupCounter).SortInfo = arrstrGroups(1)
                                        Groups(GroupCounter).Source = arrstrData(intLineCounter)
                                        If Mid(Groups(GroupCounter).ID, 1, 4) = "HTTP" Then
                                            If ((Not UpDateFlg) And 2) <> 0 Then
                                                UpDateFlg = UpDateFlg Xor 2
                                            End If
                                        End If
                                End Select
                            End If
                            ' An empty ID after the tabs, as RestoreGoogleContacts leaves a group
                            ' that Google no longer has, also marks the group to be created.
                            If Groups(GroupCounter).ID = "" And Groups(GroupCounter).Title <> "" And ((Not UpDateFlg) And 1) <> 0 Then
                                UpDateFlg = UpDateFlg Xor 1
                            End If

                            ' These three values describe the current group for every contact line
                            ' until the next G line.
                            strGLastValue = Groups(GroupCounter).Title
                            strGIDLastValue = Groups(GroupCounter).ID
                            intListLastValue = GroupCounter
                            GroupCounter = GroupCounter + 1
                        End If
                    Else
                        Dim bolUpFlg As Boolean = False
                        ' Contact lines are comma-separated. Padding to twelve fields means a
                        ' short line reads empty strings instead of failing. Fields 0 to 2 hold
                        ' name, mail and update time, field 6 the note and field 11 the ID.
                        Dim arrstrLine() As String = Split(arrstrData(intLineCounter), ",")
                        If arrstrLine.Length <= 11 Then
                            ReDim Preserve arrstrLine(11)
                        End If

                        '連絡先グループ名に一致したものを探す
                        If arrstrLine Is Nothing Then
                        Else
                            If IsArray(arrstrLine) Then
                                Dim strContactID As String = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(11)) 'アドレス帳用ファイル形式によるGoogle Contact ID予約位置
                                '現状を比較
                                If strContactID <> "" Then '連絡先が既に存在する

                                    If IsArray(ContactValue) Then
                                        '過去の解析分中に存在する場合既設分を更新
                                        Dim intNowCounter As Integer = 0
                                        Dim bolHitFlg As Boolean = False
                                        ' A linear search over the contacts parsed so far,
                                        ' ignoring letter case.
                                        For intNowCounter = 0 To ContactValue.Length - 1
                                            If LCase(ContactValue(intNowCounter).ID) = LCase(strContactID) Then
                                                bolHitFlg = True
                                                Exit For
                                            End If
                                        Next

                                        '過去の解析分に存在
                                        If bolHitFlg Then
                                            intACounterOrg = intNowCounter
                                            If "HTTPS://" = Mid(ContactValue(intACounterOrg).ID, 1, 8) Then
                                                '更新判断項目を初期化
                                                If "HTTPS://" = Mid(strContactID, 1, 8) Then
                                                    bolUpFlg = True
                                                Else
                                                    bolUpFlg = False
                                                End If
                                            Else
                                                If "HTTPS://" = Mid(strContactID, 1, 8) Then
                                                    bolUpFlg = True
                                                Else
                                                    bolUpFlg = False
                                                End If
                                            End If
                                        Else '初めての格納
                                            ' First time this ID is seen: a new element is
                                            ' appended and filled from this line.
                                            ReDim Preserve ContactValue(ContactValue.Length)
                                            intACounterOrg = ContactValue.Length - 1
                                            bolUpFlg = True
                                        End If
                                    Else
                                        ReDim Preserve ContactValue(0)
                                        intACounterOrg = 0
                                        bolUpFlg = True
                                    End If

                                    If "HTTPS://" = Mid(strContactID, 1, 8) Then
                                        If ((Not UpDateFlg) And 16) <> 0 Then
                                            UpDateFlg = UpDateFlg Xor 16
                                        End If
                                    End If
                                Else
                                    ' A line without ID always becomes a new element and sets the
                                    ' new-contact bit. Two such lines for the same person give two
                                    ' new contacts.
                                    If IsArray(ContactValue) Then
                                        ReDim Preserve ContactValue(ContactValue.Length)
                                    Else
                                        ReDim Preserve ContactValue(0)
                                    End If
                                    intACounterOrg = ContactValue.Length - 1
                                    bolUpFlg = True
                                    If ((Not UpDateFlg) And 8) <> 0 Then
                                        UpDateFlg = UpDateFlg Xor 8
                                    End If
                                End If

                                If Not bolEndFlg Then
                                    With ContactValue(intACounterOrg)

                                        If bolUpFlg Then

                                            .ID = strContactID
                                            .FullName = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(0))

                                            .MailAddress = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(1))

                                            .UpDate = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(2))

                                            ' Fields 3 to 5 and 7 to 10 are the configurable
                                            ' columns. The first seven ViewItemOpt codes say what
                                            ' each one holds, in the order MakeContactLine writes
                                            ' them.
                                            Dim strTemp1 As String = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(3))
                                            Dim strTemp2 As String = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(4))
                                            Dim strTemp3 As String = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(5))

                                            Dim strTemp4 As String = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(7))
                                            Dim strTemp5 As String = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(8))
                                            Dim strTemp6 As String = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(9))

                                            Dim strTemp7 As String = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(10))

                                            Dim fin As Integer = strHeaderNameList.Length - 1

                                            ' Column codes are 1 kana name, 2 and 3 second and
                                            ' third mail, 4 to 6 phone numbers, 7 address; 0 or
                                            ' any other code leaves the column unread. For
                                            ' example, "1,4,0,2,0,0,7" reads field 3 as kana,
                                            ' field 4 as phone, field 7 as second mail and field
                                            ' 10 as address. Codes past the seventh are ignored,
                                            ' and a non-numeric code raises and ends the parse.
                                            For iMPos = 0 To fin
                                                Select Case iMPos
                                                    Case 0
                                                        Select Case CInt(strHeaderNameList(iMPos))

                                                            Case 1
                                                                .KanaName = strTemp1
                                                            Case 2
                                                                .MailAddress2 = strTemp1
                                                            Case 3
                                                                .MailAddress3 = strTemp1
                                                            Case 4
                                                                .PhoneNo = strTemp1
                                                            Case 5
                                                                .PhoneNo2 = strTemp1
                                                            Case 6
                                                                .PhoneNo3 = strTemp1
                                                            Case 7
                                                                .Address = strTemp1
                                                        End Select
                                                    Case 1
                                                        Select Case CInt(strHeaderNameList(iMPos))
                                                            Case 1
                                                                .KanaName = strTemp2
                                                            Case 2
                                                                .MailAddress2 = strTemp2
                                                            Case 3
                                                                .MailAddress3 = strTemp2
                                                            Case 4
                                                                .PhoneNo = strTemp2
                                                            Case 5
                                                                .PhoneNo2 = strTemp2
                                                            Case 6
                                                                .PhoneNo3 = strTemp2
                                                            Case 7
                                                                .Address = strTemp2
                                                        End Select
                                                    Case 2
                                                        ' With the template option, the third configurable
                                                        ' column holds the template text whatever its code
                                                        ' says.
                                                        If pbolBookNote3Template Then
                                                            'テンプレート使用の場合
                                                            .Template = strTemp3
                                                        Else
                                                            .Template = Nothing
                                                            '旧書式
                                                            Select Case CInt(strHeaderNameList(iMPos))
                                                                Case 1
                                                                    .KanaName = strTemp3
                                                                Case 2
                                                                    .MailAddress2 = strTemp3
                                                                Case 3
                                                                    .MailAddress3 = strTemp3
                                                                Case 4
                                                                    .PhoneNo = strTemp3
                                                                Case 5
                                                                    .PhoneNo2 = strTemp3
                                                                Case 6
                                                                    .PhoneNo3 = strTemp3
                                                                Case 7
                                                                    .Address = strTemp3
                                                            End Select

                                                        End If
                                                    Case 3
                                                        Select Case CInt(strHeaderNameList(iMPos))
                                                            Case 1
                                                                .KanaName = strTemp4
                                                            Case 2
                                                                .MailAddress2 = strTemp4
                                                            Case 3
                                                                .MailAddress3 = strTemp4
                                                            Case 4
                                                                .PhoneNo = strTemp4
                                                            Case 5
                                                                .PhoneNo2 = strTemp4
                                                            Case 6
                                                                .PhoneNo3 = strTemp4
                                                            Case 7
                                                                .Address = strTemp4
                                                        End Select
                                                    Case 4
                                                        Select Case CInt(strHeaderNameList(iMPos))
                                                            Case 1
                                                                .KanaName = strTemp5
                                                            Case 2
                                                                .MailAddress2 = strTemp5
                                                            Case 3
                                                                .MailAddress3 = strTemp5
                                                            Case 4
                                                                .PhoneNo = strTemp5
                                                            Case 5
                                                                .PhoneNo2 = strTemp5
                                                            Case 6
                                                                .PhoneNo3 = strTemp5
                                                            Case 7
                                                                .Address = strTemp5
                                                        End Select
                                                    Case 5
                                                        Select Case CInt(strHeaderNameList(iMPos))
                                                            Case 1
                                                                .KanaName = strTemp6
                                                            Case 2
                                                                .MailAddress2 = strTemp6
                                                            Case 3
                                                                .MailAddress3 = strTemp6
                                                            Case 4
                                                                .PhoneNo = strTemp6
                                                            Case 5
                                                                .PhoneNo2 = strTemp6
                                                            Case 6
                                                                .PhoneNo3 = strTemp6
                                                            Case 7
                                                                .Address = strTemp6
                                                        End Select
                                                    Case 6
                                                        Select Case CInt(strHeaderNameList(iMPos))
                                                            Case 1
                                                                .KanaName = strTemp7
                                                            Case 2
                                                                .MailAddress2 = strTemp7
                                                            Case 3
                                                                .MailAddress3 = strTemp7
                                                            Case 4
                                                                .PhoneNo = strTemp7
                                                            Case 5
                                                                .PhoneNo2 = strTemp7
                                                            Case 6
                                                                .PhoneNo3 = strTemp7
                                                            Case 7
                                                                .Address = strTemp7
                                                        End Select
                                                End Select
                                            Next
                                            .Note = ConvTKSPChar(CONVTKSP_MODE.DECODE, arrstrLine(6))
                                        End If

                                        ' A group entry is added only when this contact lacks the
                                        ' current group ID. Source is then set to this line, so it
                                        ' holds the last line that added a membership.
                                        If IsArray(.Group) Then
                                            Dim intLoop As Integer = 0
                                            Dim bolGFlg As Boolean = False
                                            For intLoop = 0 To .Group.Length - 1
                                                If LCase(.Group(intLoop).ID) = LCase(ConvTKSPChar(CONVTKSP_MODE.DECODE, strGIDLastValue)) Then
                                                    bolGFlg = True
                                                    Exit For
                                                End If
                                            Next
                                            If Not bolGFlg Then
                                                ReDim Preserve .Group(.Group.Length)
                                                .Group(.Group.Length - 1).Title = ConvTKSPChar(CONVTKSP_MODE.DECODE, strGLastValue)
                                                .Group(.Group.Length - 1).ID = ConvTKSPChar(CONVTKSP_MODE.DECODE, strGIDLastValue)
                                                ' Group IDs pass through AddIDHttp, matching the
                                                ' form SetContactParam gives Google's membership
                                                ' IDs.
                                                .Group(.Group.Length - 1).ID = pclsGC.AddIDHttp(.Group(.Group.Length - 1).ID)
                                                ' No is the group's index in Groups.
                                                ' SyncContactFunction uses it to fetch an ID created
                                                ' during the same push.
                                                .Group(.Group.Length - 1).No = intListLastValue
                                                'ソース格納
                                                .Source = arrstrData(intLineCounter)
                                            End If
                                        Else
                                            ReDim Preserve .Group(0)
                                            .Group(0).Title = ConvTKSPChar(CONVTKSP_MODE.DECODE, strGLastValue)
                                            .Group(0).ID = ConvTKSPChar(CONVTKSP_MODE.DECODE, strGIDLastValue)
                                            .Group(0).ID = pclsGC.AddIDHttp(.Group(0).ID)
                                            .Group(0).No = intListLastValue
                                            '初期配列作成
                                            .Source = arrstrData(intLineCounter)
                                        End If
                                    End With

                                End If
                            End If

                        End If
                    End If
                End If

                If pbolCancelFlg = True Then
                    ContactValue = Nothing
                    Groups = Nothing
                    Return 0
                End If

                Application.DoEvents()

                If bolEndFlg Then
                    ContactValue = Nothing
                    Groups = Nothing
                    Return 0
                End If
            Next

            If ContactValue Is Nothing Or Not IsArray(ContactValue) Then
                If Groups Is Nothing Or Not IsArray(Groups) Then
                    InfoErrorLog("SFCP(End(C=0:G=0))")
                Else
                    InfoErrorLog("SFCP(End(C=0:G=" & Groups.Length - 1 & "))")
                End If
                Return 0
            Else
                If Groups Is Nothing Or Not IsArray(Groups) Then
                    InfoErrorLog("SFCP(End(C=" & ContactValue.Length - 1 & ":G=0))")
                Else
                    InfoErrorLog("SFCP(End(C=" & ContactValue.Length - 1 & ":G=" & Groups.Length - 1 & "))")
                End If

                Return ContactValue.Length - 1
            End If
        Catch ex As Exception
            ' Errors are logged and reported as 0, and the arrays keep whatever had been parsed.
            InfoErrorLog("SFCP(ERR:" & ex.Source & ")")
            InfoErrorLog("SFCP(ERR:" & ex.Message & ")")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Decides whether one side changed since the last rebuild by comparing current values with
    ''' those RefreshAddressFile stored under the account's registry key. ForFile needs no network.
    ''' ForGoogle reads Google's markers and reports a failed read through ErrorFlg rather than as a
    ''' change. Other modes return False.
    ''' </summary>
    Private Function IsUpdate(ByVal Mode As IUMode, ByRef ErrorFlg As Boolean, ByRef ErrorMessage As String) As Boolean
        '更新状況。
        'True=更新あり False=更新なし

        Dim dtSavedFileTime As New DateTime
        Dim dtFileTime As New DateTime
        ErrorFlg = False
        ErrorMessage = ""

        Select Case Mode
            Case IUMode.ForFile
                'アドレス帳用ファイルの更新日時を使用

                '前回起動時の情報取得
                With pclsREG
                    .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
                    ' Each account has its own stored values under REGKEY_ACCOUNT.
                    .SubKey = clsGoogleContacts.REGKEY_ACCOUNT & "\" & pstrActiveAccount
                    Try
                        Dim strDate As String = Nothing
                        .GetValue("PrevAddresssFileUpdateTime", Nothing, strDate)
                        ' A missing or unparsable value leaves the default DateTime, which differs
                        ' from any real write time and so reports a change.
                        dtSavedFileTime = DateTime.Parse(strDate)
                    Catch ex As Exception
                        InfoErrorLog("GCB:IU PrevAddresssFileUpdateTime except")

                    End Try
                End With

                '前回起動時の値と異なることで更新有りと判断
                If pclsFS.CheckFile(pstrAddressFileName) Then
                    ' A missing file also leaves the default DateTime, so a missing file and a
                    ' missing stored time compare equal.
                    dtFileTime = pclsFS.GetFileInfo(pstrAddressFileName, clsFileSystem.GFIII.LastWriteTime)

                End If
                ' The times are compared through their default ToString text, so only what that
                ' format shows counts.
                If dtSavedFileTime.ToString = dtFileTime.ToString Then
                    Return False 'アドレス帳に更新なし
                Else
                    Return True 'アドレス帳に更新あり
                End If


            Case IUMode.ForGoogle
                'Googleに登録された最終更新情報を取得し前回起動時の状況と比較 False=更新なし
                Dim dtLastGroupDate As DateTime = Nothing
                Dim dtLastContactDate As DateTime = Nothing
                Dim dtOldGroupDate As DateTime = Nothing
                Dim dtOldContactDate As DateTime = Nothing

                Dim strNowLastGroupUpdateValue As String = ""
                Dim strNowLastContactUpdateValue As String = ""
                Dim strOldLastGroupUpdateValue As String = ""
                Dim strOldLastContactUpdateValue As String = ""

                '現状Google登録状況取得
                If pclsGC.GetGoogleLastDate(dtLastGroupDate, dtLastContactDate, strNowLastGroupUpdateValue, strNowLastContactUpdateValue) = False Then
                    ErrorFlg = True
                    ErrorMessage = "Google連絡先の更新情報が正常に取得できませんでした。"

                    Return False

                End If
                InfoErrorLog("GCB:IS(N=" & dtLastGroupDate.ToString & "-" & dtLastContactDate.ToString & ")")
                InfoErrorLog("GCB:IS(N=" & strNowLastGroupUpdateValue & "-" & strNowLastContactUpdateValue & ")")

                '前回起動時の情報取得
                With pclsREG
                    .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
                    .SubKey = clsGoogleContacts.REGKEY_ACCOUNT & "\" & pstrActiveAccount
                    Try
                        Dim strDate As String = Nothing
                        .GetValue("OldGroupUpdateTime", Nothing, strDate)
                        dtOldGroupDate = DateTime.Parse(strDate)
                    Catch ex As Exception
                        InfoErrorLog("GCB:IS OldGroupUpdateTime except")
                    End Try
                    Try
                        Dim strDate As String = Nothing
                        .GetValue("OldContactUpdateTime", Nothing, strDate)
                        dtOldContactDate = DateTime.Parse(strDate)
                    Catch ex As Exception
                        InfoErrorLog("GCB:IS OldContactUpdateTime except")
                    End Try
                    .GetValue("OldGroupUpdateID", "", strOldLastGroupUpdateValue)
                    .GetValue("OldContactUpdateID", "", strOldLastContactUpdateValue)
                End With

                InfoErrorLog("GCB:IS(O=" & dtOldGroupDate.ToString & "-" & dtOldContactDate.ToString & ")")
                InfoErrorLog("GCB:IS(O=" & strOldLastGroupUpdateValue & "-" & strOldLastContactUpdateValue & ")")

                ' Any one of the four markers differing counts as a change; the order of the tests
                ' does not affect the result.
                If Not strOldLastGroupUpdateValue = strNowLastGroupUpdateValue Then
                    Return True
                End If

                If Not dtOldGroupDate.ToString = dtLastGroupDate.ToString Then
                    Return True
                End If

                If Not strOldLastContactUpdateValue = strNowLastContactUpdateValue Then
                    Return True
                End If

                If Not dtOldContactDate.ToString = dtLastContactDate.ToString Then
                    Return True
                End If

                Return False

            Case Else '※ここに来ることは無い
                Return False

        End Select
    End Function
    ''' <summary>
    ''' Builds one contact line: name, mail and update time, then one column per ViewItemOpt code,
    ''' the note after the third column, and the ID last, each field passed through ConvTKSPChar
    ''' ENCODE. For example, codes "1,4,0,2,0,0,7" give name, mail, update, kana, phone, empty,
    ''' note, mail2, empty, empty, address and ID. That is twelve fields, which SetFileContactParam
    ''' reads back by position.
    ''' </summary>
    Private Function MakeContactLine(ByVal CP As ContactParam) As String
        'アドレス帳用ファイル1行分の文字列を結合し返す
        Dim strTemp As String = ""
        Dim strMakeList() As String = Split(psttMainConfig.ViewItemOpt, ",") '表示項目表示開始位置
        ' Whether the third column holds the template comes from pclsTK.IsBookNote3Template.
        Dim bolTemplateFlg As Boolean = pclsTK.IsBookNote3Template

        strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.FullName) & ","
        strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.MailAddress) & ","
        strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.UpDate) & ","

        For Counter As Integer = 0 To strMakeList.Length - 1
            If Counter = 2 And bolTemplateFlg Then
                strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.Template) & ","
            Else

                ' A code outside 0 to 7 writes nothing, not even a comma, so every later field
                ' moves one position left.
                Select Case CInt(strMakeList(Counter))
                    Case 0 'なし
                        strTemp &= ","
                    Case 1 'ふりがな
                        strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.KanaName) & ","
                    Case 2 'メール2
                        strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.MailAddress2) & ","
                    Case 3 'メール3
                        strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.MailAddress3) & ","
                    Case 4
                        strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.PhoneNo) & ","
                    Case 5
                        strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.PhoneNo2) & ","
                    Case 6
                        strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.PhoneNo3) & ","
                    Case 7 '住所
                        strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.Address) & ","
                End Select
            End If
            ' The note is written only after the third column, so with fewer than three codes the
            ' line has no note field.
            If Counter = 2 Then
                'メモ格納
                If CP.Note <> "" Then
                    strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.Note) & ","
                Else
                    strTemp &= ","
                End If
            End If
        Next

        ' No comma follows the ID, so it is always the last field.
        strTemp &= ConvTKSPChar(CONVTKSP_MODE.ENCODE, CP.ID) 'ID

        Return strTemp
    End Function
    ''' <summary>
    ''' Returns the sort field of the first group with exactly this ID, or "" when no group matches
    ''' or no groups were read.
    ''' </summary>
    Private Function GetGroupSortInfo(ByVal Groups() As CPG, ByVal GroupID As String) As String
        'グループソート情報を取得

        If Groups Is Nothing Then
            Return ""
        End If

        Dim intCntr As Integer = 0
        For intCntr = 0 To Groups.Length - 1
            If Groups(intCntr).ID = GroupID Then
                Return Groups(intCntr).SortInfo
            End If
        Next
        Return ""
    End Function


    ''' <summary>
    ''' Reports success whenever pclsGC.UpdateGroup returns an object.
    ''' </summary>
    Public Function UpdateGroup(Optional ByVal GroupID As String = "", Optional ByVal GroupTitle As String = "") As Boolean
        'グーグル連絡先のグループを変更


        If pclsGC.UpdateGroup(GroupID, GroupTitle) Is Nothing Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' At least a name or a mail address is required. Only the first group is sent to Google. The
    ''' group feed is loaded first if it is not yet present. On success NewContact takes the
    ''' created contact's ID and update time.
    ''' </summary>
    Public Function CreateContacts(ByRef NewContact As ContactParam) As Boolean
        '新規連絡先の追加

        ErrorMessage("")

        If CallCheck() = False Then Return False
        If NewContact.FullName = "" And NewContact.MailAddress = "" Then
            ErrorMessage("名前とメールアドレスが指定されていません。")

            Return False

        End If

        If pobjGroupFeed Is Nothing Then
            If GetGroup() = False Then
                Return False
            End If
        End If

        Dim strID As String = ""

        ' Only the first group's ID is sent; it stays "" when the contact has no groups.
        If Not NewContact.Group Is Nothing And NewContact.Group.Length <> 0 Then
            strID = NewContact.Group(0).ID
        End If

        Dim objContact As JObject = pclsGC.CreateContact(NewContact.FullName, NewContact.KanaName, NewContact.MailAddress, NewContact.MailAddress2, NewContact.MailAddress3, NewContact.PhoneNo, NewContact.PhoneNo2, NewContact.PhoneNo3, NewContact.Address, strID)
        If objContact IsNot Nothing Then
            ' The new ID is stored through AddIDHttp, and the update time is read from the first
            ' metadata source, the same paths SetContactParam reads. The saved line therefore
            ' matches what a later rebuild writes.
            NewContact.ID = pclsGC.AddIDHttp(CStr(objContact("resourceName")))
            NewContact.UpDate = CStr(objContact.SelectToken("metadata.sources[0].updateTime"))
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Updates one Google contact from TargetContact, sending only what changed. It fetches the
    ''' live contact, maps it with SetContactParam and compares field by field. Within the mail and
    ''' phone sets, a change in a later item resends the earlier ones too, and a kana change resends
    ''' the full name. Only the first group is compared. After the update it polls until Google
    ''' reports the same update time. It returns True when nothing differed.
    ''' </summary>
    Public Function UpdateContacts2(ByVal TargetContact As ContactParam) As Boolean

        Try

            Dim NewFullName As String = Nothing
            Dim NewKanaName As String = Nothing
            Dim NewMailAddress1 As String = Nothing
            Dim NewMailAddress2 As String = Nothing
            Dim NewMailAddress3 As String = Nothing
            Dim NewPhone1 As String = Nothing
            Dim NewPhone2 As String = Nothing
            Dim NewPhone3 As String = Nothing
            Dim NewAddress As String = Nothing
            Dim NewID As String = Nothing

            ErrorMessage("")
            If CallCheck() = False Then Return False
            If TargetContact.ID = "" Or TargetContact.ID Is Nothing Then
                ErrorMessage("指定連絡先情報は不正です。")

                Return False

            End If
            'Google Contactから連絡先情報取得
            Dim GoogleContact As Newtonsoft.Json.Linq.JObject = pclsGC.Retrieve(TargetContact.ID)

            If GoogleContact Is Nothing Then
                ErrorMessage("指定された連絡先は見つかりませんでした。")
                Return False
            End If

            Dim GoogleContactParam As ContactParam
            GoogleContactParam = Nothing
            SetContactParam(GoogleContact, GoogleContactParam)

            Dim bolAnserChangeFlg As Boolean = False

            'Google Contact上のデータと現状を比較

            If TargetContact.FullName <> GoogleContactParam.FullName Then
                NewFullName = TargetContact.FullName

                bolAnserChangeFlg = True
            End If

            If TargetContact.KanaName <> GoogleContactParam.KanaName Then

                NewFullName = TargetContact.FullName
                NewKanaName = TargetContact.KanaName
                bolAnserChangeFlg = True
            End If

            If TargetContact.MailAddress <> GoogleContactParam.MailAddress Then
                NewMailAddress1 = TargetContact.MailAddress
                bolAnserChangeFlg = True
            End If

            If TargetContact.MailAddress2 <> GoogleContactParam.MailAddress2 Then
                NewMailAddress1 = TargetContact.MailAddress
                NewMailAddress2 = TargetContact.MailAddress2
                bolAnserChangeFlg = True
            End If

            ' For example, when only the third mail differs, NewMailAddress1 to 3 are all set and
            ' the name and phone values stay Nothing.
            If TargetContact.MailAddress3 <> GoogleContactParam.MailAddress3 Then
                NewMailAddress1 = TargetContact.MailAddress
                NewMailAddress2 = TargetContact.MailAddress2
                NewMailAddress3 = TargetContact.MailAddress3
                bolAnserChangeFlg = True
            End If

            If TargetContact.PhoneNo <> GoogleContactParam.PhoneNo Then
                NewPhone1 = TargetContact.PhoneNo
                bolAnserChangeFlg = True
            End If

            If TargetContact.PhoneNo2 <> GoogleContactParam.PhoneNo2 Then
                NewPhone1 = TargetContact.PhoneNo
                NewPhone2 = TargetContact.PhoneNo2
                bolAnserChangeFlg = True
            End If

            If TargetContact.PhoneNo3 <> GoogleContactParam.PhoneNo3 Then
                NewPhone1 = TargetContact.PhoneNo
                NewPhone2 = TargetContact.PhoneNo2
                NewPhone3 = TargetContact.PhoneNo3
                bolAnserChangeFlg = True
            End If

            If TargetContact.Address <> GoogleContactParam.Address Then
                NewAddress = TargetContact.Address
                bolAnserChangeFlg = True
            End If

            ' Both contacts need a first group entry; without one, the exception handler returns
            ' False.
            If TargetContact.Group(0).ID <> GoogleContactParam.Group(0).ID Then
                NewID = TargetContact.Group(0).ID
                bolAnserChangeFlg = True

            End If

            '更新を行う
            If bolAnserChangeFlg = True Then
                InfoErrorLog("UC2 Start " & TargetContact.ID)
                Dim updateGoogleContactResults As Newtonsoft.Json.Linq.JObject = pclsGC.UpdateContact(TargetContact.ID, NewFullName, NewKanaName, NewMailAddress1, NewMailAddress2, NewMailAddress3, NewPhone1, NewPhone2, NewPhone3, NewAddress, NewID)

                If updateGoogleContactResults Is Nothing Then
                    ErrorMessage("連絡先の変更に失敗しました。")
                    Return False
                Else
                    Dim i = 0
                    ' Re-reads the contact until its metadata.updateTime equals the one the update
                    ' returned. It sleeps 100 ms between tries and gives up after eleven failed
                    ' checks, and giving up still returns True.
                    Do
                        Dim updateGoogleContactCheck As Newtonsoft.Json.Linq.JObject = pclsGC.Retrieve(CStr(updateGoogleContactResults.SelectToken("resourceName")))
                        Dim strResultTime As String = CStr(updateGoogleContactResults.SelectToken("metadata.updateTime"))
                        Dim strCheckTime As String = CStr(updateGoogleContactCheck.SelectToken("metadata.updateTime"))

                        If strResultTime = strCheckTime Then
                            Exit Do
                        End If
                        RequestSleep()
                        i = i + 1
                        If i > 10 Then
                            Exit Do
                        End If

                    Loop
                End If
                InfoErrorLog("UC2 End")
            End If


            Return True


        Catch ex As Exception
            InfoErrorLog("UC2 Error(" & ex.ToString & ")")

            Return False
        End Try
    End Function
    Public Function DeleteGroup(TargetGroupID As String) As Boolean
        Return pclsGC.DeleteGroup(TargetGroupID)
    End Function

    Public Function DeleteContacts(ByVal TargetContactID As String) As Boolean
        Return pclsGC.DeleteContacts(TargetContactID)
    End Function

    ''' <summary>
    ''' GroupID receives the new ID, or Nothing when creation failed.
    ''' </summary>
    Public Function CreateGroup2(ByVal NewGroupTitle As String, ByRef GroupID As String) As Boolean
        Dim strResult As String = pclsGC.CreateGroup(NewGroupTitle)
        GroupID = strResult
        If strResult Is Nothing Then
            Return False
        Else
            Return True
        End If

    End Function

    '更新チェック時のMode定数
    Public Enum IUMode
        ''' <summary>
        ''' Only ForFile and ForGoogle have branches in IsUpdate.
        ''' </summary>
        ForGroup = 1
        ForCountact = 2
        ForFile = 3
        ForGoogle = 4
    End Enum

    ''' <summary>
    ''' Loads every contact group into pobjGroupFeed.
    ''' </summary>
    Public Function GetGroup() As Boolean
        ' pobjGroupFeed is shared: IsSystemGroup, SetContactParam and SyncGroupFunction EDIT all
        ' read it, so reloading it changes what they see.
        pobjGroupFeed = pclsGC.GetList("contactGroups?pageSize=1000", "contactGroups")
        Return pobjGroupFeed IsNot Nothing
    End Function

    ''' <summary>
    ''' Loads every contact into pobjContactFeed.
    ''' </summary>
    Public Function GetContact() As Boolean
        pobjContactFeed = pclsGC.GetList("people/me/connections?personFields=" & clsGoogleContacts.PERSON_FIELDS & "&pageSize=1000", "connections")
        Return pobjContactFeed IsNot Nothing
    End Function

    'Google連絡先の件数(エラー時-1)
    Public Function GetGoogleContactCount() As Integer
        Return pclsGC.GetContactCount()
    End Function

    ''' <summary>
    ''' The address of the account InitObjectNoMessage signed in and recorded; "" when none.
    ''' </summary>
    Public Function GetGoogleAccount() As String
        Dim strAccount As String = ""
        With pclsREG
            .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = clsGoogleContacts.REGKEY_ACCOUNT
            .GetValue("Account", "", strAccount)
        End With
        Return strAccount
    End Function

    ''' <summary>
    ''' Maps a People API contact to a ContactParam with the fields CreateContact writes. IDs go
    ''' through AddIDHttp, and each group membership gives a CPG titled from pobjGroupFeed.
    ''' </summary>
    Public Sub SetContactParam(ByVal Entry As JObject, ByRef Contact As ContactParam)
        With Contact
            ' Missing JSON paths leave fields Nothing, which later compares equal to "".
            .ID = pclsGC.AddIDHttp(CStr(Entry("resourceName")))
            .FullName = pclsGC.GetFullName(Entry)
            .KanaName = CStr(Entry.SelectToken("names[0].phoneticFullName"))
            .MailAddress = CStr(Entry.SelectToken("emailAddresses[0].value"))
            .MailAddress2 = CStr(Entry.SelectToken("emailAddresses[1].value"))
            .MailAddress3 = CStr(Entry.SelectToken("emailAddresses[2].value"))
            .PhoneNo = CStr(Entry.SelectToken("phoneNumbers[0].value"))
            .PhoneNo2 = CStr(Entry.SelectToken("phoneNumbers[1].value"))
            .PhoneNo3 = CStr(Entry.SelectToken("phoneNumbers[2].value"))
            .Address = CStr(Entry.SelectToken("addresses[0].formattedValue"))
            .Note = CStr(Entry.SelectToken("biographies[0].value"))
            .UpDate = CStr(Entry.SelectToken("metadata.sources[0].updateTime"))
            ' Clearing Group first means a contact with no memberships ends with Group set to
            ' Nothing, and MakeAddressFile writes such a contact to the ungrouped section.
            .Group = Nothing
            For Each objGroupID As JToken In Entry.SelectTokens("memberships[*].contactGroupMembership.contactGroupResourceName")
                Dim strGroupID As String = CStr(objGroupID)
                Dim intCount As Integer = If(.Group Is Nothing, 0, .Group.Length)
                ReDim Preserve .Group(intCount)
                .Group(intCount).ID = pclsGC.AddIDHttp(strGroupID)
                If pobjGroupFeed IsNot Nothing Then
                    ' The title lookup matches the raw resourceName before AddIDHttp. When the
                    ' feed lacks the group or is not loaded, the entry gets no title.
                    .Group(intCount).Title = CStr(pobjGroupFeed.FirstOrDefault(Function(g) CStr(g("resourceName")) = strGroupID)?("formattedName"))
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the address file from Google. With Backup an existing file is first copied to
    ''' pstrDataFolder as name_yyyyMMddHHmmss.txt. Afterwards the file's write time and Google's
    ''' state are saved where IsUpdate reads them.
    ''' </summary>
    Public Function RefreshAddressFile(ByVal Handle As Integer, ByVal BookNote3Template As Boolean, ByRef ErrorMessage As String, ByVal Backup As Boolean) As Boolean
        'アドレス帳用ファイルをGoogle連絡先から作成する
        ErrorMessage = ""
        Dim strBuffer As String = ""
        Dim dtGroup As DateTime = Nothing
        Dim dtContact As DateTime = Nothing
        Dim strGroupValue As String = ""
        Dim strContactValue As String = ""

        ' AndAlso stops after a failed group read, so contacts are not fetched.
        If Not (GetGroup() AndAlso GetContact()) Then
            ErrorMessage = "Google連絡先の情報が取得できませんでした。"
            Return False
        End If
        ' The markers describe the very state the file is built from.
        pclsGC.GetGoogleLastDate(pobjGroupFeed, pobjContactFeed, dtGroup, dtContact, strGroupValue, strContactValue)
        If Not MakeAddressFile(pobjGroupFeed, pobjContactFeed, BookNote3Template, strBuffer) Then
            ErrorMessage = "アドレス帳用ファイルの内容が作成できませんでした。"
            Return False
        End If

        Try
            If Backup And pclsFS.CheckFile(pstrAddressFileName) Then
                Dim strName As String = pclsFS.GetFileInfo(pstrAddressFileName, clsFileSystem.GFIII.Name)
                ' The file name must contain ".txt". Otherwise Mid gets a negative length and
                ' raises, and the method reports a backup failure.
                strName = Mid(strName, 1, InStrRev(strName, ".txt") - 1) & "_" & Format(Now, "yyyyMMddHHmmss") & ".txt"
                My.Computer.FileSystem.CopyFile(pstrAddressFileName, pstrDataFolder & "\" & strName, True)
            End If
        Catch ex As Exception
            ErrorMessage = "アドレス帳用ファイルのバックアップに失敗しました。" & vbCrLf & ex.Message
            Return False
        End Try

        ' The backup is taken before the file is overwritten, and the write must succeed before
        ' its write time is recorded.
        If Not pclsFS.TextFileWrite(pstrAddressFileName, strBuffer, False, clsFileSystem.FILEENCODETYPE.UTF16) Then
            ErrorMessage = "アドレス帳用ファイルが保存できませんでした。" & vbCrLf & pclsFS.ErrorMessage
            Return False
        End If

        With pclsREG
            .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = clsGoogleContacts.REGKEY_ACCOUNT & "\" & pstrActiveAccount
            ' Stored in the round-trip "o" format. IsUpdate parses it back and compares it with
            ' the file's write time, so the next check normally sees no file change.
            .SetValue("PrevAddresssFileUpdateTime", CDate(pclsFS.GetFileInfo(pstrAddressFileName, clsFileSystem.GFIII.LastWriteTime)).ToString("o"))
            .SetValue("OldGroupUpdateTime", dtGroup.ToString("o"))
            .SetValue("OldContactUpdateTime", dtContact.ToString("o"))
            .SetValue("OldGroupUpdateID", strGroupValue)
            .SetValue("OldContactUpdateID", strContactValue)
        End With
        Return True
    End Function

    'バックアップを取ってアドレス帳用ファイルを再作成する
    Public Function ReMakeAddressFile(ByVal Handle As Integer, ByRef ErrorMessage As String) As Boolean
        ' Always takes a backup and uses the global template flag, passing Handle on unchanged.
        Return RefreshAddressFile(Handle, pbolBookNote3Template, ErrorMessage, True)
    End Function

End Module
