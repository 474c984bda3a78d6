Option Strict Off
Option Explicit On

''' <summary>
''' Program-wide objects, settings and paths, the helpers every part shares, and the start.
''' </summary>
Module basMain

#Region "共通オブジェクト"
    Public pclsFS As clsFileSystem
    Public pclsTK As clsTuruKame
    Public pclsCTL As clsControl
    Public pclsREG As clsRegistory
    Public pclsSYS As clsSystem
    Public pclsGC As clsGoogleContacts
    Public pfrmMainWin As MainWin
    Public picoWorking() As Icon 'アニメーション用アイコン(l1-l6)
#End Region

#Region "設定"
    ''' <summary>
    ''' The options SetupWin edits. Sub Main reads them from the Conf key under the names
    ''' SetupWin.OkKey_Click writes.
    ''' </summary>
    Public Structure MainConfig
        Dim ViewItemOpt As String
        Dim TKRunSyncOpt As Integer
        Dim GoogleSyncOpt As Integer
        Dim GoogleSyncTimeOpt As Integer
        Dim StartUpOpt As Integer
        Dim StartUpSyncOpt As Integer
        Dim GroupSortOpt As Boolean
        Dim InfoErrorLogOpt As Boolean
        Dim HttpLogOpt As Boolean
        Dim EnglishModeOpt As Boolean
        Dim InfoErrorLogFolder As String
    End Structure
    Public psttMainConfig As MainConfig

    Public Const REGKEY_CONF As String = "Software\Evdeza\raltelio\Conf"
#End Region

#Region "共通変数"
    Public pstrMyName As String = ""
    Public pstrActiveAccount As String = ""
    Public pstrAddressFileName As String = ""
    Public pstrDataFolder As String = ""
    Public pstrOrgDataFilename As String = ""
    Public pstrErrorLogFilename As String = ""
    Public pstrHelpFileName As String = ""
    Public pstrNowMessage As String = ""
    ''' <summary>
    ''' The text ErrorMessage last kept.
    ''' </summary>
    Public pstrErrorMessage As String = ""

    Public pbolShowSetupFlg As Boolean = False
    Public pbolBookNote3Template As Boolean = False
    Public pbolCancelFlg As Boolean = False
    Public pbolSilentMode As Boolean = False
    Public pbolRecvSyncMessage As Boolean = False
    Public pbolDebugFlg As Boolean = False

    Public pintHMMHandle As Integer = 0

    Public pobjGroupFeed As Newtonsoft.Json.Linq.JArray
    Public pobjContactFeed As Newtonsoft.Json.Linq.JArray
#End Region

#Region "構造体"
    '連絡先グループ
    Public Structure CPG
        Dim Title As String
        Dim ID As String
        Dim SortInfo As String
        Dim Source As String
        Dim Flg As Boolean
        Dim No As Integer
    End Structure

    '連絡先
    Public Structure ContactParam
        Dim ID As String
        Dim FullName As String
        Dim KanaName As String
        Dim MailAddress As String
        Dim MailAddress2 As String
        Dim MailAddress3 As String
        Dim PhoneNo As String
        Dim PhoneNo2 As String
        Dim PhoneNo3 As String
        Dim Address As String
        Dim Note As String
        Dim UpDate As String
        Dim Template As String
        Dim Source As String
        Dim Group() As CPG
        Dim Flg As Boolean
    End Structure

    Public Enum CONVTKSP_MODE
        ENCODE = 0
        DECODE = 1
    End Enum
#End Region

#Region "API"
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function GetLastActivePopup Lib "user32" (ByVal hwndOwnder As Integer) As Integer
#End Region

    ''' <summary>
    ''' Escapes, in one field of the address file, what would break its line: the escape character
    ''' "\" itself, comma, CR and LF become \\, \c, \r and \n. DECODE undoes it; Nothing gives "".
    ''' </summary>
    Public Function ConvTKSPChar(ByVal Mode As CONVTKSP_MODE, ByVal Text As String) As String
        If Text Is Nothing Then Return ""

        If Mode = CONVTKSP_MODE.ENCODE Then
            Return Text.Replace("\", "\\").Replace(",", "\c").Replace(vbCr, "\r").Replace(vbLf, "\n")
        End If

        Dim sb As New System.Text.StringBuilder
        Dim i As Integer = 0
        While i < Text.Length
            If Text(i) = "\"c AndAlso i + 1 < Text.Length Then
                Select Case Text(i + 1)
                    Case "\"c : sb.Append("\")
                    Case "c"c : sb.Append(",")
                    Case "r"c : sb.Append(vbCr)
                    Case "n"c : sb.Append(vbLf)
                    Case Else : sb.Append(Text, i, 2)
                End Select
                i += 2
            Else
                sb.Append(Text(i))
                i += 1
            End If
        End While
        Return sb.ToString
    End Function

    ''' <summary>
    ''' While InfoErrorLogOpt is on, appends a dated line to pstrErrorLogFilename. Never throws.
    ''' </summary>
    Public Sub InfoErrorLog(ByVal Message As String)
        Try
            If Not psttMainConfig.InfoErrorLogOpt Then Exit Sub
            System.IO.File.AppendAllText(pstrErrorLogFilename, Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & Message & vbCrLf)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keeps Message as the last error (pstrErrorMessage); a non-empty one is also logged.
    ''' </summary>
    Public Sub ErrorMessage(ByVal Message As String)
        pstrErrorMessage = Message
        If Message <> "" Then InfoErrorLog(Message)
    End Sub

    ''' <summary>
    ''' True when a Google account is signed in.
    ''' </summary>
    Public Function CallCheck() As Boolean
        If pstrActiveAccount <> "" OrElse GetGoogleAccount() <> "" Then Return True
        ErrorMessage("Googleアカウントへのアクセス許可が行われていません。")
        Return False
    End Function

    ''' <summary>
    ''' Reads the options from the Conf key, with the defaults SetupWin expects.
    ''' </summary>
    Public Sub LoadMainConfig()
        With pclsREG
            .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = REGKEY_CONF
            .GetValue("ViewItemOpt", "1,2,3,4,5,6,7", psttMainConfig.ViewItemOpt)
            .GetValue("TKRunSyncOpt", 0, psttMainConfig.TKRunSyncOpt)
            .GetValue("GoogleSyncOpt", 0, psttMainConfig.GoogleSyncOpt)
            .GetValue("GoogleSyncTimeOpt", 0, psttMainConfig.GoogleSyncTimeOpt)
            .GetValue("StartUpOpt", 0, psttMainConfig.StartUpOpt)
            .GetValue("StartUpSyncOpt", 0, psttMainConfig.StartUpSyncOpt)
            .GetValue("GroupSortOpt", False, psttMainConfig.GroupSortOpt)
            .GetValue("InfoErrorLogOpt", False, psttMainConfig.InfoErrorLogOpt)
            .GetValue("HttpLogOpt", False, psttMainConfig.HttpLogOpt)
            .GetValue("EnglishModeOpt", False, psttMainConfig.EnglishModeOpt)
            .GetValue("InfoErrorLogFolder", "", psttMainConfig.InfoErrorLogFolder)
        End With
    End Sub

    ''' <summary>
    ''' Everything Sub Main sets up before the message loop: objects, options, names, paths and the
    ''' tray window. False when the mail client is not installed (pclsTK.ErrorMessage says why).
    ''' </summary>
    Public Function InitMain() As Boolean
        pclsFS = New clsFileSystem
        pclsREG = New clsRegistory
        pclsTK = New clsTuruKame
        pclsCTL = New clsControl
        pclsSYS = New clsSystem
        pclsGC = New clsGoogleContacts

        LoadMainConfig()
        If psttMainConfig.EnglishModeOpt Then
            pstrMyName = "Hidemaru Address-book synchronizer"
        Else
            pstrMyName = "秀丸アドレス帳シンクロナイザ"
        End If
        pstrErrorLogFilename = psttMainConfig.InfoErrorLogFolder & "\raltelio.err"

        pstrDataFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Evdeza\raltelio"
        pclsFS.CreateFolder(pstrDataFolder)
        pstrOrgDataFilename = pstrDataFolder & "\OrgData.txt"
        pstrHelpFileName = My.Application.Info.DirectoryPath & "\raltelio.chm"
        picoWorking = New Icon() {My.Resources.l1, My.Resources.l2, My.Resources.l3, My.Resources.l4, My.Resources.l5, My.Resources.l6}

        If pclsTK.CheckTK() = False Then Return False

        pstrAddressFileName = pclsTK.HomeDir & "\ExtAdrBook.txt"
        pbolBookNote3Template = pclsTK.IsBookNote3Template
        pintHMMHandle = pclsTK.GetMainHandle()

        pstrActiveAccount = GetGoogleAccount()
        pbolShowSetupFlg = (pstrActiveAccount = "")

        pfrmMainWin = New MainWin
        Return True
    End Function

    Public Sub Main()
        If InitMain() = False Then
            MsgBox(pclsTK.ErrorMessage, MsgBoxStyle.Critical, pstrMyName)
            End
        End If

        If pbolShowSetupFlg Then
            pfrmMainWin.ShowSetup()
        ElseIf Array.IndexOf(Environment.GetCommandLineArgs, "/s") > 0 Then
            pfrmMainWin.SyncNow()
        End If

        Application.Run()
    End Sub

End Module
