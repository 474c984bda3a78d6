Option Strict On

' Stand-in for the desktop mail client whose external address book the program keeps. Run as
' "TuruKame.exe HOMEDIR", it registers itself as the installed client would: under HKCU
' Software\Hidemaruo\TuruKame\Config, TuruKameDir (the folder of this exe, where the program looks
' for TuruKame.exe) and HomeDir (HOMEDIR, made when missing, where the address file is written).

Public Module Program
    Public Const REGKEY_CONFIG As String = "Software\Hidemaruo\TuruKame\Config"

    Public Sub Register(ByVal HomeDir As String)
        IO.Directory.CreateDirectory(HomeDir)
        Using objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(REGKEY_CONFIG)
            objKey.SetValue("TuruKameDir", AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar))
            objKey.SetValue("HomeDir", IO.Path.GetFullPath(HomeDir))
            objKey.Flush()
        End Using
    End Sub

    Public Function Main(ByVal Args() As String) As Integer
        If Args.Length <> 1 Then
            Console.Error.WriteLine("usage: TuruKame.exe HOMEDIR")
            Return 2
        End If
        Register(Args(0))
        Console.WriteLine("registered: HomeDir=" & IO.Path.GetFullPath(Args(0)))
        Return 0
    End Function
End Module
