' Stand-in for the hosts this machine lacks: the game server (RCON over TCP and the log it sends
' over UDP) and the two web services the program reads, the public-address echo and the update
' server, reached through http_proxy. Everything listens on 127.0.0.1.
' Usage: mono GameServer.exe RCONPORT RCONPASSWORD HTTPPORT VERSION
' Each line typed on standard input goes as a log line to every log address.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class GameServer
    Private ReadOnly Password As String
    Private ReadOnly Version As String
    Private ReadOnly LogAddresses As New List(Of IPEndPoint)
    Private ReadOnly Cvars As New Dictionary(Of String, String)
    Private ReadOnly LogSender As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))

    Public Shared Sub Main(ByVal args As String())
        Dim server As New GameServer(args(1), args(3))
        server.Start(CInt(args(0)), CInt(args(2)))
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            server.Log(line)
            line = Console.ReadLine()
        End While
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub New(ByVal rconPassword As String, ByVal updateVersion As String)
        Password = rconPassword
        Version = updateVersion
    End Sub

    Public Sub Start(ByVal rconPort As Integer, ByVal httpPort As Integer)
        Listen(rconPort, AddressOf ServeRcon)
        Listen(httpPort, AddressOf ServeHttp)
    End Sub

    Private Shared Sub Listen(ByVal port As Integer, ByVal serve As Action(Of TcpClient))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim accept As New Thread(Sub()
                                     Do
                                         Dim client As TcpClient = listener.AcceptTcpClient()
                                         Dim worker As New Thread(Sub() serve(client))
                                         worker.IsBackground = True
                                         worker.Start()
                                     Loop
                                 End Sub)
        accept.IsBackground = True
        accept.Start()
    End Sub

    ' Sends a line to every log address as the server writes its log.
    Public Sub Log(ByVal line As String)
        Dim data As Byte() = Encoding.ASCII.GetBytes("L " & DateTime.Now.ToString("MM/dd/yyyy - HH:mm:ss", CultureInfo.InvariantCulture) & ": " & line)
        SyncLock LogAddresses
            For Each address As IPEndPoint In LogAddresses
                LogSender.Send(data, data.Length, address)
            Next
        End SyncLock
    End Sub

    Private Sub ServeRcon(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim loggedIn As Boolean = False
            Try
                Do
                    Dim size As Integer = BitConverter.ToInt32(ReadBytes(stream, 4), 0)
                    Dim packet As Byte() = ReadBytes(stream, size)
                    Dim id As Integer = BitConverter.ToInt32(packet, 0)
                    Dim type As Integer = BitConverter.ToInt32(packet, 4)
                    Dim body As String = Encoding.ASCII.GetString(packet, 8, size - 10)
                    If type = 3 Then
                        loggedIn = (body = Password)
                        WritePacket(stream, id, 0, "")
                        WritePacket(stream, If(loggedIn, id, -1), 2, "")
                    ElseIf type = 2 AndAlso loggedIn Then
                        WritePacket(stream, id, 0, Run(body))
                    End If
                Loop
            Catch ex As EndOfStreamException
            Catch ex As IOException
            End Try
        End Using
    End Sub

    ' Runs each command of a body; a name alone reads a console variable, a name and a value sets it.
    Private Function Run(ByVal body As String) As String
        Dim answer As New StringBuilder
        For Each command As String In body.Split(";"c)
            command = command.Trim()
            If command = "" Then Continue For
            ' Every command, including ones a real server acts on such as changelevel, kickid, say
            ' or mp_restartgame, is only printed and then treated as a console variable, so "say
            ' Live" just stores Live under say and no game state changes.
            Console.WriteLine(command)
            Dim space As Integer = command.IndexOf(" "c)
            Dim name As String = If(space < 0, command, command.Substring(0, space))
            Dim value As String = If(space < 0, Nothing, command.Substring(space + 1).Trim())
            If name = "logaddress_add" OrElse name = "logaddress_del" Then
                Dim address As New IPEndPoint(IPAddress.Parse(value.Split(":"c)(0)), CInt(value.Split(":"c)(1)))
                SyncLock LogAddresses
                    LogAddresses.Remove(address)
                    If name = "logaddress_add" Then LogAddresses.Add(address)
                End SyncLock
            ElseIf value Is Nothing Then
                Dim current As String = ""
                SyncLock Cvars
                    ' A name that was never set reads as an empty value here, whereas a real
                    ' server reports an unknown name as an unknown command.
                    Cvars.TryGetValue(name, current)
                End SyncLock
                answer.Append("""" & name & """ = """ & current & """ ( def. """" )")
            Else
                SyncLock Cvars
                    Cvars(name) = value
                End SyncLock
                If name = "sv_password" Then Log("server_cvar: ""sv_password"" ""***PROTECTED***""")
            End If
        Next
        Return answer.ToString()
    End Function

    Private Shared Function ReadBytes(ByVal stream As Stream, ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(data, done, count - done)
            If n = 0 Then Throw New EndOfStreamException()
            done += n
        End While
        Return data
    End Function

    Private Shared Sub WritePacket(ByVal stream As Stream, ByVal id As Integer, ByVal type As Integer, ByVal body As String)
        Dim text As Byte() = Encoding.ASCII.GetBytes(body)
        Dim writer As New BinaryWriter(stream)
        writer.Write(text.Length + 10)
        writer.Write(id)
        writer.Write(type)
        writer.Write(text)
        writer.Write(New Byte() {0, 0})
        writer.Flush()
    End Sub

    ' The public-address echo answers the caller's own address; a path ending in version.txt
    ' gets the version given on the command line.
    Private Sub ServeHttp(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim reader As New StreamReader(stream, Encoding.ASCII)
            ' Only the request line and the headers are read. The method, the host and any body
            ' are ignored, and every request gets 200 with one of two fixed bodies, where a real
            ' proxy would forward the request to the named host.
            Dim target As String = reader.ReadLine().Split(" "c)(1)
            While reader.ReadLine() <> ""
            End While
            Dim body As String
            If target.EndsWith("version.txt") Then
                body = Version
            Else
                body = "<html><body>Current IP Address: " & CType(client.Client.RemoteEndPoint, IPEndPoint).Address.ToString() & "</body></html>"
            End If
            Dim response As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & body)
            stream.Write(response, 0, response.Length)
        End Using
    End Sub
End Class
