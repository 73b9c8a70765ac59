' Each test starts the built program with words, as a user types them, against a fresh folder of
' stand-in windows (stubs/user32.c, found through LD_LIBRARY_PATH).
Public Class CommandWordTests

    ' Returns what the player's window received, or Nothing when the player isn't running.
    Private Shared Function Run(playerRunning As Boolean, ParamArray words As String()) As String
        Dim windows As String = Directory.CreateTempSubdirectory().FullName
        Dim player As String = Path.Combine(windows, "Winamp v1.x")
        If playerRunning Then File.WriteAllText(player, "")
        Dim start As New ProcessStartInfo("dotnet")
        start.ArgumentList.Add(Path.Combine(AppContext.BaseDirectory, "winctrlamp.dll"))
        For Each word In words
            start.ArgumentList.Add(word)
        Next
        start.Environment("USER32_WINDOWS") = windows
        Using program As Process = Process.Start(start)
            program.WaitForExit()
            Assert.Equal(0, program.ExitCode)
        End Using
        Dim received As String = If(File.Exists(player), File.ReadAllText(player), Nothing)
        Directory.Delete(windows, True)
        Return received
    End Function

    <Theory>
    <InlineData("play", 40045)>
    <InlineData("stop", 40047)>
    <InlineData("pause", 40046)>
    <InlineData("forward", 40048)>
    <InlineData("back", 40044)>
    Public Sub EachWordSendsItsCommand(word As String, command As Integer)
        Assert.Equal("273 " & command & " 0" & vbLf, Run(True, word))
    End Sub

    <Fact>
    Public Sub OnlyAKnownFirstWordIsSent()
        Assert.Equal("273 40046 0" & vbLf, Run(True, "pause", "now"))
        Assert.Equal("", Run(True, "rewind"))
        Assert.Equal("", Run(True))
    End Sub

    <Fact>
    Public Sub WithNoPlayerNothingIsWrittenAndNoErrorRaised()
        Assert.Null(Run(False, "play"))
    End Sub

End Class
