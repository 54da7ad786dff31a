<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImpostazioniWPOS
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
        Me.btnSalva = New System.Windows.Forms.Button()
        Me.labPercorso = New System.Windows.Forms.Label()
        Me.buttCambiaPerc = New System.Windows.Forms.Button()
        Me.labTitPercorso = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.txtChiaveWpos = New System.Windows.Forms.TextBox()
        Me.labChiaveWPOS = New System.Windows.Forms.Label()
        Me.dropCom = New System.Windows.Forms.ComboBox()
        Me.labTitPortaWPOS = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnSalva
        '
        Me.btnSalva.Location = New System.Drawing.Point(19, 143)
        Me.btnSalva.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnSalva.Name = "btnSalva"
        Me.btnSalva.Size = New System.Drawing.Size(540, 27)
        Me.btnSalva.TabIndex = 29
        Me.btnSalva.Text = "Salva e Chiudi"
        Me.btnSalva.UseVisualStyleBackColor = True
        '
        'labPercorso
        '
        Me.labPercorso.AutoSize = True
        Me.labPercorso.Location = New System.Drawing.Point(254, 62)
        Me.labPercorso.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labPercorso.Name = "labPercorso"
        Me.labPercorso.Size = New System.Drawing.Size(102, 15)
        Me.labPercorso.TabIndex = 28
        Me.labPercorso.Text = "percorso scontrini"
        '
        'buttCambiaPerc
        '
        Me.buttCambiaPerc.Location = New System.Drawing.Point(160, 57)
        Me.buttCambiaPerc.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.buttCambiaPerc.Name = "buttCambiaPerc"
        Me.buttCambiaPerc.Size = New System.Drawing.Size(88, 27)
        Me.buttCambiaPerc.TabIndex = 27
        Me.buttCambiaPerc.Text = "Cambia"
        Me.buttCambiaPerc.UseVisualStyleBackColor = True
        '
        'labTitPercorso
        '
        Me.labTitPercorso.AutoSize = True
        Me.labTitPercorso.Location = New System.Drawing.Point(48, 62)
        Me.labTitPercorso.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labTitPercorso.Name = "labTitPercorso"
        Me.labTitPercorso.Size = New System.Drawing.Size(105, 15)
        Me.labTitPercorso.TabIndex = 24
        Me.labTitPercorso.Text = "percorso scontrini:"
        '
        'txtChiaveWpos
        '
        Me.txtChiaveWpos.Location = New System.Drawing.Point(160, 27)
        Me.txtChiaveWpos.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtChiaveWpos.Name = "txtChiaveWpos"
        Me.txtChiaveWpos.Size = New System.Drawing.Size(398, 23)
        Me.txtChiaveWpos.TabIndex = 31
        '
        'labChiaveWPOS
        '
        Me.labChiaveWPOS.AutoSize = True
        Me.labChiaveWPOS.Location = New System.Drawing.Point(15, 30)
        Me.labChiaveWPOS.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labChiaveWPOS.Name = "labChiaveWPOS"
        Me.labChiaveWPOS.Size = New System.Drawing.Size(129, 15)
        Me.labChiaveWPOS.TabIndex = 30
        Me.labChiaveWPOS.Text = "cod. attivazione WPOS:"
        '
        'dropCom
        '
        Me.dropCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.dropCom.FormattingEnabled = True
        Me.dropCom.Location = New System.Drawing.Point(160, 90)
        Me.dropCom.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.dropCom.Name = "dropCom"
        Me.dropCom.Size = New System.Drawing.Size(398, 23)
        Me.dropCom.TabIndex = 33
        '
        'labTitPortaWPOS
        '
        Me.labTitPortaWPOS.AutoSize = True
        Me.labTitPortaWPOS.Location = New System.Drawing.Point(48, 93)
        Me.labTitPortaWPOS.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labTitPortaWPOS.Name = "labTitPortaWPOS"
        Me.labTitPortaWPOS.Size = New System.Drawing.Size(101, 15)
        Me.labTitPortaWPOS.TabIndex = 32
        Me.labTitPortaWPOS.Text = "porta com WPOS:"
        '
        'ImpostazioniWPOS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(637, 215)
        Me.Controls.Add(Me.dropCom)
        Me.Controls.Add(Me.labTitPortaWPOS)
        Me.Controls.Add(Me.txtChiaveWpos)
        Me.Controls.Add(Me.labChiaveWPOS)
        Me.Controls.Add(Me.btnSalva)
        Me.Controls.Add(Me.labPercorso)
        Me.Controls.Add(Me.buttCambiaPerc)
        Me.Controls.Add(Me.labTitPercorso)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "ImpostazioniWPOS"
        Me.Text = "WPOS"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSalva As System.Windows.Forms.Button
    Friend WithEvents labPercorso As System.Windows.Forms.Label
    Friend WithEvents buttCambiaPerc As System.Windows.Forms.Button
    Friend WithEvents labTitPercorso As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtChiaveWpos As System.Windows.Forms.TextBox
    Friend WithEvents labChiaveWPOS As System.Windows.Forms.Label
    Friend WithEvents dropCom As ComboBox
    Friend WithEvents labTitPortaWPOS As Label
End Class
