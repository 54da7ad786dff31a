<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImpostazioniCassa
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
        components = New ComponentModel.Container()
        labChiaveCassaDortador = New Label()
        EntryKey = New TextBox()
        FolderBrowserDialog1 = New FolderBrowserDialog()
        SaveButton = New Button()
        CloseButton = New Button()
        LabelCaricamento = New Label()
        TimerInterfacciaCassa = New Timer(components)
        SuspendLayout()
        ' 
        ' labChiaveCassaDortador
        ' 
        labChiaveCassaDortador.AutoSize = True
        labChiaveCassaDortador.Location = New Point(19, 41)
        labChiaveCassaDortador.Margin = New Padding(4, 0, 4, 0)
        labChiaveCassaDortador.Name = "labChiaveCassaDortador"
        labChiaveCassaDortador.Size = New Size(106, 15)
        labChiaveCassaDortador.TabIndex = 0
        labChiaveCassaDortador.Text = "chiave cassa dortaDor"
        ' 
        ' EntryKey
        ' 
        EntryKey.Location = New Point(133, 38)
        EntryKey.Margin = New Padding(4, 3, 4, 3)
        EntryKey.Name = "EntryKey"
        EntryKey.Size = New Size(243, 23)
        EntryKey.TabIndex = 1
        EntryKey.TextAlign = HorizontalAlignment.Center
        ' 
        ' SaveButton
        ' 
        SaveButton.Location = New Point(37, 127)
        SaveButton.Margin = New Padding(4, 3, 4, 3)
        SaveButton.Name = "SaveButton"
        SaveButton.Size = New Size(116, 23)
        SaveButton.TabIndex = 12
        SaveButton.Text = "Salva"
        SaveButton.UseVisualStyleBackColor = True
        ' 
        ' CloseButton
        ' 
        CloseButton.Location = New Point(294, 127)
        CloseButton.Name = "CloseButton"
        CloseButton.Size = New Size(75, 23)
        CloseButton.TabIndex = 13
        CloseButton.Text = "Chiudi"
        CloseButton.UseVisualStyleBackColor = True
        ' 
        ' LabelCaricamento
        ' 
        LabelCaricamento.AutoSize = True
        LabelCaricamento.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point)
        LabelCaricamento.Location = New Point(55, 85)
        LabelCaricamento.Name = "LabelCaricamento"
        LabelCaricamento.Size = New Size(0, 15)
        LabelCaricamento.TabIndex = 14
        ' 
        ' ImpostazioniCassa
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(402, 166)
        Controls.Add(LabelCaricamento)
        Controls.Add(CloseButton)
        Controls.Add(SaveButton)
        Controls.Add(EntryKey)
        Controls.Add(labChiaveCassaDortador)
        Margin = New Padding(4, 3, 4, 3)
        Name = "ImpostazioniCassa"
        Text = "Impostazioni Cassa"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents labChiaveCassaDortador As Label
    Friend WithEvents EntryKey As TextBox
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents SaveButton As Button
    Friend WithEvents CloseButton As Button
    Friend WithEvents LabelCaricamento As Label
    Friend WithEvents TimerInterfacciaCassa As Timer
End Class
