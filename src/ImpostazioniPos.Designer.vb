<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImpostazioniPOS
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LabelCaricamento = New System.Windows.Forms.Label()
        Me.ButtonChiudi = New System.Windows.Forms.Button()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.label_key = New System.Windows.Forms.Label()
        Me.EntryKey = New System.Windows.Forms.TextBox()
        Me.TimerInterfacciaPos = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'LabelCaricamento
        '
        Me.LabelCaricamento.AutoSize = True
        Me.LabelCaricamento.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.LabelCaricamento.Location = New System.Drawing.Point(149, 103)
        Me.LabelCaricamento.Name = "LabelCaricamento"
        Me.LabelCaricamento.Size = New System.Drawing.Size(0, 15)
        Me.LabelCaricamento.TabIndex = 10
        '
        'ButtonChiudi
        '
        Me.ButtonChiudi.Location = New System.Drawing.Point(326, 137)
        Me.ButtonChiudi.Name = "ButtonChiudi"
        Me.ButtonChiudi.Size = New System.Drawing.Size(72, 27)
        Me.ButtonChiudi.TabIndex = 9
        Me.ButtonChiudi.Text = "Chiudi"
        Me.ButtonChiudi.UseVisualStyleBackColor = True
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(149, 137)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(67, 27)
        Me.SaveButton.TabIndex = 8
        Me.SaveButton.Text = "Salva"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'label_key
        '
        Me.label_key.AutoSize = True
        Me.label_key.Location = New System.Drawing.Point(72, 62)
        Me.label_key.Name = "label_key"
        Me.label_key.Size = New System.Drawing.Size(105, 15)
        Me.label_key.TabIndex = 7
        Me.label_key.Text = "Chiave POS dortaDor:"
        '
        'EntryKey
        '
        Me.EntryKey.Location = New System.Drawing.Point(204, 59)
        Me.EntryKey.Name = "EntryKey"
        Me.EntryKey.Size = New System.Drawing.Size(169, 23)
        Me.EntryKey.TabIndex = 6
        Me.EntryKey.Text = "Inserire chiave"
        Me.EntryKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TimerInterfacciaPos
        '
        '
        'ImpostazioniPOS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(449, 186)
        Me.Controls.Add(Me.LabelCaricamento)
        Me.Controls.Add(Me.ButtonChiudi)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.label_key)
        Me.Controls.Add(Me.EntryKey)
        Me.Name = "ImpostazioniPOS"
        Me.Text = "ImpostazioniPOS"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelCaricamento As Label
    Friend WithEvents ButtonChiudi As Button
    Friend WithEvents SaveButton As Button
    Friend WithEvents label_key As Label
    Friend WithEvents EntryKey As TextBox
    Friend WithEvents TimerInterfacciaPos As Timer
End Class
