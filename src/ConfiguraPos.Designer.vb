<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfiguraPos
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
        Me.TextBoxPort = New System.Windows.Forms.TextBox()
        Me.TextBoxIp = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonConnect = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TextBoxPort
        '
        Me.TextBoxPort.Location = New System.Drawing.Point(280, 112)
        Me.TextBoxPort.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBoxPort.Name = "TextBoxPort"
        Me.TextBoxPort.Size = New System.Drawing.Size(116, 23)
        Me.TextBoxPort.TabIndex = 12
        '
        'TextBoxIp
        '
        Me.TextBoxIp.Location = New System.Drawing.Point(280, 77)
        Me.TextBoxIp.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBoxIp.Name = "TextBoxIp"
        Me.TextBoxIp.Size = New System.Drawing.Size(116, 23)
        Me.TextBoxIp.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(198, 115)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 15)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Porta: "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(172, 81)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 15)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Indirizzo IP:"
        '
        'ButtonConnect
        '
        Me.ButtonConnect.Location = New System.Drawing.Point(294, 201)
        Me.ButtonConnect.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ButtonConnect.Name = "ButtonConnect"
        Me.ButtonConnect.Size = New System.Drawing.Size(88, 27)
        Me.ButtonConnect.TabIndex = 8
        Me.ButtonConnect.Text = "Salva"
        Me.ButtonConnect.UseVisualStyleBackColor = True
        '
        'ConfiguraPos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(562, 264)
        Me.Controls.Add(Me.TextBoxPort)
        Me.Controls.Add(Me.TextBoxIp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ButtonConnect)
        Me.Name = "ConfiguraPos"
        Me.Text = "ConnessionePos"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TextBoxPort As TextBox
    Friend WithEvents TextBoxIp As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ButtonConnect As Button
End Class
