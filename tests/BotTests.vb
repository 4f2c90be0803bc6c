Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports CS_Bot
Imports Xunit

' The bot's jobs as a person runs them: the main window opened, its buttons and menus clicked,
' against the game server and web stand-in of stubs/ on 127.0.0.1.
Public Class BotTests
    ''' <summary>
    ''' Each value sits between two copies of its tag and each line ends in vbLf alone, which is the
    ''' exact text SaveWritesTheThreeFields expects back. The port and password match the shared
    ''' Server, and 27199 is the socket the tests look for in logaddress_add, logaddress_del and the
    ''' UPnP mapping.
    ''' </summary>
    Private Const Settings As String = "<server>127.0.0.1:27115<server>" & vbLf & "<rcon>secret<rcon>" & vbLf & "<socket>27199<socket>" & vbLf
    ''' <summary>
    ''' Same name and id as the player that Say writes into the log, so with this steams.ini her
    ''' chat lines come from a listed admin.
    ''' </summary>
    Private Const Alice As String = "Alice - STEAM_1:0:1234"
    Private Shared ReadOnly Output As New StringWriter
    ''' <summary>
    ''' Shared by every test and started once in the shared constructor; its version v1.1 is what
    ''' the window title and the update label are checked against.
    ''' </summary>
    Private Shared ReadOnly Server As New GameServer.GameServer("secret", "v1.1")
    ''' <summary>
    ''' Length of Output when the current test began, so Seen leaves out what earlier tests printed.
    ''' </summary>
    Private Mark As Integer

    Shared Sub New()
        Console.SetOut(TextWriter.Synchronized(Output))
        Server.Start(27115, 8118)
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:8118")
        ' Makes settings.ini, steams.ini and cmd.ini resolve in the test output folder.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
    End Sub

    ' Opens the main window as the program does, with settings.ini and steams.ini holding the
    ' given text (Nothing: no file), runs the test and closes the window.
    Private Sub Run(ByVal settingsIni As String, ByVal steamsIni As String, ByVal test As Action(Of frmPrincipal))
        ' File.Delete does not throw for a missing file, so passing Nothing simply leaves no file.
        For Each file As String In {"settings.ini", "steams.ini"}
            IO.File.Delete(file)
        Next
        If settingsIni IsNot Nothing Then File.WriteAllText("settings.ini", settingsIni)
        If steamsIni IsNot Nothing Then File.WriteAllText("steams.ini", steamsIni)
        ' Set before the window is shown, so what the window does on start counts as output of
        ' this test.
        Mark = Output.ToString().Length
        ' A My.Forms default instance is created again once the previous one is disposed, so each
        ' test gets a fresh window.
        Dim window As frmPrincipal = CS_Bot.My.MyProject.Forms.frmPrincipal
        window.Show()
        Try
            test(window)
        Finally
            ' Some tests close the window themselves, for example to check what closing does while
            ' running.
            If Not window.IsDisposed Then window.Close()
        End Try
    End Sub

    Private Sub Run(ByVal test As Action(Of frmPrincipal))
        Run(Settings, Alice, test)
    End Sub

    ' What the stand-ins printed since the test began.
    Private Function Seen() As String
        Return Output.ToString().Substring(Mark)
    End Function

    Private Sub WaitFor(ByVal text As String)
        WaitUntil(Function() Seen().Contains(text))
    End Sub

    ''' <summary>
    ''' Polls every 20 ms and fails after 5 seconds; DoEvents pumps the message loop so the window's
    ''' handlers and timers keep running on this thread while it waits.
    ''' </summary>
    Private Shared Sub WaitUntil(ByVal condition As Func(Of Boolean))
        Dim timeout As DateTime = DateTime.Now.AddSeconds(5)
        While Not condition()
            Assert.True(DateTime.Now < timeout, "timed out")
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Writes the line a game server logs for a chat message by Alice on CT; Log adds the "L date -
    ''' time: " prefix.
    ''' </summary>
    Private Shared Sub Say(ByVal text As String)
        Server.Log("""Alice<3><STEAM_1:0:1234><CT>"" say """ & text & """")
    End Sub

    ' Runs the action while a timer answers the modal dialogs it opens, in turn: an InputBox
    ' gets the text and OK, a MsgBox the button of that name. Returns the answers left over.
    Private Shared Function Answering(ByVal action As Action, ByVal ParamArray answers As String()) As Integer
        ' A Forms timer ticks on the UI thread, so it still fires while the action is blocked in a
        ' modal dialog's own message loop. Each tick answers at most one dialog. A dialog with a
        ' TextBox is taken for an InputBox: the text goes into the box and OK is clicked. Any
        ' other dialog gets the button whose caption, with its & removed, equals the answer, so
        ' "Yes" matches "&Yes".
        Dim queue As New Queue(Of String)(answers)
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each dialog As Form In Application.OpenForms
                                       If dialog.Modal AndAlso queue.Count > 0 Then
                                           Dim box As TextBox = dialog.Controls.OfType(Of TextBox).FirstOrDefault()
                                           Dim button As String = "OK"
                                           If box Is Nothing Then button = queue.Dequeue() Else box.Text = queue.Dequeue()
                                           dialog.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        ' For example, 1 with a single answer means no dialog ever opened.
        Return queue.Count
    End Function

    <Fact>
    Public Sub WindowOpensWithSettingsPublicAddressAndUpdateState()
        Run(Sub(w)
                Assert.Equal("CS GO Rcon v1.1", w.Text)
                Assert.Equal({"127.0.0.1:27115", "secret", "27199"}, {w.txtIP.Text, w.txtRcon.Text, w.txtSocket.Text})
                Assert.Equal("127.0.0.1", IPLocal)
                Assert.Equal("Updated", w.lblUpdate.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub UpdateCheckGivesANewerVersion()
        Dim newer As New GameServer.GameServer("secret", "v1.2")
        newer.Start(27116, 8119)
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:8119")
        Try
            Assert.Equal("v1.2", Programa_Update())
        Finally
            WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:8118")
        End Try
    End Sub

    ' A first run writes settings.ini from the empty fields and makes an empty steams.ini,
    ' which the Admins window then reads and saves.
    <Fact>
    Public Sub FirstRunMakesSettingsAndSteamsIni()
        Run(Nothing, Nothing, Sub(w)
                                  ' With no settings.ini, the file is expected to be written from
                                  ' the empty fields.
                                  Assert.Equal("<server><server>" & vbLf & "<rcon><rcon>" & vbLf & "<socket><socket>" & vbLf, File.ReadAllText("settings.ini"))
                                  w.AdminsToolStripMenuItem.PerformClick()
                                  Dim admins As frmAdmins = CS_Bot.My.MyProject.Forms.frmAdmins
                                  Assert.Equal(0, admins.LBAdmins.Items.Count)
                                  ' The test expects Add to ask twice, name first and then id.
                                  ' Each saved entry has the form "name - id" with no line break
                                  ' after the last one.
                                  Answering(AddressOf admins.btnAdd.PerformClick, "Alice", "STEAM_1:0:1234")
                                  admins.btnSave.PerformClick()
                                  admins.Close()
                                  Assert.Equal(Alice, File.ReadAllText("steams.ini"))
                              End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesTheThreeFields()
        Run(Sub(w)
                w.txtIP.Text = "127.0.0.1:27016"
                w.txtRcon.Text = "pw"
                w.txtSocket.Text = "27100"
                w.AtualizarFicheiroToolStripMenuItem.PerformClick()
                Assert.Equal("<server>127.0.0.1:27016<server>" & vbLf & "<rcon>pw<rcon>" & vbLf & "<socket>27100<socket>" & vbLf, File.ReadAllText("settings.ini"))
            End Sub)
    End Sub

    ' Start, Stop, and Start again from the menu, with a blank line in cmd.ini: the bot reads
    ' the log once more. Stop then stops the bot even when the server can't be reached.
    <Fact>
    Public Sub StartAndStop()
        ' Kept so the blank line added below can be removed again after the test.
        Dim shipped As String = File.ReadAllText("cmd.ini")
        Run(Sub(w)
                w.btnStart.PerformClick()
                WaitFor("logaddress_add 127.0.0.1:27199")
                WaitFor("UPnP: mapped 27199/UDP")
                Assert.True(w.btnStop.Enabled)
                Assert.True(w.txtIP.ReadOnly)
                w.btnStop.PerformClick()
                WaitFor("logaddress_del 127.0.0.1:27199")
                Assert.True(w.btnStart.Enabled)
                Assert.False(w.txtIP.ReadOnly)
                Assert.Equal("Unknown", w.lblPassword.Text)
                ' The test expects a leading blank line in cmd.ini not to stop the later !RR from
                ' working.
                File.WriteAllText("cmd.ini", vbLf & shipped)
                w.StartToolStripMenuItem.PerformClick()
                Say("!RR")
                WaitFor("mp_restartgame 1")
                Sr.SendCommand("logaddress_del 127.0.0.1:27199") ' after the bot has its answer
                w.txtIP.Text = "127.0.0.1:27117"
                w.btnStop.PerformClick()
                Assert.True(w.btnStart.Enabled)
            End Sub)
        File.WriteAllText("cmd.ini", shipped)
    End Sub

    <Fact>
    Public Sub WrongRconPasswordLeavesTheBotStopped()
        Run(Sub(w)
                w.txtRcon.Text = "wrong"
                w.btnStart.PerformClick()
                Assert.True(w.btnStart.Enabled)
                Assert.False(w.btnStop.Enabled)
                Assert.DoesNotContain("logaddress_add", Seen())
            End Sub)
    End Sub

    ' Each form of cmd.ini and cmd2.ini; the last sets the password, which the log then
    ' reports as ***PROTECTED*** and the status bar shows.
    <Fact>
    Public Sub AdminChatLinesRunTheirCommands()
        Run(Sub(w)
                w.btnStart.PerformClick()
                ' Bob is not in steams.ini. Alice's !RR is sent after his line, so once
                ' mp_restartgame shows up, his changelevel must not have appeared.
                Server.Log("""Bob<2><STEAM_1:0:999><CT>"" say ""!MAP dust2""")
                Say("!RR")
                WaitFor("mp_restartgame 1")
                Assert.DoesNotContain("changelevel", Seen())
                Say("!LIVE")
                WaitFor("say Live")
                Sr.SendCommand("mp_timelimit 25")
                Say("!TIME")
                WaitFor("say ""25""")
                Say("!WARMUP END")
                WaitFor("mp_warmup_end")
                Say("!MAP dust2")
                WaitFor("changelevel de_dust2")
                ' Team chat is expected to be heard as well. The test expects the value in lower
                ' case, open, although it was typed as Open.
                Server.Log("""Alice<3><STEAM_1:0:1234><CT>"" say_team ""!PW Open""")
                WaitFor("sv_password open")
                WaitUntil(Function() w.lblPassword.Text = "open")
            End Sub)
    End Sub

    <Fact>
    Public Sub TeamKickSendsKickidForThatTeamOnly()
        Run(Sub(w)
                w.btnStart.PerformClick()
                ' P1 ends on CT and P2 on T. P3 also ends on CT but disconnects, so only P1 may be
                ' kicked by !KICKCT and only P2 by !KICKT.
                Server.Log("""P1<4><STEAM_1:0:11><TERRORIST>"" switched from team <TERRORIST> to <CT>")
                Server.Log("""P2<5><STEAM_1:0:22><CT>"" switched from team <CT> to <TERRORIST>")
                Server.Log("""P3<6><STEAM_1:0:33><TERRORIST>"" switched from team <TERRORIST> to <CT>")
                Server.Log("""P3<6><STEAM_1:0:33><CT>"" disconnected (reason ""Disconnect"")")
                Say("!KICKCT")
                WaitFor("kickid STEAM_1:0:11")
                Assert.DoesNotContain("STEAM_1:0:22", Seen())
                Say("!KICKT")
                WaitFor("kickid STEAM_1:0:22")
                Assert.DoesNotContain("STEAM_1:0:33", Seen())
            End Sub)
    End Sub

    ' With the empty steams.ini of a first run, a player's chat line is ignored and the bot
    ' goes on reading the log; an admin listed after a blank line is then heard.
    <Fact>
    Public Sub ChatWithNoAdminsIsIgnored()
        ' An empty steams.ini here, not a missing one.
        Run(Settings, "", Sub(w)
                              w.btnStart.PerformClick()
                              Say("!RR")
                              Sr.SendCommand("sv_password after")
                              WaitUntil(Function() w.lblPassword.Text = "after")
                              Assert.DoesNotContain("mp_restartgame", Seen())
                              ' The leading blank line checks that an admin after an empty line is
                              ' still read.
                              File.WriteAllText("steams.ini", vbLf & Alice)
                              Say("!RR")
                              WaitFor("mp_restartgame 1")
                          End Sub)
    End Sub

    <Fact>
    Public Sub SendCommandOnlyWhileRunning()
        Run(Sub(w)
                ' While stopped, the dialog is expected not to open, leaving the one answer
                ' unused. After Start, the answer is taken and the command reaches the server.
                Assert.Equal(1, Answering(AddressOf w.SendCommandToolStripMenuItem.PerformClick, "mp_freezetime 1"))
                w.btnStart.PerformClick()
                Assert.Equal(0, Answering(AddressOf w.SendCommandToolStripMenuItem.PerformClick, "mp_freezetime 5"))
                WaitFor("mp_freezetime 5")
                Assert.DoesNotContain("mp_freezetime 1", Seen())
            End Sub)
    End Sub

    <Fact>
    Public Sub AdminsAreListedAddedRemovedAndSaved()
        Run(Sub(w)
                w.AdminsToolStripMenuItem.PerformClick()
                Dim admins As frmAdmins = CS_Bot.My.MyProject.Forms.frmAdmins
                Assert.Equal(Alice, admins.LBAdmins.Items(0))
                Answering(AddressOf admins.btnAdd.PerformClick, "Bob", "STEAM_1:0:555")
                ' An entry with an empty id is expected not to be added, so the count stays at 2.
                Answering(AddressOf admins.btnAdd.PerformClick, "Nobody", "")
                Assert.Equal(2, admins.LBAdmins.Items.Count)
                admins.LBAdmins.SelectedIndex = 0
                ' Removes Alice (index 0) after the confirmation, which leaves only Bob to be
                ' saved.
                Answering(AddressOf admins.btnRemove.PerformClick, "Yes")
                admins.btnSave.PerformClick()
                admins.Close()
                Assert.Equal("Bob - STEAM_1:0:555", File.ReadAllText("steams.ini"))
            End Sub)
    End Sub

    <Fact>
    Public Sub MinimisingHidesTheWindowInTheTray()
        Run(Sub(w)
                w.WindowState = FormWindowState.Minimized
                WaitUntil(Function() Not w.Visible)
                Assert.True(w.NotifyIcon1.Visible)
                ' The tray icon can't be double-clicked from code, so the private handler is
                ' called through reflection.
                w.GetType().GetMethod("NotifyIcon1_DoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(w, {w.NotifyIcon1, EventArgs.Empty})
                WaitUntil(Function() w.WindowState = FormWindowState.Normal)
                Assert.True(w.Visible)
                Assert.False(w.NotifyIcon1.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingWhileRunningDropsTheLogAddressAndMapping()
        Run(Sub(w)
                w.btnStart.PerformClick()
                ' Closing while the bot runs is expected to unregister the log address and remove
                ' the port mapping.
                w.Close()
                WaitFor("logaddress_del 127.0.0.1:27199")
                WaitFor("UPnP: removed 27199/UDP")
            End Sub)
    End Sub
End Class
