<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ConfiguraTermica
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ButtonConnect = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.label_stato = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxIp = New System.Windows.Forms.TextBox()
        Me.TextBoxPort = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'ButtonConnect
        '
        Me.ButtonConnect.Location = New System.Drawing.Point(192, 155)
        Me.ButtonConnect.Name = "ButtonConnect"
        Me.ButtonConnect.Size = New System.Drawing.Size(75, 23)
        Me.ButtonConnect.TabIndex = 0
        Me.ButtonConnect.Text = "Salva"
        Me.ButtonConnect.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(87, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Indirizzo IP:"
        '
        'label_stato
        '
        Me.label_stato.AutoSize = True
        Me.label_stato.Location = New System.Drawing.Point(457, 134)
        Me.label_stato.Name = "label_stato"
        Me.label_stato.Size = New System.Drawing.Size(0, 13)
        Me.label_stato.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(110, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Porta: "
        '
        'TextBoxIp
        '
        Me.TextBoxIp.Location = New System.Drawing.Point(180, 48)
        Me.TextBoxIp.Name = "TextBoxIp"
        Me.TextBoxIp.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxIp.TabIndex = 6
        '
        'TextBoxPort
        '
        Me.TextBoxPort.Location = New System.Drawing.Point(180, 78)
        Me.TextBoxPort.Name = "TextBoxPort"
        Me.TextBoxPort.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxPort.TabIndex = 7
        '
        'ConfiguraTermica
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 222)
        Me.Controls.Add(Me.TextBoxPort)
        Me.Controls.Add(Me.TextBoxIp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.label_stato)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ButtonConnect)
        Me.Name = "ConfiguraTermica"
        Me.Text = "ConnessioneTermica"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonConnect As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents label_stato As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBoxIp As TextBox
    Friend WithEvents TextBoxPort As TextBox
End Class
