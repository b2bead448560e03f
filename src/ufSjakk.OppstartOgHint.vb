' Sets up a chess form at start-up and runs its move searches. The Load handler sizes the window,
' resets the game-state flags, reads settings from text boxes and allocates both transposition
' tables. It then prepares the board, history and opening book, and reads one console line to
' choose xboard mode. The thread routines and the hint button all call FinnTrekkbbIterativ with
' the side taken from tbTur, passing HTid and tbHTrekkTid for side 0 or STid and tbSTrekkTid for
' side 1. TenkFerdig and HintFerdig stay False while a search runs, and the hint button shows its
' results from AnalyseListe(MaxHintDybde).
Option Explicit On

Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class ufSjakk
    Inherits System.Windows.Forms.Form

    Private Sub ufSjakk_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        xboard = False

        ' A screen exactly 1920 wide gets 1200x680; any other width gets 900x548.
        If Screen.PrimaryScreen.Bounds.Width <> 1920 Then
            Me.Height = 548
            Me.Width = 900
        Else
            Me.Height = 680
            Me.Width = 1200
        End If

        SpillStartet = False
        HMatt = False
        SMatt = False
        Patt = False

        MaskinSpill(0) = chbMaskinHvit.Checked
        MaskinSpill(1) = chbMaskinSort.Checked

        ' tbHashSize is read in millions and divided by 18, so "64" gives 64,000,000 / 18 ≈
        ' 3,555,555.6, which becomes the upper bound of both tables below.
        HashSize = CDbl(tbHashSize.Text) * 1000000 / 18

        ' gRandom is twice the entered value, so "5" gives 10.
        gRandom = CDbl(tbRandom.Text) * 2

        VisAnalyse = chbVisMaskin.Checked
        ' The tables must be resized after HashSize is computed, and this discards any earlier
        ' contents.
        ReDim TranspTabell(HashSize)
        ReDim TranspTabell2(HashSize)

        SlettRuter()
        SnuBrett()

        LesHistorikk()


        ' The opening book is read only when Openings.txt exists in the working directory.
        If System.IO.File.Exists("Openings.txt") Then
            LesÅpningsBok()
        End If

        cbStartSpill.Select()

        AntMulti = CByte(tbAntMulti.Text)

        InitierZTabeller()

        InitierbbBrett()

        ' The standard starting position in FEN, holding only the placement, side-to-move and
        ' castling fields.
        InitFEN = "rnbqkbnr/pppppppp/8/8/8/8/PPPPPPPP/RNBQKBNR w KQkq"

        TegnbbBrett()

        lMelding.Text = "Trykk Start spill for å starte"


        ' Both flags start True, so no search counts as running at start-up.
        HintFerdig = True
        TenkFerdig = True

        obFastDybde.Checked = True
        obTid.Checked = False

        ' ReadLine waits for a line on standard input, and only the exact text "xboard" enters
        ' xboard mode. The form closes once xboardStart returns.
        Dim CmdArgs As String = Console.ReadLine()

        If CmdArgs = "xboard" Then
            xboardStart()
            Me.Close()
        End If

    End Sub


    Private Sub TenkThread()
        Dim T1 As Byte
        Dim Notasjon As String
        Dim Trekk As Integer


        ' TenkFerdig stays False for the whole search so other code can tell a search is in
        ' progress.
        TenkFerdig = False

        ' The side to move is 0 when tbTur says "Hvit" or is empty, and 1 for any other text.
        If tbTur.Text = "Hvit" Or tbTur.Text = "" Then
            T1 = 0
        Else
            T1 = 1
        End If

        Notasjon = ""

        If T1 = 0 Then
            ' Searches to a fixed depth of 20 with the time-mode argument False, using the side's
            ' clock and per-move time.
            Trekk = FinnTrekkbbIterativ(T1,
                                        20,
                                        Notasjon,
                                        False,
                                        HTid,
                                        CDbl(tbHTrekkTid.Text),
                                        0,
                                        False,
                                        0)
        Else
            Trekk = FinnTrekkbbIterativ(T1,
                                        20,
                                        Notasjon,
                                        False,
                                        STid,
                                        CDbl(tbSTrekkTid.Text),
                                        0,
                                        False,
                                        0)
        End If

        TenkFerdig = True


    End Sub


    Private Sub HintThread()
        Dim T1 As Byte
        Dim Notasjon As String
        Dim Trekk As Integer

        HintFerdig = False


        If tbTur.Text = "Hvit" Or tbTur.Text = "" Then
            T1 = 0
        Else
            T1 = 1
        End If

        Notasjon = ""

        If T1 = 0 Then
            ' Unlike TenkThread, the depth comes from tbDybden and the time mode from obTid.
            Trekk = FinnTrekkbbIterativ(T1,
                                        CInt(tbDybden.Text),
                                        Notasjon,
                                        obTid.Checked,
                                        HTid,
                                        CDbl(tbHTrekkTid.Text),
                                        0,
                                        False,
                                        0)
        Else
            Trekk = FinnTrekkbbIterativ(T1,
                                        CInt(tbDybden.Text),
                                        Notasjon,
                                        obTid.Checked,
                                        STid,
                                        CDbl(tbSTrekkTid.Text),
                                        0,
                                        False,
                                        0)
        End If

        ' MsgBox blocks this thread until it is dismissed, so HintFerdig stays False until the
        ' user closes the box.
        MsgBox("Ferdig")

        HintFerdig = True


    End Sub


    ''' <summary>
    ''' Runs the same steps as HintThread.
    ''' </summary>
    Private Sub HintThread2()
        Dim T1 As Byte
        Dim Notasjon As String
        Dim Trekk As Integer

        HintFerdig = False


        If tbTur.Text = "Hvit" Or tbTur.Text = "" Then
            T1 = 0
        Else
            T1 = 1
        End If

        Notasjon = ""
        If T1 = 0 Then
            Trekk = FinnTrekkbbIterativ(T1,
                                        CInt(tbDybden.Text),
                                        Notasjon,
                                        obTid.Checked,
                                        HTid,
                                        CDbl(tbHTrekkTid.Text),
                                        0,
                                        False,
                                        0)
        Else
            Trekk = FinnTrekkbbIterativ(T1,
                                        CInt(tbDybden.Text),
                                        Notasjon,
                                        obTid.Checked,
                                        STid,
                                        CDbl(tbSTrekkTid.Text),
                                        0,
                                        False,
                                        0)
        End If

        MsgBox("Ferdig")

        HintFerdig = True


    End Sub

    Private Sub cbHint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbHint.Click
        Dim T1 As Integer
        Dim Notasjon As String
        Dim Trekk As Double

        ' The counters are reset so the figures shown afterwards belong to this search alone.
        gAntSEE = 0
        AntTrekkAnal = 0
        AntTrekkQuis = 0

        tbLinje.Text = ""
        Break = False

        If tbTur.Text = "Hvit" Or tbTur.Text = "" Then
            T1 = 0
        Else
            T1 = 1
        End If
        Notasjon = ""

        If HintFerdig Then
        Else
            MsgBox("Hint kjøres allerede")

        End If

        Analyse.Show()

        lMelding.Text = "Tenker...."
        ' Update repaints "Tenker...." now, because the search below runs on the UI thread and
        ' blocks repainting until it returns.
        Update()


        BeregnAlleBrikker()

        If T1 = 0 Then
            Trekk = FinnTrekkbbIterativ(T1,
                                        CInt(tbDybden.Text),
                                        Notasjon,
                                        obTid.Checked,
                                        HTid,
                                        CDbl(tbHTrekkTid.Text),
                                        0,
                                        False,
                                        0)
        Else
            Trekk = FinnTrekkbbIterativ(T1,
                                        CInt(tbDybden.Text),
                                        Notasjon,
                                        obTid.Checked,
                                        STid,
                                        CDbl(tbSTrekkTid.Text),
                                        0,
                                        False,
                                        0)
        End If

        Analyse.Close()

        tbTid.Text = Format(AnalyseListe(MaxHintDybde).Tid, "0.00")

        ' The node count shown is AntTrekk plus AntQuis, so 1200 and 800 display as 2000.
        tbAntAnal.Text = CStr(AnalyseListe(MaxHintDybde).AntTrekk + AnalyseListe(MaxHintDybde).AntQuis)

        If Not chbKunVerdi.Checked Then
            If chbVis1Trekk.Checked Then
                tbLinje.Text = Rute2S(TrekkListe(0, CInt(tbDybden.Text))) + Rute2S(TrekkListe(1, CInt(tbDybden.Text)))
                ' This overwrites the line just set, leaving only the first four characters of the
                ' stored line.
                tbLinje.Text = Mid(AnalyseListe(MaxHintDybde).TrekkListe, 1, 4)
            Else
                ' If Notasjon starts differently from the stored line, Notasjon is shown with "
                ' Avbrutt" appended.
                If Mid(Notasjon, 1, 4) <> Mid(AnalyseListe(MaxHintDybde).TrekkListe, 1, 4) Then
                    tbLinje.Text = Notasjon + " Avbrutt"
                Else
                    tbLinje.Text = AnalyseListe(MaxHintDybde).TrekkListe
                End If

                ' "Matt" is appended only when the score's magnitude lies strictly between 29000
                ' and 31000, so -29995 qualifies and 28000 does not.
                If Math.Abs(Trekk) > 29000 And Math.Abs(Trekk) < 31000 Then
                    tbLinje.Text = tbLinje.Text + "Matt"
                End If
            End If
        Else
            tbLinje.Text = ""
        End If

        ' When bbBrett.Tur is 1, the score's sign is flipped before display, so 150 is shown as
        ' -150.
        If bbBrett.Tur = 1 Then
            Trekk = -Trekk
        End If

        tbVerdi.Text = CStr(Trekk)

        lMelding.Text = ""
        Update()


    End Sub

End Class
