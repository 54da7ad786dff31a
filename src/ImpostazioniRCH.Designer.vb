<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImpostazioniRCH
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
        btnSalva = New Button()
        labPercorso = New Label()
        buttCambiaPerc = New Button()
        txtNomeFile = New TextBox()
        labNomeFileScontrino = New Label()
        labTitPercorso = New Label()
        FolderBrowserDialog1 = New FolderBrowserDialog()
        labPercorsoRis = New Label()
        buttCambiaPercRis = New Button()
        labTitPercorsoRisultato = New Label()
        TextBoxIp = New TextBox()
        IpLabel = New Label()
        TryConnectionLabel = New Label()
        SuspendLayout()
        ' 
        ' btnSalva
        ' 
        btnSalva.Location = New Point(15, 162)
        btnSalva.Margin = New Padding(4, 3, 4, 3)
        btnSalva.Name = "btnSalva"
        btnSalva.Size = New Size(518, 27)
        btnSalva.TabIndex = 23
        btnSalva.Text = "Salva e Chiudi"
        btnSalva.UseVisualStyleBackColor = True
        ' 
        ' labPercorso
        ' 
        labPercorso.AutoSize = True
        labPercorso.Location = New Point(227, 37)
        labPercorso.Margin = New Padding(4, 0, 4, 0)
        labPercorso.Name = "labPercorso"
        labPercorso.Size = New Size(102, 15)
        labPercorso.TabIndex = 22
        labPercorso.Text = "percorso scontrini"
        ' 
        ' buttCambiaPerc
        ' 
        buttCambiaPerc.Location = New Point(133, 31)
        buttCambiaPerc.Margin = New Padding(4, 3, 4, 3)
        buttCambiaPerc.Name = "buttCambiaPerc"
        buttCambiaPerc.Size = New Size(88, 27)
        buttCambiaPerc.TabIndex = 21
        buttCambiaPerc.Text = "Cambia"
        buttCambiaPerc.UseVisualStyleBackColor = True
        ' 
        ' txtNomeFile
        ' 
        txtNomeFile.Enabled = False
        txtNomeFile.Location = New Point(133, 65)
        txtNomeFile.Margin = New Padding(4, 3, 4, 3)
        txtNomeFile.Name = "txtNomeFile"
        txtNomeFile.Size = New Size(398, 23)
        txtNomeFile.TabIndex = 20
        ' 
        ' labNomeFileScontrino
        ' 
        labNomeFileScontrino.AutoSize = True
        labNomeFileScontrino.Location = New Point(15, 68)
        labNomeFileScontrino.Margin = New Padding(4, 0, 4, 0)
        labNomeFileScontrino.Name = "labNomeFileScontrino"
        labNomeFileScontrino.Size = New Size(113, 15)
        labNomeFileScontrino.TabIndex = 19
        labNomeFileScontrino.Text = "nome file scontrino:"
        ' 
        ' labTitPercorso
        ' 
        labTitPercorso.AutoSize = True
        labTitPercorso.Location = New Point(21, 37)
        labTitPercorso.Margin = New Padding(4, 0, 4, 0)
        labTitPercorso.Name = "labTitPercorso"
        labTitPercorso.Size = New Size(105, 15)
        labTitPercorso.TabIndex = 18
        labTitPercorso.Text = "percorso scontrini:"
        ' 
        ' labPercorsoRis
        ' 
        labPercorsoRis.AutoSize = True
        labPercorsoRis.Location = New Point(231, 110)
        labPercorsoRis.Margin = New Padding(4, 0, 4, 0)
        labPercorsoRis.Name = "labPercorsoRis"
        labPercorsoRis.Size = New Size(99, 15)
        labPercorsoRis.TabIndex = 28
        labPercorsoRis.Text = "percorso risultato"
        ' 
        ' buttCambiaPercRis
        ' 
        buttCambiaPercRis.Location = New Point(136, 104)
        buttCambiaPercRis.Margin = New Padding(4, 3, 4, 3)
        buttCambiaPercRis.Name = "buttCambiaPercRis"
        buttCambiaPercRis.Size = New Size(88, 27)
        buttCambiaPercRis.TabIndex = 27
        buttCambiaPercRis.Text = "Cambia"
        buttCambiaPercRis.UseVisualStyleBackColor = True
        ' 
        ' labTitPercorsoRisultato
        ' 
        labTitPercorsoRisultato.AutoSize = True
        labTitPercorsoRisultato.Location = New Point(24, 110)
        labTitPercorsoRisultato.Margin = New Padding(4, 0, 4, 0)
        labTitPercorsoRisultato.Name = "labTitPercorsoRisultato"
        labTitPercorsoRisultato.Size = New Size(102, 15)
        labTitPercorsoRisultato.TabIndex = 24
        labTitPercorsoRisultato.Text = "percorso risultato:"
        ' 
        ' TextBoxIp
        ' 
        TextBoxIp.Location = New Point(133, 75)
        TextBoxIp.Margin = New Padding(4, 3, 4, 3)
        TextBoxIp.Name = "TextBoxIp"
        TextBoxIp.Size = New Size(399, 23)
        TextBoxIp.TabIndex = 31
        ' 
        ' IpLabel
        ' 
        IpLabel.AutoSize = True
        IpLabel.Location = New Point(46, 78)
        IpLabel.Name = "IpLabel"
        IpLabel.Size = New Size(67, 15)
        IpLabel.TabIndex = 32
        IpLabel.Text = "Indirizzo IP:"
        ' 
        ' TryConnectionLabel
        ' 
        TryConnectionLabel.AutoSize = True
        TryConnectionLabel.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point)
        TryConnectionLabel.Location = New Point(129, 110)
        TryConnectionLabel.Name = "TryConnectionLabel"
        TryConnectionLabel.Size = New Size(0, 15)
        TryConnectionLabel.TabIndex = 33
        ' 
        ' ImpostazioniRCH
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(555, 210)
        Controls.Add(TryConnectionLabel)
        Controls.Add(IpLabel)
        Controls.Add(TextBoxIp)
        Controls.Add(labPercorsoRis)
        Controls.Add(buttCambiaPercRis)
        Controls.Add(labTitPercorsoRisultato)
        Controls.Add(btnSalva)
        Controls.Add(labPercorso)
        Controls.Add(buttCambiaPerc)
        Controls.Add(txtNomeFile)
        Controls.Add(labNomeFileScontrino)
        Controls.Add(labTitPercorso)
        Margin = New Padding(4, 3, 4, 3)
        Name = "ImpostazioniRCH"
        Text = "RCH"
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
    Friend WithEvents labPercorsoRis As Label
    Friend WithEvents buttCambiaPercRis As Button
    Friend WithEvents labTitPercorsoRisultato As Label
    Friend WithEvents TextBoxIp As TextBox
    Friend WithEvents IpLabel As Label
    Friend WithEvents TryConnectionLabel As Label
End Class
