<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImpostazioniOlivetti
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
        Me.labPercorso = New System.Windows.Forms.Label()
        Me.txtNomeFile = New System.Windows.Forms.TextBox()
        Me.labNomeFileScontrino = New System.Windows.Forms.Label()
        Me.labTitPercorso = New System.Windows.Forms.Label()
        Me.btnSalva = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.buttCambiaPerc = New System.Windows.Forms.Button()
        Me.labPercorsoRis = New System.Windows.Forms.Label()
        Me.buttCambiaPercRis = New System.Windows.Forms.Button()
        Me.txtNomeFileRis = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'labPercorso
        '
        Me.labPercorso.AutoSize = True
        Me.labPercorso.Location = New System.Drawing.Point(229, 35)
        Me.labPercorso.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labPercorso.Name = "labPercorso"
        Me.labPercorso.Size = New System.Drawing.Size(102, 15)
        Me.labPercorso.TabIndex = 16
        Me.labPercorso.Text = "percorso scontrini"
        '
        'txtNomeFile
        '
        Me.txtNomeFile.Location = New System.Drawing.Point(134, 62)
        Me.txtNomeFile.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtNomeFile.Name = "txtNomeFile"
        Me.txtNomeFile.Size = New System.Drawing.Size(398, 23)
        Me.txtNomeFile.TabIndex = 14
        '
        'labNomeFileScontrino
        '
        Me.labNomeFileScontrino.AutoSize = True
        Me.labNomeFileScontrino.Location = New System.Drawing.Point(13, 65)
        Me.labNomeFileScontrino.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labNomeFileScontrino.Name = "labNomeFileScontrino"
        Me.labNomeFileScontrino.Size = New System.Drawing.Size(91, 15)
        Me.labNomeFileScontrino.TabIndex = 13
        Me.labNomeFileScontrino.Text = "nome file input:"
        '
        'labTitPercorso
        '
        Me.labTitPercorso.AutoSize = True
        Me.labTitPercorso.Location = New System.Drawing.Point(15, 35)
        Me.labTitPercorso.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labTitPercorso.Name = "labTitPercorso"
        Me.labTitPercorso.Size = New System.Drawing.Size(106, 15)
        Me.labTitPercorso.TabIndex = 12
        Me.labTitPercorso.Text = "percorso file input:"
        '
        'btnSalva
        '
        Me.btnSalva.Location = New System.Drawing.Point(15, 185)
        Me.btnSalva.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnSalva.Name = "btnSalva"
        Me.btnSalva.Size = New System.Drawing.Size(518, 27)
        Me.btnSalva.TabIndex = 17
        Me.btnSalva.Text = "Salva e Chuidi"
        Me.btnSalva.UseVisualStyleBackColor = True
        '
        'buttCambiaPerc
        '
        Me.buttCambiaPerc.Location = New System.Drawing.Point(134, 29)
        Me.buttCambiaPerc.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.buttCambiaPerc.Name = "buttCambiaPerc"
        Me.buttCambiaPerc.Size = New System.Drawing.Size(88, 27)
        Me.buttCambiaPerc.TabIndex = 15
        Me.buttCambiaPerc.Text = "Cambia"
        Me.buttCambiaPerc.UseVisualStyleBackColor = True
        '
        'labPercorsoRis
        '
        Me.labPercorsoRis.AutoSize = True
        Me.labPercorsoRis.Location = New System.Drawing.Point(227, 110)
        Me.labPercorsoRis.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labPercorsoRis.Name = "labPercorsoRis"
        Me.labPercorsoRis.Size = New System.Drawing.Size(99, 15)
        Me.labPercorsoRis.TabIndex = 22
        Me.labPercorsoRis.Text = "percorso risultato"
        '
        'buttCambiaPercRis
        '
        Me.buttCambiaPercRis.Location = New System.Drawing.Point(133, 104)
        Me.buttCambiaPercRis.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.buttCambiaPercRis.Name = "buttCambiaPercRis"
        Me.buttCambiaPercRis.Size = New System.Drawing.Size(88, 27)
        Me.buttCambiaPercRis.TabIndex = 21
        Me.buttCambiaPercRis.Text = "Cambia"
        Me.buttCambiaPercRis.UseVisualStyleBackColor = True
        '
        'txtNomeFileRis
        '
        Me.txtNomeFileRis.Location = New System.Drawing.Point(133, 137)
        Me.txtNomeFileRis.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtNomeFileRis.Name = "txtNomeFileRis"
        Me.txtNomeFileRis.Size = New System.Drawing.Size(398, 23)
        Me.txtNomeFileRis.TabIndex = 20
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 141)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 15)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "nome file output:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 110)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(114, 15)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "percorso file output:"
        '
        'ImpostazioniOlivetti
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(547, 226)
        Me.Controls.Add(Me.labPercorsoRis)
        Me.Controls.Add(Me.buttCambiaPercRis)
        Me.Controls.Add(Me.txtNomeFileRis)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnSalva)
        Me.Controls.Add(Me.labPercorso)
        Me.Controls.Add(Me.buttCambiaPerc)
        Me.Controls.Add(Me.txtNomeFile)
        Me.Controls.Add(Me.labNomeFileScontrino)
        Me.Controls.Add(Me.labTitPercorso)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "ImpostazioniOlivetti"
        Me.Text = "Olivetti"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents labPercorso As Label
    Friend WithEvents txtNomeFile As TextBox
    Friend WithEvents labNomeFileScontrino As Label
    Friend WithEvents labTitPercorso As Label
    Friend WithEvents btnSalva As Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents buttCambiaPerc As Button
    Friend WithEvents labPercorsoRis As Label
    Friend WithEvents buttCambiaPercRis As Button
    Friend WithEvents txtNomeFileRis As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
End Class
