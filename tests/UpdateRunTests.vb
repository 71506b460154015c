' Each test runs the built updater as a user does, through the README's start command (start.sh):
' a temporary game folder, the local FTP server, and the message boxes answered with xdotool keys.
Public Class UpdateRunTests
    Implements IDisposable

    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly Game As String = Path.Combine(Work, "game")
    Private Const Port As String = "2141" ' the test's FTP server, found by pkill from its command line

    Private Function StartUpdater() As Process
        Dim update As String = Path.Combine(Work, "update")
        Directory.CreateDirectory(Path.Combine(update, "maps"))
        File.WriteAllText(Path.Combine(update, "readme.txt"), "version 2")
        File.WriteAllText(Path.Combine(update, "maps", "forest.map"), "trees")
        Tool("zip", "-qr ../update.zip .", update)
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(root, "start.sh"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Dim start As New ProcessStartInfo("sh", String.Format("""{0}/start.sh"" ""{1}"" ""{2}/update.zip""", root, Game, Work))
        start.UseShellExecute = False
        start.EnvironmentVariables("FTP_PORT") = Port
        Return Process.Start(start)
    End Function

    Private Shared Function Tool(name As String, arguments As String, Optional folder As String = "") As String
        Dim start As New ProcessStartInfo(name, arguments)
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        start.WorkingDirectory = folder
        Using run As Process = Process.Start(start)
            Dim output As String = run.StandardOutput.ReadToEnd()
            run.WaitForExit()
            Return output
        End Using
    End Function

    Private Shared Function Windows() As String()
        Return Tool("xdotool", "search --onlyvisible --name ^AutoUpdate$").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ' Waits for a message box over the updater's window.
    Private Shared Function Box() As String
        For tries As Integer = 1 To 200
            Dim shown As String() = Windows()
            If shown.Length = 2 Then Return shown(1)
            Threading.Thread.Sleep(300)
        Next
        Throw New TimeoutException("no message box")
    End Function

    ' Answers the next message box with keys and waits until it is gone.
    Private Shared Sub Answer(keys As String)
        Dim shown As String = Box()
        Tool("xdotool", "windowfocus --sync " & shown & " key " & keys)
        For tries As Integer = 1 To 100
            If Not Windows().Contains(shown) Then Return
            Threading.Thread.Sleep(300)
        Next
    End Sub

    <Fact>
    Public Sub UpdateLandsInGameFolderAndStartsGame()
        Using updater As Process = StartUpdater()
            ' The server holds the transfer back: the updater must wait for as long as ftp runs.
            Box()
            Tool("pkill", "-STOP -f pyftpdlib.*" & Port)
            Answer("Return") ' Yes: this file is in the game's folder
            Threading.Thread.Sleep(6000)
            Dim waiting As Boolean = File.Exists(Path.Combine(Game, "PreInstall.dll"))
            Tool("pkill", "-CONT -f pyftpdlib.*" & Port)
            Assert.True(waiting)
            Answer("Return") ' All done!
            Assert.True(updater.WaitForExit(30000))
        End Using
        Assert.Equal("version 2", File.ReadAllText(Path.Combine(Game, "readme.txt")))
        Assert.Equal("trees", File.ReadAllText(Path.Combine(Game, "maps", "forest.map")))
        Assert.False(File.Exists(Path.Combine(Game, "PreInstall.dll")))
        Assert.False(File.Exists(Path.Combine(Game, "DeerDays.Zip")))
        Assert.True(File.Exists(Path.Combine(Game, "started.txt")))
    End Sub

    <Fact>
    Public Sub AnswerNoEndsWithoutFetching()
        Using updater As Process = StartUpdater()
            Answer("Tab Return") ' No
            Answer("Return") ' Please Place this file in the DeerDays Directory
            Assert.True(updater.WaitForExit(30000))
        End Using
        Assert.False(File.Exists(Path.Combine(Game, "DeerDays.Zip")))
        Assert.False(File.Exists(Path.Combine(Game, "started.txt")))
    End Sub

    <Fact>
    Public Sub FailedDownloadIsReportedAndGameNotStarted()
        Using updater As Process = StartUpdater()
            Box()
            Tool("pkill", "-f pyftpdlib.*" & Port) ' the server is down
            Answer("Return") ' Yes: this file is in the game's folder
            Answer("Return") ' The update could not be downloaded
            Assert.True(updater.WaitForExit(30000))
        End Using
        Assert.False(File.Exists(Path.Combine(Game, "PreInstall.dll")))
        Assert.False(File.Exists(Path.Combine(Game, "started.txt")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Work, True)
    End Sub
End Class
