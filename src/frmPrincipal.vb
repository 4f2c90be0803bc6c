Imports System.Net.Sockets
Imports System.Net
Imports System.IO
Public Class frmPrincipal
    Dim Caminho As String = Environment.CurrentDirectory
    Dim steamids As String
    Dim laststeam As String

    Private Sub frmPrincipal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Client As New WebClient
        IPLocal = Client.DownloadString("http://checkip.dyndns.org/")
        ' The lookup page's text follows the 20-character marker, so keeping Len - InStr - 19
        ' characters from the right drops everything up to the marker's end. For example, with
        ' length 100 and the marker at position 50, 31 characters remain, starting at position 70.
        IPLocal = Microsoft.VisualBasic.Right(IPLocal, Len(IPLocal) - InStr(IPLocal, "Current IP Address: ") - 19)
        IPLocal = Microsoft.VisualBasic.Left(IPLocal, InStr(IPLocal, "</body>") - 1)
        ' An empty result means no newer version; any other text is shown as the available
        ' version.
        Dim Result As String = Programa_Update()
        If Result = "" Then
            lblUpdate.Text = "Updated"
            lblUpdate.ForeColor = Color.Green
        Else
            lblUpdate.Text = "Available " & Result
            lblUpdate.ForeColor = Color.Red
        End If
        Ficheiro()
    End Sub

    Private Sub frmPrincipal_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The stop button is enabled only while a session is running, so cleanup is skipped
        ' otherwise.
        If btnStop.Enabled = True Then
            Try
                ' The inner Try lets a failed log-address removal still reach the disconnect,
                ' thread abort and port cleanup below.
                Try
                    Sr.SendCommand("logaddress_del " & IPLocal & ":" & txtSocket.Text)
                Catch ex As Exception
                End Try
                Sr.Disconnect()
                ThreadReceive.Abort()
                receivingUdpClient.Close()
                mapper.Remove(Val(Trim(txtSocket.Text)), "UDP")
            Catch ex As Exception
            End Try
        End If


    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Comecar()
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Parar()
    End Sub

    ''' <summary>
    ''' Each call blocks for a single datagram, handles it, then calls NewInitialize to start a
    ''' fresh thread for the next one. All UI updates from here must be marshalled with BeginInvoke.
    ''' </summary>
    Public Sub ReceiveMessages()
        Dim receiveBytes As Byte() = receivingUdpClient.Receive(RemoteIpEndPoint)
        Dim returnData As String =
            System.Text.Encoding.ASCII.GetChars(receiveBytes)
        If Retirar_SteamID(returnData) = True Then

            If InStr(returnData, "say") Then
                ' laststeam remembers the last ID found in steams.ini, so repeated chat from the
                ' same player skips rereading the file.
                If laststeam = Steamid Then
                    Comandos(returnData)
                Else
                    Dim reader As StreamReader
                    reader = New StreamReader(Caminho & "\steams.ini")
                    Do Until reader.EndOfStream
                        steamids = reader.ReadLine
                        ' Keeps the text after the first "- " on the line. If a line has no "- ",
                        ' InStr gives 0 and Mid starts at 2, dropping only the first character.
                        steamids = Mid(steamids, InStr(steamids, "- ") + 2)
                        If Steamid = steamids Then
                            laststeam = Steamid
                            Comandos(returnData)
                            Exit Do
                        End If
                    Loop
                    reader.Close()
                End If
            ElseIf InStr(returnData, "switched from team") Then
                ' A team switch moves the player from one side's list to the other; only the two
                ' team names checked here are handled.
                If InStr(returnData, " to <CT>") Then
                    Remover_User(Ts)
                    Adicionar_User(CTs)
                ElseIf InStr(returnData, " to <TERRORIST>") Then
                    Remover_User(CTs)
                    Adicionar_User(Ts)
                End If
            ElseIf InStr(returnData, "disconnected") Then
                ' Any disconnect line without <CT> is treated as a removal from Ts.
                If InStr(returnData, "<CT>") Then
                    Remover_User(CTs)
                Else
                    Remover_User(Ts)
                End If
            End If
        ElseIf InStr(returnData, "***PROTECTED***") Then
            Dim su As String
            su = Sr.RSendCommand("sv_password")
            Dim parts() As String
            parts = su.Split(" ")
            ' Takes the third space-separated token of the reply; a shorter reply throws here.
            su = parts(2)
            ' This runs on the receive thread, so the label is changed through BeginInvoke on the
            ' form's thread.
            BeginInvoke(Sub() lblPassword.Text = su.Replace("""", ""))
        End If
        NewInitialize()
    End Sub


    Public Sub NewInitialize()
        ' A new thread is created for each message because ReceiveMessages handles only one
        ' datagram per run.
        ThreadReceive = New System.Threading.Thread(AddressOf ReceiveMessages)
        ThreadReceive.Start()
    End Sub

    Private Sub frmPrincipal_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Hides the window to the tray on minimize; the NotifyIcon check stops this from repeating
        ' while it is already hidden.
        If WindowState = FormWindowState.Minimized And Not NotifyIcon1.Visible Then
            Me.Hide()
            NotifyIcon1.Visible = True
        End If
    End Sub

    Private Sub NotifyIcon1_DoubleClick(sender As Object, e As EventArgs) Handles NotifyIcon1.DoubleClick
        Me.Show()
        WindowState = FormWindowState.Normal
        NotifyIcon1.Visible = False
    End Sub

    Private Sub StartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StartToolStripMenuItem.Click
        ' The menu item's caption decides whether it starts or stops the session.
        If StartToolStripMenuItem.Text = "Start" Then
            Comecar()
        Else
            Parar()
        End If
    End Sub

    Private Sub AtualizarFicheiroToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AtualizarFicheiroToolStripMenuItem.Click
        Atualizar_Ficheiro()
    End Sub

    Private Sub SendCommandToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SendCommandToolStripMenuItem.Click
        ' An enabled start button means no session is running, so no command is sent.
        If btnStart.Enabled Then
            Exit Sub
        Else
            Dim Nome As String = Trim(InputBox("Command", "Send Command"))
            If Len(Nome) <> 0 Then
                Sr.SendCommand(Nome)
            End If
        End If
    End Sub

    Private Sub AdminsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdminsToolStripMenuItem.Click
        frmAdmins.Show()
    End Sub

    Private Sub lblUpdate_Click(sender As Object, e As EventArgs) Handles lblUpdate.Click
        Process.Start("www.rcon-tool.example")
    End Sub
End Class
