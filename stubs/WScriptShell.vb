Option Strict Off
Option Explicit On

' Stand-in for the Windows Script Host object "WScript.Shell", which CreateObject reaches through
' COM on Windows. It is compiled into the program, and CreateObject finds it by its ProgId.
' SpecialFolders gives a folder on this machine for each name, and a shortcut is a small text
' file holding what was set on it.

<Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WScriptShell
    Public Function SpecialFolders() As WScriptSpecialFolders
        Return New WScriptSpecialFolders
    End Function

    Public Function CreateShortcut(ByVal Path As String) As WScriptShortcut
        Return New WScriptShortcut With {.FullName = Path}
    End Function
End Class

Public Class WScriptSpecialFolders
    ''' <summary>
    ''' The folder Environment names for Name; under the application data folder when it names none.
    ''' </summary>
    Public Function Item(ByVal Name As String) As String
        Dim objFolder As Environment.SpecialFolder
        Dim strPath As String = ""
        If [Enum].TryParse(Name, True, objFolder) Then strPath = Environment.GetFolderPath(objFolder)
        If strPath = "" Then
            strPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WScript.Shell", Name)
        End If
        Return strPath
    End Function
End Class

Public Class WScriptShortcut
    Public FullName As String = ""
    Public TargetPath As String = ""
    Public Arguments As String = ""
    Public IconLocation As String = ""

    Public Sub Save()
        System.IO.File.WriteAllLines(FullName, {"TargetPath=" & TargetPath, "Arguments=" & Arguments, "IconLocation=" & IconLocation})
    End Sub
End Class
