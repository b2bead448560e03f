Imports System.Diagnostics
Imports System.Text.RegularExpressions

''' <summary>
''' Engine mode: xTolk command by command, and the program started with "xboard" on standard
''' input.
''' </summary>
Public Class XboardTester

    ''' <summary>
    ''' Sends each line to xTolk in order while Console.Out is swapped for a StringWriter, and
    ''' returns everything printed; the Finally restores the earlier writer even when a command
    ''' throws, so later tests still write to the real console.
    ''' </summary>
    Private Shared Function Tolk(ParamArray Linjer() As String) As String
        Dim Ut As New StringWriter
        Dim Før = Console.Out
        Console.SetOut(Ut)
        Try
            For Each Linje In Linjer
                xTolk(Linje)
            Next
        Finally
            Console.SetOut(Før)
        End Try
        Return Ut.ToString()
    End Function

    <Fact>
    Public Sub Et_kort_parti_gjennom_xTolk()
        Vindu()
        ' After e2e4 the engine answers at once. xAntSpilte counts both moves, and the reply is
        ' stored upper-case at index 2 of xSpilteTrekk.
        Dim Svar = Tolk("protover 2", "new", "sd 2", "e2e4")
        Assert.Contains("done=1", Svar)
        Dim Trekk = Regex.Match(Svar, "move ([a-h][1-8][a-h][1-8])").Groups(1).Value
        Assert.Equal(2, xAntSpilte)
        Assert.Equal(UCase(Trekk), xSpilteTrekk(2))
        ' Mid(Trekk, 3, 2) takes the reply's destination square, e.g. "e7e5" gives "E5".
        Assert.Equal(1, bbBrett.RuteFarge(S2Rute(UCase(Mid(Trekk, 3, 2)))))
        ' go: the engine takes the side to move; st gives it a fixed time a move.
        Svar = Tolk("st 1", "go")
        Assert.Matches("move [a-h][1-8][a-h][1-8]", Svar)
        Assert.True(xTestSuits)
        Assert.Equal(1, bbBrett.Tur)
        ' White rook on a1 against a king boxed in by its own pawns: a1a8 is mate, so depth 3 must
        ' find it and leave the side to move in check.
        Svar = Tolk("setboard 6k1/5ppp/8/8/8/8/5PPP/R5K1 w - - 0 1", "sd 3", "go")
        Assert.Contains("move a1a8", Svar)
        Assert.True(bbBrett.Sjakk)
        ' After force, a legal usermove is played without any engine reply, while e2e5 and foo
        ' only produce error lines.
        Svar = Tolk("new", "force", "e2e5", "usermove e2e4", "foo")
        Assert.Contains("Illegal move: e2e5", Svar)
        Assert.Contains("Error (unknown command): foo", Svar)
        Assert.DoesNotContain("move ", Svar)
        Assert.Equal(1, bbBrett.Tur)
        ' The promotion to a knight is recorded in xSpilteTrekk as "B7B8", without the piece
        ' letter.
        Tolk("setboard 4k3/1P6/8/8/8/8/8/4K3 w - - 0 1", "force", "b7b8n")
        Assert.Equal(2, bbBrett.BrikkeType(0, bbBrett.RuteBrikkeNr(S2Rute("B8"))))
        Assert.Equal("B7B8", xSpilteTrekk(1))
        Tolk("post", "hard", "level 40 5 0", "time 30000", "otim 30000")
        Assert.True(xPost)
        Assert.True(xPonder)
        Assert.False(xTestSuits)
        Tolk("nopost", "easy")
        Assert.False(xPost)
    End Sub

    <Fact>
    Public Sub Programmet_som_xboard_motor()
        ' A one-line book makes h7h5 the reply to e2e4, so only the second reply comes from a
        ' search.
        File.WriteAllText("Openings.txt", vbCrLf & "E2E4 H7H5 G1F3 " & vbCrLf)
        Dim Start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sjakk.exe") & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        Using p = Process.Start(Start)
            ' Input is closed first so ReadToEnd returns once quit ends the process.
            p.StandardInput.Write("xboard" & vbLf & "protover 2" & vbLf & "new" & vbLf & "post" & vbLf & "sd 3" & vbLf & "e2e4" & vbLf & "g1f3" & vbLf & "quit" & vbLf)
            p.StandardInput.Close()
            Dim Ut = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000))
            Assert.Contains("feature", Ut)
            Assert.Contains("done=1", Ut)
            Assert.Contains("move h7h5", Ut)
            ' With post on, the depth-3 line prints depth, score, two counts and the move.
            Assert.Matches("(?m)^3 -?\d+ \d+ \d+ [A-H][1-8][A-H][1-8]", Ut)
            Assert.Equal(2, Regex.Matches(Ut, "move [a-h][1-8][a-h][1-8]").Count)
        End Using
        File.Delete("Openings.txt")
    End Sub

End Class
