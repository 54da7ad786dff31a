<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Diagnostica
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
        Me.LabelAttLog = New System.Windows.Forms.Label()
        Me.CheckBoxAttLog = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelAttLog
        '
        Me.LabelAttLog.AutoSize = True
        Me.LabelAttLog.Location = New System.Drawing.Point(14, 33)
        Me.LabelAttLog.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelAttLog.Name = "LabelAttLog"
        Me.LabelAttLog.Size = New System.Drawing.Size(92, 15)
        Me.LabelAttLog.TabIndex = 0
        Me.LabelAttLog.Text = "Attivazione Log:"
        '
        'CheckBoxAttLog
        '
        Me.CheckBoxAttLog.AutoSize = True
        Me.CheckBoxAttLog.Location = New System.Drawing.Point(118, 33)
        Me.CheckBoxAttLog.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CheckBoxAttLog.Name = "CheckBoxAttLog"
        Me.CheckBoxAttLog.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxAttLog.TabIndex = 1
        Me.CheckBoxAttLog.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(342, 102)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 27)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Salva"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Diagnostica
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(530, 202)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CheckBoxAttLog)
        Me.Controls.Add(Me.LabelAttLog)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "Diagnostica"
        Me.Text = "Diagnostica"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelAttLog As Label
    Friend WithEvents CheckBoxAttLog As CheckBox
    Friend WithEvents Button1 As Button
End Class
