Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Serves HTTP on 127.0.0.1 for the tests: the target of each request line (a proxied request's
''' full URL too) is answered with what answer returns, Nothing giving 404.
''' </summary>
Friend Class LoopbackServer
    Implements IDisposable

    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly answer As Func(Of String, String)
    Public ReadOnly Url As String

    Public Sub New(ByVal answer As Func(Of String, String))
        Me.answer = answer
        listener.Start()
        Url = "http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port.ToString & "/"
        Dim t As New Thread(AddressOf Serve)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Serve()
        Try
            Do
                Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                    Dim reader As New StreamReader(stream, Encoding.ASCII)
                    Dim target As String = reader.ReadLine().Split(" "c)(1)
                    Do While reader.ReadLine() <> ""
                    Loop
                    Dim body As String = answer(target)
                    Dim data() As Byte = Encoding.UTF8.GetBytes(If(body, ""))
                    Dim head() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & If(body Is Nothing, "404 Not Found", "200 OK") & vbCrLf & _
                        "Content-Length: " & data.Length.ToString & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                    stream.Write(head, 0, head.Length)
                    stream.Write(data, 0, data.Length)
                End Using
            Loop
        Catch ex As Exception
            ' Dispose stops the listener, also before the first AcceptTcpClient; the thread ends then
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub
End Class
