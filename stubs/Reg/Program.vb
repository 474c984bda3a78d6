Option Strict On

' Stand-in for Windows' reg.exe, for the start script: "reg.exe add HKCU\KEY /v NAME /d DATA"
' stores the string DATA as value NAME of the current user's key KEY, making the key when missing.

Public Module Program
    Public Function Main(ByVal Args() As String) As Integer
        Dim intName As Integer = Array.IndexOf(Args, "/v")
        Dim intData As Integer = Array.IndexOf(Args, "/d")
        If Args.Length < 6 OrElse Args(0) <> "add" OrElse Not Args(1).StartsWith("HKCU\") OrElse intName < 0 OrElse intData < 0 Then
            Console.Error.WriteLine("usage: reg.exe add HKCU\KEY /v NAME /d DATA")
            Return 2
        End If
        Using objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(Args(1).Substring(5))
            objKey.SetValue(Args(intName + 1), Args(intData + 1))
            objKey.Flush()
        End Using
        Return 0
    End Function
End Module
