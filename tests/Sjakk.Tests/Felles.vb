Imports System.Reflection

''' <summary>
''' What the tests share: the window as the program makes it, its handlers, and answers to the
''' dialogs that the handlers open, since no one is at the screen.
''' </summary>
Friend Module Felles

    Friend Const StartFEN As String = "rnbqkbnr/pppppppp/8/8/8/8/PPPPPPPP/RNBQKBNR w KQkq - 0 1"

    Sub New()
        ' The program's start turns compatible text rendering off before its window is made.
        Application.SetCompatibleTextRenderingDefault(False)
    End Sub

    ''' <summary>
    ''' The My.Forms default instance that the program starts with, shown once so that Load runs.
    ''' </summary>
    Friend Function Vindu() As ufSjakk
        Dim f As ufSjakk = Global.Sjakk.My.MyProject.Forms.ufSjakk
        If Not f.Visible Then
            f.Show()
            Application.DoEvents()
        End If
        Return f
    End Function

    ''' <summary>
    ''' Calls one of the window's event handlers by name, as a click on its control does.
    ''' </summary>
    Friend Sub Klikk(Navn As String)
        Dim Metode = GetType(ufSjakk).GetMethod(Navn, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Try
            Metode.Invoke(Vindu(), New Object() {Vindu(), EventArgs.Empty})
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Sub

    ''' <summary>
    ''' Runs Handling and answers each dialog that opens meanwhile: Svar gets the dialog, or the
    ''' dialog is closed with Svar's default, Yes/OK. Returns the texts each dialog showed.
    ''' </summary>
    Friend Function MedDialog(Handling As Action, Optional Svar As Action(Of Form) = Nothing) As List(Of String)
        Dim Tekster As New List(Of String)
        Dim Klokke As New Timer With {.Interval = 50}
        AddHandler Klokke.Tick,
            Sub()
                For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If TypeOf d Is ufSjakk OrElse TypeOf d Is Analyse OrElse Not d.Visible OrElse d.Modal = False Then Continue For
                    Tekster.Add(AlleTekster(d))
                    If Svar Is Nothing Then d.DialogResult = DialogResult.Yes Else Svar(d)
                Next
            End Sub
        Klokke.Start()
        Try
            Handling()
        Finally
            Klokke.Stop()
            Klokke.Dispose()
        End Try
        Return Tekster
    End Function

    Private Function AlleTekster(c As Control) As String
        Dim Tekst As String = c.Text
        ' A message box draws its text itself and keeps it in a field of its own.
        For Each Felt In c.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If Felt.FieldType Is GetType(String) Then Tekst &= " " & CStr(Felt.GetValue(c))
        Next
        For Each Barn As Control In c.Controls
            Tekst &= " " & AlleTekster(Barn)
        Next
        Return Tekst
    End Function

    ''' <summary>
    ''' A new game with the engine on neither side, then, where given, the position of a FEN.
    ''' </summary>
    Friend Function NyttSpill(Optional FEN As String = Nothing) As ufSjakk
        Dim f = Vindu()
        f.chbMaskinHvit.Checked = False
        f.chbMaskinSort.Checked = False
        f.chbPermBrain.Checked = False
        MaskinSpill(0) = False
        MaskinSpill(1) = False
        f.tbDybden.Text = "2"
        f.SpillStartet = False
        Klikk("cbStartSpill_Click")
        If FEN IsNot Nothing Then
            LesFEN(FEN)
            f.TegnbbBrett()
        End If
        Return f
    End Function

    ''' <summary>
    ''' A move typed into the from and to boxes and played with the Flytt button.
    ''' </summary>
    Friend Sub Flytt(Fra As String, Til As String)
        Vindu().tbFra.Text = Fra
        Vindu().tbTil.Text = Til
        Klikk("cbFlytt_Click")
    End Sub

End Module
