<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfiguraZebra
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
        Me.ChooseZebraComboBox = New System.Windows.Forms.ComboBox()
        Me.AddZebraButton = New System.Windows.Forms.Button()
        Me.LabelUsb = New System.Windows.Forms.Label()
        Me.TextBoxPort = New System.Windows.Forms.TextBox()
        Me.TextBoxIp = New System.Windows.Forms.TextBox()
        Me.LabelPort = New System.Windows.Forms.Label()
        Me.LabelIP = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ChooseZebraComboBox
        '
        Me.ChooseZebraComboBox.FormattingEnabled = True
        Me.ChooseZebraComboBox.Location = New System.Drawing.Point(198, 44)
        Me.ChooseZebraComboBox.Name = "ChooseZebraComboBox"
        Me.ChooseZebraComboBox.Size = New System.Drawing.Size(148, 23)
        Me.ChooseZebraComboBox.TabIndex = 6
        '
        'AddZebraButton
        '
        Me.AddZebraButton.Location = New System.Drawing.Point(198, 118)
        Me.AddZebraButton.Name = "AddZebraButton"
        Me.AddZebraButton.Size = New System.Drawing.Size(148, 23)
        Me.AddZebraButton.TabIndex = 5
        Me.AddZebraButton.Text = "Salva e chiudi"
        Me.AddZebraButton.UseVisualStyleBackColor = True
        '
        'LabelUsb
        '
        Me.LabelUsb.AutoSize = True
        Me.LabelUsb.Location = New System.Drawing.Point(49, 47)
        Me.LabelUsb.Name = "LabelUsb"
        Me.LabelUsb.Size = New System.Drawing.Size(129, 15)
        Me.LabelUsb.TabIndex = 4
        Me.LabelUsb.Text = "Scegliere zebra rilevata:"
        '
        'TextBoxPort
        '
        Me.TextBoxPort.Location = New System.Drawing.Point(185, 79)
        Me.TextBoxPort.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBoxPort.Name = "TextBoxPort"
        Me.TextBoxPort.Size = New System.Drawing.Size(172, 23)
        Me.TextBoxPort.TabIndex = 11
        '
        'TextBoxIp
        '
        Me.TextBoxIp.Location = New System.Drawing.Point(185, 44)
        Me.TextBoxIp.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBoxIp.Name = "TextBoxIp"
        Me.TextBoxIp.Size = New System.Drawing.Size(172, 23)
        Me.TextBoxIp.TabIndex = 10
        '
        'LabelPort
        '
        Me.LabelPort.AutoSize = True
        Me.LabelPort.Location = New System.Drawing.Point(103, 82)
        Me.LabelPort.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelPort.Name = "LabelPort"
        Me.LabelPort.Size = New System.Drawing.Size(41, 15)
        Me.LabelPort.TabIndex = 9
        Me.LabelPort.Text = "Porta: "
        '
        'LabelIP
        '
        Me.LabelIP.AutoSize = True
        Me.LabelIP.Location = New System.Drawing.Point(77, 48)
        Me.LabelIP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelIP.Name = "LabelIP"
        Me.LabelIP.Size = New System.Drawing.Size(67, 15)
        Me.LabelIP.TabIndex = 8
        Me.LabelIP.Text = "Indirizzo IP:"
        '
        'ConfiguraZebra
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 171)
        Me.Controls.Add(Me.TextBoxPort)
        Me.Controls.Add(Me.TextBoxIp)
        Me.Controls.Add(Me.LabelPort)
        Me.Controls.Add(Me.LabelIP)
        Me.Controls.Add(Me.ChooseZebraComboBox)
        Me.Controls.Add(Me.AddZebraButton)
        Me.Controls.Add(Me.LabelUsb)
        Me.Name = "ConfiguraZebra"
        Me.Text = "ConfiguraZebra"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ChooseZebraComboBox As ComboBox
    Friend WithEvents AddZebraButton As Button
    Friend WithEvents LabelUsb As Label
    Friend WithEvents TextBoxPort As TextBox
    Friend WithEvents TextBoxIp As TextBox
    Friend WithEvents LabelPort As Label
    Friend WithEvents LabelIP As Label
End Class
