Imports System.CodeDom.Compiler
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports NATUPNPLib


Module Procedimentos

    Public receivingUdpClient As UdpClient
    Public ThreadReceive As Thread
    ''' <summary>
    ''' Endpoint with any address and port 0, so a receive on the UDP client can accept a datagram
    ''' from any sender.
    ''' </summary>
    Public RemoteIpEndPoint As New IPEndPoint(IPAddress.Any, 0)

    Public IP As String
    Public IPLocal As String
    Public Porta As String
    Public Rcon As String
    Public SocketNO As Integer
    Public Steamid As String
    ''' <summary>
    ''' Player ids per team; each helper below walks indices 0 to 11 only, so each team holds at
    ''' most twelve entries and the last slot stays unused.
    ''' </summary>
    Public Ts(12) As String
    Public CTs(12) As String
    Public Sr As New CSSRcon
    ''' <summary>
    ''' One trigger-to-action pair: input holds the chat trigger uppercased at load time, output
    ''' holds the server command text or a macro to run.
    ''' </summary>
    Structure Comando
        Dim input As String
        Dim output As String
    End Structure
    ''' <summary>
    ''' Each table is filled by a loader that writes at its counter and then grows the array to
    ''' counter + 1, so there is always one blank entry after the last loaded pair.
    ''' </summary>
    Public CMD(1) As Comando
    Public INT_CMD As Integer = 0
    Public CMD2(1) As Comando
    Public INT_CMD2 As Integer = 0
    Public Maps(1) As Comando
    Public INT_Maps As Integer = 0
    Public CMD_Static(1) As Comando
    Public INT_CMD_Static As Integer = 0
    Public upnpnat As New UPnPNAT
    Public mapper As IStaticPortMappingCollection = upnpnat.StaticPortMappingCollection

    ''' <summary>
    ''' Returns an empty string when the downloaded text equals the tag built into this program or
    ''' when the download fails for any reason; otherwise it returns the remote text, so a non-empty
    ''' result means a different version is published.
    ''' </summary>
    Public Function Programa_Update() As String
        Try
            Dim Versao As String
            Dim WebClient As New WebClient
            Versao = WebClient.DownloadString("http://updates.example/version.txt")
            If Versao = "v1.1" Then
                Return ""
            Else
                Return Versao
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Sub Comecar()
        Try
            ' The address box holds "host:port", split at the first colon; with no colon InStr
            ' gives 0, Left gets a length of -1 and throws, and the empty Catch leaves the UI in
            ' its stopped state.
            IP = Left(frmPrincipal.txtIP.Text, InStr(frmPrincipal.txtIP.Text, ":") - 1)
            Porta = Right(frmPrincipal.txtIP.Text, Len(frmPrincipal.txtIP.Text) - InStr(frmPrincipal.txtIP.Text, ":"))
            Rcon = frmPrincipal.txtRcon.Text
            SocketNO = CInt(frmPrincipal.txtSocket.Text)
            ' If the rcon connection fails, the method returns before the UDP port is bound or
            ' mapped, so nothing has to be undone.
            If Not Sr.Connect(New IPEndPoint(IPAddress.Parse(IP), CInt(Porta)), Rcon) Then
                Exit Sub
            End If
            receivingUdpClient = New UdpClient(SocketNO)
            ' The UPnP mapping forwards the chosen UDP port to the first IPv4 address of this
            ' host, so server log packets can get through the router.
            Dim IPRede As IPAddress = Array.Find(Dns.GetHostAddresses(Dns.GetHostName), Function(a) a.AddressFamily = AddressFamily.InterNetwork)
            mapper.Add(SocketNO, "UDP", SocketNO, IPRede.ToString, True, "CS Bot")
            ' Asks the game server to stream its log to IPLocal on the listening port; Parar sends
            ' the matching logaddress_del with the same address and port.
            Sr.SendCommand("logaddress_add " & IPLocal & ":" & SocketNO)
            Limpar_Users()
            ' The loaders do not reset their counters, so starting again after a stop appends the
            ' files' pairs after the ones already loaded.
            Ler_CMD()
            Ler_CMD2()
            Ler_Mapas()
            frmPrincipal.NewInitialize()
            ' These UI changes run only after every step above has succeeded; any exception skips
            ' them and is swallowed.
            frmPrincipal.btnStart.Enabled = False
            frmPrincipal.btnStop.Enabled = True
            frmPrincipal.txtIP.ReadOnly = True
            frmPrincipal.txtRcon.ReadOnly = True
            frmPrincipal.txtSocket.ReadOnly = True
            frmPrincipal.NotifyIcon1.Text = "CS Bot - Running"
            frmPrincipal.StartToolStripMenuItem.Text = "Stop"
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Parar()
        Try
            IP = Left(frmPrincipal.txtIP.Text, InStr(frmPrincipal.txtIP.Text, ":") - 1)
            Porta = Right(frmPrincipal.txtIP.Text, Len(frmPrincipal.txtIP.Text) - InStr(frmPrincipal.txtIP.Text, ":"))
            Rcon = frmPrincipal.txtRcon.Text
            ' A separate rcon connection is used for the log removal, and the inner Try lets the
            ' UI reset continue even if that connection or command fails.
            Dim Sr2 As New CSSRcon
            Try
                If Sr2.Connect(New IPEndPoint(IPAddress.Parse(IP), CInt(Porta)), Rcon) Then
                    ' Busy-waits until the new connection reports it is connected before sending
                    ' the command.
                    While Not Sr2.Connected
                        'wait
                    End While
                End If
                Sr2.SendCommand("logaddress_del " & IPLocal & ":" & frmPrincipal.txtSocket.Text)
            Catch ex As Exception
            End Try
            frmPrincipal.lblPassword.Text = "Unknown"
            frmPrincipal.lblPassword.ForeColor = Color.Black
            ' Stops the receive thread before closing the UDP client it reads from.
            ThreadReceive.Abort()
            Sr2.Disconnect()
            receivingUdpClient.Close()
            frmPrincipal.btnStop.Enabled = False
            frmPrincipal.btnStart.Enabled = True
            frmPrincipal.txtIP.ReadOnly = False
            frmPrincipal.txtIP.BackColor = Color.FromKnownColor(KnownColor.Control)
            frmPrincipal.txtRcon.ReadOnly = False
            frmPrincipal.txtRcon.BackColor = Color.FromKnownColor(KnownColor.Control)
            frmPrincipal.txtSocket.ReadOnly = False
            frmPrincipal.txtSocket.BackColor = Color.FromKnownColor(KnownColor.Control)
            frmPrincipal.NotifyIcon1.Text = "CS Bot - Stopped"
            frmPrincipal.StartToolStripMenuItem.Text = "Start"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Takes the id from a log line, starting at the first "STEAM" and ending before the next
    ''' "&gt;"; for example "...&lt;STEAM_X&gt;&lt;CT&gt;..." sets Steamid to "STEAM_X". Returns
    ''' False and leaves Steamid unchanged if either marker is missing.
    ''' </summary>
    Public Function Retirar_SteamID(ByVal Recebido As String) As Boolean
        If InStr(Recebido, "STEAM") <> 0 And InStr(Recebido, ">") <> 0 Then
            Steamid = Mid(Recebido, InStr(Recebido, "STEAM"), Len(Recebido) - InStr(Recebido, "STEAM"))
            Steamid = Left(Steamid, InStr(Steamid, ">") - 1)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Clears only the first slot that holds the current Steamid; if the id is absent, nothing
    ''' changes.
    ''' </summary>
    Public Sub Remover_User(ByRef equipa() As String)
        For i As Integer = 0 To 11
            If Steamid = equipa(i) Then
                equipa(i) = ""
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Puts Steamid into the first empty slot; when all twelve slots are taken, the id is dropped
    ''' without notice, and an id already present is added again.
    ''' </summary>
    Public Sub Adicionar_User(ByRef equipa() As String)
        For i As Integer = 0 To 11
            If equipa(i) = "" Then
                equipa(i) = Steamid
                Exit Sub
            End If
        Next
    End Sub

    Public Sub Limpar_Users()
        For i As Integer = 0 To 11
            CTs(i) = ""
            Ts(i) = ""
        Next
    End Sub

    ''' <summary>
    ''' Builds a single rcon line such as "kickid A; kickid B; " from every filled slot and clears
    ''' those slots; an empty team still sends an empty command.
    ''' </summary>
    Public Sub Kick_Equipa(ByRef equipa() As String)
        Dim command As String = ""
        For i As Integer = 0 To 11
            If equipa(i) <> "" Then
                command = command + "kickid " + equipa(i) + "; "
                equipa(i) = ""
            End If
        Next
        Sr.SendCommand(command)
    End Sub

    ''' <summary>
    ''' Creates an empty steams.ini if it is missing. settings.ini is written from the form on first
    ''' run and read back into it afterwards.
    ''' </summary>
    Sub Ficheiro()
        Dim Path As String = System.Environment.CurrentDirectory
        If IO.File.Exists(Path & "\steams.ini") = False Then
            Dim Gravar As New IO.StreamWriter(Path & "\steams.ini", True)
            Gravar.Close()
        End If
        If IO.File.Exists(Path & "\settings.ini") = False Then
            Dim Gravar As New IO.StreamWriter(Path & "\settings.ini", True)
            ' Each value is wrapped in the same tag on both sides so that Replace can strip both
            ' copies when the file is read.
            Gravar.WriteLine("<server>" + Trim(frmPrincipal.txtIP.Text) + "<server>")
            Gravar.WriteLine("<rcon>" + Trim(frmPrincipal.txtRcon.Text) + "<rcon>")
            Gravar.WriteLine("<socket>" + Trim(frmPrincipal.txtSocket.Text) + "<socket>")
            Gravar.Close()
        Else
            Dim Ler As New IO.StreamReader(Path & "\settings.ini")
            ' Lines are read in a fixed order (server, rcon, socket), so the writers must keep
            ' that order.
            frmPrincipal.txtIP.Text = Replace(Ler.ReadLine, "<server>", "")
            frmPrincipal.txtRcon.Text = Replace(Ler.ReadLine, "<rcon>", "")
            frmPrincipal.txtSocket.Text = Replace(Ler.ReadLine, "<socket>", "")
            Ler.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads "trigger|action" lines from cmd.ini; lines without "|" are skipped, and any text after
    ''' a second "|" is ignored.
    ''' </summary>
    Public Sub Ler_CMD()
        Dim Path As String = System.Environment.CurrentDirectory
        Dim Ler As New IO.StreamReader(Path & "\cmd.ini")
        Do Until Ler.EndOfStream
            Dim lines As String = Ler.ReadLine
            If InStr(lines, "|") = 0 Then Continue Do
            Dim cmds As String() = lines.Split(CChar("|"))
            CMD(INT_CMD).input = UCase(cmds(0))
            CMD(INT_CMD).output = cmds(1)
            INT_CMD = INT_CMD + 1
            ReDim Preserve CMD(INT_CMD + 1)
        Loop
        Ler.Close()
    End Sub

    ''' <summary>
    ''' Triggers containing "%" take an argument and go to CMD2; all others go to CMD_Static, the
    ''' exact-match table for multi-word chat.
    ''' </summary>
    Public Sub Ler_CMD2()
        Dim Path As String = System.Environment.CurrentDirectory
        Dim Ler As New IO.StreamReader(Path & "\cmd2.ini")
        Do Until Ler.EndOfStream
            Dim lines As String = Ler.ReadLine
            If InStr(lines, "|") = 0 Then Continue Do
            Dim cmds As String() = lines.Split(CChar("|"))
            ' InStr returns a position, and any non-zero position counts as True here.
            If InStr(cmds(0), "%") Then
                CMD2(INT_CMD2).input = UCase(cmds(0))
                CMD2(INT_CMD2).output = cmds(1)
                INT_CMD2 += 1
                ReDim Preserve CMD2(INT_CMD2 + 1)
            Else
                CMD_Static(INT_CMD_Static).input = UCase(cmds(0))
                CMD_Static(INT_CMD_Static).output = cmds(1)
                INT_CMD_Static += 1
                ReDim Preserve CMD_Static(INT_CMD_Static + 1)
            End If

        Loop
        Ler.Close()
    End Sub

    ''' <summary>
    ''' Reads "alias|map" lines used to turn a chat alias into a map name for "%maps" actions.
    ''' </summary>
    Public Sub Ler_Mapas()
        Dim Path As String = System.Environment.CurrentDirectory
        Dim Ler As New IO.StreamReader(Path & "\maps.ini")
        Do Until Ler.EndOfStream
            Dim lines As String = Ler.ReadLine
            If InStr(lines, "|") = 0 Then Continue Do
            Dim cmds As String() = lines.Split(CChar("|"))
            Maps(INT_Maps).input = UCase(cmds(0))
            Maps(INT_Maps).output = cmds(1)
            INT_Maps = INT_Maps + 1
            ReDim Preserve Maps(INT_Maps + 1)
        Loop
        Ler.Close()
    End Sub
    Public Sub Atualizar_Ficheiro()
        Dim Path As String = System.Environment.CurrentDirectory
        Dim Gravar As New IO.StreamWriter(Path & "\settings.ini", False)
        Gravar.WriteLine("<server>" + Trim(frmPrincipal.txtIP.Text) + "<server>")
        Gravar.WriteLine("<rcon>" + Trim(frmPrincipal.txtRcon.Text) + "<rcon>")
        Gravar.WriteLine("<socket>" + Trim(frmPrincipal.txtSocket.Text) + "<socket>")
        Gravar.Close()
    End Sub

    ''' <summary>
    ''' Handles one chat log line: it pulls out the quoted message, runs any macro for a one-word
    ''' trigger, and for longer text tries an exact static match first and then an argument command.
    ''' </summary>
    Public Sub Comandos(ByVal Recebido As String)
        If InStrRev(Recebido, "say_team") Then
            ' Skips the keyword, the space and the opening quote: after "say_team" at position p
            ' the message starts at p+10, and after "say" at p+5.
            Recebido = Right(Recebido, Len(Recebido) - (InStr(Recebido, "say_team") + 9))
        Else
            Recebido = Right(Recebido, Len(Recebido) - (InStr(Recebido, "say") + 4))
        End If
        If InStr(Recebido, Chr(34)) Then
            Recebido = UCase(Left(Recebido, InStr(Recebido, Chr(34)) - 1))

        Else
            ' Text with no closing quote gets a leading dot before matching.
            Recebido = "." + UCase(Recebido)
        End If
        Recebido = Trim(Recebido)

        'Override
        If InStr(Recebido, " ") = 0 Then
            ' One-word messages are looked up in CMD; the whole array is walked, including its
            ' trailing blank entry.
            For Each pair As Comando In CMD
                If pair.input = Recebido Then

                    ' A "#" splits the action into steps that run in order, so DELAY steps pause
                    ' between the commands around them.
                    If InStr(pair.output, "#") Then
                        Dim delay() As String = pair.output.Split(CChar("#"))
                        For Each Comando As String In delay
                            If InStr(UCase(Comando), "DELAY") Then
                                ' Keeps only the digits of the step, e.g. "DELAY 1500" becomes
                                ' 1500, and blocks this thread for that many milliseconds.
                                Dim espera As Integer = CInt(Int(Digitos(Comando)))
                                Threading.Thread.Sleep(espera)
                            ElseIf InStr(Comando, "@") Then
                                ' An "@" step drops its first four characters and sends the rest
                                ' as a query; the digit at character index 2 picks which
                                ' space-separated word of the reply is said in chat. For example,
                                ' "@(2)x" sends "x" and says word 2 of the reply.
                                Dim out As String = Sr.RSendCommand(Right(Comando, Len(Comando) - 4))
                                Dim temp() As String = out.Split(CChar(" "))
                                out = temp(Val(Comando.Chars(2)))
                                Sr.SendCommand("say " + out)
                            ElseIf InStr(UCase(Comando), "KICK(CT)") Or InStr(UCase(Comando), "KICK(T)") Then
                                If InStr(UCase(Comando), "KICK(CT)") Then
                                    Kick_Equipa(CTs)
                                Else
                                    Kick_Equipa(Ts)
                                End If
                            Else
                                Sr.SendCommand(Comando)
                            End If
                        Next
                        Exit Sub
                    Else
                        If InStr(UCase(pair.output), "KICK(CT)") Or InStr(UCase(pair.output), "KICK(T)") Then
                            If InStr(UCase(pair.output), "KICK(CT)") Then
                                Kick_Equipa(CTs)
                            Else
                                Kick_Equipa(Ts)
                            End If
                        Else
                            If InStr(pair.output, "@") Then
                                Dim out As String = Sr.RSendCommand(Right(pair.output, Len(pair.output) - 4))
                                Dim temp() As String = out.Split(CChar(" "))
                                out = temp(Val(pair.output.Chars(2)))
                                Sr.SendCommand("say " + out)
                            Else
                                Sr.SendCommand(pair.output)
                            End If
                        End If
                        Exit Sub
                    End If


                End If
            Next
        Else
            Dim continu As Boolean = False
            ' A multi-word message that exactly equals a static trigger runs its action and stops
            ' any further matching.
            For i As Integer = 0 To INT_CMD_Static - 1
                If CMD_Static(i).input = Recebido Then
                    If InStr(UCase(CMD_Static(i).output), "KICK(CT)") Or InStr(UCase(CMD_Static(i).output), "KICK(T)") Then
                        If InStr(UCase(CMD_Static(i).output), "KICK(CT)") Then
                            Kick_Equipa(CTs)
                        Else
                            Kick_Equipa(Ts)
                        End If
                    Else
                        Sr.SendCommand(CMD_Static(i).output)
                    End If
                    Exit Sub
                End If
            Next
            Dim exclamacao As String = ""
            For i As Integer = 0 To INT_CMD2 - 1
                ' Compares the first word of the message with the CMD2 trigger minus its last two
                ' characters, so a trigger like "!KICK %" matches a message that starts with
                ' "!KICK".
                If Recebido.Substring(0, InStr(Recebido.Trim, " ")).Trim = Left(CMD2(i).input, Len(CMD2(i).input) - 2) Then 'get the exc
                    exclamacao = ""
                    If InStr(CMD2(i).output, "%maps") Then
                        ' For a "%maps" action, the last five characters are removed to leave the
                        ' command prefix, and the argument is looked up as a case-insensitive
                        ' alias in Maps; if no alias matches, continu stays False and nothing is
                        ' sent.
                        exclamacao = Left(CMD2(i).output, Len(CMD2(i).output) - 5)
                        Recebido = Trim(Right(Recebido, Len(Recebido) - Len(CMD2(i).input) + 2))
                        For Each pair As Comando In Maps
                            If UCase(pair.input) = UCase(Recebido) Then
                                continu = True
                                Recebido = LCase(pair.output)
                                Exit For
                            End If
                        Next

                    Else
                        ' Otherwise the final "%" is removed from the action, and the argument has
                        ' ";" and line breaks stripped so it cannot chain extra rcon commands. For
                        ' example, "!KICK Bob" with action "kickid %" sends "kickid " followed by
                        ' the lowercased argument.
                        exclamacao = Left(CMD2(i).output, Len(CMD2(i).output) - 1)
                        Recebido = Right(Recebido, Len(Recebido) - Len(CMD2(i).input) + 2)
                        Recebido = Recebido.Replace(";", "").Replace(vbCr, "").Replace(vbLf, "")
                        continu = True
                    End If
                    If continu Then
                        Sr.SendCommand(exclamacao + LCase(Recebido))
                    End If
                    Exit Sub
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Keeps only the characters 0 to 9, so "DELAY 1500" gives "1500"; a step with no digits gives
    ''' an empty string.
    ''' </summary>
    Function Digitos(ByVal n As String) As String
        Dim resultado As String = ""
        For Each ch In n
            If ch = "0" Or ch = "1" Or ch = "2" Or ch = "3" Or ch = "4" Or ch = "5" Or ch = "6" Or ch = "7" Or ch = "8" Or ch = "9" Then
                resultado += ch
            End If
        Next
        Return resultado
    End Function
End Module

''' <summary>
''' Callback signatures taking a flag or a text value.
''' </summary>
Public Delegate Sub BoolInfo(ByVal info As Boolean)
Public Delegate Sub StringOutput(ByVal output As String)
