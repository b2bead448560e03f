<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dNyDronning
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lDronning = New System.Windows.Forms.Label()
        Me.lSpringer = New System.Windows.Forms.Label()
        Me.lLøper = New System.Windows.Forms.Label()
        Me.lTårn = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lDronning
        '
        Me.lDronning.Image = My.Resources.Resources.HD
        Me.lDronning.Location = New System.Drawing.Point(21, 21)
        Me.lDronning.Name = "lDronning"
        Me.lDronning.Size = New System.Drawing.Size(45, 45)
        Me.lDronning.TabIndex = 1
        '
        'lSpringer
        '
        Me.lSpringer.Image = My.Resources.Resources.HS
        Me.lSpringer.Location = New System.Drawing.Point(174, 23)
        Me.lSpringer.Name = "lSpringer"
        Me.lSpringer.Size = New System.Drawing.Size(45, 45)
        Me.lSpringer.TabIndex = 2
        '
        'lLøper
        '
        Me.lLøper.Image = My.Resources.Resources.HL
        Me.lLøper.Location = New System.Drawing.Point(123, 21)
        Me.lLøper.Name = "lLøper"
        Me.lLøper.Size = New System.Drawing.Size(45, 45)
        Me.lLøper.TabIndex = 3
        '
        'lTårn
        '
        Me.lTårn.Image = My.Resources.Resources.HT
        Me.lTårn.Location = New System.Drawing.Point(72, 21)
        Me.lTårn.Name = "lTårn"
        Me.lTårn.Size = New System.Drawing.Size(45, 45)
        Me.lTårn.TabIndex = 4
        '
        'dNyDronning
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(240, 81)
        Me.Controls.Add(Me.lTårn)
        Me.Controls.Add(Me.lLøper)
        Me.Controls.Add(Me.lSpringer)
        Me.Controls.Add(Me.lDronning)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dNyDronning"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Velg brikke"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lDronning As System.Windows.Forms.Label
    Friend WithEvents lSpringer As System.Windows.Forms.Label
    Friend WithEvents lLøper As System.Windows.Forms.Label
    Friend WithEvents lTårn As System.Windows.Forms.Label

End Class
