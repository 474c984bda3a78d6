Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh start of the program for one test: an empty registry for it, the mail client stand-in
''' registered on a new home folder, application data in a new folder, and InitMain run.
''' </summary>
Public Class TestEnv
    Implements IDisposable

    Public ReadOnly Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "raltelio-test-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Home As String = IO.Path.Combine(Root, "home")
    Public Started As Boolean

    ''' <summary>
    ''' Conf holds the settings stored before the start, as name/value pairs.
    ''' </summary>
    Public Sub New(Optional ByVal Register As Boolean = True, Optional ByVal Conf As Object() = Nothing)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", IO.Path.Combine(Root, "config"))
        Registry.CurrentUser.DeleteSubKeyTree("Software\Evdeza", False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Hidemaruo", False)
        If Register Then TuruKame.Program.Register(Home)
        If Conf IsNot Nothing Then SetConf(Conf)
        Started = InitMain()
    End Sub

    Public Shared Sub SetConf(ByVal ParamArray NameValues() As Object)
        Using objKey As RegistryKey = Registry.CurrentUser.CreateSubKey(REGKEY_CONF)
            For i As Integer = 0 To NameValues.Length - 1 Step 2
                objKey.SetValue(CStr(NameValues(i)), NameValues(i + 1))
            Next
        End Using
    End Sub

    Public Shared Function GetConf(ByVal Name As String) As Object
        Using objKey As RegistryKey = Registry.CurrentUser.OpenSubKey(REGKEY_CONF)
            Return objKey?.GetValue(Name)
        End Using
    End Function

    ''' <summary>
    ''' Runs Action on the first open form of type T once a modal loop is running, as a user would.
    ''' </summary>
    Public Shared Sub WhenShown(Of T As Form)(ByVal Action As Action(Of T))
        Dim objTimer As New Timer With {.Interval = 200}
        AddHandler objTimer.Tick, Sub()
                                      Dim objForm As T = Application.OpenForms.OfType(Of T).FirstOrDefault
                                      If objForm Is Nothing OrElse Not objForm.Visible Then Exit Sub
                                      objTimer.Stop()
                                      objTimer.Dispose()
                                      Action(objForm)
                                  End Sub
        objTimer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If pfrmMainWin IsNot Nothing Then
            pfrmMainWin.NotifyIcon.Visible = False
            pfrmMainWin.Dispose()
            pfrmMainWin = Nothing
        End If
        Registry.CurrentUser.DeleteSubKeyTree("Software\Evdeza", False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Hidemaruo", False)
        Try
            IO.Directory.Delete(Root, True)
        Catch ex As Exception
        End Try
    End Sub
End Class
