<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImpostazioniEpson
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
        TextBoxIp = New TextBox()
        Label2 = New Label()
        ButtonConnect = New Button()
        TryConnectionLabel = New Label()
        LabelHttps = New Label()
        CheckBoxProtocollo = New CheckBox()
        SuspendLayout()
        ' 
        ' TextBoxIp
        ' 
        TextBoxIp.Location = New Point(191, 78)
        TextBoxIp.Margin = New Padding(4, 3, 4, 3)
        TextBoxIp.Name = "TextBoxIp"
        TextBoxIp.Size = New Size(116, 23)
        TextBoxIp.TabIndex = 11
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(103, 81)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(67, 15)
        Label2.TabIndex = 9
        Label2.Text = "Indirizzo IP:"
        ' 
        ' ButtonConnect
        ' 
        ButtonConnect.Location = New Point(219, 179)
        ButtonConnect.Margin = New Padding(4, 3, 4, 3)
        ButtonConnect.Name = "ButtonConnect"
        ButtonConnect.Size = New Size(88, 27)
        ButtonConnect.TabIndex = 8
        ButtonConnect.Text = "Salva"
        ButtonConnect.UseVisualStyleBackColor = True
        ' 
        ' TryConnectionLabel
        ' 
        TryConnectionLabel.AutoSize = True
        TryConnectionLabel.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point)
        TryConnectionLabel.Location = New Point(103, 149)
        TryConnectionLabel.Name = "TryConnectionLabel"
        TryConnectionLabel.Size = New Size(0, 15)
        TryConnectionLabel.TabIndex = 12
        ' 
        ' LabelHttps
        ' 
        LabelHttps.AutoSize = True
        LabelHttps.Location = New Point(131, 123)
        LabelHttps.Name = "LabelHttps"
        LabelHttps.Size = New Size(39, 15)
        LabelHttps.TabIndex = 13
        LabelHttps.Text = "Https:"
        ' 
        ' CheckBoxProtocollo
        ' 
        CheckBoxProtocollo.AutoSize = True
        CheckBoxProtocollo.Location = New Point(191, 124)
        CheckBoxProtocollo.Name = "CheckBoxProtocollo"
        CheckBoxProtocollo.Size = New Size(15, 14)
        CheckBoxProtocollo.TabIndex = 14
        CheckBoxProtocollo.UseVisualStyleBackColor = True
        ' 
        ' ImpostazioniEpson
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(433, 239)
        Controls.Add(CheckBoxProtocollo)
        Controls.Add(LabelHttps)
        Controls.Add(TryConnectionLabel)
        Controls.Add(TextBoxIp)
        Controls.Add(Label2)
        Controls.Add(ButtonConnect)
        Name = "ImpostazioniEpson"
        Text = "ImpostazioniEpson"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents TextBoxIp As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents ButtonConnect As Button
    Friend WithEvents TryConnectionLabel As Label
    Friend WithEvents LabelHttps As Label
    Friend WithEvents CheckBoxProtocollo As CheckBox
End Class
