<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Analyse
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Analyse))
        Me.cbAvbryt = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cbAvbryt
        '
        Me.cbAvbryt.Location = New System.Drawing.Point(12, 12)
        Me.cbAvbryt.Name = "cbAvbryt"
        Me.cbAvbryt.Size = New System.Drawing.Size(93, 35)
        Me.cbAvbryt.TabIndex = 1
        Me.cbAvbryt.Text = "Avbryt"
        Me.cbAvbryt.UseVisualStyleBackColor = True
        '
        'Analyse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(117, 56)
        Me.Controls.Add(Me.cbAvbryt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Analyse"
        Me.Text = "Analyse"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbAvbryt As System.Windows.Forms.Button
End Class
