<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImpostazioniDymo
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        EntryKey = New TextBox()
        label_key = New Label()
        SaveButton = New Button()
        ButtonChiudi = New Button()
        LabelCaricamento = New Label()
        TimerInterfacciaDymo = New Timer(components)
        SuspendLayout()
        ' 
        ' EntryKey
        ' 
        EntryKey.Location = New Point(163, 47)
        EntryKey.Name = "EntryKey"
        EntryKey.Size = New Size(169, 23)
        EntryKey.TabIndex = 0
        EntryKey.Text = "Inserire chiave"
        EntryKey.TextAlign = HorizontalAlignment.Center
        ' 
        ' label_key
        ' 
        label_key.AutoSize = True
        label_key.Location = New Point(31, 50)
        label_key.Name = "label_key"
        label_key.Size = New Size(115, 15)
        label_key.TabIndex = 1
        label_key.Text = "Chiave Dymo dortaDor:"
        ' 
        ' SaveButton
        ' 
        SaveButton.Location = New Point(108, 125)
        SaveButton.Name = "SaveButton"
        SaveButton.Size = New Size(67, 27)
        SaveButton.TabIndex = 2
        SaveButton.Text = "Salva"
        SaveButton.UseVisualStyleBackColor = True
        ' 
        ' ButtonChiudi
        ' 
        ButtonChiudi.Location = New Point(285, 125)
        ButtonChiudi.Name = "ButtonChiudi"
        ButtonChiudi.Size = New Size(72, 27)
        ButtonChiudi.TabIndex = 4
        ButtonChiudi.Text = "Chiudi"
        ButtonChiudi.UseVisualStyleBackColor = True
        ' 
        ' LabelCaricamento
        ' 
        LabelCaricamento.AutoSize = True
        LabelCaricamento.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point)
        LabelCaricamento.Location = New Point(108, 91)
        LabelCaricamento.Name = "LabelCaricamento"
        LabelCaricamento.Size = New Size(0, 15)
        LabelCaricamento.TabIndex = 5
        ' 
        ' TimerInterfacciaDymo
        ' 
        ' 
        ' ImpostazioniDymo
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(395, 171)
        Controls.Add(LabelCaricamento)
        Controls.Add(ButtonChiudi)
        Controls.Add(SaveButton)
        Controls.Add(label_key)
        Controls.Add(EntryKey)
        Name = "ImpostazioniDymo"
        Text = "ImpostazioniDymo"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents EntryKey As TextBox
    Friend WithEvents label_key As Label
    Friend WithEvents SaveButton As Button
    Friend WithEvents ButtonChiudi As Button
    Friend WithEvents LabelCaricamento As Label
    Friend WithEvents TimerInterfacciaDymo As Timer
End Class
