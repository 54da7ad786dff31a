Partial Class MainPageClient
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.   
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainPageClient))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.GeneraleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DiagnosticaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EsciToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImpostazioniCassaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.apriToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EsciToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.labelTipoTitolo = New System.Windows.Forms.Label()
        Me.LabelTipoFiscale = New System.Windows.Forms.Label()
        Me.LabelTipoTermica = New System.Windows.Forms.Label()
        Me.LabelTipoDymo = New System.Windows.Forms.Label()
        Me.LabelProtocolloDymo = New System.Windows.Forms.Label()
        Me.LabelProtocolloTermica = New System.Windows.Forms.Label()
        Me.LabelProtocolloFiscale = New System.Windows.Forms.Label()
        Me.LabelProtocolloTitolo = New System.Windows.Forms.Label()
        Me.LabelNomeDymo = New System.Windows.Forms.Label()
        Me.LabelNomeTermica = New System.Windows.Forms.Label()
        Me.LabelNomeCassa = New System.Windows.Forms.Label()
        Me.LabelNomeTitolo = New System.Windows.Forms.Label()
        Me.DeleteCassaButton = New System.Windows.Forms.Button()
        Me.ConfigCassaButton = New System.Windows.Forms.Button()
        Me.AddCassaButton = New System.Windows.Forms.Button()
        Me.AddTermicaButton = New System.Windows.Forms.Button()
        Me.ConfigTermicaButton = New System.Windows.Forms.Button()
        Me.DeleteTermicaButton = New System.Windows.Forms.Button()
        Me.AddDymoButton = New System.Windows.Forms.Button()
        Me.ConfigDymoButton = New System.Windows.Forms.Button()
        Me.DeleteDymoButton = New System.Windows.Forms.Button()
        Me.TimerTermica = New System.Windows.Forms.Timer(Me.components)
        Me.TimerCassa = New System.Windows.Forms.Timer(Me.components)
        Me.TimerDymo = New System.Windows.Forms.Timer(Me.components)
        Me.TimerInterfaccia = New System.Windows.Forms.Timer(Me.components)
        Me.LabelTipoPos = New System.Windows.Forms.Label()
        Me.AddPosButton = New System.Windows.Forms.Button()
        Me.ConfigPosButton = New System.Windows.Forms.Button()
        Me.DeletePosButton = New System.Windows.Forms.Button()
        Me.LabelProtocolloPos = New System.Windows.Forms.Label()
        Me.LabelNomePos = New System.Windows.Forms.Label()
        Me.TimerPos = New System.Windows.Forms.Timer(Me.components)
        Me.LabelTipoStampanteLdv = New System.Windows.Forms.Label()
        Me.LabelProtocolloZebra = New System.Windows.Forms.Label()
        Me.AddZebraButton = New System.Windows.Forms.Button()
        Me.ConfigZebraButton = New System.Windows.Forms.Button()
        Me.DeleteZebraButton = New System.Windows.Forms.Button()
        Me.TimerZebra = New System.Windows.Forms.Timer(Me.components)
        Me.LabelNomeZebra = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GeneraleToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(794, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'GeneraleToolStripMenuItem
        '
        Me.GeneraleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InfoToolStripMenuItem, Me.DiagnosticaToolStripMenuItem, Me.EsciToolStripMenuItem})
        Me.GeneraleToolStripMenuItem.Name = "GeneraleToolStripMenuItem"
        Me.GeneraleToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.GeneraleToolStripMenuItem.Text = "Generale"
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        Me.InfoToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.InfoToolStripMenuItem.Text = "Info"
        '
        'DiagnosticaToolStripMenuItem
        '
        Me.DiagnosticaToolStripMenuItem.Name = "DiagnosticaToolStripMenuItem"
        Me.DiagnosticaToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.DiagnosticaToolStripMenuItem.Text = "Diagnostica"
        '
        'EsciToolStripMenuItem
        '
        Me.EsciToolStripMenuItem.Name = "EsciToolStripMenuItem"
        Me.EsciToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.EsciToolStripMenuItem.Text = "Esci"
        '
        'ImpostazioniCassaToolStripMenuItem
        '
        Me.ImpostazioniCassaToolStripMenuItem.Name = "ImpostazioniCassaToolStripMenuItem"
        Me.ImpostazioniCassaToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.ImpostazioniCassaToolStripMenuItem.Text = "Impostazioni Cassa"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "welneVel"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.apriToolStripMenuItem1, Me.EsciToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(97, 48)
        '
        'apriToolStripMenuItem1
        '
        Me.apriToolStripMenuItem1.Name = "apriToolStripMenuItem1"
        Me.apriToolStripMenuItem1.Size = New System.Drawing.Size(96, 22)
        Me.apriToolStripMenuItem1.Text = "Apri"
        '
        'EsciToolStripMenuItem1
        '
        Me.EsciToolStripMenuItem1.Name = "EsciToolStripMenuItem1"
        Me.EsciToolStripMenuItem1.Size = New System.Drawing.Size(96, 22)
        Me.EsciToolStripMenuItem1.Text = "Esci"
        '
        'labelTipoTitolo
        '
        Me.labelTipoTitolo.AutoSize = True
        Me.labelTipoTitolo.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.labelTipoTitolo.Location = New System.Drawing.Point(65, 46)
        Me.labelTipoTitolo.Name = "labelTipoTitolo"
        Me.labelTipoTitolo.Size = New System.Drawing.Size(41, 19)
        Me.labelTipoTitolo.TabIndex = 1
        Me.labelTipoTitolo.Text = "TIPO"
        '
        'LabelTipoFiscale
        '
        Me.LabelTipoFiscale.AutoSize = True
        Me.LabelTipoFiscale.Location = New System.Drawing.Point(41, 105)
        Me.LabelTipoFiscale.Name = "LabelTipoFiscale"
        Me.LabelTipoFiscale.Size = New System.Drawing.Size(114, 15)
        Me.LabelTipoFiscale.TabIndex = 2
        Me.LabelTipoFiscale.Text = "Registratore di cassa"
        '
        'LabelTipoTermica
        '
        Me.LabelTipoTermica.AutoSize = True
        Me.LabelTipoTermica.Location = New System.Drawing.Point(41, 183)
        Me.LabelTipoTermica.Name = "LabelTipoTermica"
        Me.LabelTipoTermica.Size = New System.Drawing.Size(108, 15)
        Me.LabelTipoTermica.TabIndex = 3
        Me.LabelTipoTermica.Text = "Stampante Termica"
        '
        'LabelTipoDymo
        '
        Me.LabelTipoDymo.AutoSize = True
        Me.LabelTipoDymo.Location = New System.Drawing.Point(42, 263)
        Me.LabelTipoDymo.Name = "LabelTipoDymo"
        Me.LabelTipoDymo.Size = New System.Drawing.Size(113, 15)
        Me.LabelTipoDymo.TabIndex = 4
        Me.LabelTipoDymo.Text = "Stampante Etichette"
        '
        'LabelProtocolloDymo
        '
        Me.LabelProtocolloDymo.AutoSize = True
        Me.LabelProtocolloDymo.Location = New System.Drawing.Point(257, 266)
        Me.LabelProtocolloDymo.Name = "LabelProtocolloDymo"
        Me.LabelProtocolloDymo.Size = New System.Drawing.Size(42, 15)
        Me.LabelProtocolloDymo.TabIndex = 8
        Me.LabelProtocolloDymo.Text = "DYMO"
        '
        'LabelProtocolloTermica
        '
        Me.LabelProtocolloTermica.AutoSize = True
        Me.LabelProtocolloTermica.Location = New System.Drawing.Point(257, 186)
        Me.LabelProtocolloTermica.Name = "LabelProtocolloTermica"
        Me.LabelProtocolloTermica.Size = New System.Drawing.Size(52, 15)
        Me.LabelProtocolloTermica.TabIndex = 7
        Me.LabelProtocolloTermica.Text = "ESC POS"
        '
        'LabelProtocolloFiscale
        '
        Me.LabelProtocolloFiscale.AutoSize = True
        Me.LabelProtocolloFiscale.Location = New System.Drawing.Point(257, 108)
        Me.LabelProtocolloFiscale.Name = "LabelProtocolloFiscale"
        Me.LabelProtocolloFiscale.Size = New System.Drawing.Size(95, 15)
        Me.LabelProtocolloFiscale.TabIndex = 6
        Me.LabelProtocolloFiscale.Text = "[  da assegnare  ]"
        '
        'LabelProtocolloTitolo
        '
        Me.LabelProtocolloTitolo.AutoSize = True
        Me.LabelProtocolloTitolo.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.LabelProtocolloTitolo.Location = New System.Drawing.Point(201, 46)
        Me.LabelProtocolloTitolo.Name = "LabelProtocolloTitolo"
        Me.LabelProtocolloTitolo.Size = New System.Drawing.Size(194, 19)
        Me.LabelProtocolloTitolo.TabIndex = 5
        Me.LabelProtocolloTitolo.Text = "PROTOCOLLO/TECNOLOGIA"
        '
        'LabelNomeDymo
        '
        Me.LabelNomeDymo.AutoSize = True
        Me.LabelNomeDymo.Location = New System.Drawing.Point(447, 266)
        Me.LabelNomeDymo.Name = "LabelNomeDymo"
        Me.LabelNomeDymo.Size = New System.Drawing.Size(0, 15)
        Me.LabelNomeDymo.TabIndex = 12
        '
        'LabelNomeTermica
        '
        Me.LabelNomeTermica.AutoSize = True
        Me.LabelNomeTermica.Location = New System.Drawing.Point(447, 186)
        Me.LabelNomeTermica.Name = "LabelNomeTermica"
        Me.LabelNomeTermica.Size = New System.Drawing.Size(0, 15)
        Me.LabelNomeTermica.TabIndex = 11
        '
        'LabelNomeCassa
        '
        Me.LabelNomeCassa.AutoSize = True
        Me.LabelNomeCassa.Location = New System.Drawing.Point(447, 108)
        Me.LabelNomeCassa.Name = "LabelNomeCassa"
        Me.LabelNomeCassa.Size = New System.Drawing.Size(0, 15)
        Me.LabelNomeCassa.TabIndex = 10
        '
        'LabelNomeTitolo
        '
        Me.LabelNomeTitolo.AutoSize = True
        Me.LabelNomeTitolo.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.LabelNomeTitolo.Location = New System.Drawing.Point(458, 46)
        Me.LabelNomeTitolo.Name = "LabelNomeTitolo"
        Me.LabelNomeTitolo.Size = New System.Drawing.Size(51, 19)
        Me.LabelNomeTitolo.TabIndex = 9
        Me.LabelNomeTitolo.Text = "NOME"
        '
        'DeleteCassaButton
        '
        Me.DeleteCassaButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.DeleteCassaButton.Image = My.Resources.Resources.trash
        Me.DeleteCassaButton.Location = New System.Drawing.Point(733, 96)
        Me.DeleteCassaButton.Name = "DeleteCassaButton"
        Me.DeleteCassaButton.Size = New System.Drawing.Size(36, 34)
        Me.DeleteCassaButton.TabIndex = 13
        Me.DeleteCassaButton.UseVisualStyleBackColor = True
        '
        'ConfigCassaButton
        '
        Me.ConfigCassaButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.ConfigCassaButton.Image = My.Resources.Resources.settings
        Me.ConfigCassaButton.Location = New System.Drawing.Point(658, 96)
        Me.ConfigCassaButton.Name = "ConfigCassaButton"
        Me.ConfigCassaButton.Size = New System.Drawing.Size(36, 34)
        Me.ConfigCassaButton.TabIndex = 16
        Me.ConfigCassaButton.UseVisualStyleBackColor = True
        '
        'AddCassaButton
        '
        Me.AddCassaButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.AddCassaButton.Image = My.Resources.Resources.plus
        Me.AddCassaButton.Location = New System.Drawing.Point(586, 96)
        Me.AddCassaButton.Name = "AddCassaButton"
        Me.AddCassaButton.Size = New System.Drawing.Size(36, 34)
        Me.AddCassaButton.TabIndex = 19
        Me.AddCassaButton.UseVisualStyleBackColor = True
        '
        'AddTermicaButton
        '
        Me.AddTermicaButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.AddTermicaButton.Image = My.Resources.Resources.plus
        Me.AddTermicaButton.Location = New System.Drawing.Point(586, 171)
        Me.AddTermicaButton.Name = "AddTermicaButton"
        Me.AddTermicaButton.Size = New System.Drawing.Size(36, 34)
        Me.AddTermicaButton.TabIndex = 22
        Me.AddTermicaButton.UseVisualStyleBackColor = True
        '
        'ConfigTermicaButton
        '
        Me.ConfigTermicaButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.ConfigTermicaButton.Image = My.Resources.Resources.settings
        Me.ConfigTermicaButton.Location = New System.Drawing.Point(658, 171)
        Me.ConfigTermicaButton.Name = "ConfigTermicaButton"
        Me.ConfigTermicaButton.Size = New System.Drawing.Size(36, 34)
        Me.ConfigTermicaButton.TabIndex = 21
        Me.ConfigTermicaButton.UseVisualStyleBackColor = True
        '
        'DeleteTermicaButton
        '
        Me.DeleteTermicaButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.DeleteTermicaButton.Image = My.Resources.Resources.trash
        Me.DeleteTermicaButton.Location = New System.Drawing.Point(733, 171)
        Me.DeleteTermicaButton.Name = "DeleteTermicaButton"
        Me.DeleteTermicaButton.Size = New System.Drawing.Size(36, 34)
        Me.DeleteTermicaButton.TabIndex = 20
        Me.DeleteTermicaButton.UseVisualStyleBackColor = True
        '
        'AddDymoButton
        '
        Me.AddDymoButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.AddDymoButton.Image = My.Resources.Resources.plus
        Me.AddDymoButton.Location = New System.Drawing.Point(586, 251)
        Me.AddDymoButton.Name = "AddDymoButton"
        Me.AddDymoButton.Size = New System.Drawing.Size(36, 34)
        Me.AddDymoButton.TabIndex = 25
        Me.AddDymoButton.UseVisualStyleBackColor = True
        '
        'ConfigDymoButton
        '
        Me.ConfigDymoButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.ConfigDymoButton.Image = My.Resources.Resources.settings
        Me.ConfigDymoButton.Location = New System.Drawing.Point(658, 251)
        Me.ConfigDymoButton.Name = "ConfigDymoButton"
        Me.ConfigDymoButton.Size = New System.Drawing.Size(36, 34)
        Me.ConfigDymoButton.TabIndex = 24
        Me.ConfigDymoButton.UseVisualStyleBackColor = True
        '
        'DeleteDymoButton
        '
        Me.DeleteDymoButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.DeleteDymoButton.Image = My.Resources.Resources.trash
        Me.DeleteDymoButton.Location = New System.Drawing.Point(733, 251)
        Me.DeleteDymoButton.Name = "DeleteDymoButton"
        Me.DeleteDymoButton.Size = New System.Drawing.Size(36, 34)
        Me.DeleteDymoButton.TabIndex = 23
        Me.DeleteDymoButton.UseVisualStyleBackColor = True
        '
        'TimerInterfaccia
        '
        Me.TimerInterfaccia.Interval = 10
        '
        'LabelTipoPos
        '
        Me.LabelTipoPos.AutoSize = True
        Me.LabelTipoPos.Location = New System.Drawing.Point(42, 334)
        Me.LabelTipoPos.Name = "LabelTipoPos"
        Me.LabelTipoPos.Size = New System.Drawing.Size(83, 15)
        Me.LabelTipoPos.TabIndex = 26
        Me.LabelTipoPos.Text = "Terminale POS"
        '
        'AddPosButton
        '
        Me.AddPosButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.AddPosButton.Image = My.Resources.Resources.plus
        Me.AddPosButton.Location = New System.Drawing.Point(586, 322)
        Me.AddPosButton.Name = "AddPosButton"
        Me.AddPosButton.Size = New System.Drawing.Size(36, 34)
        Me.AddPosButton.TabIndex = 29
        Me.AddPosButton.UseVisualStyleBackColor = True
        '
        'ConfigPosButton
        '
        Me.ConfigPosButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.ConfigPosButton.Image = My.Resources.Resources.settings
        Me.ConfigPosButton.Location = New System.Drawing.Point(658, 322)
        Me.ConfigPosButton.Name = "ConfigPosButton"
        Me.ConfigPosButton.Size = New System.Drawing.Size(36, 34)
        Me.ConfigPosButton.TabIndex = 28
        Me.ConfigPosButton.UseVisualStyleBackColor = True
        '
        'DeletePosButton
        '
        Me.DeletePosButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.DeletePosButton.Image = My.Resources.Resources.trash
        Me.DeletePosButton.Location = New System.Drawing.Point(733, 322)
        Me.DeletePosButton.Name = "DeletePosButton"
        Me.DeletePosButton.Size = New System.Drawing.Size(36, 34)
        Me.DeletePosButton.TabIndex = 27
        Me.DeletePosButton.UseVisualStyleBackColor = True
        '
        'LabelProtocolloPos
        '
        Me.LabelProtocolloPos.AutoSize = True
        Me.LabelProtocolloPos.Location = New System.Drawing.Point(257, 334)
        Me.LabelProtocolloPos.Name = "LabelProtocolloPos"
        Me.LabelProtocolloPos.Size = New System.Drawing.Size(29, 15)
        Me.LabelProtocolloPos.TabIndex = 30
        Me.LabelProtocolloPos.Text = "POS"
        '
        'LabelNomePos
        '
        Me.LabelNomePos.AutoSize = True
        Me.LabelNomePos.Location = New System.Drawing.Point(447, 334)
        Me.LabelNomePos.Name = "LabelNomePos"
        Me.LabelNomePos.Size = New System.Drawing.Size(0, 15)
        Me.LabelNomePos.TabIndex = 31
        '
        'LabelTipoStampanteLdv
        '
        Me.LabelTipoStampanteLdv.AutoSize = True
        Me.LabelTipoStampanteLdv.Location = New System.Drawing.Point(42, 409)
        Me.LabelTipoStampanteLdv.Name = "LabelTipoStampanteLdv"
        Me.LabelTipoStampanteLdv.Size = New System.Drawing.Size(122, 15)
        Me.LabelTipoStampanteLdv.TabIndex = 32
        Me.LabelTipoStampanteLdv.Text = "Stampante LDV (beta)"
        '
        'LabelProtocolloZebra
        '
        Me.LabelProtocolloZebra.AutoSize = True
        Me.LabelProtocolloZebra.Location = New System.Drawing.Point(257, 409)
        Me.LabelProtocolloZebra.Name = "LabelProtocolloZebra"
        Me.LabelProtocolloZebra.Size = New System.Drawing.Size(42, 15)
        Me.LabelProtocolloZebra.TabIndex = 33
        Me.LabelProtocolloZebra.Text = "ZEBRA"
        '
        'AddZebraButton
        '
        Me.AddZebraButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.AddZebraButton.Image = My.Resources.Resources.plus
        Me.AddZebraButton.Location = New System.Drawing.Point(586, 397)
        Me.AddZebraButton.Name = "AddZebraButton"
        Me.AddZebraButton.Size = New System.Drawing.Size(36, 34)
        Me.AddZebraButton.TabIndex = 36
        Me.AddZebraButton.UseVisualStyleBackColor = True
        '
        'ConfigZebraButton
        '
        Me.ConfigZebraButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.ConfigZebraButton.Image = My.Resources.Resources.settings
        Me.ConfigZebraButton.Location = New System.Drawing.Point(658, 397)
        Me.ConfigZebraButton.Name = "ConfigZebraButton"
        Me.ConfigZebraButton.Size = New System.Drawing.Size(36, 34)
        Me.ConfigZebraButton.TabIndex = 35
        Me.ConfigZebraButton.UseVisualStyleBackColor = True
        '
        'DeleteZebraButton
        '
        Me.DeleteZebraButton.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.DeleteZebraButton.Image = My.Resources.Resources.trash
        Me.DeleteZebraButton.Location = New System.Drawing.Point(733, 397)
        Me.DeleteZebraButton.Name = "DeleteZebraButton"
        Me.DeleteZebraButton.Size = New System.Drawing.Size(36, 34)
        Me.DeleteZebraButton.TabIndex = 34
        Me.DeleteZebraButton.UseVisualStyleBackColor = True
        '
        'LabelNomeZebra
        '
        Me.LabelNomeZebra.AutoSize = True
        Me.LabelNomeZebra.Location = New System.Drawing.Point(447, 409)
        Me.LabelNomeZebra.Name = "LabelNomeZebra"
        Me.LabelNomeZebra.Size = New System.Drawing.Size(0, 15)
        Me.LabelNomeZebra.TabIndex = 37
        '
        'MainPageClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(794, 455)
        Me.Controls.Add(Me.LabelNomeZebra)
        Me.Controls.Add(Me.AddZebraButton)
        Me.Controls.Add(Me.ConfigZebraButton)
        Me.Controls.Add(Me.DeleteZebraButton)
        Me.Controls.Add(Me.LabelProtocolloZebra)
        Me.Controls.Add(Me.LabelTipoStampanteLdv)
        Me.Controls.Add(Me.LabelNomePos)
        Me.Controls.Add(Me.LabelProtocolloPos)
        Me.Controls.Add(Me.AddPosButton)
        Me.Controls.Add(Me.ConfigPosButton)
        Me.Controls.Add(Me.DeletePosButton)
        Me.Controls.Add(Me.LabelTipoPos)
        Me.Controls.Add(Me.AddDymoButton)
        Me.Controls.Add(Me.ConfigDymoButton)
        Me.Controls.Add(Me.DeleteDymoButton)
        Me.Controls.Add(Me.AddTermicaButton)
        Me.Controls.Add(Me.ConfigTermicaButton)
        Me.Controls.Add(Me.DeleteTermicaButton)
        Me.Controls.Add(Me.AddCassaButton)
        Me.Controls.Add(Me.ConfigCassaButton)
        Me.Controls.Add(Me.DeleteCassaButton)
        Me.Controls.Add(Me.LabelNomeDymo)
        Me.Controls.Add(Me.LabelNomeTermica)
        Me.Controls.Add(Me.LabelNomeCassa)
        Me.Controls.Add(Me.LabelNomeTitolo)
        Me.Controls.Add(Me.LabelProtocolloDymo)
        Me.Controls.Add(Me.LabelProtocolloTermica)
        Me.Controls.Add(Me.LabelProtocolloFiscale)
        Me.Controls.Add(Me.LabelProtocolloTitolo)
        Me.Controls.Add(Me.LabelTipoDymo)
        Me.Controls.Add(Me.LabelTipoTermica)
        Me.Controls.Add(Me.LabelTipoFiscale)
        Me.Controls.Add(Me.labelTipoTitolo)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MainPageClient"
        Me.Text = "WelneVel"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
