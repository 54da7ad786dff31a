<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImpostazioniTermica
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
        Me.components = New System.ComponentModel.Container()
        Me.entryKey = New System.Windows.Forms.TextBox()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.LabelCaricamento = New System.Windows.Forms.Label()
        Me.TimerInterfacciaTermica = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'entryKey
        '
        Me.entryKey.Location = New System.Drawing.Point(160, 35)
        Me.entryKey.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.entryKey.Name = "entryKey"
        Me.entryKey.Size = New System.Drawing.Size(202, 23)
        Me.entryKey.TabIndex = 0
        Me.entryKey.Text = "Inserire chiave"
        Me.entryKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(86, 104)
        Me.SaveButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(92, 23)
        Me.SaveButton.TabIndex = 1
        Me.SaveButton.Text = "Salva"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 38)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Chiave Termica dortaDor:"
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(310, 104)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = "Chiudi"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'LabelCaricamento
        '
        Me.LabelCaricamento.AutoSize = True
        Me.LabelCaricamento.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.LabelCaricamento.Location = New System.Drawing.Point(133, 71)
        Me.LabelCaricamento.Name = "LabelCaricamento"
        Me.LabelCaricamento.Size = New System.Drawing.Size(0, 15)
        Me.LabelCaricamento.TabIndex = 4
        '
        'ImpostazioniTermica
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(421, 153)
        Me.Controls.Add(Me.LabelCaricamento)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.entryKey)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "ImpostazioniTermica"
        Me.Text = "ImpostazioniTermica"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents entryKey As System.Windows.Forms.TextBox
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents LabelCaricamento As System.Windows.Forms.Label
    Friend WithEvents TimerInterfacciaTermica As System.Windows.Forms.Timer
End Class
