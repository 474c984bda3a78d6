Option Strict Off
Option Explicit On

Imports Microsoft.Win32

''' <summary>
''' Reads and writes the values of one registry key: HKEY and SubKey name the key.
''' </summary>
Public Class clsRegistory
    Public Enum REGTOPKEY
        HKEY_CLASSES_ROOT = 0
        HKEY_CURRENT_USER = 1
        HKEY_LOCAL_MACHINE = 2
        HKEY_USERS = 3
    End Enum

    Public HKEY As REGTOPKEY = REGTOPKEY.HKEY_CURRENT_USER
    Public SubKey As String = ""

    Private Function TopKey() As RegistryKey
        Select Case HKEY
            Case REGTOPKEY.HKEY_CLASSES_ROOT
                Return Registry.ClassesRoot
            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                Return Registry.LocalMachine
            Case REGTOPKEY.HKEY_USERS
                Return Registry.Users
            Case Else
                Return Registry.CurrentUser
        End Select
    End Function

    ''' <summary>
    ''' The stored name that equals Name without regard to case, as Windows matches value names;
    ''' Name itself when there is none.
    ''' </summary>
    Private Function ValueName(ByVal Key As RegistryKey, ByVal Name As String) As String
        For Each strName As String In Key.GetValueNames()
            If String.Compare(strName, Name, True) = 0 Then Return strName
        Next
        Return Name
    End Function

    ''' <summary>
    ''' Value receives the stored value and True is returned; when the key or value is missing,
    ''' Value receives DefaultValue and False is returned.
    ''' </summary>
    Public Function GetValue(ByVal Name As String, ByVal DefaultValue As Object, ByRef Value As Object) As Boolean
        Try
            Using objKey As RegistryKey = TopKey().OpenSubKey(SubKey)
                If objKey IsNot Nothing Then
                    Dim objValue As Object = objKey.GetValue(ValueName(objKey, Name))
                    If objValue IsNot Nothing Then
                        Value = objValue
                        Return True
                    End If
                End If
            End Using
        Catch ex As Exception
        End Try
        Value = DefaultValue
        Return False
    End Function

    ''' <summary>
    ''' Stores Value under Name, making the key when it is missing.
    ''' </summary>
    Public Sub SetValue(ByVal Name As String, ByVal Value As Object)
        Try
            Using objKey As RegistryKey = TopKey().CreateSubKey(SubKey)
                objKey.SetValue(ValueName(objKey, Name), Value)
                objKey.Flush()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the value Name of the key.
    ''' </summary>
    Public Sub DeleteKey(ByVal Name As String)
        Try
            Using objKey As RegistryKey = TopKey().OpenSubKey(SubKey, True)
                If objKey Is Nothing Then Exit Sub
                objKey.DeleteValue(ValueName(objKey, Name), False)
                objKey.Flush()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the subkey Name of the key, with everything under it.
    ''' </summary>
    Public Sub DeleteSubKey(ByVal Name As String)
        Try
            Using objKey As RegistryKey = TopKey().OpenSubKey(SubKey, True)
                If objKey Is Nothing Then Exit Sub
                objKey.DeleteSubKeyTree(Name, False)
                objKey.Flush()
            End Using
        Catch ex As Exception
        End Try
    End Sub
End Class
