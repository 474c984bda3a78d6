''' <summary>
''' The Google stand-in on a free port of this machine, seeded from tests/seed.json, with the
''' program's GoogleServer setting pointed at it; and the browser stand-in first on PATH.
''' </summary>
Public Class GoogleStub
    Implements IDisposable

    Private ReadOnly mobjProcess As Process
    Public ReadOnly Url As String

    Public Sub New()
        Dim objProbe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objProbe.Start()
        Dim intPort As Integer = CType(objProbe.LocalEndpoint, Net.IPEndPoint).Port
        objProbe.Stop()
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        mobjProcess = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(strDir, "GoogleServer.exe") & """ " & intPort & " """ & IO.Path.Combine(strDir, "seed.json") & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        mobjProcess.StandardOutput.ReadLine()
        Url = "http://127.0.0.1:" & intPort
        TestEnv.SetConf("GoogleServer", Url)

        Dim strStubs As String = IO.Path.GetFullPath(IO.Path.Combine(strDir, "../../../../stubs"))
        Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
        If Not strPath.StartsWith(strStubs & IO.Path.PathSeparator) Then Environment.SetEnvironmentVariable("PATH", strStubs & IO.Path.PathSeparator & strPath)
    End Sub

    ''' <summary>
    ''' Signs in as the program does from the settings dialog.
    ''' </summary>
    Public Shared Sub SignIn()
        Assert.True(pclsGC.InitObjectNoMessage())
        pstrActiveAccount = GetGoogleAccount()
    End Sub

    ''' <summary>
    ''' Stops the stand-in; a second call does nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            mobjProcess.Kill()
            mobjProcess.Dispose()
        Catch ex As Exception
        End Try
    End Sub
End Class
