' Provides layout helpers for Windows Forms: sizes and margins scaled by SIZEPARAM, fitting a
' form's height, measuring button widths, placing popup help, reading a window title and reading a
' list view selection. Form position and size are kept in HKEY_CURRENT_USER through the shared
' pclsREG object, under a subkey made from the caller's key plus the form name. SetFormRect and
' SaveFormRect must get the same key and mode to work on the same values. Option Compare Text
' makes string comparisons in this file case-insensitive.
Option Compare Text

Public Class clsControl
    Private Declare Ansi Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    ''' <summary>
    ''' Chooses what the form rect methods handle: ALLPOINT covers Left, Top, Width and Height,
    ''' LTPOINT only Left and Top.
    ''' </summary>
    Enum SFRMODE
        ALLPOINT = 0
        LTPOINT = 1
    End Enum
    Private mintNodeIndex As Integer
    ''' <summary>
    ''' Multiplier for every scaled size property below; each result is rounded by CInt, so with 1.5
    ''' the 21-pixel button height gives 31.5, which rounds to even as 32.
    ''' </summary>
    Public SIZEPARAM As Double = 1
    ''' <summary>
    ''' パネル等をフォームにセットする際のマージン（スクリーンW x H 1920 x 1200 の時のマージン）
    ''' </summary>
    Private mintFORMMARGIN As Integer = 12
    Private mintFORMMARGIN_H As Integer = 6
    Private mintFORMMARGIN_W As Integer = 24
    ''' <summary>
    ''' ボタンサイズ（スクリーンW x H 1920 x 1200 の時の高さ）
    ''' </summary>
    Private mintBUTTONHEIGHT As Integer = 21
    ''' <summary>
    ''' ボタンサイズ（スクリーンW x H 1920 x 1200 の時の横幅）
    ''' </summary>
    Private mintBUTTONWIDTH As Integer = 88

    ''' <summary>
    ''' ボタンサイズを取得する。
    ''' </summary>
    Public ReadOnly Property BUTTONWIDTH() As Integer
        Get
            Return CInt(mintBUTTONWIDTH * SIZEPARAM)
        End Get
    End Property

    ''' <summary>
    ''' ボタンサイズ（高さ）を取得する。
    ''' </summary>
    Public ReadOnly Property BUTTONHEIGHT() As Integer
        Get
            Return CInt(mintBUTTONHEIGHT * SIZEPARAM)
        End Get
    End Property

    ''' <summary>
    ''' フォームマージン(幅)を取得する。
    ''' </summary>
    Public ReadOnly Property FORMMARGIN_W() As Integer
        Get
            Return CInt(mintFORMMARGIN_W * SIZEPARAM)
        End Get
    End Property

    ''' <summary>
    ''' フォームマージン(高さ)を取得する。
    ''' </summary>
    Public ReadOnly Property FORMMARGIN_H() As Integer
        Get
            Return CInt(mintFORMMARGIN_H * SIZEPARAM)
        End Get
    End Property

    ''' <summary>
    ''' フォームマージンを取得する。
    ''' </summary>
    Public ReadOnly Property FORMMARGIN() As Integer
        Get
            Return CInt(mintFORMMARGIN * SIZEPARAM)
        End Get
    End Property


    ''' <summary>
    ''' Shows the HelpProvider text for ctrl as a popup at the mouse pointer when the pointer is
    ''' inside the control's client area. Otherwise it shows it at the bottom centre of the control:
    ''' a 100 by 24 control gets client point (50, 24), which is then converted to screen
    ''' coordinates.
    ''' </summary>
    Public Sub ShowPopupHelp(ByVal HP As System.Windows.Forms.HelpProvider, ByVal ctrl As Control)
        Const BAIRITSU As Double = 2.0R

        Dim hlpMousePt As Point
        Dim hlpCtlMousePt As Point
        Dim hlpShowPoint As Point
        Dim hlpWidth As Integer
        Dim hlpHeight As Integer

        hlpMousePt = Control.MousePosition

        hlpCtlMousePt = ctrl.PointToClient(hlpMousePt)

        If ctrl.ClientRectangle.Contains(hlpCtlMousePt) Then
            System.Windows.Forms.Help.ShowPopup(ctrl, HP.GetHelpString(ctrl), hlpMousePt)
        Else
            'コントロールの幅と高さを求める
            hlpWidth = CInt(ctrl.Size.Width / BAIRITSU)
            hlpHeight = ctrl.Size.Height

            hlpShowPoint = New Point(hlpWidth, hlpHeight)
            'クライアント座標をスクリーン座標へ変換する
            Dim hlpScreenMousePt As System.Drawing.Point = ctrl.PointToScreen(hlpShowPoint)

            Help.ShowPopup(ctrl, HP.GetHelpString(ctrl), hlpScreenMousePt)
        End If

    End Sub

    ''' <summary>
    ''' Formの高さをパネル等を含めた高さに調整する。
    ''' </summary>
    Public Sub SetFormHeight(ByVal AForm As Form, ByVal BaseControl As Control)
        ' The form's outer height minus its client height is the border and caption size; adding
        ' it makes the client area end FORMMARGIN below BaseControl, e.g. 10 + 200 + 12 + (300 -
        ' 261) = 261.
        AForm.Height = BaseControl.Top + BaseControl.Height + FORMMARGIN + (AForm.Height - AForm.ClientRectangle.Height)
    End Sub

    ''' <summary>
    ''' ボタンの最大幅を返す。
    ''' </summary>
    ''' <remarks>返りが、正値ならそのサイズが最大（調査）変数を-1にしておけば、
    ''' 返りを判定するだけで最大幅が判定可能</remarks>
    Public Function GetMaxButtonWidth(ByVal AForm As Form, ByVal DLabel As Label) As Integer
        Dim hlpControl As Control = Nothing
        Dim hlpLabel As Label = Nothing
        Dim hlpMaxWidth As Integer = 0

        hlpLabel = DLabel
        ' The label is a measuring tool: with AutoSize on, its Width follows each button's text,
        ' and that width plus FORMMARGIN is the candidate. Only buttons directly in AForm.Controls
        ' are measured, not ones inside panels, and the label keeps the last button's text
        ' afterwards.
        DLabel.AutoSize = True

        DLabel.Text = ""

        For Each hlpControl In AForm.Controls
            If TypeOf (hlpControl) Is Button Then
                DLabel.Text = hlpControl.Text
                If hlpMaxWidth < DLabel.Width + FORMMARGIN Then
                    hlpMaxWidth = DLabel.Width + FORMMARGIN
                End If
            End If
            hlpControl = Nothing
        Next hlpControl

        DLabel = hlpLabel

        ' A return of -1 means no measured button needs more than BUTTONWIDTH; at SIZEPARAM 1,
        ' text 90 pixels wide gives 102, which exceeds 88 and is returned.
        If hlpMaxWidth > BUTTONWIDTH Then
            Return hlpMaxWidth
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' ウィンドウハンドルからウィンドウタイトルを求める
    ''' </summary>
    Public Function GetWindowTitle(ByVal AHandle As Object) As String
        Dim hlpText As String = ""
        Dim hlpPos As Integer = 0

        ' The null-filled 256-character buffer is handed to the ANSI GetWindowText, which writes
        ' the title into it; the text before the first null character is returned, and an empty
        ' string if none is found.
        hlpText = New String(Chr(0), 256)
        '指定ウィンドウハンドルのウィンドウタイトルを求める
        hlpPos = GetWindowText(AHandle, hlpText, hlpText.Length)
        'nullの場所までのテキストを返す
        hlpPos = InStr(1, hlpText, Chr(0))
        If hlpPos Then
            Return Left(hlpText, hlpPos - 1)
        End If

        Return ""
    End Function

    Public Sub SetFormRect(ByVal RegKey As String, ByRef AForm As Form, ByVal Mode As SFRMODE)
        Dim strRegKey As String = RegKey & "\" & AForm.Name
        Dim intLeft As Integer = 0
        Dim intTop As Integer = 0
        Dim intWidth As Integer = 0
        Dim intHeight As Integer = 0


        ' Values are looked up under HKEY_CURRENT_USER\RegKey\FormName, the subkey SaveFormRect
        ' writes to.
        pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
        pclsREG.SubKey = strRegKey

        Select Case Mode
            Case SFRMODE.ALLPOINT
                ' The fallback size is three quarters of the primary screen's working area, passed
                ' as the second GetValue argument next to the form property it belongs to.
                intWidth = CInt(Screen.PrimaryScreen.WorkingArea.Width * 0.75)
                intHeight = CInt(Screen.PrimaryScreen.WorkingArea.Height * 0.75)

                pclsREG.GetValue("Width", intWidth, AForm.Width)
                pclsREG.GetValue("Height", intHeight, AForm.Height)

                ' Centring is computed after the Width and Height calls, so it uses the form's
                ' size at that point; a working width of 1920 and a form width of 800 give Left
                ' 560.
                intLeft = CInt((Screen.PrimaryScreen.WorkingArea.Width - AForm.Width) / 2)
                intTop = CInt((Screen.PrimaryScreen.WorkingArea.Height - AForm.Height) / 2)

                pclsREG.GetValue("Left", intLeft, AForm.Left)
                pclsREG.GetValue("Top", intTop, AForm.Top)
            Case SFRMODE.LTPOINT
                ' LTPOINT leaves the form's size alone and handles only Left and Top, centred the
                ' same way.
                intLeft = CInt((Screen.PrimaryScreen.WorkingArea.Width - AForm.Width) / 2)
                intTop = CInt((Screen.PrimaryScreen.WorkingArea.Height - AForm.Height) / 2)

                pclsREG.GetValue("Left", intLeft, AForm.Left)
                pclsREG.GetValue("Top", intTop, AForm.Top)
        End Select

    End Sub

    Public Sub SaveFormRect(ByVal RegKey As String, ByRef AForm As Form, ByVal Mode As SFRMODE)
        Dim strRegKeyName As String = RegKey & "\" & AForm.Name

        pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
        pclsREG.SubKey = strRegKeyName

        ' Writes under the same value names SetFormRect reads; LTPOINT stores only the position,
        ' so any stored Width and Height are not rewritten.
        Select Case Mode
            Case SFRMODE.ALLPOINT
                pclsREG.SetValue("Left", AForm.Left)
                pclsREG.SetValue("Top", AForm.Top)
                pclsREG.SetValue("Width", AForm.Width)
                pclsREG.SetValue("Height", AForm.Height)
            Case SFRMODE.LTPOINT
                pclsREG.SetValue("Left", AForm.Left)
                pclsREG.SetValue("Top", AForm.Top)
        End Select

    End Sub

    ''' <summary>
    ''' X, Y, Width or Height set to -1 keeps the control's current value, so Move(btn, -1, 40, 120,
    ''' -1) changes only Top to 40 and Width to 120, and a position of -1 cannot be set. AControl is
    ''' late-bound, so any object with Location and Size properties works.
    ''' </summary>
    Public Sub Move(ByVal AControl As Object, ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer)
        Dim hlpPoint As New Point
        Dim hlpSize As New Size

        hlpPoint.X = AControl.Location.X
        If X <> -1 Then hlpPoint.X = X
        hlpPoint.Y = AControl.Location.Y
        If Y <> -1 Then hlpPoint.Y = Y
        hlpSize.Width = AControl.Size.Width
        If Width <> -1 Then hlpSize.Width = Width
        hlpSize.Height = AControl.Size.Height
        If Height <> -1 Then hlpSize.Height = Height

        AControl.location = hlpPoint
        AControl.size = hlpSize
    End Sub

    ''' <summary>
    ''' 対象のリストビューにフォーカスがあればそのインデクスを返す
    ''' </summary>
    Public Function GetListViewSelectIndex(ByVal AListView As ListView) As Integer
        Dim hlpSelectedIndexCol As ListView.SelectedIndexCollection = Nothing
        Dim intIndexPos As Integer = -1

        ' Returns the first entry of SelectedIndices; with nothing selected the loop never runs,
        ' so the initial -1 is returned.
        hlpSelectedIndexCol = AListView.SelectedIndices

        For Each intIndexPos In hlpSelectedIndexCol
            Return intIndexPos
        Next
        Return intIndexPos
    End Function
End Class
