<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfiguraDymo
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
        Me.LabelDymo = New System.Windows.Forms.Label()
        Me.AddDymoButton = New System.Windows.Forms.Button()
        Me.ChooseDymoComboBox = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'LabelDymo
        '
        Me.LabelDymo.AutoSize = True
        Me.LabelDymo.Location = New System.Drawing.Point(38, 33)
        Me.LabelDymo.Name = "LabelDymo"
        Me.LabelDymo.Size = New System.Drawing.Size(132, 15)
        Me.LabelDymo.TabIndex = 1
        Me.LabelDymo.Text = "Scegliere dymo rilevata:"
        '
        'AddDymoButton
        '
        Me.AddDymoButton.Location = New System.Drawing.Point(187, 71)
        Me.AddDymoButton.Name = "AddDymoButton"
        Me.AddDymoButton.Size = New System.Drawing.Size(148, 23)
        Me.AddDymoButton.TabIndex = 2
        Me.AddDymoButton.Text = "Salva e chiudi"
        Me.AddDymoButton.UseVisualStyleBackColor = True
        '
        'ChooseDymoComboBox
        '
        Me.ChooseDymoComboBox.FormattingEnabled = True
        Me.ChooseDymoComboBox.Location = New System.Drawing.Point(187, 30)
        Me.ChooseDymoComboBox.Name = "ChooseDymoComboBox"
        Me.ChooseDymoComboBox.Size = New System.Drawing.Size(148, 23)
        Me.ChooseDymoComboBox.TabIndex = 3
        '
        'ConfiguraDymo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(399, 124)
        Me.Controls.Add(Me.ChooseDymoComboBox)
        Me.Controls.Add(Me.AddDymoButton)
        Me.Controls.Add(Me.LabelDymo)
        Me.Name = "ConfiguraDymo"
        Me.Text = "ConfiguraDymo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelDymo As Label
    Friend WithEvents AddDymoButton As Button
    Friend WithEvents ChooseDymoComboBox As ComboBox
End Class
