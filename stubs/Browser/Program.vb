Option Strict On

' Stand-in for the web browser the system opens for a URL ("xdg-open URL"). It fetches the page
' and follows its redirects, as a browser would, with no one to click: on the Google stand-in's
' sign-in page that hands the code to the program's loopback receiver.

Public Module Program
    Public Function Main(ByVal Args() As String) As Integer
        If Args.Length <> 1 Then
            Console.Error.WriteLine("usage: xdg-open URL")
            Return 2
        End If
        Try
            Using objHttp As New Net.Http.HttpClient
                Using objResponse As Net.Http.HttpResponseMessage = objHttp.GetAsync(Args(0)).Result
                    Console.WriteLine(CInt(objResponse.StatusCode) & " " & objResponse.RequestMessage.RequestUri.ToString)
                End Using
            End Using
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.GetBaseException.Message)
            Return 1
        End Try
    End Function
End Module
