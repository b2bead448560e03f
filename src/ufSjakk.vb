<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ufSjakk
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field is filled by the designer's InitializeComponent; any Handles clause
    ''' tied to one of these fields is rewired whenever the field is given a new object.
    ''' </summary>
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents gbMeldinger As System.Windows.Forms.GroupBox
    Friend WithEvents obFastDybde As System.Windows.Forms.RadioButton
    Friend WithEvents obTid As System.Windows.Forms.RadioButton
    Friend WithEvents gbSpilleform As System.Windows.Forms.GroupBox
    Friend WithEvents tbHashSize As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents tbAntQuis As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tbTrekkPrSek As System.Windows.Forms.TextBox
    Friend WithEvents cbAlternativer As System.Windows.Forms.Button
    Friend WithEvents cbAlleTrekkTest As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents tbAntMulti As System.Windows.Forms.TextBox
    Friend WithEvents rtbLinje As System.Windows.Forms.RichTextBox
    Friend WithEvents tbRandom As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents chbAvansert As System.Windows.Forms.CheckBox
    Friend WithEvents cbPGNTest As System.Windows.Forms.Button
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents tbOppgFilNavn As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents tbOppgRiktige As System.Windows.Forms.TextBox
    Friend WithEvents tbOppgAnt As System.Windows.Forms.TextBox
    Friend WithEvents tbOppgLøst As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents tbOppgAndel As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tbOppgTid As System.Windows.Forms.TextBox
    Friend WithEvents tbOppgDybde As System.Windows.Forms.TextBox
    Friend WithEvents obOppgFil As System.Windows.Forms.RadioButton
    Friend WithEvents obOppgDybde As System.Windows.Forms.RadioButton
    Friend WithEvents obOppgTid As System.Windows.Forms.RadioButton
    Friend WithEvents cbOppgStart As System.Windows.Forms.Button
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents tbOppgTidBrukt As System.Windows.Forms.TextBox
    Friend WithEvents tbDybdeTmp As System.Windows.Forms.TextBox
    Friend WithEvents tbDybdeTmp2 As System.Windows.Forms.TextBox
    Friend WithEvents lOppgave As System.Windows.Forms.Label
    Friend WithEvents tbOppgaveNr As System.Windows.Forms.TextBox
    Friend WithEvents cbLesOppgaver As System.Windows.Forms.Button
    Friend WithEvents cbFasit As System.Windows.Forms.Button
    Friend WithEvents cbOppgStart3 As System.Windows.Forms.Button
    Friend WithEvents cbxTolk As System.Windows.Forms.Button
    Friend WithEvents cbEPDEval As System.Windows.Forms.Button
    Friend WithEvents bbSpidd As System.Windows.Forms.Button

    ''' <summary>
    ''' Public, so other code can read or set it directly; like every Boolean field here, it starts
    ''' as False.
    ''' </summary>
    Public SpillStartet As Boolean
    ''' <summary>
    ''' All four Doubles are declared in one statement and each starts at 0.
    ''' </summary>
    Private Tid1, Tid2, HTid, STid As Double
    Private Seier As Short
    ''' <summary>
    ''' Both arrays are declared without bounds, so they stay Nothing until something assigns them,
    ''' and indexing them before that throws a NullReferenceException.
    ''' </summary>
    Private SpillNavn(), SpillTrekk() As String
    Private MFlytt As String

    Private lUflytt As UFlyttType
    ''' <summary>
    ''' The upper bound is 50, so the array holds 51 elements with indices 0 through 50; index 51
    ''' would throw IndexOutOfRangeException.
    ''' </summary>
    Private lUflyttAlle(50) As UFlyttType
    Private AntUflyttAlle As Integer
    Private HintFerdig As Boolean
    Private TenkFerdig As Boolean

    ''' <summary>
    ''' A Const, so its value is compiled into every place that uses it and cannot change at run
    ''' time.
    ''' </summary>
    Private Const NyttTrekkFilnavn As String = "Protokoll"

    ''' <summary>
    ''' CInt throws OverflowException if the Long is outside the Int32 range, and Thread.Sleep
    ''' rejects negative values other than -1, which means wait forever. The call blocks the calling
    ''' thread, so on the UI thread the form stops repainting until it returns.
    ''' </summary>
    Private Sub Sleep(ByVal dwMilliSeconds As Long)
        System.Threading.Thread.Sleep(CInt(dwMilliSeconds))
    End Sub

    ''' <summary>
    ''' InitializeComponent must run first, because it creates the controls behind the WithEvents
    ''' fields.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call, and components is Nothing when the
        ' designer added no components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form must release its own handle and controls on both paths, so this call sits
        ' outside the If.
        MyBase.Dispose(disposing)
    End Sub

End Class
