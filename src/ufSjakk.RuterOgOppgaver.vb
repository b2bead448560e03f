' Drives the ufSjakk form's 8×8 board of labels and its test and puzzle buttons. FinnRute turns a
' square name from A1 to H8 into its label; VisRute and VisRuter colour squares through it;
' SlettRuter repaints all 64 in the base checkerboard, clearing any such colouring; SetBilde puts
' a piece image on a label. Each label's Click handler passes the label itself to RuteKlikk. The
' remaining handlers copy text box and check box values into shared fields (AntMulti, gRandom,
' VisAnalyse) or start timed move-generation, notation and puzzle runs whose results go to message
' boxes or a log file.
Partial Public Class ufSjakk
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a two-letter resource key from a colour prefix and a piece letter and shows the
    ''' matching image on the label. Only lFarge = 0 gives prefix "H"; any other number gives "S".
    ''' Example: lFarge = 1, lb = "D" gives "SD" and My.Resources.SD. Only the six letters K, D, T,
    ''' L, S and B are matched, so an empty or unknown lb clears the image and leaves the square
    ''' looking empty.
    ''' </summary>
    Public Sub SetBilde(ByRef ll As Label, lFarge As Integer, lb As String)
        Dim lBrikkeType As String
        If lFarge = 0 Then
            lBrikkeType = "H" & lb
        Else
            lBrikkeType = "S" & lb
        End If
        Select Case lBrikkeType
            Case "HK"
                ll.Image = My.Resources.HK
            Case "HD"
                ll.Image = My.Resources.HD
            Case "HT"
                ll.Image = My.Resources.HT
            Case "HL"
                ll.Image = My.Resources.HL
            Case "HS"
                ll.Image = My.Resources.HS
            Case "HB"
                ll.Image = My.Resources.HB

            Case "SK"
                ll.Image = My.Resources.SK
            Case "SD"
                ll.Image = My.Resources.SD
            Case "ST"
                ll.Image = My.Resources.ST
            Case "SL"
                ll.Image = My.Resources.SL
            Case "SS"
                ll.Image = My.Resources.SS
            Case "SB"
                ll.Image = My.Resources.SB
            ' Any other key, including an empty piece letter, falls through to here.
            Case Else
                ll.Image = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Colours one square. Rute2S must turn Innrute into one of the 64 names FinnRute matches; for
    ''' any other string FinnRute returns Nothing.
    ''' </summary>
    Sub VisRute(Innrute As Byte, Farge As Color)
        Dim lL As Windows.Forms.Label = FinnRute(Rute2S(Innrute))
        lL.BackColor = Farge
    End Sub
    ''' <summary>
    ''' Colours the first Ant entries of InnRuter, read from index 1, so index 0 is never used and
    ''' Ant = 0 colours nothing. Each Int16 entry is converted to Byte when passed to VisRute, so
    ''' entries must lie in 0 to 255.
    ''' </summary>
    Sub VisRuter(InnRuter() As Int16, Farge As Color, Ant As Byte)
        For i = 1 To Ant
            VisRute(InnRuter(i), Farge)
        Next
    End Sub

    ''' <summary>
    ''' Maps a square name to its designer label: letter A–H for the file, digit 1–8 for the rank,
    ''' as "E4" gives lE4. The match is on the exact string, so nothing is trimmed or split, and any
    ''' name outside these 64 returns Nothing, which callers must not dereference.
    ''' </summary>
    Function FinnRute(InnRute As String) As Windows.Forms.Label
        Select Case InnRute
            Case "A1"
                FinnRute = lA1
            Case "B1"
                FinnRute = lB1
            Case "C1"
                FinnRute = lC1
            Case "D1"
                FinnRute = lD1
            Case "E1"
                FinnRute = lE1
            Case "F1"
                FinnRute = lF1
            Case "G1"
                FinnRute = lG1
            Case "H1"
                FinnRute = lH1

            Case "A2"
                FinnRute = lA2
            Case "B2"
                FinnRute = lB2
            Case "C2"
                FinnRute = lC2
            Case "D2"
                FinnRute = lD2
            Case "E2"
                FinnRute = lE2
            Case "F2"
                FinnRute = lF2
            Case "G2"
                FinnRute = lG2
            Case "H2"
                FinnRute = lH2

            Case "A3"
                FinnRute = lA3
            Case "B3"
                FinnRute = lB3
            Case "C3"
                FinnRute = lC3
            Case "D3"
                FinnRute = lD3
            Case "E3"
                FinnRute = lE3
            Case "F3"
                FinnRute = lF3
            Case "G3"
                FinnRute = lG3
            Case "H3"
                FinnRute = lH3

            Case "A4"
                FinnRute = lA4
            Case "B4"
                FinnRute = lB4
            Case "C4"
                FinnRute = lC4
            Case "D4"
                FinnRute = lD4
            Case "E4"
                FinnRute = lE4
            Case "F4"
                FinnRute = lF4
            Case "G4"
                FinnRute = lG4
            Case "H4"
                FinnRute = lH4

            Case "A5"
                FinnRute = lA5
            Case "B5"
                FinnRute = lB5
            Case "C5"
                FinnRute = lC5
            Case "D5"
                FinnRute = lD5
            Case "E5"
                FinnRute = lE5
            Case "F5"
                FinnRute = lF5
            Case "G5"
                FinnRute = lG5
            Case "H5"
                FinnRute = lH5

            Case "A6"
                FinnRute = lA6
            Case "B6"
                FinnRute = lB6
            Case "C6"
                FinnRute = lC6
            Case "D6"
                FinnRute = lD6
            Case "E6"
                FinnRute = lE6
            Case "F6"
                FinnRute = lF6
            Case "G6"
                FinnRute = lG6
            Case "H6"
                FinnRute = lH6

            Case "A7"
                FinnRute = lA7
            Case "B7"
                FinnRute = lB7
            Case "C7"
                FinnRute = lC7
            Case "D7"
                FinnRute = lD7
            Case "E7"
                FinnRute = lE7
            Case "F7"
                FinnRute = lF7
            Case "G7"
                FinnRute = lG7
            Case "H7"
                FinnRute = lH7

            Case "A8"
                FinnRute = lA8
            Case "B8"
                FinnRute = lB8
            Case "C8"
                FinnRute = lC8
            Case "D8"
                FinnRute = lD8
            Case "E8"
                FinnRute = lE8
            Case "F8"
                FinnRute = lF8
            Case "G8"
                FinnRute = lG8
            Case "H8"
                FinnRute = lH8
            Case Else
                FinnRute = Nothing
        End Select
    End Function

    ''' <summary>
    ''' Each of the 64 handlers below does the same thing: it passes its own label, not the sender,
    ''' to RuteKlikk, so RuteKlikk always receives the label that was clicked.
    ''' </summary>
    Private Sub lA1_Click(sender As Object, e As EventArgs) Handles lA1.Click
        RuteKlikk(lA1)
    End Sub
    Private Sub lB1_Click(sender As Object, e As EventArgs) Handles lB1.Click
        RuteKlikk(lB1)
    End Sub
    Private Sub lC1_Click(sender As Object, e As EventArgs) Handles lC1.Click
        RuteKlikk(lC1)
    End Sub
    Private Sub lD1_Click(sender As Object, e As EventArgs) Handles lD1.Click
        RuteKlikk(lD1)
    End Sub
    Private Sub lE1_Click(sender As Object, e As EventArgs) Handles lE1.Click
        RuteKlikk(lE1)
    End Sub
    Private Sub lF1_Click(sender As Object, e As EventArgs) Handles lF1.Click
        RuteKlikk(lF1)
    End Sub
    Private Sub lG1_Click(sender As Object, e As EventArgs) Handles lG1.Click
        RuteKlikk(lG1)
    End Sub
    Private Sub lH1_Click(sender As Object, e As EventArgs) Handles lH1.Click
        RuteKlikk(lH1)
    End Sub

    Private Sub lA2_Click(sender As Object, e As EventArgs) Handles lA2.Click
        RuteKlikk(lA2)
    End Sub
    Private Sub lB2_Click(sender As Object, e As EventArgs) Handles lB2.Click
        RuteKlikk(lB2)
    End Sub
    Private Sub lC2_Click(sender As Object, e As EventArgs) Handles lC2.Click
        RuteKlikk(lC2)
    End Sub
    Private Sub lD2_Click(sender As Object, e As EventArgs) Handles lD2.Click
        RuteKlikk(lD2)
    End Sub
    Private Sub lE2_Click(sender As Object, e As EventArgs) Handles lE2.Click
        RuteKlikk(lE2)
    End Sub
    Private Sub lF2_Click(sender As Object, e As EventArgs) Handles lF2.Click
        RuteKlikk(lF2)
    End Sub
    Private Sub lG2_Click(sender As Object, e As EventArgs) Handles lG2.Click
        RuteKlikk(lG2)
    End Sub
    Private Sub lH2_Click(sender As Object, e As EventArgs) Handles lH2.Click
        RuteKlikk(lH2)
    End Sub

    Private Sub lA3_Click(sender As Object, e As EventArgs) Handles lA3.Click
        RuteKlikk(lA3)
    End Sub
    Private Sub lB3_Click(sender As Object, e As EventArgs) Handles lB3.Click
        RuteKlikk(lB3)
    End Sub
    Private Sub lC3_Click(sender As Object, e As EventArgs) Handles lC3.Click
        RuteKlikk(lC3)
    End Sub
    Private Sub lD3_Click(sender As Object, e As EventArgs) Handles lD3.Click
        RuteKlikk(lD3)
    End Sub
    Private Sub lE3_Click(sender As Object, e As EventArgs) Handles lE3.Click
        RuteKlikk(lE3)
    End Sub
    Private Sub lF3_Click(sender As Object, e As EventArgs) Handles lF3.Click
        RuteKlikk(lF3)
    End Sub
    Private Sub lG3_Click(sender As Object, e As EventArgs) Handles lG3.Click
        RuteKlikk(lG3)
    End Sub
    Private Sub lH3_Click(sender As Object, e As EventArgs) Handles lH3.Click
        RuteKlikk(lH3)
    End Sub

    Private Sub lA4_Click(sender As Object, e As EventArgs) Handles lA4.Click
        RuteKlikk(lA4)
    End Sub
    Private Sub lB4_Click(sender As Object, e As EventArgs) Handles lB4.Click
        RuteKlikk(lB4)
    End Sub
    Private Sub lC4_Click(sender As Object, e As EventArgs) Handles lC4.Click
        RuteKlikk(lC4)
    End Sub
    Private Sub lD4_Click(sender As Object, e As EventArgs) Handles lD4.Click
        RuteKlikk(lD4)
    End Sub
    Private Sub lE4_Click(sender As Object, e As EventArgs) Handles lE4.Click
        RuteKlikk(lE4)
    End Sub
    Private Sub lF4_Click(sender As Object, e As EventArgs) Handles lF4.Click
        RuteKlikk(lF4)
    End Sub
    Private Sub lG4_Click(sender As Object, e As EventArgs) Handles lG4.Click
        RuteKlikk(lG4)
    End Sub
    Private Sub lH4_Click(sender As Object, e As EventArgs) Handles lH4.Click
        RuteKlikk(lH4)
    End Sub

    Private Sub lA5_Click(sender As Object, e As EventArgs) Handles lA5.Click
        RuteKlikk(lA5)
    End Sub
    Private Sub lB5_Click(sender As Object, e As EventArgs) Handles lB5.Click
        RuteKlikk(lB5)
    End Sub
    Private Sub lC5_Click(sender As Object, e As EventArgs) Handles lC5.Click
        RuteKlikk(lC5)
    End Sub
    Private Sub lD5_Click(sender As Object, e As EventArgs) Handles lD5.Click
        RuteKlikk(lD5)
    End Sub
    Private Sub lE5_Click(sender As Object, e As EventArgs) Handles lE5.Click
        RuteKlikk(lE5)
    End Sub
    Private Sub lF5_Click(sender As Object, e As EventArgs) Handles lF5.Click
        RuteKlikk(lF5)
    End Sub
    Private Sub lG5_Click(sender As Object, e As EventArgs) Handles lG5.Click
        RuteKlikk(lG5)
    End Sub
    Private Sub lH5_Click(sender As Object, e As EventArgs) Handles lH5.Click
        RuteKlikk(lH5)
    End Sub

    Private Sub lA6_Click(sender As Object, e As EventArgs) Handles lA6.Click
        RuteKlikk(lA6)
    End Sub
    Private Sub lB6_Click(sender As Object, e As EventArgs) Handles lB6.Click
        RuteKlikk(lB6)
    End Sub
    Private Sub lC6_Click(sender As Object, e As EventArgs) Handles lC6.Click
        RuteKlikk(lC6)
    End Sub
    Private Sub lD6_Click(sender As Object, e As EventArgs) Handles lD6.Click
        RuteKlikk(lD6)
    End Sub
    Private Sub lE6_Click(sender As Object, e As EventArgs) Handles lE6.Click
        RuteKlikk(lE6)
    End Sub
    Private Sub lF6_Click(sender As Object, e As EventArgs) Handles lF6.Click
        RuteKlikk(lF6)
    End Sub
    Private Sub lG6_Click(sender As Object, e As EventArgs) Handles lG6.Click
        RuteKlikk(lG6)
    End Sub
    Private Sub lH6_Click(sender As Object, e As EventArgs) Handles lH6.Click
        RuteKlikk(lH6)
    End Sub

    Private Sub lA7_Click(sender As Object, e As EventArgs) Handles lA7.Click
        RuteKlikk(lA7)
    End Sub
    Private Sub lB7_Click(sender As Object, e As EventArgs) Handles lB7.Click
        RuteKlikk(lB7)
    End Sub
    Private Sub lC7_Click(sender As Object, e As EventArgs) Handles lC7.Click
        RuteKlikk(lC7)
    End Sub
    Private Sub lD7_Click(sender As Object, e As EventArgs) Handles lD7.Click
        RuteKlikk(lD7)
    End Sub
    Private Sub lE7_Click(sender As Object, e As EventArgs) Handles lE7.Click
        RuteKlikk(lE7)
    End Sub
    Private Sub lF7_Click(sender As Object, e As EventArgs) Handles lF7.Click
        RuteKlikk(lF7)
    End Sub
    Private Sub lG7_Click(sender As Object, e As EventArgs) Handles lG7.Click
        RuteKlikk(lG7)
    End Sub
    Private Sub lH7_Click(sender As Object, e As EventArgs) Handles lH7.Click
        RuteKlikk(lH7)
    End Sub

    Private Sub lA8_Click(sender As Object, e As EventArgs) Handles lA8.Click
        RuteKlikk(lA8)
    End Sub
    Private Sub lB8_Click(sender As Object, e As EventArgs) Handles lB8.Click
        RuteKlikk(lB8)
    End Sub
    Private Sub lC8_Click(sender As Object, e As EventArgs) Handles lC8.Click
        RuteKlikk(lC8)
    End Sub
    Private Sub lD8_Click(sender As Object, e As EventArgs) Handles lD8.Click
        RuteKlikk(lD8)
    End Sub
    Private Sub lE8_Click(sender As Object, e As EventArgs) Handles lE8.Click
        RuteKlikk(lE8)
    End Sub
    Private Sub lF8_Click(sender As Object, e As EventArgs) Handles lF8.Click
        RuteKlikk(lF8)
    End Sub
    Private Sub lG8_Click(sender As Object, e As EventArgs) Handles lG8.Click
        RuteKlikk(lG8)
    End Sub
    Private Sub lH8_Click(sender As Object, e As EventArgs) Handles lH8.Click
        RuteKlikk(lH8)
    End Sub

    ''' <summary>
    ''' Restores the base colours of all 64 squares and removes any VisRute highlighting. With files
    ''' numbered A = 1 to H = 8, a square is Navy when file number plus rank is even and DarkGray
    ''' when odd. Example: A1 gives 1 + 1 = 2, Navy; B1 gives 3, DarkGray; B2 gives 4, Navy.
    ''' </summary>
    Sub SlettRuter()
        lA1.BackColor = Color.Navy
        lB1.BackColor = Color.DarkGray
        lC1.BackColor = Color.Navy
        lD1.BackColor = Color.DarkGray
        lE1.BackColor = Color.Navy
        lF1.BackColor = Color.DarkGray
        lG1.BackColor = Color.Navy
        lH1.BackColor = Color.DarkGray

        lA2.BackColor = Color.DarkGray
        lB2.BackColor = Color.Navy
        lC2.BackColor = Color.DarkGray
        lD2.BackColor = Color.Navy
        lE2.BackColor = Color.DarkGray
        lF2.BackColor = Color.Navy
        lG2.BackColor = Color.DarkGray
        lH2.BackColor = Color.Navy

        lA3.BackColor = Color.Navy
        lB3.BackColor = Color.DarkGray
        lC3.BackColor = Color.Navy
        lD3.BackColor = Color.DarkGray
        lE3.BackColor = Color.Navy
        lF3.BackColor = Color.DarkGray
        lG3.BackColor = Color.Navy
        lH3.BackColor = Color.DarkGray

        lA4.BackColor = Color.DarkGray
        lB4.BackColor = Color.Navy
        lC4.BackColor = Color.DarkGray
        lD4.BackColor = Color.Navy
        lE4.BackColor = Color.DarkGray
        lF4.BackColor = Color.Navy
        lG4.BackColor = Color.DarkGray
        lH4.BackColor = Color.Navy

        lA5.BackColor = Color.Navy
        lB5.BackColor = Color.DarkGray
        lC5.BackColor = Color.Navy
        lD5.BackColor = Color.DarkGray
        lE5.BackColor = Color.Navy
        lF5.BackColor = Color.DarkGray
        lG5.BackColor = Color.Navy
        lH5.BackColor = Color.DarkGray

        lA6.BackColor = Color.DarkGray
        lB6.BackColor = Color.Navy
        lC6.BackColor = Color.DarkGray
        lD6.BackColor = Color.Navy
        lE6.BackColor = Color.DarkGray
        lF6.BackColor = Color.Navy
        lG6.BackColor = Color.DarkGray
        lH6.BackColor = Color.Navy

        lA7.BackColor = Color.Navy
        lB7.BackColor = Color.DarkGray
        lC7.BackColor = Color.Navy
        lD7.BackColor = Color.DarkGray
        lE7.BackColor = Color.Navy
        lF7.BackColor = Color.DarkGray
        lG7.BackColor = Color.Navy
        lH7.BackColor = Color.DarkGray

        lA8.BackColor = Color.DarkGray
        lB8.BackColor = Color.Navy
        lC8.BackColor = Color.DarkGray
        lD8.BackColor = Color.Navy
        lE8.BackColor = Color.DarkGray
        lF8.BackColor = Color.Navy
        lG8.BackColor = Color.DarkGray
        lH8.BackColor = Color.Navy
    End Sub

    ''' <summary>
    ''' Times a move-generation run from the current position. The counter AntTrekkAnal is reset
    ''' first so the message shows only this run's count. TickCount is in milliseconds, so the
    ''' message shows elapsed ms, the count, moves per second (count / ms × 1000) and xTeller per
    ''' analysed move.
    ''' </summary>
    Private Sub cbAlleTrekkTest_Click(sender As Object, e As EventArgs) Handles cbAlleTrekkTest.Click

        Dim lAnt As Byte
        Dim startTid As Double
        Dim StoppTid As Double


        AntTrekkAnal = 0

        startTid = My.Computer.Clock.TickCount

        ' Runs before the piece lists are rebuilt below, so the lists are built from the board
        ' state as it stands after this call.
        BeregnAlleBrikker()

        'Gjør om til Naturlig rekkefølge
        For lFarge As Byte = 0 To 1
            ' For each colour, the slot numbers 1–16 whose BrikkeType is above 0 are packed into
            ' BrikkerIgjen from index 1 in ascending order. Example: if only slots 1, 2 and 5 are
            ' filled for colour 0, BrikkerIgjen(0, 1..3) becomes 1, 2, 5 and AntBrikkerIgjen(0)
            ' becomes 3. Entries past that count keep older values, so readers must stop at
            ' AntBrikkerIgjen.
            lAnt = 0
            For i As Byte = 1 To 16
                If bbBrett.BrikkeType(lFarge, i) > 0 Then
                    lAnt = lAnt + 1
                    BrikkerIgjen(lFarge, lAnt) = i
                End If
            Next
            AntBrikkerIgjen(lFarge) = lAnt
        Next

        ' The depth is taken straight from the text box text, and the side to move comes from the
        ' board.
        FlyttAlleTrekk(tbDybden.Text, bbBrett.Tur)

        StoppTid = My.Computer.Clock.TickCount

        MsgBox((StoppTid - startTid) & " " & AntTrekkAnal & " " & AntTrekkAnal / (StoppTid - startTid) * 1000 & " " & xTeller / AntTrekkAnal)
    End Sub

    Private Sub tbAntMulti_TextChanged(sender As Object, e As EventArgs) Handles tbAntMulti.TextChanged
        ' Clamps the value to 1..5. Writing Text here raises this event again, once, with the
        ' clamped value. Empty or non-numeric text, for example while the box is cleared to type
        ' a new value, leaves AntMulti as it was.
        If Not IsNumeric(tbAntMulti.Text) Then Exit Sub
        If CDbl(tbAntMulti.Text) > 5 Then tbAntMulti.Text = 5
        If CDbl(tbAntMulti.Text) < 1 Then tbAntMulti.Text = 1
        AntMulti = tbAntMulti.Text

        If AntMulti <= 1 Then
        End If
    End Sub
    Private Sub tbRandom_TextChanged(sender As Object, e As EventArgs) Handles tbRandom.TextChanged
        ' Stores twice the entered value. Example: 1.5 gives 3. Empty or partly typed text leaves
        ' gRandom as it was.
        If Not IsNumeric(tbRandom.Text) Then Exit Sub
        gRandom = CDbl(tbRandom.Text) * 2
    End Sub

    ''' <summary>
    ''' Sets the form size from the check box and the primary screen. Only a screen exactly 1920
    ''' pixels wide gets the second pair of sizes; every other width, narrower or wider, gets the
    ''' first. Checked gives the larger size in each case, for example 1033 × 732 instead of 900
    ''' wide on a non-1920 screen.
    ''' </summary>
    Private Sub chbAvansert_CheckedChanged(sender As Object, e As EventArgs) Handles chbAvansert.CheckedChanged
        If chbAvansert.Checked = True Then
            If Screen.PrimaryScreen.Bounds.Width <> 1920 Then
                Me.Height = 732
                Me.Width = 1033
            Else
                Me.Height = 900
                Me.Width = 1380
            End If
        Else
            If Screen.PrimaryScreen.Bounds.Width <> 1920 Then
                Me.Height = 680
                Me.Height = 548
                Me.Width = 900
            Else
                Me.Height = 680
                Me.Width = 1200
            End If

        End If
    End Sub

    ''' <summary>
    ''' Converts the two square names typed in tbFra and tbTil with S2Rute and shows what Trekk2PGN
    ''' returns for that from–to pair.
    ''' </summary>
    Private Sub cbPGNTest_Click(sender As Object, e As EventArgs) Handles cbPGNTest.Click

        MsgBox(Trekk2PGN(S2Rute(tbFra.Text), S2Rute(tbTil.Text)))

    End Sub

    Private Sub cbOppgStart_Click(sender As Object, e As EventArgs) Handles cbOppgStart.Click
        Call LøsOppgaver()
    End Sub

    Private Sub cbLesOppgaver_Click(sender As Object, e As EventArgs) Handles cbLesOppgaver.Click
        Call LesOppgaver()
    End Sub

    ''' <summary>
    ''' Runs on every change of the text, so each keystroke shows a puzzle again. Empty or
    ''' non-numeric text, as while the box is cleared to type another number, shows none.
    ''' </summary>
    Private Sub tbOppgaveNr_TextChanged(sender As Object, e As EventArgs) Handles tbOppgaveNr.TextChanged
        If Not IsNumeric(tbOppgaveNr.Text) Then Exit Sub
        Call VisOppgave()
    End Sub

    Private Sub cbFasit_Click(sender As Object, e As EventArgs) Handles cbFasit.Click
        Call VisFasit()
    End Sub

    ''' <summary>
    ''' Runs LøsOppgaver once per depth from 3 up to the entered depth and logs one tab-separated
    ''' line per depth: depth, time used, correct count and AntTrekkAnal. CByte makes text that is
    ''' not a number from 0 to 255 throw before anything runs. A depth below 3 runs nothing and
    ''' writes no file.
    ''' </summary>
    Private Sub cbOppgStart3_Click(sender As Object, e As EventArgs) Handles cbOppgStart3.Click

        Dim lDybde As Byte
        Dim FilNavn As String
        Dim LoggTekst As String

        lDybde = CByte(tbOppgDybde.Text)
        ' The file name is relative, so the log lands in the current working directory. Example:
        ' depth 5 gives "Oppgave3-5.log" with lines for depths 3, 4 and 5.
        FilNavn = "Oppgave3-" & lDybde & ".log"

        LoggTekst = ""
        For i As Byte = 3 To lDybde
            ' Reset per depth so each log line counts only that depth's run.
            AntTrekkAnal = 0
            ' The box is overwritten with the current depth, so after the loop it shows the last
            ' depth run, not the text typed before.
            tbOppgDybde.Text = i
            Call LøsOppgaver()
            ' The two result boxes are read after LøsOppgaver returns, so each line takes whatever
            ' they hold at that moment.
            LoggTekst = LoggTekst & i & vbTab & tbOppgTidBrukt.Text & vbTab & tbOppgRiktige.Text & vbTab & AntTrekkAnal & vbNewLine
            ' The whole accumulated text replaces the file on every pass (append is False), so the
            ' file always holds every depth finished so far, even if a later depth is stopped.
            Call My.Computer.FileSystem.WriteAllText(FilNavn, LoggTekst, False)
        Next

    End Sub

    Private Sub cbxTolk_Click(sender As Object, e As EventArgs) Handles cbxTolk.Click
        ' Passes tbLinje's text unchanged to xTolk.
        Call xTolk(tbLinje.Text)
    End Sub

    Private Sub chbVisMaskin_CheckedChanged(sender As Object, e As EventArgs) Handles chbVisMaskin.CheckedChanged
        ' VisAnalyse follows the check box on every change, so it holds the box's current state.
        VisAnalyse = chbVisMaskin.Checked
    End Sub

    Private Sub cbEPDEval_Click(sender As Object, e As EventArgs) Handles cbEPDEval.Click
        Call EvalOppgaver()
    End Sub

    ''' <summary>
    ''' Shows KSpidd's result for the square typed in tbFra, followed by lRute2. The concatenation
    ''' calls KSpidd before it reads lRute2, so any value KSpidd leaves in that variable is what
    ''' appears; otherwise it shows 0, the default of a Byte.
    ''' </summary>
    Private Sub bbSpidd_Click(sender As Object, e As EventArgs) Handles bbSpidd.Click

        Dim lRute2 As Byte
        MsgBox(KSpidd(bbBrett, S2Rute(tbFra.Text), lRute2) & " " & lRute2)

    End Sub
End Class
