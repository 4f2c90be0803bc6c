Imports System.Net
Imports System.Net.Sockets
Imports System.Text

' RCON client of the game server over TCP. A packet is an Int32 size of what follows, an Int32
' request id, an Int32 type and an ASCII body ending in two 0 bytes, all little-endian.
Public Class CSSRcon
    Private Client As TcpClient
    Private Stream As NetworkStream
    Private RequestId As Integer
    Private IsConnected As Boolean
    ' One command and its answer at a time: the receive thread and the window share Sr.
    Private ReadOnly Busy As New Object

    Public ReadOnly Property Connected As Boolean
        Get
            Return IsConnected
        End Get
    End Property

    ' Opens a new connection and logs in (type 3); the server answers type 2 with the same id,
    ' or with id -1 for a wrong password.
    Public Function Connect(ByVal server As IPEndPoint, ByVal password As String) As Boolean
        SyncLock Busy
            Disconnect()
            Client = New TcpClient
            Client.Connect(server)
            Stream = Client.GetStream
            Dim id As Integer = Write(3, password)
            Dim answerId, type As Integer
            Do
                Read(answerId, type)
            Loop Until type = 2
            If answerId = id Then
                IsConnected = True
            Else
                Disconnect()
            End If
            Return IsConnected
        End SyncLock
    End Function

    Public Sub SendCommand(ByVal command As String)
        RSendCommand(command)
    End Sub

    ' Runs the command (type 2) and returns the body of its answer (type 0, same id).
    Public Function RSendCommand(ByVal command As String) As String
        SyncLock Busy
            Dim id As Integer = Write(2, command)
            Dim answerId, type As Integer
            Dim body As String
            Do
                body = Read(answerId, type)
            Loop Until answerId = id And type = 0
            Return body
        End SyncLock
    End Function

    Public Sub Disconnect()
        SyncLock Busy
            IsConnected = False
            If Client IsNot Nothing Then Client.Close()
        End SyncLock
    End Sub

    Private Function Write(ByVal type As Integer, ByVal body As String) As Integer
        RequestId += 1
        Dim text As Byte() = Encoding.ASCII.GetBytes(body)
        Dim packet(text.Length + 13) As Byte
        BitConverter.GetBytes(text.Length + 10).CopyTo(packet, 0)
        BitConverter.GetBytes(RequestId).CopyTo(packet, 4)
        BitConverter.GetBytes(type).CopyTo(packet, 8)
        text.CopyTo(packet, 12)
        Stream.Write(packet, 0, packet.Length)
        Return RequestId
    End Function

    Private Function Read(ByRef id As Integer, ByRef type As Integer) As String
        Dim size As Integer = BitConverter.ToInt32(ReadBytes(4), 0)
        Dim packet As Byte() = ReadBytes(size)
        id = BitConverter.ToInt32(packet, 0)
        type = BitConverter.ToInt32(packet, 4)
        Return Encoding.ASCII.GetString(packet, 8, size - 10)
    End Function

    Private Function ReadBytes(ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = Stream.Read(data, done, count - done)
            If n = 0 Then Throw New IO.EndOfStreamException("RCON connection closed")
            done += n
        End While
        Return data
    End Function
End Class
