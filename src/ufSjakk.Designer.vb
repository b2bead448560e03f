Partial Class ufSjakk
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ufSjakk))
        Me.chbKunVerdi = New System.Windows.Forms.CheckBox
        Me.chbVis1Trekk = New System.Windows.Forms.CheckBox
        Me.cbHint = New System.Windows.Forms.Button
        Me.tbTur = New System.Windows.Forms.TextBox
        Me.tbDybden = New System.Windows.Forms.TextBox
        Me.tbLinje = New System.Windows.Forms.TextBox
        Me.tbAntAnal = New System.Windows.Forms.TextBox
        Me.tbVerdi = New System.Windows.Forms.TextBox
        Me.tbTid = New System.Windows.Forms.TextBox
        Me.lA1 = New System.Windows.Forms.Label
        Me.lB1 = New System.Windows.Forms.Label
        Me.lD1 = New System.Windows.Forms.Label
        Me.lC1 = New System.Windows.Forms.Label
        Me.lH1 = New System.Windows.Forms.Label
        Me.lG1 = New System.Windows.Forms.Label
        Me.lF1 = New System.Windows.Forms.Label
        Me.lE1 = New System.Windows.Forms.Label
        Me.lG2 = New System.Windows.Forms.Label
        Me.lF2 = New System.Windows.Forms.Label
        Me.lE2 = New System.Windows.Forms.Label
        Me.lD2 = New System.Windows.Forms.Label
        Me.lC2 = New System.Windows.Forms.Label
        Me.lB2 = New System.Windows.Forms.Label
        Me.lA2 = New System.Windows.Forms.Label
        Me.lH2 = New System.Windows.Forms.Label
        Me.lH4 = New System.Windows.Forms.Label
        Me.lG4 = New System.Windows.Forms.Label
        Me.lF4 = New System.Windows.Forms.Label
        Me.lE4 = New System.Windows.Forms.Label
        Me.lD4 = New System.Windows.Forms.Label
        Me.lC4 = New System.Windows.Forms.Label
        Me.lB4 = New System.Windows.Forms.Label
        Me.lA4 = New System.Windows.Forms.Label
        Me.lH3 = New System.Windows.Forms.Label
        Me.lG3 = New System.Windows.Forms.Label
        Me.lF3 = New System.Windows.Forms.Label
        Me.lE3 = New System.Windows.Forms.Label
        Me.lD3 = New System.Windows.Forms.Label
        Me.lC3 = New System.Windows.Forms.Label
        Me.lB3 = New System.Windows.Forms.Label
        Me.lA3 = New System.Windows.Forms.Label
        Me.lH8 = New System.Windows.Forms.Label
        Me.lG8 = New System.Windows.Forms.Label
        Me.lF8 = New System.Windows.Forms.Label
        Me.lE8 = New System.Windows.Forms.Label
        Me.lD8 = New System.Windows.Forms.Label
        Me.lC8 = New System.Windows.Forms.Label
        Me.lB8 = New System.Windows.Forms.Label
        Me.lA8 = New System.Windows.Forms.Label
        Me.lH7 = New System.Windows.Forms.Label
        Me.lG7 = New System.Windows.Forms.Label
        Me.lF7 = New System.Windows.Forms.Label
        Me.lE7 = New System.Windows.Forms.Label
        Me.lD7 = New System.Windows.Forms.Label
        Me.lC7 = New System.Windows.Forms.Label
        Me.lB7 = New System.Windows.Forms.Label
        Me.lA7 = New System.Windows.Forms.Label
        Me.lH6 = New System.Windows.Forms.Label
        Me.lG6 = New System.Windows.Forms.Label
        Me.lF6 = New System.Windows.Forms.Label
        Me.lE6 = New System.Windows.Forms.Label
        Me.lD6 = New System.Windows.Forms.Label
        Me.lC6 = New System.Windows.Forms.Label
        Me.lB6 = New System.Windows.Forms.Label
        Me.lA6 = New System.Windows.Forms.Label
        Me.lH5 = New System.Windows.Forms.Label
        Me.lG5 = New System.Windows.Forms.Label
        Me.lF5 = New System.Windows.Forms.Label
        Me.lE5 = New System.Windows.Forms.Label
        Me.lD5 = New System.Windows.Forms.Label
        Me.lC5 = New System.Windows.Forms.Label
        Me.lB5 = New System.Windows.Forms.Label
        Me.lA5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbTil = New System.Windows.Forms.TextBox
        Me.tbFra = New System.Windows.Forms.TextBox
        Me.cbFlytt = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbSTotTid = New System.Windows.Forms.TextBox
        Me.tbSTrekkTid = New System.Windows.Forms.TextBox
        Me.tbHTotTid = New System.Windows.Forms.TextBox
        Me.tbHTrekkTid = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.tbHTidIgjen = New System.Windows.Forms.TextBox
        Me.tbSTidIgjen = New System.Windows.Forms.TextBox
        Me.cbStartSpill = New System.Windows.Forms.Button
        Me.lMelding = New System.Windows.Forms.Label
        Me.lx1 = New System.Windows.Forms.Label
        Me.lx2 = New System.Windows.Forms.Label
        Me.lx3 = New System.Windows.Forms.Label
        Me.lx4 = New System.Windows.Forms.Label
        Me.lx5 = New System.Windows.Forms.Label
        Me.lx6 = New System.Windows.Forms.Label
        Me.lx7 = New System.Windows.Forms.Label
        Me.lx8 = New System.Windows.Forms.Label
        Me.ly8 = New System.Windows.Forms.Label
        Me.ly7 = New System.Windows.Forms.Label
        Me.ly6 = New System.Windows.Forms.Label
        Me.ly5 = New System.Windows.Forms.Label
        Me.ly4 = New System.Windows.Forms.Label
        Me.ly3 = New System.Windows.Forms.Label
        Me.ly2 = New System.Windows.Forms.Label
        Me.ly1 = New System.Windows.Forms.Label
        Me.chbVisMaskin = New System.Windows.Forms.CheckBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.lbTrekk = New System.Windows.Forms.ListBox
        Me.cbFørste = New System.Windows.Forms.Button
        Me.cbSiste = New System.Windows.Forms.Button
        Me.cbForrige = New System.Windows.Forms.Button
        Me.cbNeste = New System.Windows.Forms.Button
        Me.cbFortsett = New System.Windows.Forms.Button
        Me.chbSnuddBrett = New System.Windows.Forms.CheckBox
        Me.gbHint = New System.Windows.Forms.GroupBox
        Me.tbDybdeTmp2 = New System.Windows.Forms.TextBox
        Me.tbDybdeTmp = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.tbAntQuis = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.tbTrekkPrSek = New System.Windows.Forms.TextBox
        Me.bbUflyttAlle = New System.Windows.Forms.Button
        Me.tbDybde = New System.Windows.Forms.TextBox
        Me.bbFlyttAlle = New System.Windows.Forms.Button
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.tbAntMulti = New System.Windows.Forms.TextBox
        Me.rtbLinje = New System.Windows.Forms.RichTextBox
        Me.cbBreak = New System.Windows.Forms.Button
        Me.chbDelAnalyser = New System.Windows.Forms.CheckBox
        Me.bbEval = New System.Windows.Forms.Button
        Me.bbLesFen = New System.Windows.Forms.Button
        Me.bbVisUlong = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.combHistorikk = New System.Windows.Forms.ComboBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.cbLagreSpill = New System.Windows.Forms.Button
        Me.chbÅpningsBok = New System.Windows.Forms.CheckBox
        Me.tbValgtBrikke = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.bbLovlig = New System.Windows.Forms.Button
        Me.bbBerørt = New System.Windows.Forms.Button
        Me.bbFlytt = New System.Windows.Forms.Button
        Me.bbTruer = New System.Windows.Forms.Button
        Me.bbUFlytt = New System.Windows.Forms.Button
        Me.bbSlettHash = New System.Windows.Forms.Button
        Me.chbMaskinHvit = New System.Windows.Forms.CheckBox
        Me.chbMaskinSort = New System.Windows.Forms.CheckBox
        Me.chbPermBrain = New System.Windows.Forms.CheckBox
        Me.cbSEE = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.gbMeldinger = New System.Windows.Forms.GroupBox
        Me.obFastDybde = New System.Windows.Forms.RadioButton
        Me.obTid = New System.Windows.Forms.RadioButton
        Me.gbSpilleform = New System.Windows.Forms.GroupBox
        Me.tbHashSize = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.cbAlternativer = New System.Windows.Forms.Button
        Me.cbAlleTrekkTest = New System.Windows.Forms.Button
        Me.tbRandom = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.chbAvansert = New System.Windows.Forms.CheckBox
        Me.cbPGNTest = New System.Windows.Forms.Button
        Me.Label23 = New System.Windows.Forms.Label
        Me.tbOppgFilNavn = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.tbOppgRiktige = New System.Windows.Forms.TextBox
        Me.tbOppgAnt = New System.Windows.Forms.TextBox
        Me.tbOppgLøst = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.tbOppgAndel = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbEPDEval = New System.Windows.Forms.Button
        Me.cbOppgStart3 = New System.Windows.Forms.Button
        Me.tbOppgTid = New System.Windows.Forms.TextBox
        Me.tbOppgDybde = New System.Windows.Forms.TextBox
        Me.obOppgFil = New System.Windows.Forms.RadioButton
        Me.obOppgDybde = New System.Windows.Forms.RadioButton
        Me.obOppgTid = New System.Windows.Forms.RadioButton
        Me.cbOppgStart = New System.Windows.Forms.Button
        Me.Label35 = New System.Windows.Forms.Label
        Me.tbOppgTidBrukt = New System.Windows.Forms.TextBox
        Me.lOppgave = New System.Windows.Forms.Label
        Me.tbOppgaveNr = New System.Windows.Forms.TextBox
        Me.cbLesOppgaver = New System.Windows.Forms.Button
        Me.cbFasit = New System.Windows.Forms.Button
        Me.cbxTolk = New System.Windows.Forms.Button
        Me.bbSpidd = New System.Windows.Forms.Button
        Me.gbHint.SuspendLayout()
        Me.gbMeldinger.SuspendLayout()
        Me.gbSpilleform.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chbKunVerdi
        '
        Me.chbKunVerdi.AutoSize = True
        Me.chbKunVerdi.Location = New System.Drawing.Point(813, 277)
        Me.chbKunVerdi.Margin = New System.Windows.Forms.Padding(4)
        Me.chbKunVerdi.Name = "chbKunVerdi"
        Me.chbKunVerdi.Size = New System.Drawing.Size(111, 21)
        Me.chbKunVerdi.TabIndex = 1
        Me.chbKunVerdi.Text = "Vis kun verdi"
        Me.chbKunVerdi.UseVisualStyleBackColor = True
        '
        'chbVis1Trekk
        '
        Me.chbVis1Trekk.AutoSize = True
        Me.chbVis1Trekk.Location = New System.Drawing.Point(937, 277)
        Me.chbVis1Trekk.Margin = New System.Windows.Forms.Padding(4)
        Me.chbVis1Trekk.Name = "chbVis1Trekk"
        Me.chbVis1Trekk.Size = New System.Drawing.Size(123, 21)
        Me.chbVis1Trekk.TabIndex = 2
        Me.chbVis1Trekk.Text = "Vis kun 1 trekk"
        Me.chbVis1Trekk.UseVisualStyleBackColor = True
        '
        'cbHint
        '
        Me.cbHint.Location = New System.Drawing.Point(20, 18)
        Me.cbHint.Margin = New System.Windows.Forms.Padding(4)
        Me.cbHint.Name = "cbHint"
        Me.cbHint.Size = New System.Drawing.Size(96, 37)
        Me.cbHint.TabIndex = 3
        Me.cbHint.Text = "Hint"
        Me.cbHint.UseVisualStyleBackColor = True
        '
        'tbTur
        '
        Me.tbTur.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.tbTur.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbTur.Location = New System.Drawing.Point(91, 575)
        Me.tbTur.Margin = New System.Windows.Forms.Padding(4)
        Me.tbTur.Name = "tbTur"
        Me.tbTur.Size = New System.Drawing.Size(96, 34)
        Me.tbTur.TabIndex = 4
        Me.tbTur.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDybden
        '
        Me.tbDybden.Location = New System.Drawing.Point(231, 18)
        Me.tbDybden.Margin = New System.Windows.Forms.Padding(4)
        Me.tbDybden.Name = "tbDybden"
        Me.tbDybden.Size = New System.Drawing.Size(28, 22)
        Me.tbDybden.TabIndex = 5
        Me.tbDybden.Text = "6"
        '
        'tbLinje
        '
        Me.tbLinje.Location = New System.Drawing.Point(20, 62)
        Me.tbLinje.Margin = New System.Windows.Forms.Padding(4)
        Me.tbLinje.Name = "tbLinje"
        Me.tbLinje.Size = New System.Drawing.Size(425, 22)
        Me.tbLinje.TabIndex = 6
        '
        'tbAntAnal
        '
        Me.tbAntAnal.Location = New System.Drawing.Point(87, 118)
        Me.tbAntAnal.Margin = New System.Windows.Forms.Padding(4)
        Me.tbAntAnal.Name = "tbAntAnal"
        Me.tbAntAnal.Size = New System.Drawing.Size(71, 22)
        Me.tbAntAnal.TabIndex = 7
        '
        'tbVerdi
        '
        Me.tbVerdi.Location = New System.Drawing.Point(21, 118)
        Me.tbVerdi.Margin = New System.Windows.Forms.Padding(4)
        Me.tbVerdi.Name = "tbVerdi"
        Me.tbVerdi.Size = New System.Drawing.Size(61, 22)
        Me.tbVerdi.TabIndex = 8
        '
        'tbTid
        '
        Me.tbTid.Location = New System.Drawing.Point(299, 119)
        Me.tbTid.Margin = New System.Windows.Forms.Padding(4)
        Me.tbTid.Name = "tbTid"
        Me.tbTid.Size = New System.Drawing.Size(59, 22)
        Me.tbTid.TabIndex = 9
        '
        'lA1
        '
        Me.lA1.BackColor = System.Drawing.SystemColors.Desktop
        Me.lA1.Location = New System.Drawing.Point(43, 401)
        Me.lA1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lA1.Name = "lA1"
        Me.lA1.Size = New System.Drawing.Size(60, 55)
        Me.lA1.TabIndex = 10
        '
        'lB1
        '
        Me.lB1.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lB1.Location = New System.Drawing.Point(103, 401)
        Me.lB1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lB1.Name = "lB1"
        Me.lB1.Size = New System.Drawing.Size(60, 55)
        Me.lB1.TabIndex = 11
        '
        'lD1
        '
        Me.lD1.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lD1.Location = New System.Drawing.Point(221, 401)
        Me.lD1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lD1.Name = "lD1"
        Me.lD1.Size = New System.Drawing.Size(60, 55)
        Me.lD1.TabIndex = 13
        '
        'lC1
        '
        Me.lC1.BackColor = System.Drawing.SystemColors.Desktop
        Me.lC1.Location = New System.Drawing.Point(163, 401)
        Me.lC1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lC1.Name = "lC1"
        Me.lC1.Size = New System.Drawing.Size(60, 55)
        Me.lC1.TabIndex = 12
        '
        'lH1
        '
        Me.lH1.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lH1.Location = New System.Drawing.Point(459, 401)
        Me.lH1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lH1.Name = "lH1"
        Me.lH1.Size = New System.Drawing.Size(60, 55)
        Me.lH1.TabIndex = 17
        '
        'lG1
        '
        Me.lG1.BackColor = System.Drawing.SystemColors.Desktop
        Me.lG1.Location = New System.Drawing.Point(399, 401)
        Me.lG1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lG1.Name = "lG1"
        Me.lG1.Size = New System.Drawing.Size(60, 55)
        Me.lG1.TabIndex = 16
        '
        'lF1
        '
        Me.lF1.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lF1.Location = New System.Drawing.Point(340, 401)
        Me.lF1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lF1.Name = "lF1"
        Me.lF1.Size = New System.Drawing.Size(60, 55)
        Me.lF1.TabIndex = 15
        '
        'lE1
        '
        Me.lE1.BackColor = System.Drawing.SystemColors.Desktop
        Me.lE1.Location = New System.Drawing.Point(280, 401)
        Me.lE1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lE1.Name = "lE1"
        Me.lE1.Size = New System.Drawing.Size(60, 55)
        Me.lE1.TabIndex = 14
        '
        'lG2
        '
        Me.lG2.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lG2.Location = New System.Drawing.Point(399, 346)
        Me.lG2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lG2.Name = "lG2"
        Me.lG2.Size = New System.Drawing.Size(60, 55)
        Me.lG2.TabIndex = 24
        '
        'lF2
        '
        Me.lF2.BackColor = System.Drawing.SystemColors.Desktop
        Me.lF2.Location = New System.Drawing.Point(340, 346)
        Me.lF2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lF2.Name = "lF2"
        Me.lF2.Size = New System.Drawing.Size(60, 55)
        Me.lF2.TabIndex = 23
        '
        'lE2
        '
        Me.lE2.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lE2.Location = New System.Drawing.Point(280, 346)
        Me.lE2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lE2.Name = "lE2"
        Me.lE2.Size = New System.Drawing.Size(60, 55)
        Me.lE2.TabIndex = 22
        '
        'lD2
        '
        Me.lD2.BackColor = System.Drawing.SystemColors.Desktop
        Me.lD2.Location = New System.Drawing.Point(221, 346)
        Me.lD2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lD2.Name = "lD2"
        Me.lD2.Size = New System.Drawing.Size(60, 55)
        Me.lD2.TabIndex = 21
        '
        'lC2
        '
        Me.lC2.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lC2.Location = New System.Drawing.Point(163, 346)
        Me.lC2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lC2.Name = "lC2"
        Me.lC2.Size = New System.Drawing.Size(60, 55)
        Me.lC2.TabIndex = 20
        '
        'lB2
        '
        Me.lB2.BackColor = System.Drawing.SystemColors.Desktop
        Me.lB2.Location = New System.Drawing.Point(103, 346)
        Me.lB2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lB2.Name = "lB2"
        Me.lB2.Size = New System.Drawing.Size(60, 55)
        Me.lB2.TabIndex = 19
        '
        'lA2
        '
        Me.lA2.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lA2.Location = New System.Drawing.Point(43, 346)
        Me.lA2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lA2.Name = "lA2"
        Me.lA2.Size = New System.Drawing.Size(60, 55)
        Me.lA2.TabIndex = 18
        '
        'lH2
        '
        Me.lH2.BackColor = System.Drawing.SystemColors.Desktop
        Me.lH2.Location = New System.Drawing.Point(459, 346)
        Me.lH2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lH2.Name = "lH2"
        Me.lH2.Size = New System.Drawing.Size(60, 55)
        Me.lH2.TabIndex = 25
        '
        'lH4
        '
        Me.lH4.BackColor = System.Drawing.SystemColors.Desktop
        Me.lH4.Location = New System.Drawing.Point(459, 235)
        Me.lH4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lH4.Name = "lH4"
        Me.lH4.Size = New System.Drawing.Size(60, 55)
        Me.lH4.TabIndex = 41
        '
        'lG4
        '
        Me.lG4.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lG4.Location = New System.Drawing.Point(399, 235)
        Me.lG4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lG4.Name = "lG4"
        Me.lG4.Size = New System.Drawing.Size(60, 55)
        Me.lG4.TabIndex = 40
        '
        'lF4
        '
        Me.lF4.BackColor = System.Drawing.SystemColors.Desktop
        Me.lF4.Location = New System.Drawing.Point(340, 235)
        Me.lF4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lF4.Name = "lF4"
        Me.lF4.Size = New System.Drawing.Size(60, 55)
        Me.lF4.TabIndex = 39
        '
        'lE4
        '
        Me.lE4.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lE4.Location = New System.Drawing.Point(280, 235)
        Me.lE4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lE4.Name = "lE4"
        Me.lE4.Size = New System.Drawing.Size(60, 55)
        Me.lE4.TabIndex = 38
        '
        'lD4
        '
        Me.lD4.BackColor = System.Drawing.SystemColors.Desktop
        Me.lD4.Location = New System.Drawing.Point(221, 235)
        Me.lD4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lD4.Name = "lD4"
        Me.lD4.Size = New System.Drawing.Size(60, 55)
        Me.lD4.TabIndex = 37
        '
        'lC4
        '
        Me.lC4.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lC4.Location = New System.Drawing.Point(163, 235)
        Me.lC4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lC4.Name = "lC4"
        Me.lC4.Size = New System.Drawing.Size(60, 55)
        Me.lC4.TabIndex = 36
        '
        'lB4
        '
        Me.lB4.BackColor = System.Drawing.SystemColors.Desktop
        Me.lB4.Location = New System.Drawing.Point(103, 235)
        Me.lB4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lB4.Name = "lB4"
        Me.lB4.Size = New System.Drawing.Size(60, 55)
        Me.lB4.TabIndex = 35
        '
        'lA4
        '
        Me.lA4.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lA4.Location = New System.Drawing.Point(43, 235)
        Me.lA4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lA4.Name = "lA4"
        Me.lA4.Size = New System.Drawing.Size(60, 55)
        Me.lA4.TabIndex = 34
        '
        'lH3
        '
        Me.lH3.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lH3.Location = New System.Drawing.Point(459, 290)
        Me.lH3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lH3.Name = "lH3"
        Me.lH3.Size = New System.Drawing.Size(60, 55)
        Me.lH3.TabIndex = 33
        '
        'lG3
        '
        Me.lG3.BackColor = System.Drawing.SystemColors.Desktop
        Me.lG3.Location = New System.Drawing.Point(399, 290)
        Me.lG3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lG3.Name = "lG3"
        Me.lG3.Size = New System.Drawing.Size(60, 55)
        Me.lG3.TabIndex = 32
        '
        'lF3
        '
        Me.lF3.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lF3.Location = New System.Drawing.Point(340, 290)
        Me.lF3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lF3.Name = "lF3"
        Me.lF3.Size = New System.Drawing.Size(60, 55)
        Me.lF3.TabIndex = 31
        '
        'lE3
        '
        Me.lE3.BackColor = System.Drawing.SystemColors.Desktop
        Me.lE3.Location = New System.Drawing.Point(280, 290)
        Me.lE3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lE3.Name = "lE3"
        Me.lE3.Size = New System.Drawing.Size(60, 55)
        Me.lE3.TabIndex = 30
        '
        'lD3
        '
        Me.lD3.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lD3.Location = New System.Drawing.Point(221, 290)
        Me.lD3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lD3.Name = "lD3"
        Me.lD3.Size = New System.Drawing.Size(60, 55)
        Me.lD3.TabIndex = 29
        '
        'lC3
        '
        Me.lC3.BackColor = System.Drawing.SystemColors.Desktop
        Me.lC3.Location = New System.Drawing.Point(163, 290)
        Me.lC3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lC3.Name = "lC3"
        Me.lC3.Size = New System.Drawing.Size(60, 55)
        Me.lC3.TabIndex = 28
        '
        'lB3
        '
        Me.lB3.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lB3.Location = New System.Drawing.Point(103, 290)
        Me.lB3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lB3.Name = "lB3"
        Me.lB3.Size = New System.Drawing.Size(60, 55)
        Me.lB3.TabIndex = 27
        '
        'lA3
        '
        Me.lA3.BackColor = System.Drawing.SystemColors.Desktop
        Me.lA3.Location = New System.Drawing.Point(43, 290)
        Me.lA3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lA3.Name = "lA3"
        Me.lA3.Size = New System.Drawing.Size(60, 55)
        Me.lA3.TabIndex = 26
        '
        'lH8
        '
        Me.lH8.BackColor = System.Drawing.SystemColors.Desktop
        Me.lH8.Location = New System.Drawing.Point(459, 15)
        Me.lH8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lH8.Name = "lH8"
        Me.lH8.Size = New System.Drawing.Size(60, 55)
        Me.lH8.TabIndex = 73
        '
        'lG8
        '
        Me.lG8.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lG8.Location = New System.Drawing.Point(399, 15)
        Me.lG8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lG8.Name = "lG8"
        Me.lG8.Size = New System.Drawing.Size(60, 55)
        Me.lG8.TabIndex = 72
        '
        'lF8
        '
        Me.lF8.BackColor = System.Drawing.SystemColors.Desktop
        Me.lF8.Location = New System.Drawing.Point(340, 15)
        Me.lF8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lF8.Name = "lF8"
        Me.lF8.Size = New System.Drawing.Size(60, 55)
        Me.lF8.TabIndex = 71
        '
        'lE8
        '
        Me.lE8.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lE8.Location = New System.Drawing.Point(280, 15)
        Me.lE8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lE8.Name = "lE8"
        Me.lE8.Size = New System.Drawing.Size(60, 55)
        Me.lE8.TabIndex = 70
        '
        'lD8
        '
        Me.lD8.BackColor = System.Drawing.SystemColors.Desktop
        Me.lD8.Location = New System.Drawing.Point(221, 15)
        Me.lD8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lD8.Name = "lD8"
        Me.lD8.Size = New System.Drawing.Size(60, 55)
        Me.lD8.TabIndex = 69
        '
        'lC8
        '
        Me.lC8.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lC8.Location = New System.Drawing.Point(163, 15)
        Me.lC8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lC8.Name = "lC8"
        Me.lC8.Size = New System.Drawing.Size(60, 55)
        Me.lC8.TabIndex = 68
        '
        'lB8
        '
        Me.lB8.BackColor = System.Drawing.SystemColors.Desktop
        Me.lB8.Location = New System.Drawing.Point(103, 15)
        Me.lB8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lB8.Name = "lB8"
        Me.lB8.Size = New System.Drawing.Size(60, 55)
        Me.lB8.TabIndex = 67
        '
        'lA8
        '
        Me.lA8.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lA8.Location = New System.Drawing.Point(43, 15)
        Me.lA8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lA8.Name = "lA8"
        Me.lA8.Size = New System.Drawing.Size(60, 55)
        Me.lA8.TabIndex = 66
        '
        'lH7
        '
        Me.lH7.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lH7.Location = New System.Drawing.Point(459, 70)
        Me.lH7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lH7.Name = "lH7"
        Me.lH7.Size = New System.Drawing.Size(60, 55)
        Me.lH7.TabIndex = 65
        '
        'lG7
        '
        Me.lG7.BackColor = System.Drawing.SystemColors.Desktop
        Me.lG7.Location = New System.Drawing.Point(399, 70)
        Me.lG7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lG7.Name = "lG7"
        Me.lG7.Size = New System.Drawing.Size(60, 55)
        Me.lG7.TabIndex = 64
        '
        'lF7
        '
        Me.lF7.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lF7.Location = New System.Drawing.Point(340, 70)
        Me.lF7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lF7.Name = "lF7"
        Me.lF7.Size = New System.Drawing.Size(60, 55)
        Me.lF7.TabIndex = 63
        '
        'lE7
        '
        Me.lE7.BackColor = System.Drawing.SystemColors.Desktop
        Me.lE7.Location = New System.Drawing.Point(280, 70)
        Me.lE7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lE7.Name = "lE7"
        Me.lE7.Size = New System.Drawing.Size(60, 55)
        Me.lE7.TabIndex = 62
        '
        'lD7
        '
        Me.lD7.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lD7.Location = New System.Drawing.Point(221, 70)
        Me.lD7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lD7.Name = "lD7"
        Me.lD7.Size = New System.Drawing.Size(60, 55)
        Me.lD7.TabIndex = 61
        '
        'lC7
        '
        Me.lC7.BackColor = System.Drawing.SystemColors.Desktop
        Me.lC7.Location = New System.Drawing.Point(163, 70)
        Me.lC7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lC7.Name = "lC7"
        Me.lC7.Size = New System.Drawing.Size(60, 55)
        Me.lC7.TabIndex = 60
        '
        'lB7
        '
        Me.lB7.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lB7.Location = New System.Drawing.Point(103, 70)
        Me.lB7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lB7.Name = "lB7"
        Me.lB7.Size = New System.Drawing.Size(60, 55)
        Me.lB7.TabIndex = 59
        '
        'lA7
        '
        Me.lA7.BackColor = System.Drawing.SystemColors.Desktop
        Me.lA7.Location = New System.Drawing.Point(43, 70)
        Me.lA7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lA7.Name = "lA7"
        Me.lA7.Size = New System.Drawing.Size(60, 55)
        Me.lA7.TabIndex = 58
        '
        'lH6
        '
        Me.lH6.BackColor = System.Drawing.SystemColors.Desktop
        Me.lH6.Location = New System.Drawing.Point(459, 126)
        Me.lH6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lH6.Name = "lH6"
        Me.lH6.Size = New System.Drawing.Size(60, 55)
        Me.lH6.TabIndex = 57
        '
        'lG6
        '
        Me.lG6.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lG6.Location = New System.Drawing.Point(399, 126)
        Me.lG6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lG6.Name = "lG6"
        Me.lG6.Size = New System.Drawing.Size(60, 55)
        Me.lG6.TabIndex = 56
        '
        'lF6
        '
        Me.lF6.BackColor = System.Drawing.SystemColors.Desktop
        Me.lF6.Location = New System.Drawing.Point(340, 126)
        Me.lF6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lF6.Name = "lF6"
        Me.lF6.Size = New System.Drawing.Size(60, 55)
        Me.lF6.TabIndex = 55
        '
        'lE6
        '
        Me.lE6.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lE6.Location = New System.Drawing.Point(280, 126)
        Me.lE6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lE6.Name = "lE6"
        Me.lE6.Size = New System.Drawing.Size(60, 55)
        Me.lE6.TabIndex = 54
        '
        'lD6
        '
        Me.lD6.BackColor = System.Drawing.SystemColors.Desktop
        Me.lD6.Location = New System.Drawing.Point(221, 126)
        Me.lD6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lD6.Name = "lD6"
        Me.lD6.Size = New System.Drawing.Size(60, 55)
        Me.lD6.TabIndex = 53
        '
        'lC6
        '
        Me.lC6.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lC6.Location = New System.Drawing.Point(163, 126)
        Me.lC6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lC6.Name = "lC6"
        Me.lC6.Size = New System.Drawing.Size(60, 55)
        Me.lC6.TabIndex = 52
        '
        'lB6
        '
        Me.lB6.BackColor = System.Drawing.SystemColors.Desktop
        Me.lB6.Location = New System.Drawing.Point(103, 126)
        Me.lB6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lB6.Name = "lB6"
        Me.lB6.Size = New System.Drawing.Size(60, 55)
        Me.lB6.TabIndex = 51
        '
        'lA6
        '
        Me.lA6.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lA6.Location = New System.Drawing.Point(43, 126)
        Me.lA6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lA6.Name = "lA6"
        Me.lA6.Size = New System.Drawing.Size(60, 55)
        Me.lA6.TabIndex = 50
        '
        'lH5
        '
        Me.lH5.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lH5.Location = New System.Drawing.Point(459, 181)
        Me.lH5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lH5.Name = "lH5"
        Me.lH5.Size = New System.Drawing.Size(60, 55)
        Me.lH5.TabIndex = 49
        '
        'lG5
        '
        Me.lG5.BackColor = System.Drawing.SystemColors.Desktop
        Me.lG5.Location = New System.Drawing.Point(399, 181)
        Me.lG5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lG5.Name = "lG5"
        Me.lG5.Size = New System.Drawing.Size(60, 55)
        Me.lG5.TabIndex = 48
        '
        'lF5
        '
        Me.lF5.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lF5.Location = New System.Drawing.Point(340, 181)
        Me.lF5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lF5.Name = "lF5"
        Me.lF5.Size = New System.Drawing.Size(60, 55)
        Me.lF5.TabIndex = 47
        '
        'lE5
        '
        Me.lE5.BackColor = System.Drawing.SystemColors.Desktop
        Me.lE5.Location = New System.Drawing.Point(280, 181)
        Me.lE5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lE5.Name = "lE5"
        Me.lE5.Size = New System.Drawing.Size(60, 55)
        Me.lE5.TabIndex = 46
        '
        'lD5
        '
        Me.lD5.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lD5.Location = New System.Drawing.Point(221, 181)
        Me.lD5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lD5.Name = "lD5"
        Me.lD5.Size = New System.Drawing.Size(60, 55)
        Me.lD5.TabIndex = 45
        '
        'lC5
        '
        Me.lC5.BackColor = System.Drawing.SystemColors.Desktop
        Me.lC5.Location = New System.Drawing.Point(163, 181)
        Me.lC5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lC5.Name = "lC5"
        Me.lC5.Size = New System.Drawing.Size(60, 55)
        Me.lC5.TabIndex = 44
        '
        'lB5
        '
        Me.lB5.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.lB5.Location = New System.Drawing.Point(103, 181)
        Me.lB5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lB5.Name = "lB5"
        Me.lB5.Size = New System.Drawing.Size(60, 55)
        Me.lB5.TabIndex = 43
        '
        'lA5
        '
        Me.lA5.BackColor = System.Drawing.SystemColors.Desktop
        Me.lA5.Location = New System.Drawing.Point(43, 181)
        Me.lA5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lA5.Name = "lA5"
        Me.lA5.Size = New System.Drawing.Size(60, 55)
        Me.lA5.TabIndex = 42
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 575)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 29)
        Me.Label1.TabIndex = 75
        Me.Label1.Text = "Tur"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(1201, 470)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 17)
        Me.Label2.TabIndex = 76
        Me.Label2.Text = "Til"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Enabled = False
        Me.Label3.Location = New System.Drawing.Point(1201, 442)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 17)
        Me.Label3.TabIndex = 77
        Me.Label3.Text = "Fra"
        '
        'tbTil
        '
        Me.tbTil.Location = New System.Drawing.Point(1284, 466)
        Me.tbTil.Margin = New System.Windows.Forms.Padding(4)
        Me.tbTil.Name = "tbTil"
        Me.tbTil.Size = New System.Drawing.Size(59, 22)
        Me.tbTil.TabIndex = 78
        '
        'tbFra
        '
        Me.tbFra.Location = New System.Drawing.Point(1284, 442)
        Me.tbFra.Margin = New System.Windows.Forms.Padding(4)
        Me.tbFra.Name = "tbFra"
        Me.tbFra.Size = New System.Drawing.Size(59, 22)
        Me.tbFra.TabIndex = 79
        '
        'cbFlytt
        '
        Me.cbFlytt.Enabled = False
        Me.cbFlytt.Location = New System.Drawing.Point(1284, 518)
        Me.cbFlytt.Margin = New System.Windows.Forms.Padding(4)
        Me.cbFlytt.Name = "cbFlytt"
        Me.cbFlytt.Size = New System.Drawing.Size(60, 25)
        Me.cbFlytt.TabIndex = 80
        Me.cbFlytt.Text = "Flytt"
        Me.cbFlytt.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(172, 25)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 17)
        Me.Label4.TabIndex = 81
        Me.Label4.Text = "Dybde"
        '
        'tbSTotTid
        '
        Me.tbSTotTid.Location = New System.Drawing.Point(227, 116)
        Me.tbSTotTid.Margin = New System.Windows.Forms.Padding(4)
        Me.tbSTotTid.Name = "tbSTotTid"
        Me.tbSTotTid.Size = New System.Drawing.Size(59, 22)
        Me.tbSTotTid.TabIndex = 82
        Me.tbSTotTid.Text = "15"
        '
        'tbSTrekkTid
        '
        Me.tbSTrekkTid.Location = New System.Drawing.Point(291, 116)
        Me.tbSTrekkTid.Margin = New System.Windows.Forms.Padding(4)
        Me.tbSTrekkTid.Name = "tbSTrekkTid"
        Me.tbSTrekkTid.Size = New System.Drawing.Size(59, 22)
        Me.tbSTrekkTid.TabIndex = 83
        Me.tbSTrekkTid.Text = "2"
        '
        'tbHTotTid
        '
        Me.tbHTotTid.Location = New System.Drawing.Point(227, 87)
        Me.tbHTotTid.Margin = New System.Windows.Forms.Padding(4)
        Me.tbHTotTid.Name = "tbHTotTid"
        Me.tbHTotTid.Size = New System.Drawing.Size(59, 22)
        Me.tbHTotTid.TabIndex = 84
        Me.tbHTotTid.Text = "15"
        '
        'tbHTrekkTid
        '
        Me.tbHTrekkTid.Location = New System.Drawing.Point(291, 87)
        Me.tbHTrekkTid.Margin = New System.Windows.Forms.Padding(4)
        Me.tbHTrekkTid.Name = "tbHTrekkTid"
        Me.tbHTrekkTid.Size = New System.Drawing.Size(59, 22)
        Me.tbHTrekkTid.TabIndex = 85
        Me.tbHTrekkTid.Text = "2"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(227, 63)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(50, 17)
        Me.Label5.TabIndex = 86
        Me.Label5.Text = "Min tot"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(168, 121)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 17)
        Me.Label6.TabIndex = 87
        Me.Label6.Text = "Tid sort"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(168, 96)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 17)
        Me.Label7.TabIndex = 88
        Me.Label7.Text = "Tid hvit"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(287, 63)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 17)
        Me.Label8.TabIndex = 89
        Me.Label8.Text = "s pr trekk"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(205, 578)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 29)
        Me.Label9.TabIndex = 94
        Me.Label9.Text = "Hvit"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(359, 578)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(57, 29)
        Me.Label10.TabIndex = 93
        Me.Label10.Text = "Sort"
        '
        'tbHTidIgjen
        '
        Me.tbHTidIgjen.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.tbHTidIgjen.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbHTidIgjen.Location = New System.Drawing.Point(264, 578)
        Me.tbHTidIgjen.Margin = New System.Windows.Forms.Padding(4)
        Me.tbHTidIgjen.Name = "tbHTidIgjen"
        Me.tbHTidIgjen.Size = New System.Drawing.Size(84, 34)
        Me.tbHTidIgjen.TabIndex = 91
        Me.tbHTidIgjen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbSTidIgjen
        '
        Me.tbSTidIgjen.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.tbSTidIgjen.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbSTidIgjen.Location = New System.Drawing.Point(417, 578)
        Me.tbSTidIgjen.Margin = New System.Windows.Forms.Padding(4)
        Me.tbSTidIgjen.Name = "tbSTidIgjen"
        Me.tbSTidIgjen.Size = New System.Drawing.Size(84, 34)
        Me.tbSTidIgjen.TabIndex = 90
        Me.tbSTidIgjen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cbStartSpill
        '
        Me.cbStartSpill.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbStartSpill.Location = New System.Drawing.Point(539, 532)
        Me.cbStartSpill.Margin = New System.Windows.Forms.Padding(4)
        Me.cbStartSpill.Name = "cbStartSpill"
        Me.cbStartSpill.Size = New System.Drawing.Size(123, 46)
        Me.cbStartSpill.TabIndex = 97
        Me.cbStartSpill.Text = "Start spill"
        Me.cbStartSpill.UseVisualStyleBackColor = True
        '
        'lMelding
        '
        Me.lMelding.AutoSize = True
        Me.lMelding.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lMelding.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lMelding.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lMelding.Location = New System.Drawing.Point(32, 26)
        Me.lMelding.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lMelding.Name = "lMelding"
        Me.lMelding.Size = New System.Drawing.Size(368, 33)
        Me.lMelding.TabIndex = 98
        Me.lMelding.UseCompatibleTextRendering = True
        Me.lMelding.Text = "                                            "
        '
        'lx1
        '
        Me.lx1.AutoSize = True
        Me.lx1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lx1.Location = New System.Drawing.Point(52, 460)
        Me.lx1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lx1.Name = "lx1"
        Me.lx1.Size = New System.Drawing.Size(29, 29)
        Me.lx1.TabIndex = 99
        Me.lx1.Text = "A"
        '
        'lx2
        '
        Me.lx2.AutoSize = True
        Me.lx2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lx2.Location = New System.Drawing.Point(112, 460)
        Me.lx2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lx2.Name = "lx2"
        Me.lx2.Size = New System.Drawing.Size(30, 29)
        Me.lx2.TabIndex = 100
        Me.lx2.Text = "B"
        '
        'lx3
        '
        Me.lx3.AutoSize = True
        Me.lx3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lx3.Location = New System.Drawing.Point(172, 460)
        Me.lx3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lx3.Name = "lx3"
        Me.lx3.Size = New System.Drawing.Size(31, 29)
        Me.lx3.TabIndex = 101
        Me.lx3.Text = "C"
        '
        'lx4
        '
        Me.lx4.AutoSize = True
        Me.lx4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lx4.Location = New System.Drawing.Point(231, 460)
        Me.lx4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lx4.Name = "lx4"
        Me.lx4.Size = New System.Drawing.Size(31, 29)
        Me.lx4.TabIndex = 102
        Me.lx4.Text = "D"
        '
        'lx5
        '
        Me.lx5.AutoSize = True
        Me.lx5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lx5.Location = New System.Drawing.Point(288, 460)
        Me.lx5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lx5.Name = "lx5"
        Me.lx5.Size = New System.Drawing.Size(30, 29)
        Me.lx5.TabIndex = 103
        Me.lx5.Text = "E"
        '
        'lx6
        '
        Me.lx6.AutoSize = True
        Me.lx6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lx6.Location = New System.Drawing.Point(353, 460)
        Me.lx6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lx6.Name = "lx6"
        Me.lx6.Size = New System.Drawing.Size(29, 29)
        Me.lx6.TabIndex = 104
        Me.lx6.Text = "F"
        '
        'lx7
        '
        Me.lx7.AutoSize = True
        Me.lx7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lx7.Location = New System.Drawing.Point(409, 460)
        Me.lx7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lx7.Name = "lx7"
        Me.lx7.Size = New System.Drawing.Size(32, 29)
        Me.lx7.TabIndex = 105
        Me.lx7.Text = "G"
        '
        'lx8
        '
        Me.lx8.AutoSize = True
        Me.lx8.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lx8.Location = New System.Drawing.Point(469, 460)
        Me.lx8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lx8.Name = "lx8"
        Me.lx8.Size = New System.Drawing.Size(31, 29)
        Me.lx8.TabIndex = 106
        Me.lx8.Text = "H"
        '
        'ly8
        '
        Me.ly8.AutoSize = True
        Me.ly8.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ly8.Location = New System.Drawing.Point(8, 32)
        Me.ly8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ly8.Name = "ly8"
        Me.ly8.Size = New System.Drawing.Size(27, 29)
        Me.ly8.TabIndex = 107
        Me.ly8.Text = "8"
        '
        'ly7
        '
        Me.ly7.AutoSize = True
        Me.ly7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ly7.Location = New System.Drawing.Point(8, 84)
        Me.ly7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ly7.Name = "ly7"
        Me.ly7.Size = New System.Drawing.Size(27, 29)
        Me.ly7.TabIndex = 108
        Me.ly7.Text = "7"
        '
        'ly6
        '
        Me.ly6.AutoSize = True
        Me.ly6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ly6.Location = New System.Drawing.Point(8, 144)
        Me.ly6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ly6.Name = "ly6"
        Me.ly6.Size = New System.Drawing.Size(27, 29)
        Me.ly6.TabIndex = 109
        Me.ly6.Text = "6"
        '
        'ly5
        '
        Me.ly5.AutoSize = True
        Me.ly5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ly5.Location = New System.Drawing.Point(8, 198)
        Me.ly5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ly5.Name = "ly5"
        Me.ly5.Size = New System.Drawing.Size(27, 29)
        Me.ly5.TabIndex = 110
        Me.ly5.Text = "5"
        '
        'ly4
        '
        Me.ly4.AutoSize = True
        Me.ly4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ly4.Location = New System.Drawing.Point(8, 252)
        Me.ly4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ly4.Name = "ly4"
        Me.ly4.Size = New System.Drawing.Size(27, 29)
        Me.ly4.TabIndex = 111
        Me.ly4.Text = "4"
        '
        'ly3
        '
        Me.ly3.AutoSize = True
        Me.ly3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ly3.Location = New System.Drawing.Point(8, 303)
        Me.ly3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ly3.Name = "ly3"
        Me.ly3.Size = New System.Drawing.Size(27, 29)
        Me.ly3.TabIndex = 112
        Me.ly3.Text = "3"
        '
        'ly2
        '
        Me.ly2.AutoSize = True
        Me.ly2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ly2.Location = New System.Drawing.Point(8, 359)
        Me.ly2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ly2.Name = "ly2"
        Me.ly2.Size = New System.Drawing.Size(27, 29)
        Me.ly2.TabIndex = 113
        Me.ly2.Text = "2"
        '
        'ly1
        '
        Me.ly1.AutoSize = True
        Me.ly1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ly1.Location = New System.Drawing.Point(8, 416)
        Me.ly1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ly1.Name = "ly1"
        Me.ly1.Size = New System.Drawing.Size(27, 29)
        Me.ly1.TabIndex = 114
        Me.ly1.Text = "1"
        '
        'chbVisMaskin
        '
        Me.chbVisMaskin.AutoSize = True
        Me.chbVisMaskin.Checked = True
        Me.chbVisMaskin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbVisMaskin.Location = New System.Drawing.Point(707, 277)
        Me.chbVisMaskin.Margin = New System.Windows.Forms.Padding(4)
        Me.chbVisMaskin.Name = "chbVisMaskin"
        Me.chbVisMaskin.Size = New System.Drawing.Size(102, 21)
        Me.chbVisMaskin.TabIndex = 115
        Me.chbVisMaskin.Text = "Vis analyse"
        Me.chbVisMaskin.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(17, 96)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(41, 17)
        Me.Label28.TabIndex = 116
        Me.Label28.Text = "Verdi"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(88, 96)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(64, 17)
        Me.Label29.TabIndex = 117
        Me.Label29.Text = "Tot trekk"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(321, 96)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(28, 17)
        Me.Label30.TabIndex = 118
        Me.Label30.Text = "Tid"
        '
        'lbTrekk
        '
        Me.lbTrekk.FormattingEnabled = True
        Me.lbTrekk.ItemHeight = 16
        Me.lbTrekk.Location = New System.Drawing.Point(539, 31)
        Me.lbTrekk.Margin = New System.Windows.Forms.Padding(4)
        Me.lbTrekk.Name = "lbTrekk"
        Me.lbTrekk.Size = New System.Drawing.Size(121, 436)
        Me.lbTrekk.TabIndex = 119
        '
        'cbFørste
        '
        Me.cbFørste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFørste.Location = New System.Drawing.Point(540, 475)
        Me.cbFørste.Margin = New System.Windows.Forms.Padding(4)
        Me.cbFørste.Name = "cbFørste"
        Me.cbFørste.Size = New System.Drawing.Size(36, 25)
        Me.cbFørste.TabIndex = 120
        Me.cbFørste.Text = "I<"
        Me.cbFørste.UseVisualStyleBackColor = True
        '
        'cbSiste
        '
        Me.cbSiste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSiste.Location = New System.Drawing.Point(625, 475)
        Me.cbSiste.Margin = New System.Windows.Forms.Padding(4)
        Me.cbSiste.Name = "cbSiste"
        Me.cbSiste.Size = New System.Drawing.Size(36, 25)
        Me.cbSiste.TabIndex = 121
        Me.cbSiste.Text = ">I"
        Me.cbSiste.UseVisualStyleBackColor = True
        '
        'cbForrige
        '
        Me.cbForrige.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbForrige.Location = New System.Drawing.Point(576, 475)
        Me.cbForrige.Margin = New System.Windows.Forms.Padding(4)
        Me.cbForrige.Name = "cbForrige"
        Me.cbForrige.Size = New System.Drawing.Size(24, 25)
        Me.cbForrige.TabIndex = 122
        Me.cbForrige.Text = "<"
        Me.cbForrige.UseVisualStyleBackColor = True
        '
        'cbNeste
        '
        Me.cbNeste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbNeste.Location = New System.Drawing.Point(601, 475)
        Me.cbNeste.Margin = New System.Windows.Forms.Padding(4)
        Me.cbNeste.Name = "cbNeste"
        Me.cbNeste.Size = New System.Drawing.Size(24, 25)
        Me.cbNeste.TabIndex = 123
        Me.cbNeste.Text = ">"
        Me.cbNeste.UseVisualStyleBackColor = True
        '
        'cbFortsett
        '
        Me.cbFortsett.Location = New System.Drawing.Point(540, 501)
        Me.cbFortsett.Margin = New System.Windows.Forms.Padding(4)
        Me.cbFortsett.Name = "cbFortsett"
        Me.cbFortsett.Size = New System.Drawing.Size(121, 25)
        Me.cbFortsett.TabIndex = 124
        Me.cbFortsett.Text = "Fortsett"
        Me.cbFortsett.UseVisualStyleBackColor = True
        '
        'chbSnuddBrett
        '
        Me.chbSnuddBrett.AutoSize = True
        Me.chbSnuddBrett.Location = New System.Drawing.Point(711, 87)
        Me.chbSnuddBrett.Margin = New System.Windows.Forms.Padding(4)
        Me.chbSnuddBrett.Name = "chbSnuddBrett"
        Me.chbSnuddBrett.Size = New System.Drawing.Size(104, 21)
        Me.chbSnuddBrett.TabIndex = 125
        Me.chbSnuddBrett.Text = "Snudd brett"
        Me.chbSnuddBrett.UseVisualStyleBackColor = True
        '
        'gbHint
        '
        Me.gbHint.Controls.Add(Me.tbDybdeTmp2)
        Me.gbHint.Controls.Add(Me.tbDybdeTmp)
        Me.gbHint.Controls.Add(Me.Label15)
        Me.gbHint.Controls.Add(Me.tbAntQuis)
        Me.gbHint.Controls.Add(Me.Label14)
        Me.gbHint.Controls.Add(Me.tbTrekkPrSek)
        Me.gbHint.Controls.Add(Me.bbUflyttAlle)
        Me.gbHint.Controls.Add(Me.tbDybde)
        Me.gbHint.Controls.Add(Me.bbFlyttAlle)
        Me.gbHint.Controls.Add(Me.tbTid)
        Me.gbHint.Controls.Add(Me.Label30)
        Me.gbHint.Controls.Add(Me.Label32)
        Me.gbHint.Controls.Add(Me.tbLinje)
        Me.gbHint.Controls.Add(Me.tbAntAnal)
        Me.gbHint.Controls.Add(Me.tbVerdi)
        Me.gbHint.Controls.Add(Me.Label29)
        Me.gbHint.Controls.Add(Me.Label28)
        Me.gbHint.Controls.Add(Me.cbHint)
        Me.gbHint.Location = New System.Drawing.Point(703, 302)
        Me.gbHint.Margin = New System.Windows.Forms.Padding(4)
        Me.gbHint.Name = "gbHint"
        Me.gbHint.Padding = New System.Windows.Forms.Padding(4)
        Me.gbHint.Size = New System.Drawing.Size(459, 181)
        Me.gbHint.TabIndex = 126
        Me.gbHint.TabStop = False
        Me.gbHint.Text = "Analyse"
        '
        'tbDybdeTmp2
        '
        Me.tbDybdeTmp2.Location = New System.Drawing.Point(299, 151)
        Me.tbDybdeTmp2.Margin = New System.Windows.Forms.Padding(4)
        Me.tbDybdeTmp2.Name = "tbDybdeTmp2"
        Me.tbDybdeTmp2.Size = New System.Drawing.Size(115, 22)
        Me.tbDybdeTmp2.TabIndex = 156
        '
        'tbDybdeTmp
        '
        Me.tbDybdeTmp.Location = New System.Drawing.Point(180, 151)
        Me.tbDybdeTmp.Margin = New System.Windows.Forms.Padding(4)
        Me.tbDybdeTmp.Name = "tbDybdeTmp"
        Me.tbDybdeTmp.Size = New System.Drawing.Size(115, 22)
        Me.tbDybdeTmp.TabIndex = 155
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(163, 97)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(72, 17)
        Me.Label15.TabIndex = 154
        Me.Label15.Text = "Quis trekk"
        '
        'tbAntQuis
        '
        Me.tbAntQuis.Location = New System.Drawing.Point(161, 119)
        Me.tbAntQuis.Margin = New System.Windows.Forms.Padding(4)
        Me.tbAntQuis.Name = "tbAntQuis"
        Me.tbAntQuis.Size = New System.Drawing.Size(71, 22)
        Me.tbAntQuis.TabIndex = 153
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(229, 98)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(70, 17)
        Me.Label14.TabIndex = 152
        Me.Label14.Text = "Trekk/sek"
        '
        'tbTrekkPrSek
        '
        Me.tbTrekkPrSek.Location = New System.Drawing.Point(236, 119)
        Me.tbTrekkPrSek.Margin = New System.Windows.Forms.Padding(4)
        Me.tbTrekkPrSek.Name = "tbTrekkPrSek"
        Me.tbTrekkPrSek.Size = New System.Drawing.Size(59, 22)
        Me.tbTrekkPrSek.TabIndex = 151
        '
        'bbUflyttAlle
        '
        Me.bbUflyttAlle.Location = New System.Drawing.Point(231, 18)
        Me.bbUflyttAlle.Margin = New System.Windows.Forms.Padding(4)
        Me.bbUflyttAlle.Name = "bbUflyttAlle"
        Me.bbUflyttAlle.Size = New System.Drawing.Size(107, 37)
        Me.bbUflyttAlle.TabIndex = 148
        Me.bbUflyttAlle.Text = "Flytt tilbake"
        Me.bbUflyttAlle.UseVisualStyleBackColor = True
        '
        'tbDybde
        '
        Me.tbDybde.Location = New System.Drawing.Point(360, 119)
        Me.tbDybde.Margin = New System.Windows.Forms.Padding(4)
        Me.tbDybde.Name = "tbDybde"
        Me.tbDybde.Size = New System.Drawing.Size(53, 22)
        Me.tbDybde.TabIndex = 121
        '
        'bbFlyttAlle
        '
        Me.bbFlyttAlle.Location = New System.Drawing.Point(120, 18)
        Me.bbFlyttAlle.Margin = New System.Windows.Forms.Padding(4)
        Me.bbFlyttAlle.Name = "bbFlyttAlle"
        Me.bbFlyttAlle.Size = New System.Drawing.Size(107, 37)
        Me.bbFlyttAlle.TabIndex = 147
        Me.bbFlyttAlle.Text = "Flytt alle"
        Me.bbFlyttAlle.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(364, 97)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(49, 17)
        Me.Label32.TabIndex = 122
        Me.Label32.Text = "Dybde"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(524, 677)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(37, 17)
        Me.Label21.TabIndex = 160
        Me.Label21.Text = "Multi"
        '
        'tbAntMulti
        '
        Me.tbAntMulti.Location = New System.Drawing.Point(591, 672)
        Me.tbAntMulti.Margin = New System.Windows.Forms.Padding(4)
        Me.tbAntMulti.Name = "tbAntMulti"
        Me.tbAntMulti.Size = New System.Drawing.Size(28, 22)
        Me.tbAntMulti.TabIndex = 159
        Me.tbAntMulti.Text = "1"
        '
        'rtbLinje
        '
        Me.rtbLinje.Location = New System.Drawing.Point(13, 652)
        Me.rtbLinje.Margin = New System.Windows.Forms.Padding(4)
        Me.rtbLinje.Name = "rtbLinje"
        Me.rtbLinje.Size = New System.Drawing.Size(495, 93)
        Me.rtbLinje.TabIndex = 163
        Me.rtbLinje.Text = ""
        '
        'cbBreak
        '
        Me.cbBreak.Location = New System.Drawing.Point(1248, 379)
        Me.cbBreak.Margin = New System.Windows.Forms.Padding(4)
        Me.cbBreak.Name = "cbBreak"
        Me.cbBreak.Size = New System.Drawing.Size(93, 37)
        Me.cbBreak.TabIndex = 150
        Me.cbBreak.Text = "Break"
        Me.cbBreak.UseVisualStyleBackColor = True
        '
        'chbDelAnalyser
        '
        Me.chbDelAnalyser.AutoSize = True
        Me.chbDelAnalyser.Checked = True
        Me.chbDelAnalyser.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbDelAnalyser.Enabled = False
        Me.chbDelAnalyser.Location = New System.Drawing.Point(1232, 590)
        Me.chbDelAnalyser.Margin = New System.Windows.Forms.Padding(4)
        Me.chbDelAnalyser.Name = "chbDelAnalyser"
        Me.chbDelAnalyser.Size = New System.Drawing.Size(109, 21)
        Me.chbDelAnalyser.TabIndex = 149
        Me.chbDelAnalyser.Text = "Del analyser"
        Me.chbDelAnalyser.UseVisualStyleBackColor = True
        '
        'bbEval
        '
        Me.bbEval.Location = New System.Drawing.Point(1248, 346)
        Me.bbEval.Margin = New System.Windows.Forms.Padding(4)
        Me.bbEval.Name = "bbEval"
        Me.bbEval.Size = New System.Drawing.Size(93, 37)
        Me.bbEval.TabIndex = 145
        Me.bbEval.Text = "Eval"
        Me.bbEval.UseVisualStyleBackColor = True
        '
        'bbLesFen
        '
        Me.bbLesFen.Location = New System.Drawing.Point(1016, 513)
        Me.bbLesFen.Margin = New System.Windows.Forms.Padding(4)
        Me.bbLesFen.Name = "bbLesFen"
        Me.bbLesFen.Size = New System.Drawing.Size(112, 37)
        Me.bbLesFen.TabIndex = 146
        Me.bbLesFen.Text = "Les FEN"
        Me.bbLesFen.UseVisualStyleBackColor = True
        '
        'bbVisUlong
        '
        Me.bbVisUlong.Location = New System.Drawing.Point(1248, 278)
        Me.bbVisUlong.Margin = New System.Windows.Forms.Padding(4)
        Me.bbVisUlong.Name = "bbVisUlong"
        Me.bbVisUlong.Size = New System.Drawing.Size(93, 37)
        Me.bbVisUlong.TabIndex = 144
        Me.bbVisUlong.Text = "Ulong"
        Me.bbVisUlong.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(535, 11)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(79, 17)
        Me.Label11.TabIndex = 127
        Me.Label11.Text = "Trekkliste"
        '
        'combHistorikk
        '
        Me.combHistorikk.FormattingEnabled = True
        Me.combHistorikk.Location = New System.Drawing.Point(711, 519)
        Me.combHistorikk.Margin = New System.Windows.Forms.Padding(4)
        Me.combHistorikk.Name = "combHistorikk"
        Me.combHistorikk.Size = New System.Drawing.Size(177, 24)
        Me.combHistorikk.TabIndex = 129
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(707, 500)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(152, 17)
        Me.Label31.TabIndex = 130
        Me.Label31.Text = "Liste over tidligere spill"
        '
        'cbLagreSpill
        '
        Me.cbLagreSpill.Location = New System.Drawing.Point(897, 512)
        Me.cbLagreSpill.Margin = New System.Windows.Forms.Padding(4)
        Me.cbLagreSpill.Name = "cbLagreSpill"
        Me.cbLagreSpill.Size = New System.Drawing.Size(112, 38)
        Me.cbLagreSpill.TabIndex = 131
        Me.cbLagreSpill.Text = "Lagre spill"
        Me.cbLagreSpill.UseVisualStyleBackColor = True
        '
        'chbÅpningsBok
        '
        Me.chbÅpningsBok.AutoSize = True
        Me.chbÅpningsBok.Location = New System.Drawing.Point(831, 42)
        Me.chbÅpningsBok.Margin = New System.Windows.Forms.Padding(4)
        Me.chbÅpningsBok.Name = "chbÅpningsBok"
        Me.chbÅpningsBok.Size = New System.Drawing.Size(104, 21)
        Me.chbÅpningsBok.TabIndex = 133
        Me.chbÅpningsBok.Text = "Åpningsbok"
        Me.chbÅpningsBok.UseVisualStyleBackColor = True
        '
        'tbValgtBrikke
        '
        Me.tbValgtBrikke.Enabled = False
        Me.tbValgtBrikke.Location = New System.Drawing.Point(1284, 487)
        Me.tbValgtBrikke.Margin = New System.Windows.Forms.Padding(4)
        Me.tbValgtBrikke.Name = "tbValgtBrikke"
        Me.tbValgtBrikke.Size = New System.Drawing.Size(59, 22)
        Me.tbValgtBrikke.TabIndex = 136
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Enabled = False
        Me.Label33.Location = New System.Drawing.Point(1195, 491)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(82, 17)
        Me.Label33.TabIndex = 135
        Me.Label33.Text = "Valgt brikke"
        '
        'bbLovlig
        '
        Me.bbLovlig.Location = New System.Drawing.Point(1248, 44)
        Me.bbLovlig.Margin = New System.Windows.Forms.Padding(4)
        Me.bbLovlig.Name = "bbLovlig"
        Me.bbLovlig.Size = New System.Drawing.Size(93, 37)
        Me.bbLovlig.TabIndex = 139
        Me.bbLovlig.Text = "Lovlig"
        Me.bbLovlig.UseVisualStyleBackColor = True
        '
        'bbBerørt
        '
        Me.bbBerørt.Location = New System.Drawing.Point(1248, 76)
        Me.bbBerørt.Margin = New System.Windows.Forms.Padding(4)
        Me.bbBerørt.Name = "bbBerørt"
        Me.bbBerørt.Size = New System.Drawing.Size(93, 37)
        Me.bbBerørt.TabIndex = 140
        Me.bbBerørt.Text = "Berørt"
        Me.bbBerørt.UseVisualStyleBackColor = True
        '
        'bbFlytt
        '
        Me.bbFlytt.Location = New System.Drawing.Point(1248, 180)
        Me.bbFlytt.Margin = New System.Windows.Forms.Padding(4)
        Me.bbFlytt.Name = "bbFlytt"
        Me.bbFlytt.Size = New System.Drawing.Size(93, 37)
        Me.bbFlytt.TabIndex = 141
        Me.bbFlytt.Text = "Flytt"
        Me.bbFlytt.UseVisualStyleBackColor = True
        '
        'bbTruer
        '
        Me.bbTruer.Location = New System.Drawing.Point(1248, 111)
        Me.bbTruer.Margin = New System.Windows.Forms.Padding(4)
        Me.bbTruer.Name = "bbTruer"
        Me.bbTruer.Size = New System.Drawing.Size(93, 37)
        Me.bbTruer.TabIndex = 142
        Me.bbTruer.Text = "Truer"
        Me.bbTruer.UseVisualStyleBackColor = True
        '
        'bbUFlytt
        '
        Me.bbUFlytt.Location = New System.Drawing.Point(1248, 212)
        Me.bbUFlytt.Margin = New System.Windows.Forms.Padding(4)
        Me.bbUFlytt.Name = "bbUFlytt"
        Me.bbUFlytt.Size = New System.Drawing.Size(93, 37)
        Me.bbUFlytt.TabIndex = 143
        Me.bbUFlytt.Text = "UFlytt"
        Me.bbUFlytt.UseVisualStyleBackColor = True
        '
        'bbSlettHash
        '
        Me.bbSlettHash.Location = New System.Drawing.Point(1248, 245)
        Me.bbSlettHash.Margin = New System.Windows.Forms.Padding(4)
        Me.bbSlettHash.Name = "bbSlettHash"
        Me.bbSlettHash.Size = New System.Drawing.Size(93, 37)
        Me.bbSlettHash.TabIndex = 144
        Me.bbSlettHash.Text = "Slett hash"
        Me.bbSlettHash.UseVisualStyleBackColor = True
        '
        'chbMaskinHvit
        '
        Me.chbMaskinHvit.AutoSize = True
        Me.chbMaskinHvit.Location = New System.Drawing.Point(711, 42)
        Me.chbMaskinHvit.Margin = New System.Windows.Forms.Padding(4)
        Me.chbMaskinHvit.Name = "chbMaskinHvit"
        Me.chbMaskinHvit.Size = New System.Drawing.Size(54, 21)
        Me.chbMaskinHvit.TabIndex = 145
        Me.chbMaskinHvit.Text = "Hvit"
        Me.chbMaskinHvit.UseVisualStyleBackColor = True
        '
        'chbMaskinSort
        '
        Me.chbMaskinSort.AutoSize = True
        Me.chbMaskinSort.Checked = True
        Me.chbMaskinSort.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbMaskinSort.Location = New System.Drawing.Point(711, 63)
        Me.chbMaskinSort.Margin = New System.Windows.Forms.Padding(4)
        Me.chbMaskinSort.Name = "chbMaskinSort"
        Me.chbMaskinSort.Size = New System.Drawing.Size(56, 21)
        Me.chbMaskinSort.TabIndex = 146
        Me.chbMaskinSort.Text = "Sort"
        Me.chbMaskinSort.UseVisualStyleBackColor = True
        '
        'chbPermBrain
        '
        Me.chbPermBrain.AutoSize = True
        Me.chbPermBrain.Location = New System.Drawing.Point(960, 42)
        Me.chbPermBrain.Margin = New System.Windows.Forms.Padding(4)
        Me.chbPermBrain.Name = "chbPermBrain"
        Me.chbPermBrain.Size = New System.Drawing.Size(184, 21)
        Me.chbPermBrain.TabIndex = 147
        Me.chbPermBrain.Text = "Maskin tenker hele tiden"
        Me.chbPermBrain.UseVisualStyleBackColor = True
        '
        'cbSEE
        '
        Me.cbSEE.Location = New System.Drawing.Point(1248, 144)
        Me.cbSEE.Margin = New System.Windows.Forms.Padding(4)
        Me.cbSEE.Name = "cbSEE"
        Me.cbSEE.Size = New System.Drawing.Size(93, 37)
        Me.cbSEE.TabIndex = 148
        Me.cbSEE.Text = "SEE"
        Me.cbSEE.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(707, 21)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(125, 17)
        Me.Label12.TabIndex = 149
        Me.Label12.Text = "Maskinen spiller"
        '
        'gbMeldinger
        '
        Me.gbMeldinger.Controls.Add(Me.lMelding)
        Me.gbMeldinger.Location = New System.Drawing.Point(33, 492)
        Me.gbMeldinger.Margin = New System.Windows.Forms.Padding(4)
        Me.gbMeldinger.Name = "gbMeldinger"
        Me.gbMeldinger.Padding = New System.Windows.Forms.Padding(4)
        Me.gbMeldinger.Size = New System.Drawing.Size(477, 74)
        Me.gbMeldinger.TabIndex = 150
        Me.gbMeldinger.TabStop = False
        Me.gbMeldinger.Text = "Meldinger"
        '
        'obFastDybde
        '
        Me.obFastDybde.AutoSize = True
        Me.obFastDybde.Location = New System.Drawing.Point(21, 22)
        Me.obFastDybde.Margin = New System.Windows.Forms.Padding(4)
        Me.obFastDybde.Name = "obFastDybde"
        Me.obFastDybde.Size = New System.Drawing.Size(99, 21)
        Me.obFastDybde.TabIndex = 151
        Me.obFastDybde.Text = "Fast dybde"
        Me.obFastDybde.UseVisualStyleBackColor = True
        '
        'obTid
        '
        Me.obTid.AutoSize = True
        Me.obTid.Checked = True
        Me.obTid.Location = New System.Drawing.Point(21, 105)
        Me.obTid.Margin = New System.Windows.Forms.Padding(4)
        Me.obTid.Name = "obTid"
        Me.obTid.Size = New System.Drawing.Size(102, 21)
        Me.obTid.TabIndex = 152
        Me.obTid.TabStop = True
        Me.obTid.Text = "Spille på tid"
        Me.obTid.UseVisualStyleBackColor = True
        '
        'gbSpilleform
        '
        Me.gbSpilleform.Controls.Add(Me.obTid)
        Me.gbSpilleform.Controls.Add(Me.obFastDybde)
        Me.gbSpilleform.Controls.Add(Me.Label8)
        Me.gbSpilleform.Controls.Add(Me.Label7)
        Me.gbSpilleform.Controls.Add(Me.Label6)
        Me.gbSpilleform.Controls.Add(Me.Label5)
        Me.gbSpilleform.Controls.Add(Me.tbHTrekkTid)
        Me.gbSpilleform.Controls.Add(Me.tbHTotTid)
        Me.gbSpilleform.Controls.Add(Me.tbSTrekkTid)
        Me.gbSpilleform.Controls.Add(Me.tbSTotTid)
        Me.gbSpilleform.Controls.Add(Me.Label4)
        Me.gbSpilleform.Controls.Add(Me.tbDybden)
        Me.gbSpilleform.Location = New System.Drawing.Point(707, 116)
        Me.gbSpilleform.Margin = New System.Windows.Forms.Padding(4)
        Me.gbSpilleform.Name = "gbSpilleform"
        Me.gbSpilleform.Padding = New System.Windows.Forms.Padding(4)
        Me.gbSpilleform.Size = New System.Drawing.Size(383, 154)
        Me.gbSpilleform.TabIndex = 153
        Me.gbSpilleform.TabStop = False
        Me.gbSpilleform.Text = "Spilleform"
        '
        'tbHashSize
        '
        Me.tbHashSize.Location = New System.Drawing.Point(673, 649)
        Me.tbHashSize.Margin = New System.Windows.Forms.Padding(4)
        Me.tbHashSize.Name = "tbHashSize"
        Me.tbHashSize.Size = New System.Drawing.Size(48, 22)
        Me.tbHashSize.TabIndex = 155
        Me.tbHashSize.Text = "50"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(524, 652)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(141, 17)
        Me.Label13.TabIndex = 154
        Me.Label13.Text = "Hashsize (0-150 MB)"
        '
        'cbAlternativer
        '
        Me.cbAlternativer.Location = New System.Drawing.Point(540, 578)
        Me.cbAlternativer.Margin = New System.Windows.Forms.Padding(4)
        Me.cbAlternativer.Name = "cbAlternativer"
        Me.cbAlternativer.Size = New System.Drawing.Size(121, 43)
        Me.cbAlternativer.TabIndex = 156
        Me.cbAlternativer.Text = "Skul alternativer"
        Me.cbAlternativer.UseVisualStyleBackColor = True
        '
        'cbAlleTrekkTest
        '
        Me.cbAlleTrekkTest.Location = New System.Drawing.Point(1231, 550)
        Me.cbAlleTrekkTest.Margin = New System.Windows.Forms.Padding(4)
        Me.cbAlleTrekkTest.Name = "cbAlleTrekkTest"
        Me.cbAlleTrekkTest.Size = New System.Drawing.Size(113, 33)
        Me.cbAlleTrekkTest.TabIndex = 157
        Me.cbAlleTrekkTest.Text = "Alle trekk test"
        Me.cbAlleTrekkTest.UseVisualStyleBackColor = True
        '
        'tbRandom
        '
        Me.tbRandom.Location = New System.Drawing.Point(1079, 66)
        Me.tbRandom.Margin = New System.Windows.Forms.Padding(4)
        Me.tbRandom.Name = "tbRandom"
        Me.tbRandom.Size = New System.Drawing.Size(48, 22)
        Me.tbRandom.TabIndex = 165
        Me.tbRandom.Text = "0"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(960, 70)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(112, 17)
        Me.Label22.TabIndex = 164
        Me.Label22.Text = "Random (0-500)"
        '
        'chbAvansert
        '
        Me.chbAvansert.AutoSize = True
        Me.chbAvansert.Location = New System.Drawing.Point(703, 601)
        Me.chbAvansert.Margin = New System.Windows.Forms.Padding(4)
        Me.chbAvansert.Name = "chbAvansert"
        Me.chbAvansert.Size = New System.Drawing.Size(86, 21)
        Me.chbAvansert.TabIndex = 166
        Me.chbAvansert.Text = "Avansert"
        Me.chbAvansert.UseVisualStyleBackColor = True
        '
        'cbPGNTest
        '
        Me.cbPGNTest.Location = New System.Drawing.Point(1248, 309)
        Me.cbPGNTest.Margin = New System.Windows.Forms.Padding(4)
        Me.cbPGNTest.Name = "cbPGNTest"
        Me.cbPGNTest.Size = New System.Drawing.Size(93, 37)
        Me.cbPGNTest.TabIndex = 167
        Me.cbPGNTest.Text = "PGNTest"
        Me.cbPGNTest.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(1244, 21)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(62, 17)
        Me.Label23.TabIndex = 168
        Me.Label23.Text = "Testing"
        '
        'tbOppgFilNavn
        '
        Me.tbOppgFilNavn.Location = New System.Drawing.Point(756, 668)
        Me.tbOppgFilNavn.Margin = New System.Windows.Forms.Padding(4)
        Me.tbOppgFilNavn.Name = "tbOppgFilNavn"
        Me.tbOppgFilNavn.Size = New System.Drawing.Size(433, 22)
        Me.tbOppgFilNavn.TabIndex = 169
        Me.tbOppgFilNavn.Text = "WAC.EPD"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(752, 649)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(156, 17)
        Me.Label24.TabIndex = 170
        Me.Label24.Text = "Filnavn på oppgaver"
        '
        'tbOppgRiktige
        '
        Me.tbOppgRiktige.Location = New System.Drawing.Point(856, 757)
        Me.tbOppgRiktige.Margin = New System.Windows.Forms.Padding(4)
        Me.tbOppgRiktige.Name = "tbOppgRiktige"
        Me.tbOppgRiktige.Size = New System.Drawing.Size(59, 22)
        Me.tbOppgRiktige.TabIndex = 173
        '
        'tbOppgAnt
        '
        Me.tbOppgAnt.Location = New System.Drawing.Point(856, 705)
        Me.tbOppgAnt.Margin = New System.Windows.Forms.Padding(4)
        Me.tbOppgAnt.Name = "tbOppgAnt"
        Me.tbOppgAnt.Size = New System.Drawing.Size(59, 22)
        Me.tbOppgAnt.TabIndex = 172
        '
        'tbOppgLøst
        '
        Me.tbOppgLøst.Location = New System.Drawing.Point(856, 730)
        Me.tbOppgLøst.Margin = New System.Windows.Forms.Padding(4)
        Me.tbOppgLøst.Name = "tbOppgLøst"
        Me.tbOppgLøst.Size = New System.Drawing.Size(59, 22)
        Me.tbOppgLøst.TabIndex = 171
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(753, 766)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(71, 17)
        Me.Label25.TabIndex = 176
        Me.Label25.Text = "Ant riktige"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(753, 709)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(93, 17)
        Me.Label26.TabIndex = 175
        Me.Label26.Text = "Ant oppgaver"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(753, 738)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(55, 17)
        Me.Label27.TabIndex = 174
        Me.Label27.Text = "Ant løst"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(753, 793)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(86, 17)
        Me.Label34.TabIndex = 178
        Me.Label34.Text = "Andel riktige"
        '
        'tbOppgAndel
        '
        Me.tbOppgAndel.Location = New System.Drawing.Point(856, 784)
        Me.tbOppgAndel.Margin = New System.Windows.Forms.Padding(4)
        Me.tbOppgAndel.Name = "tbOppgAndel"
        Me.tbOppgAndel.Size = New System.Drawing.Size(59, 22)
        Me.tbOppgAndel.TabIndex = 177
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbEPDEval)
        Me.GroupBox1.Controls.Add(Me.cbOppgStart3)
        Me.GroupBox1.Controls.Add(Me.tbOppgTid)
        Me.GroupBox1.Controls.Add(Me.tbOppgDybde)
        Me.GroupBox1.Controls.Add(Me.obOppgFil)
        Me.GroupBox1.Controls.Add(Me.obOppgDybde)
        Me.GroupBox1.Controls.Add(Me.obOppgTid)
        Me.GroupBox1.Controls.Add(Me.cbOppgStart)
        Me.GroupBox1.Location = New System.Drawing.Point(933, 700)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(257, 110)
        Me.GroupBox1.TabIndex = 179
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Løsningsform"
        '
        'cbEPDEval
        '
        Me.cbEPDEval.Location = New System.Drawing.Point(175, 79)
        Me.cbEPDEval.Margin = New System.Windows.Forms.Padding(4)
        Me.cbEPDEval.Name = "cbEPDEval"
        Me.cbEPDEval.Size = New System.Drawing.Size(75, 28)
        Me.cbEPDEval.TabIndex = 182
        Me.cbEPDEval.Text = "Eval"
        Me.cbEPDEval.UseVisualStyleBackColor = True
        '
        'cbOppgStart3
        '
        Me.cbOppgStart3.Location = New System.Drawing.Point(173, 48)
        Me.cbOppgStart3.Margin = New System.Windows.Forms.Padding(4)
        Me.cbOppgStart3.Name = "cbOppgStart3"
        Me.cbOppgStart3.Size = New System.Drawing.Size(75, 28)
        Me.cbOppgStart3.TabIndex = 181
        Me.cbOppgStart3.Text = "Start 3->"
        Me.cbOppgStart3.UseVisualStyleBackColor = True
        '
        'tbOppgTid
        '
        Me.tbOppgTid.Location = New System.Drawing.Point(108, 18)
        Me.tbOppgTid.Margin = New System.Windows.Forms.Padding(4)
        Me.tbOppgTid.Name = "tbOppgTid"
        Me.tbOppgTid.Size = New System.Drawing.Size(59, 22)
        Me.tbOppgTid.TabIndex = 174
        Me.tbOppgTid.Text = "1"
        '
        'tbOppgDybde
        '
        Me.tbOppgDybde.Location = New System.Drawing.Point(108, 50)
        Me.tbOppgDybde.Margin = New System.Windows.Forms.Padding(4)
        Me.tbOppgDybde.Name = "tbOppgDybde"
        Me.tbOppgDybde.Size = New System.Drawing.Size(59, 22)
        Me.tbOppgDybde.TabIndex = 173
        Me.tbOppgDybde.Text = "6"
        '
        'obOppgFil
        '
        Me.obOppgFil.AutoSize = True
        Me.obOppgFil.Location = New System.Drawing.Point(12, 79)
        Me.obOppgFil.Margin = New System.Windows.Forms.Padding(4)
        Me.obOppgFil.Name = "obOppgFil"
        Me.obOppgFil.Size = New System.Drawing.Size(64, 21)
        Me.obOppgFil.TabIndex = 2
        Me.obOppgFil.Text = "Fra fil"
        Me.obOppgFil.UseVisualStyleBackColor = True
        '
        'obOppgDybde
        '
        Me.obOppgDybde.AutoSize = True
        Me.obOppgDybde.Location = New System.Drawing.Point(12, 50)
        Me.obOppgDybde.Margin = New System.Windows.Forms.Padding(4)
        Me.obOppgDybde.Name = "obOppgDybde"
        Me.obOppgDybde.Size = New System.Drawing.Size(70, 21)
        Me.obOppgDybde.TabIndex = 1
        Me.obOppgDybde.Text = "Dybde"
        Me.obOppgDybde.UseVisualStyleBackColor = True
        '
        'obOppgTid
        '
        Me.obOppgTid.AutoSize = True
        Me.obOppgTid.Checked = True
        Me.obOppgTid.Location = New System.Drawing.Point(12, 22)
        Me.obOppgTid.Margin = New System.Windows.Forms.Padding(4)
        Me.obOppgTid.Name = "obOppgTid"
        Me.obOppgTid.Size = New System.Drawing.Size(85, 21)
        Me.obOppgTid.TabIndex = 0
        Me.obOppgTid.TabStop = True
        Me.obOppgTid.Text = "Tid (sek)"
        Me.obOppgTid.UseVisualStyleBackColor = True
        '
        'cbOppgStart
        '
        Me.cbOppgStart.Location = New System.Drawing.Point(173, 18)
        Me.cbOppgStart.Margin = New System.Windows.Forms.Padding(4)
        Me.cbOppgStart.Name = "cbOppgStart"
        Me.cbOppgStart.Size = New System.Drawing.Size(75, 28)
        Me.cbOppgStart.TabIndex = 180
        Me.cbOppgStart.Text = "Start"
        Me.cbOppgStart.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(752, 818)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(64, 17)
        Me.Label35.TabIndex = 182
        Me.Label35.Text = "Tid brukt"
        '
        'tbOppgTidBrukt
        '
        Me.tbOppgTidBrukt.Location = New System.Drawing.Point(856, 811)
        Me.tbOppgTidBrukt.Margin = New System.Windows.Forms.Padding(4)
        Me.tbOppgTidBrukt.Name = "tbOppgTidBrukt"
        Me.tbOppgTidBrukt.Size = New System.Drawing.Size(59, 22)
        Me.tbOppgTidBrukt.TabIndex = 181
        '
        'lOppgave
        '
        Me.lOppgave.AutoSize = True
        Me.lOppgave.Location = New System.Drawing.Point(1201, 714)
        Me.lOppgave.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lOppgave.Name = "lOppgave"
        Me.lOppgave.Size = New System.Drawing.Size(66, 17)
        Me.lOppgave.TabIndex = 184
        Me.lOppgave.Text = "Oppgave"
        '
        'tbOppgaveNr
        '
        Me.tbOppgaveNr.AcceptsReturn = True
        Me.tbOppgaveNr.AcceptsTab = True
        Me.tbOppgaveNr.Location = New System.Drawing.Point(1284, 705)
        Me.tbOppgaveNr.Margin = New System.Windows.Forms.Padding(4)
        Me.tbOppgaveNr.Name = "tbOppgaveNr"
        Me.tbOppgaveNr.Size = New System.Drawing.Size(59, 22)
        Me.tbOppgaveNr.TabIndex = 183
        '
        'cbLesOppgaver
        '
        Me.cbLesOppgaver.Location = New System.Drawing.Point(1195, 640)
        Me.cbLesOppgaver.Margin = New System.Windows.Forms.Padding(4)
        Me.cbLesOppgaver.Name = "cbLesOppgaver"
        Me.cbLesOppgaver.Size = New System.Drawing.Size(149, 28)
        Me.cbLesOppgaver.TabIndex = 185
        Me.cbLesOppgaver.Text = "Les oppgaver fra fil"
        Me.cbLesOppgaver.UseVisualStyleBackColor = True
        '
        'cbFasit
        '
        Me.cbFasit.Location = New System.Drawing.Point(1199, 743)
        Me.cbFasit.Margin = New System.Windows.Forms.Padding(4)
        Me.cbFasit.Name = "cbFasit"
        Me.cbFasit.Size = New System.Drawing.Size(75, 28)
        Me.cbFasit.TabIndex = 184
        Me.cbFasit.Text = "Fasit"
        Me.cbFasit.UseVisualStyleBackColor = True
        '
        'cbxTolk
        '
        Me.cbxTolk.Location = New System.Drawing.Point(1248, 412)
        Me.cbxTolk.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxTolk.Name = "cbxTolk"
        Me.cbxTolk.Size = New System.Drawing.Size(93, 37)
        Me.cbxTolk.TabIndex = 186
        Me.cbxTolk.Text = "xTolk"
        Me.cbxTolk.UseVisualStyleBackColor = True
        '
        'bbSpidd
        '
        Me.bbSpidd.Location = New System.Drawing.Point(1195, 44)
        Me.bbSpidd.Margin = New System.Windows.Forms.Padding(4)
        Me.bbSpidd.Name = "bbSpidd"
        Me.bbSpidd.Size = New System.Drawing.Size(56, 37)
        Me.bbSpidd.TabIndex = 187
        Me.bbSpidd.Text = "Spidd"
        Me.bbSpidd.UseVisualStyleBackColor = True
        '
        'ufSjakk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1360, 850)
        Me.Controls.Add(Me.bbSpidd)
        Me.Controls.Add(Me.cbxTolk)
        Me.Controls.Add(Me.cbFasit)
        Me.Controls.Add(Me.cbLesOppgaver)
        Me.Controls.Add(Me.lOppgave)
        Me.Controls.Add(Me.tbOppgaveNr)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.tbOppgTidBrukt)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.tbOppgAndel)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.tbOppgRiktige)
        Me.Controls.Add(Me.tbOppgAnt)
        Me.Controls.Add(Me.tbOppgLøst)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.tbOppgFilNavn)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.cbPGNTest)
        Me.Controls.Add(Me.chbAvansert)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.cbBreak)
        Me.Controls.Add(Me.tbAntMulti)
        Me.Controls.Add(Me.tbRandom)
        Me.Controls.Add(Me.rtbLinje)
        Me.Controls.Add(Me.chbDelAnalyser)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.bbEval)
        Me.Controls.Add(Me.cbAlleTrekkTest)
        Me.Controls.Add(Me.cbAlternativer)
        Me.Controls.Add(Me.tbHashSize)
        Me.Controls.Add(Me.chbKunVerdi)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.chbVis1Trekk)
        Me.Controls.Add(Me.gbSpilleform)
        Me.Controls.Add(Me.gbMeldinger)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.cbSEE)
        Me.Controls.Add(Me.bbLesFen)
        Me.Controls.Add(Me.chbPermBrain)
        Me.Controls.Add(Me.chbMaskinSort)
        Me.Controls.Add(Me.chbMaskinHvit)
        Me.Controls.Add(Me.bbSlettHash)
        Me.Controls.Add(Me.bbUFlytt)
        Me.Controls.Add(Me.bbTruer)
        Me.Controls.Add(Me.bbVisUlong)
        Me.Controls.Add(Me.chbVisMaskin)
        Me.Controls.Add(Me.bbFlytt)
        Me.Controls.Add(Me.bbBerørt)
        Me.Controls.Add(Me.bbLovlig)
        Me.Controls.Add(Me.tbValgtBrikke)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.chbÅpningsBok)
        Me.Controls.Add(Me.cbLagreSpill)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.combHistorikk)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.gbHint)
        Me.Controls.Add(Me.chbSnuddBrett)
        Me.Controls.Add(Me.cbFortsett)
        Me.Controls.Add(Me.cbNeste)
        Me.Controls.Add(Me.cbForrige)
        Me.Controls.Add(Me.cbSiste)
        Me.Controls.Add(Me.cbFørste)
        Me.Controls.Add(Me.lbTrekk)
        Me.Controls.Add(Me.ly1)
        Me.Controls.Add(Me.ly2)
        Me.Controls.Add(Me.ly3)
        Me.Controls.Add(Me.ly4)
        Me.Controls.Add(Me.ly5)
        Me.Controls.Add(Me.ly6)
        Me.Controls.Add(Me.ly7)
        Me.Controls.Add(Me.ly8)
        Me.Controls.Add(Me.lx8)
        Me.Controls.Add(Me.lx7)
        Me.Controls.Add(Me.lx6)
        Me.Controls.Add(Me.lx5)
        Me.Controls.Add(Me.lx4)
        Me.Controls.Add(Me.lx3)
        Me.Controls.Add(Me.lx2)
        Me.Controls.Add(Me.lx1)
        Me.Controls.Add(Me.cbStartSpill)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.tbHTidIgjen)
        Me.Controls.Add(Me.tbSTidIgjen)
        Me.Controls.Add(Me.cbFlytt)
        Me.Controls.Add(Me.tbFra)
        Me.Controls.Add(Me.tbTil)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lH8)
        Me.Controls.Add(Me.lG8)
        Me.Controls.Add(Me.lF8)
        Me.Controls.Add(Me.lE8)
        Me.Controls.Add(Me.lD8)
        Me.Controls.Add(Me.lC8)
        Me.Controls.Add(Me.lB8)
        Me.Controls.Add(Me.lA8)
        Me.Controls.Add(Me.lH7)
        Me.Controls.Add(Me.lG7)
        Me.Controls.Add(Me.lF7)
        Me.Controls.Add(Me.lE7)
        Me.Controls.Add(Me.lD7)
        Me.Controls.Add(Me.lC7)
        Me.Controls.Add(Me.lB7)
        Me.Controls.Add(Me.lA7)
        Me.Controls.Add(Me.lH6)
        Me.Controls.Add(Me.lG6)
        Me.Controls.Add(Me.lF6)
        Me.Controls.Add(Me.lE6)
        Me.Controls.Add(Me.lD6)
        Me.Controls.Add(Me.lC6)
        Me.Controls.Add(Me.lB6)
        Me.Controls.Add(Me.lA6)
        Me.Controls.Add(Me.lH5)
        Me.Controls.Add(Me.lG5)
        Me.Controls.Add(Me.lF5)
        Me.Controls.Add(Me.lE5)
        Me.Controls.Add(Me.lD5)
        Me.Controls.Add(Me.lC5)
        Me.Controls.Add(Me.lB5)
        Me.Controls.Add(Me.lA5)
        Me.Controls.Add(Me.lH4)
        Me.Controls.Add(Me.lG4)
        Me.Controls.Add(Me.lF4)
        Me.Controls.Add(Me.lE4)
        Me.Controls.Add(Me.lD4)
        Me.Controls.Add(Me.lC4)
        Me.Controls.Add(Me.lB4)
        Me.Controls.Add(Me.lA4)
        Me.Controls.Add(Me.lH3)
        Me.Controls.Add(Me.lG3)
        Me.Controls.Add(Me.lF3)
        Me.Controls.Add(Me.lE3)
        Me.Controls.Add(Me.lD3)
        Me.Controls.Add(Me.lC3)
        Me.Controls.Add(Me.lB3)
        Me.Controls.Add(Me.lA3)
        Me.Controls.Add(Me.lH2)
        Me.Controls.Add(Me.lG2)
        Me.Controls.Add(Me.lF2)
        Me.Controls.Add(Me.lE2)
        Me.Controls.Add(Me.lD2)
        Me.Controls.Add(Me.lC2)
        Me.Controls.Add(Me.lB2)
        Me.Controls.Add(Me.lA2)
        Me.Controls.Add(Me.lH1)
        Me.Controls.Add(Me.lG1)
        Me.Controls.Add(Me.lF1)
        Me.Controls.Add(Me.lE1)
        Me.Controls.Add(Me.lD1)
        Me.Controls.Add(Me.lC1)
        Me.Controls.Add(Me.lB1)
        Me.Controls.Add(Me.lA1)
        Me.Controls.Add(Me.tbTur)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ufSjakk"
        Me.Text = "Sjakk v1.1.9 - Ola Nordmann"
        Me.gbHint.ResumeLayout(False)
        Me.gbHint.PerformLayout()
        Me.gbMeldinger.ResumeLayout(False)
        Me.gbMeldinger.PerformLayout()
        Me.gbSpilleform.ResumeLayout(False)
        Me.gbSpilleform.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
