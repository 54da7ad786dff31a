<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImpostazioniDitron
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
        btnSalva = New Button
        labPercorso = New Label
        buttCambiaPerc = New Button
        txtNomeFile = New TextBox
        labNomeFileScontrino = New Label
        labTitPercorso = New Label
        FolderBrowserDialog1 = New FolderBrowserDialog
        IpLabel = New Label
        TextBoxIp = New TextBox
        TryConnectionLabel = New Label
        labPercorsoRis = New Label
        buttCambiaPercRis = New Button
        txtNomeFileRis = New TextBox
        labTitNomeFileRis = New Label
        labTitPathRis = New Label
        SuspendLayout()
        ' 
        ' btnSalva
        ' 
        btnSalva.Location = New Point(52, 170)
        btnSalva.Margin = New Padding(4, 3, 4, 3)
        btnSalva.Name = "btnSalva"
        btnSalva.Size = New Size(518, 27)
        btnSalva.TabIndex = 28
        btnSalva.Text = "Salva e Chiudi"
        btnSalva.UseVisualStyleBackColor = True
        ' 
        ' labPercorso
        ' 
        labPercorso.AutoSize = True
        labPercorso.Location = New Point(298, 45)
        labPercorso.Margin = New Padding(4, 0, 4, 0)
        labPercorso.Name = "labPercorso"
        labPercorso.Size = New Size(102, 15)
        labPercorso.TabIndex = 27
        labPercorso.Text = "percorso scontrini"
        ' 
        ' buttCambiaPerc
        ' 
        buttCambiaPerc.Location = New Point(202, 39)
        buttCambiaPerc.Margin = New Padding(4, 3, 4, 3)
        buttCambiaPerc.Name = "buttCambiaPerc"
        buttCambiaPerc.Size = New Size(88, 27)
        buttCambiaPerc.TabIndex = 26
        buttCambiaPerc.Text = "Cambia"
        buttCambiaPerc.UseVisualStyleBackColor = True
        ' 
        ' txtNomeFile
        ' 
        txtNomeFile.Location = New Point(139, 69)
        txtNomeFile.Margin = New Padding(4, 3, 4, 3)
        txtNomeFile.Name = "txtNomeFile"
        txtNomeFile.Size = New Size(469, 23)
        txtNomeFile.TabIndex = 25
        ' 
        ' labNomeFileScontrino
        ' 
        labNomeFileScontrino.AutoSize = True
        labNomeFileScontrino.Location = New Point(21, 75)
        labNomeFileScontrino.Margin = New Padding(4, 0, 4, 0)
        labNomeFileScontrino.Name = "labNomeFileScontrino"
        labNomeFileScontrino.Size = New Size(114, 15)
        labNomeFileScontrino.TabIndex = 24
        labNomeFileScontrino.Text = "nome file comando:"
        ' 
        ' labTitPercorso
        ' 
        labTitPercorso.AutoSize = True
        labTitPercorso.Location = New Point(21, 45)
        labTitPercorso.Margin = New Padding(4, 0, 4, 0)
        labTitPercorso.Name = "labTitPercorso"
        labTitPercorso.Size = New Size(176, 15)
        labTitPercorso.TabIndex = 23
        labTitPercorso.Text = "percorso file comando Autorun:"
        ' 
        ' IpLabel
        ' 
        IpLabel.AutoSize = True
        IpLabel.Location = New Point(27, 75)
        IpLabel.Margin = New Padding(4, 0, 4, 0)
        IpLabel.Name = "IpLabel"
        IpLabel.Size = New Size(67, 15)
        IpLabel.TabIndex = 29
        IpLabel.Text = "Indirizzo IP:"
        ' 
        ' TextBoxIp
        ' 
        TextBoxIp.Location = New Point(139, 72)
        TextBoxIp.Margin = New Padding(4, 3, 4, 3)
        TextBoxIp.Name = "TextBoxIp"
        TextBoxIp.Size = New Size(468, 23)
        TextBoxIp.TabIndex = 30
        ' 
        ' TryConnectionLabel
        ' 
        TryConnectionLabel.AutoSize = True
        TryConnectionLabel.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point)
        TryConnectionLabel.Location = New Point(167, 104)
        TryConnectionLabel.Margin = New Padding(4, 0, 4, 0)
        TryConnectionLabel.Name = "TryConnectionLabel"
        TryConnectionLabel.Size = New Size(0, 15)
        TryConnectionLabel.TabIndex = 31
        ' 
        ' labPercorsoRis
        ' 
        labPercorsoRis.AutoSize = True
        labPercorsoRis.Location = New Point(301, 104)
        labPercorsoRis.Margin = New Padding(4, 0, 4, 0)
        labPercorsoRis.Name = "labPercorsoRis"
        labPercorsoRis.Size = New Size(99, 15)
        labPercorsoRis.TabIndex = 36
        labPercorsoRis.Text = "percorso risultato"
        ' 
        ' buttCambiaPercRis
        ' 
        buttCambiaPercRis.Location = New Point(202, 98)
        buttCambiaPercRis.Margin = New Padding(4, 3, 4, 3)
        buttCambiaPercRis.Name = "buttCambiaPercRis"
        buttCambiaPercRis.Size = New Size(88, 27)
        buttCambiaPercRis.TabIndex = 35
        buttCambiaPercRis.Text = "Cambia"
        buttCambiaPercRis.UseVisualStyleBackColor = True
        ' 
        ' txtNomeFileRis
        ' 
        txtNomeFileRis.Location = New Point(133, 131)
        txtNomeFileRis.Margin = New Padding(4, 3, 4, 3)
        txtNomeFileRis.Name = "txtNomeFileRis"
        txtNomeFileRis.Size = New Size(474, 23)
        txtNomeFileRis.TabIndex = 34
        ' 
        ' labTitNomeFileRis
        ' 
        labTitNomeFileRis.AutoSize = True
        labTitNomeFileRis.Location = New Point(21, 134)
        labTitNomeFileRis.Margin = New Padding(4, 0, 4, 0)
        labTitNomeFileRis.Name = "labTitNomeFileRis"
        labTitNomeFileRis.Size = New Size(91, 15)
        labTitNomeFileRis.TabIndex = 33
        labTitNomeFileRis.Text = "nome file errori:"
        ' 
        ' labTitPathRis
        ' 
        labTitPathRis.AutoSize = True
        labTitPathRis.Location = New Point(21, 104)
        labTitPathRis.Margin = New Padding(4, 0, 4, 0)
        labTitPathRis.Name = "labTitPathRis"
        labTitPathRis.Size = New Size(153, 15)
        labTitPathRis.TabIndex = 32
        labTitPathRis.Text = "percorso file errori Autorun:"
        ' 
        ' ImpostazioniDitron
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(621, 220)
        Controls.Add(labPercorsoRis)
        Controls.Add(buttCambiaPercRis)
        Controls.Add(txtNomeFileRis)
        Controls.Add(labTitNomeFileRis)
        Controls.Add(labTitPathRis)
        Controls.Add(TryConnectionLabel)
        Controls.Add(TextBoxIp)
        Controls.Add(IpLabel)
        Controls.Add(btnSalva)
        Controls.Add(labPercorso)
        Controls.Add(buttCambiaPerc)
        Controls.Add(txtNomeFile)
        Controls.Add(labNomeFileScontrino)
        Controls.Add(labTitPercorso)
        Name = "ImpostazioniDitron"
        Text = "ImpostazioniDitron"
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents btnSalva As Button
    Friend WithEvents labPercorso As Label
    Friend WithEvents buttCambiaPerc As Button
    Friend WithEvents txtNomeFile As TextBox
    Friend WithEvents labNomeFileScontrino As Label
    Friend WithEvents labTitPercorso As Label
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents IpLabel As Label
    Friend WithEvents TextBoxIp As TextBox
    Friend WithEvents TryConnectionLabel As Label
    Friend WithEvents labPercorsoRis As Label
    Friend WithEvents buttCambiaPercRis As Button
    Friend WithEvents txtNomeFileRis As TextBox
    Friend WithEvents labTitNomeFileRis As Label
    Friend WithEvents labTitPathRis As Label
End Class
