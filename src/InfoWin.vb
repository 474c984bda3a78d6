''' <summary>
''' Progress window. Once shown it runs the work its Mode names, keeps the outcome in Result and
''' hides itself, so ShowDialog returns.
''' </summary>
Public Class InfoWin
    Public Enum IWMODE
        SYNCHRONIZED = 0
    End Enum

    Public Mode As IWMODE = IWMODE.SYNCHRONIZED
    Public Result As Boolean = False

    Public Property Title() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal value As String)
            Label1.Text = value
        End Set
    End Property

    Private Sub InfoWin_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Application.DoEvents()
        Select Case Mode
            Case IWMODE.SYNCHRONIZED
                Result = Synchronized()
        End Select
        Me.Hide()
    End Sub
End Class
