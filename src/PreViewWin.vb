' Shows an address book file as a tree of books and groups beside a list of rows. Load parses the
' file named in Filename into the tree, and selecting a node fills the list with that node's rows.
' Both steps work on the shared marrAddBuf lines. For a node under a book, TreeView_AfterSelect
' swaps in the book's own file lines and puts the main lines back at the end. Filename must be set
' before the form loads, and the window size and splitter position are kept in the current user's
' registry between New and FormClosing.
Partial Public Class PreViewWin
    ''' <summary>
    ''' Path of the address book read on Load; while it is empty, Load adds no columns and no nodes.
    ''' </summary>
    Public Filename As String = ""
    ''' <summary>
    ''' Lines of the loaded file split on vbNewLine; while it is empty UBound gives -1, so
    ''' ReadAddbook's loop does not run.
    ''' </summary>
    Private marrAddBuf() As String = {}
    Private Sub PreViewWin_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        With pclsREG
            .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = "Software\Evdeza\raltelio\Winsize"
            ' Written under the same key New reads from, so the next preview opens with this size
            ' and splitter position.
            .SetValue("PreViewWin_Height", Me.Height)
            .SetValue("PreViewWin_Width", Me.Width)
            .SetValue("PreViewWin_CPoint", Me.SplitContainer1.SplitterDistance)
        End With
    End Sub

    ''' <summary>
    '''       フォームのキーが押された時の処理 </summary>
    ''' <param name="sender">Object  : イベントの発生源</param>
    ''' <param name="e">EventArgs : イベントのデータ</param>
    Private Sub PreViewWin_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                'ESCキーで閉じる
                Me.Close()
        End Select
    End Sub

    Private Sub PreViewWin_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        If Me.Filename <> "" Then
            With Me.ListView
                ' Thirteen columns are added, but every row built in TreeView_AfterSelect has at
                ' most twelve cells, so the last column stays blank.
                .Columns.Add("名前", 100)
                .Columns.Add("メールアドレス", 100)
                .Columns.Add("更新日", 100)
                .Columns.Add("備考1", 100)
                .Columns.Add("備考2", 100)
                .Columns.Add("備考3", 100)
                .Columns.Add("備考4", 100)
                .Columns.Add("備考5", 100)
                .Columns.Add("備考6", 100)
                .Columns.Add("備考7", 100)
                .Columns.Add("備考8", 100)
                .Columns.Add("その他", 100)
                .Columns.Add("グループ", 100)
            End With
            ' Cleared first because ReadAddbook adds ROOT as the first node, and the two lines
            ' below rely on it being Nodes(0).
            Me.TreeView.Nodes.Clear()
            Me.ListView.Items.Clear()
            Call Me.ReadAddbook(Me.Filename)
            Me.TreeView.Nodes(0).Expand()
            ' Setting SelectedNode raises AfterSelect, which fills the list with the ROOT rows.
            Me.TreeView.SelectedNode = Me.TreeView.Nodes(0)
        End If
    End Sub
    ''' <summary>
    ''' Builds the tree from marrAddBuf in one pass. A level-0 header starts a top-level book node,
    ''' and a group line of level 1 to 9 is placed by comparing its level with the last group added
    ''' (tnBuf), climbing to parents until a lower level is found. tnBuf2 is the current book and
    ''' starts as ROOT, so groups before any book header sit under ROOT. Reading stops at the first
    ''' empty line.
    ''' </summary>
    Private Sub ReadAddbook(ByVal FileName As String)
        Dim strBuf As String = ""
        Dim strName As String = ""
        Dim tnBuf As System.Windows.Forms.TreeNode = Nothing
        Dim tnBuf2 As System.Windows.Forms.TreeNode = Nothing
        Dim Line As Integer = 0
        Dim preLine As Integer = 0
        Dim StartPos As Integer = 0

        ' If the file reads as empty, marrAddBuf keeps its earlier contents.
        strBuf = pclsFS.TextFileReadAll(FileName, clsFileSystem.FILEENCODETYPE.SHIFTJIS)
        If strBuf <> "" Then
            Me.marrAddBuf = Split(strBuf, vbNewLine)
        End If
        tnBuf2 = Me.TreeView.Nodes.Add("ROOT", "アドレス帳", 0, 0)
        For i As Integer = 0 To UBound(Me.marrAddBuf)
            If Me.marrAddBuf(i) = "" Then
                Exit For
            End If
            strBuf = ""
            strName = ""
            strBuf = Me.marrAddBuf(i)
            ' The pattern takes G, g or a space, then one digit, then a space. For "G2
            ' Sales<TAB>..." the first space is at 3, so Mid(strBuf, 2, 1) gives "2" and Line is
            ' 2.
            If strBuf Like "[G g]# *" Then
                Line = Val(Mid(strBuf, 2, InStr(1, strBuf, " ", vbTextCompare) - 2))
                If Line = 0 Then
                    ' The fixed title line is skipped; any other level-0 line is a book header.
                    If strBuf <> "G0 アドレス帳" Then
                        StartPos = InStr(1, strBuf, " ", vbTextCompare)
                        ' The name starts two characters after the space, past the single marker
                        ' character that follows it.
                        strName = Mid(strBuf, StartPos + 2)
                        ' When that marker character has code 1, parsing ends here and no later
                        ' line adds a node.
                        If Asc(Mid(strBuf, StartPos + 1, 1)) = 1 Then
                            'strBufの比較時に\tがある場合その前からがタブ、次がマジックナンバー
                            'strBuf2:「G0 \02[00]RalteLio」
                            'strBuf2:「G0 \02[00]RalteLio\tファイル名\tIndex_No...
                            Exit For
                        End If
                        StartPos = InStr(1, strName, vbTab, vbTextCompare)
                        ' The key is the whole header line with the level 0 appended, and
                        ' AfterSelect later reads the book's file name from it. The shown name is
                        ' the text up to the first tab, so a header is expected to contain one.
                        tnBuf2 = Me.TreeView.Nodes.Add(strBuf & Line, Mid(strName, 1, StartPos - 1), 0, 0)
                        ' Reset so that the next group line hangs directly under this book.
                        tnBuf = Nothing
                    End If
                Else
                    If tnBuf Is Nothing Then
                        '今のアドレス帳と同レベルの方が見つかっていないとき
                        StartPos = InStr(1, strBuf, " ", vbTextCompare)
                        Dim strName2 As String = Mid(strBuf, StartPos + 1)
                        StartPos = InStr(1, strName2, vbTab, vbTextCompare)
                        strName2 = Mid(strName2, 1, StartPos - 1)
                        ' Group keys are the full line, because AfterSelect finds a group's rows
                        ' by matching this key against the lines again.
                        tnBuf = tnBuf2.Nodes.Add(strBuf, strName2, 1, 1)
                    Else
                        ' For G1 A, G2 B, G1 C: B sees level 1 below 2 and becomes A's child. C
                        ' climbs from B to A, finds an equal level, and is added to A's parent,
                        ' the book.
                        Do
                            ' A node's Name holds its whole header line, so its second character
                            ' gives its level. ROOT ("O") and book keys give 0, which is below
                            ' any group level, so climbing always stops at a book or at ROOT.
                            preLine = Val(Mid(tnBuf.Name, 2, 1))
                            If preLine = Line Then
                                '今と同じレベルを見つけたとき
                                tnBuf = tnBuf.Parent
                                StartPos = InStr(1, strBuf, " ", vbTextCompare)
                                Dim strName2 As String = Mid(strBuf, StartPos + 1)
                                StartPos = InStr(1, strName2, vbTab, vbTextCompare)
                                strName2 = Mid(strName2, 1, StartPos - 1)
                                tnBuf = tnBuf.Nodes.Add(strBuf, strName2, 1, 1)
                                Exit Do
                            ElseIf preLine < Line Then
                                '今より下のレベルを見つけたとき
                                StartPos = InStr(1, strBuf, " ", vbTextCompare)
                                Dim strName2 As String = Mid(strBuf, StartPos + 1)
                                StartPos = InStr(1, strName2, vbTab, vbTextCompare)
                                strName2 = Mid(strName2, 1, StartPos - 1)
                                tnBuf = tnBuf.Nodes.Add(strBuf, strName2, 1, 1)
                                Exit Do
                            ElseIf preLine > Line Then
                                '今の親を見つけたとき
                                tnBuf = tnBuf.Parent
                            End If
                        Loop
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills the list for the selected node. It first climbs to the node's top-level ancestor; if
    ''' that is a book, the book's file replaces marrAddBuf for the scan. Then one of three scans
    ''' runs: ROOT lists main-file rows up to the first book header, a book node lists its file's
    ''' rows before its first group line, and a group node lists the rows after the line equal to
    ''' its key until the next group line.
    ''' </summary>
    Private Sub TreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterSelect
        Dim strName As String = ""
        Dim StartPos As Integer = 0
        Dim strBook As String = ""
        Dim tnBuf1 As System.Windows.Forms.TreeNode = Nothing
        Dim tnBuf2 As System.Windows.Forms.TreeNode = Nothing
        Dim strIncBuf() As String = {}
        Dim strBackup() As String = {}
        Dim SaveSubBook As Boolean = False
        Dim ExistInclude As Boolean = False

        strName = Me.TreeView.SelectedNode.Name
        'インクルードの時、親を取得する
        tnBuf1 = Me.TreeView.SelectedNode.Parent
        ' Walks up until a node has no parent. tnBuf1 ends as ROOT or a book, the only nodes
        ' ReadAddbook adds at top level.
        If tnBuf1 IsNot Nothing Then
            tnBuf2 = tnBuf1
            tnBuf1 = Nothing
            Do
                tnBuf1 = tnBuf2.Parent
                If tnBuf1 Is Nothing Then
                    tnBuf1 = tnBuf2
                    tnBuf2 = Nothing
                    Exit Do
                Else
                    tnBuf2 = tnBuf1
                    tnBuf1 = Nothing
                End If
            Loop
        Else
            tnBuf1 = Me.TreeView.SelectedNode
        End If

        'アドレス帳を読むとき
        If tnBuf1.Name <> "ROOT" Then
            ' For a key like "G0 xBook<TAB>sub.txt<TAB>...", the text between the first and second
            ' tabs, "sub.txt", is the book's file name.
            strBook = tnBuf1.Name
            StartPos = InStr(1, strBook, vbTab, vbTextCompare)
            strBook = Mid(strBook, StartPos + 1)
            StartPos = InStr(1, strBook, vbTab, vbTextCompare)
            strBook = Mid(strBook, 1, StartPos - 1)

            'インクルードしているか調べる
            ReDim strBackup(0 To Me.marrAddBuf.Length - 1)
            ' The main lines are copied into a separate array so they can be restored after the
            ' scan; clearing marrAddBuf below leaves that copy untouched.
            Array.Copy(Me.marrAddBuf, strBackup, Me.marrAddBuf.Length)
            Array.Clear(Me.marrAddBuf, 0, Me.marrAddBuf.Length)

            ' A name without ":\" is taken as relative and joined to pclsTK.HomeDir, so "sub.txt"
            ' becomes HomeDir\sub.txt.
            If InStr(1, strBook, ":\", vbTextCompare) = 0 Then
                strBook = pclsTK.HomeDir & "\" & strBook
            End If
            strBook = pclsFS.TextFileReadAll(strBook, clsFileSystem.FILEENCODETYPE.SHIFTJIS)
            ' If the book file reads as empty, marrAddBuf stays the cleared array of the old
            ' length. Its Nothing elements compare equal to "" in VB, so no rows are listed.
            If strBook <> "" Then
                Me.marrAddBuf = Split(strBook, vbNewLine)
            End If
            ' Marks that marrAddBuf must be put back at the end.
            ExistInclude = True
        End If
        Me.ListView.Items.Clear()


        Dim strCol() As String = {}
        Dim tvBuf As System.Windows.Forms.ListViewItem = Nothing
        ' The ROOT scan uses the main lines, since no book file was loaded for it.
        If strName = "ROOT" Then
            For i As Integer = 0 To Me.marrAddBuf.Length - 1
                If Me.marrAddBuf(i) Like "[G g]# *" Then
                    ' The title line is let through; the first other header line ends the ROOT
                    ' rows.
                    If Me.marrAddBuf(i) <> "G0 アドレス帳" Then
                        'strBufの比較時に\tがある場合その前からがタブ、次がマジックナンバー
                        'strBuf2:「G0 \02[00]RalteLio」
                        'strBuf2:「G0 \02[00]RalteLio\tファイル名\tIndex_No...
                        Exit For
                    End If
                End If
                If Me.marrAddBuf(i) <> "" Then
                    strCol = Nothing
                    strCol = Split(Me.marrAddBuf(i), ",")
                    ' A line with no comma gives one field and is skipped. A shorter row is
                    ' padded to 12 fields, indices 0 to 11, the missing ones blank.
                    If strCol.Length <> 1 Then
                        If strCol.Length < 12 Then ReDim Preserve strCol(11)
                        'EXCELのデータの時は1カラム目が空
                        tvBuf = Me.ListView.Items.Add(strCol(0))
                        tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(1)))
                        tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(2)))
                        tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(3)))
                        tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(4)))
                        tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(5)))
                        ' Fields 7 to 11 go to columns 6 to 10 (counting from 0), and field 6 goes
                        ' to column 11 on the last line.
                        tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(7)))
                        tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(8)))
                        tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(9)))
                        tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(10)))
                        tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(11)))
                        tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(6)))
                    End If
                End If
            Next
        ElseIf Mid(strName, 1, 4) = "G0 " & ChrW(2) Then
            ' The buffer now holds the book's file. Level-0 lines are passed over and any other
            ' group line ends the book's own rows, so rows under its groups are left to those
            ' group nodes.
            For i As Integer = 0 To Me.marrAddBuf.Length - 1
                If Not (Me.marrAddBuf(i) Like "[G g]0 *") Then
                    If Me.marrAddBuf(i) Like "[G g]# *" Then
                        Exit For
                    End If
                    If Me.marrAddBuf(i) <> "" Then
                        strCol = Nothing
                        strCol = Split(Me.marrAddBuf(i), ",")
                        If strCol.Length <> 1 Then
                            If strCol.Length < 12 Then ReDim Preserve strCol(11)
                            'EXCELのデータの時は1カラム目が空
                            tvBuf = Me.ListView.Items.Add(strCol(0))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(1)))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(2)))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(3)))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(4)))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(5)))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(7)))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(8)))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(9)))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(10)))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(11)))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(6)))
                        End If
                    End If
                End If
            Next
        Else
            'インクルードが同じ名前でない時があるので必ず1周してからループを抜ける
            For i As Integer = 0 To Me.marrAddBuf.Length - 1
                ' SaveSubBook turns on at the line equal to the group's key, but the check for
                ' that comes after this block, so listing starts on the following line.
                If SaveSubBook Then
                    If Me.marrAddBuf(i) Like "[G g]# *" Then
                        Exit For
                    End If
                    If Me.marrAddBuf(i) <> "" Then
                        strCol = Nothing
                        strCol = Split(Me.marrAddBuf(i), ",")
                        If strCol.Length <> 1 Then
                            ' Rows are padded in steps: to 3 fields, then to 7 if longer than 3,
                            ' then to 12 if longer than 7. A row of 2 or 3 fields, such as "a,b",
                            ' shows only its first three cells.
                            If strCol.Length < 3 Then ReDim Preserve strCol(2)
                            'EXCELのデータの時は1カラム目が空
                            tvBuf = Me.ListView.Items.Add(strCol(0))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(1)))
                            tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(2)))
                            If strCol.Length > 3 Then
                                If strCol.Length < 7 Then ReDim Preserve strCol(6)
                                tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(3)))
                                tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(4)))
                                tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(5)))
                                ' A row with 4 to 7 fields, padded to 7, gets five blank cells and
                                ' its field 6. A longer row is padded to 12 fields.
                                If strCol.Length > 7 Then
                                    If strCol.Length < 12 Then ReDim Preserve strCol(11)
                                    tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(7)))
                                    tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(8)))
                                    tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(9)))
                                    tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(10)))
                                    tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(11)))
                                    tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(6)))
                                Else
                                    'サブアドレス帳に備考が無いとき
                                    'サブアドレス帳に来る予定が無いが念のため
                                    tvBuf.SubItems.Add("")
                                    tvBuf.SubItems.Add("")
                                    tvBuf.SubItems.Add("")
                                    tvBuf.SubItems.Add("")
                                    tvBuf.SubItems.Add("")
                                    tvBuf.SubItems.Add(ConvTKSPChar(CONVTKSP_MODE.DECODE, strCol(6)))
                                End If
                            End If
                        End If
                    End If
                End If
                ' Every line is compared, so for a group of the main file the scan begins at its
                ' own line, whatever comes before it.
                If strName = Me.marrAddBuf(i) Then
                    SaveSubBook = True
                End If
            Next
        End If
        ' The first row is selected, focused and scrolled into view, so the list opens on a
        ' current item.
        If Me.ListView.Items.Count <> 0 Then
            Me.ListView.Items(0).Selected = True
            Me.ListView.Items(0).Focused = True
            Me.ListView.Items(0).EnsureVisible()
        End If
        ' Puts the main lines back so the next selection, and its top-level lookup, see the main
        ' file again.
        If ExistInclude Then
            Array.Clear(Me.marrAddBuf, 0, Me.marrAddBuf.Length)
            ReDim Me.marrAddBuf(0 To strBackup.Length - 1)
            Array.Copy(strBackup, Me.marrAddBuf, strBackup.Length)
            Me.marrAddBuf = strBackup
        End If
    End Sub


    ''' <summary>
    ''' Restores the size and splitter position saved by FormClosing, passing 250, 400 and 150 as
    ''' defaults to GetValue and applying what it returns in lngPoint.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim lngPoint As Integer = 0

        With pclsREG
            .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = "Software\Evdeza\raltelio\Winsize"
            .GetValue("PreViewWin_Height", 250, lngPoint)
            Me.Height = lngPoint

            .GetValue("PreViewWin_Width", 400, lngPoint)
            Me.Width = lngPoint

            .GetValue("PreViewWin_CPoint", 150, lngPoint)
            Me.SplitContainer1.SplitterDistance = lngPoint
        End With
    End Sub

End Class
