<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPrincipal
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPrincipal))
        Me.TabGeral = New System.Windows.Forms.TabControl()
        Me.tabEnvio = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtNrCxFechamentoCaixa = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnreenviaFechamento = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.dtpFechamento = New System.Windows.Forms.DateTimePicker()
        Me.Movimentação = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtNrCxMovimentacao = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnReenviaMov = New System.Windows.Forms.Button()
        Me.dtpMavimentacao = New System.Windows.Forms.DateTimePicker()
        Me.btnEnviaFechamento = New System.Windows.Forms.Button()
        Me.btnEnviaDados = New System.Windows.Forms.Button()
        Me.txtLogEnvio = New System.Windows.Forms.TextBox()
        Me.tabRecebimento = New System.Windows.Forms.TabPage()
        Me.txtResuldadoRecebePromo = New System.Windows.Forms.TextBox()
        Me.btnRecebePromo = New System.Windows.Forms.Button()
        Me.solicitacao = New System.Windows.Forms.TabPage()
        Me.txtSolicitacoes = New System.Windows.Forms.TextBox()
        Me.btnVerificaVendasPendentes = New System.Windows.Forms.Button()
        Me.btnVerificaFechamentoPedente = New System.Windows.Forms.Button()
        Me.tabaconfig = New System.Windows.Forms.TabPage()
        Me.cmbIntervalo = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.BtnCancelar = New System.Windows.Forms.Button()
        Me.btnSalvarConfiguração = New System.Windows.Forms.Button()
        Me.cmbURL = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCodEmpresa = New System.Windows.Forms.TextBox()
        Me.txtSenhaAPI = New System.Windows.Forms.TextBox()
        Me.txtCodLocal = New System.Windows.Forms.TextBox()
        Me.TimerEnviaVendas = New System.Windows.Forms.Timer(Me.components)
        Me.TimerEnviaFechamento = New System.Windows.Forms.Timer(Me.components)
        Me.TimerRecebePromo = New System.Windows.Forms.Timer(Me.components)
        Me.ntfintegracao = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TabGeral.SuspendLayout()
        Me.tabEnvio.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Movimentação.SuspendLayout()
        Me.tabRecebimento.SuspendLayout()
        Me.solicitacao.SuspendLayout()
        Me.tabaconfig.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabGeral
        '
        Me.TabGeral.Controls.Add(Me.tabEnvio)
        Me.TabGeral.Controls.Add(Me.tabRecebimento)
        Me.TabGeral.Controls.Add(Me.solicitacao)
        Me.TabGeral.Controls.Add(Me.tabaconfig)
        Me.TabGeral.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TabGeral.Location = New System.Drawing.Point(7, 7)
        Me.TabGeral.Name = "TabGeral"
        Me.TabGeral.SelectedIndex = 0
        Me.TabGeral.Size = New System.Drawing.Size(327, 354)
        Me.TabGeral.TabIndex = 14
        '
        'tabEnvio
        '
        Me.tabEnvio.Controls.Add(Me.GroupBox1)
        Me.tabEnvio.Controls.Add(Me.Movimentação)
        Me.tabEnvio.Controls.Add(Me.btnEnviaFechamento)
        Me.tabEnvio.Controls.Add(Me.btnEnviaDados)
        Me.tabEnvio.Controls.Add(Me.txtLogEnvio)
        Me.tabEnvio.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tabEnvio.Location = New System.Drawing.Point(4, 22)
        Me.tabEnvio.Name = "tabEnvio"
        Me.tabEnvio.Padding = New System.Windows.Forms.Padding(3)
        Me.tabEnvio.Size = New System.Drawing.Size(319, 328)
        Me.tabEnvio.TabIndex = 0
        Me.tabEnvio.Text = "Envio"
        Me.tabEnvio.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtNrCxFechamentoCaixa)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.btnreenviaFechamento)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.dtpFechamento)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 82)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(306, 67)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Reenviar fechamenteo de caixa"
        '
        'txtNrCxFechamentoCaixa
        '
        Me.txtNrCxFechamentoCaixa.Location = New System.Drawing.Point(238, 18)
        Me.txtNrCxFechamentoCaixa.Name = "txtNrCxFechamentoCaixa"
        Me.txtNrCxFechamentoCaixa.Size = New System.Drawing.Size(44, 20)
        Me.txtNrCxFechamentoCaixa.TabIndex = 21
        Me.txtNrCxFechamentoCaixa.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(30, 13)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Data"
        '
        'btnreenviaFechamento
        '
        Me.btnreenviaFechamento.Location = New System.Drawing.Point(57, 41)
        Me.btnreenviaFechamento.Name = "btnreenviaFechamento"
        Me.btnreenviaFechamento.Size = New System.Drawing.Size(188, 20)
        Me.btnreenviaFechamento.TabIndex = 17
        Me.btnreenviaFechamento.Text = "Reenviar Fechamento"
        Me.btnreenviaFechamento.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(154, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(73, 13)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Numero Caixa"
        '
        'dtpFechamento
        '
        Me.dtpFechamento.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechamento.Location = New System.Drawing.Point(42, 15)
        Me.dtpFechamento.Name = "dtpFechamento"
        Me.dtpFechamento.Size = New System.Drawing.Size(99, 20)
        Me.dtpFechamento.TabIndex = 16
        '
        'Movimentação
        '
        Me.Movimentação.Controls.Add(Me.Label6)
        Me.Movimentação.Controls.Add(Me.txtNrCxMovimentacao)
        Me.Movimentação.Controls.Add(Me.Label5)
        Me.Movimentação.Controls.Add(Me.btnReenviaMov)
        Me.Movimentação.Controls.Add(Me.dtpMavimentacao)
        Me.Movimentação.Location = New System.Drawing.Point(6, 9)
        Me.Movimentação.Name = "Movimentação"
        Me.Movimentação.Size = New System.Drawing.Size(306, 67)
        Me.Movimentação.TabIndex = 21
        Me.Movimentação.TabStop = False
        Me.Movimentação.Text = "Reenviar Movimentação"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 13)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Data"
        '
        'txtNrCxMovimentacao
        '
        Me.txtNrCxMovimentacao.Location = New System.Drawing.Point(238, 20)
        Me.txtNrCxMovimentacao.Name = "txtNrCxMovimentacao"
        Me.txtNrCxMovimentacao.Size = New System.Drawing.Size(44, 20)
        Me.txtNrCxMovimentacao.TabIndex = 18
        Me.txtNrCxMovimentacao.Text = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(159, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Numero Caixa"
        '
        'btnReenviaMov
        '
        Me.btnReenviaMov.Location = New System.Drawing.Point(56, 41)
        Me.btnReenviaMov.Name = "btnReenviaMov"
        Me.btnReenviaMov.Size = New System.Drawing.Size(188, 20)
        Me.btnReenviaMov.TabIndex = 15
        Me.btnReenviaMov.Text = "Reenviar Movimentação"
        Me.btnReenviaMov.UseVisualStyleBackColor = True
        '
        'dtpMavimentacao
        '
        Me.dtpMavimentacao.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMavimentacao.Location = New System.Drawing.Point(42, 16)
        Me.dtpMavimentacao.Name = "dtpMavimentacao"
        Me.dtpMavimentacao.Size = New System.Drawing.Size(99, 20)
        Me.dtpMavimentacao.TabIndex = 14
        '
        'btnEnviaFechamento
        '
        Me.btnEnviaFechamento.Image = My.Resources.Resources.up
        Me.btnEnviaFechamento.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEnviaFechamento.Location = New System.Drawing.Point(4, 202)
        Me.btnEnviaFechamento.Name = "btnEnviaFechamento"
        Me.btnEnviaFechamento.Size = New System.Drawing.Size(306, 41)
        Me.btnEnviaFechamento.TabIndex = 13
        Me.btnEnviaFechamento.Text = "Envia Fechamento"
        Me.btnEnviaFechamento.UseVisualStyleBackColor = True
        '
        'btnEnviaDados
        '
        Me.btnEnviaDados.Image = My.Resources.Resources.up
        Me.btnEnviaDados.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEnviaDados.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.btnEnviaDados.Location = New System.Drawing.Point(4, 155)
        Me.btnEnviaDados.Name = "btnEnviaDados"
        Me.btnEnviaDados.Size = New System.Drawing.Size(306, 41)
        Me.btnEnviaDados.TabIndex = 12
        Me.btnEnviaDados.Text = "Envia Movimentação"
        Me.btnEnviaDados.UseVisualStyleBackColor = True
        '
        'txtLogEnvio
        '
        Me.txtLogEnvio.Location = New System.Drawing.Point(6, 249)
        Me.txtLogEnvio.Multiline = True
        Me.txtLogEnvio.Name = "txtLogEnvio"
        Me.txtLogEnvio.ReadOnly = True
        Me.txtLogEnvio.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLogEnvio.Size = New System.Drawing.Size(304, 73)
        Me.txtLogEnvio.TabIndex = 4
        '
        'tabRecebimento
        '
        Me.tabRecebimento.Controls.Add(Me.txtResuldadoRecebePromo)
        Me.tabRecebimento.Controls.Add(Me.btnRecebePromo)
        Me.tabRecebimento.Location = New System.Drawing.Point(4, 22)
        Me.tabRecebimento.Name = "tabRecebimento"
        Me.tabRecebimento.Size = New System.Drawing.Size(319, 328)
        Me.tabRecebimento.TabIndex = 2
        Me.tabRecebimento.Text = "Recebimento"
        Me.tabRecebimento.UseVisualStyleBackColor = True
        '
        'txtResuldadoRecebePromo
        '
        Me.txtResuldadoRecebePromo.Location = New System.Drawing.Point(4, 64)
        Me.txtResuldadoRecebePromo.Multiline = True
        Me.txtResuldadoRecebePromo.Name = "txtResuldadoRecebePromo"
        Me.txtResuldadoRecebePromo.ReadOnly = True
        Me.txtResuldadoRecebePromo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResuldadoRecebePromo.Size = New System.Drawing.Size(310, 268)
        Me.txtResuldadoRecebePromo.TabIndex = 9
        '
        'btnRecebePromo
        '
        Me.btnRecebePromo.Image = My.Resources.Resources.down
        Me.btnRecebePromo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRecebePromo.Location = New System.Drawing.Point(4, 6)
        Me.btnRecebePromo.Name = "btnRecebePromo"
        Me.btnRecebePromo.Size = New System.Drawing.Size(310, 50)
        Me.btnRecebePromo.TabIndex = 8
        Me.btnRecebePromo.Text = "Recebe Promoções"
        Me.btnRecebePromo.UseVisualStyleBackColor = True
        '
        'solicitacao
        '
        Me.solicitacao.Controls.Add(Me.txtSolicitacoes)
        Me.solicitacao.Controls.Add(Me.btnVerificaVendasPendentes)
        Me.solicitacao.Controls.Add(Me.btnVerificaFechamentoPedente)
        Me.solicitacao.Location = New System.Drawing.Point(4, 22)
        Me.solicitacao.Name = "solicitacao"
        Me.solicitacao.Padding = New System.Windows.Forms.Padding(3)
        Me.solicitacao.Size = New System.Drawing.Size(319, 328)
        Me.solicitacao.TabIndex = 4
        Me.solicitacao.Text = "Solicitações de reenvio"
        Me.solicitacao.UseVisualStyleBackColor = True
        '
        'txtSolicitacoes
        '
        Me.txtSolicitacoes.Location = New System.Drawing.Point(3, 120)
        Me.txtSolicitacoes.Multiline = True
        Me.txtSolicitacoes.Name = "txtSolicitacoes"
        Me.txtSolicitacoes.ReadOnly = True
        Me.txtSolicitacoes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSolicitacoes.Size = New System.Drawing.Size(310, 202)
        Me.txtSolicitacoes.TabIndex = 10
        '
        'btnVerificaVendasPendentes
        '
        Me.btnVerificaVendasPendentes.Location = New System.Drawing.Point(3, 64)
        Me.btnVerificaVendasPendentes.Name = "btnVerificaVendasPendentes"
        Me.btnVerificaVendasPendentes.Size = New System.Drawing.Size(310, 50)
        Me.btnVerificaVendasPendentes.TabIndex = 1
        Me.btnVerificaVendasPendentes.Text = "Verifica Vendas"
        Me.btnVerificaVendasPendentes.UseVisualStyleBackColor = True
        '
        'btnVerificaFechamentoPedente
        '
        Me.btnVerificaFechamentoPedente.Location = New System.Drawing.Point(3, 8)
        Me.btnVerificaFechamentoPedente.Name = "btnVerificaFechamentoPedente"
        Me.btnVerificaFechamentoPedente.Size = New System.Drawing.Size(310, 50)
        Me.btnVerificaFechamentoPedente.TabIndex = 0
        Me.btnVerificaFechamentoPedente.Text = "Fechamentos diarios"
        Me.btnVerificaFechamentoPedente.UseVisualStyleBackColor = True
        '
        'tabaconfig
        '
        Me.tabaconfig.Controls.Add(Me.cmbIntervalo)
        Me.tabaconfig.Controls.Add(Me.Label9)
        Me.tabaconfig.Controls.Add(Me.BtnCancelar)
        Me.tabaconfig.Controls.Add(Me.btnSalvarConfiguração)
        Me.tabaconfig.Controls.Add(Me.cmbURL)
        Me.tabaconfig.Controls.Add(Me.Label4)
        Me.tabaconfig.Controls.Add(Me.Label3)
        Me.tabaconfig.Controls.Add(Me.Label2)
        Me.tabaconfig.Controls.Add(Me.Label1)
        Me.tabaconfig.Controls.Add(Me.txtCodEmpresa)
        Me.tabaconfig.Controls.Add(Me.txtSenhaAPI)
        Me.tabaconfig.Controls.Add(Me.txtCodLocal)
        Me.tabaconfig.Location = New System.Drawing.Point(4, 22)
        Me.tabaconfig.Name = "tabaconfig"
        Me.tabaconfig.Padding = New System.Windows.Forms.Padding(3)
        Me.tabaconfig.Size = New System.Drawing.Size(319, 328)
        Me.tabaconfig.TabIndex = 3
        Me.tabaconfig.Text = "Configurações"
        Me.tabaconfig.UseVisualStyleBackColor = True
        '
        'cmbIntervalo
        '
        Me.cmbIntervalo.FormattingEnabled = True
        Me.cmbIntervalo.Location = New System.Drawing.Point(105, 141)
        Me.cmbIntervalo.Name = "cmbIntervalo"
        Me.cmbIntervalo.Size = New System.Drawing.Size(205, 21)
        Me.cmbIntervalo.TabIndex = 13
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 150)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(92, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Intervalo de envio"
        '
        'BtnCancelar
        '
        Me.BtnCancelar.Image = My.Resources.Resources.remove
        Me.BtnCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCancelar.Location = New System.Drawing.Point(165, 266)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(145, 50)
        Me.BtnCancelar.TabIndex = 11
        Me.BtnCancelar.Text = "Cancelar"
        Me.BtnCancelar.UseVisualStyleBackColor = True
        '
        'btnSalvarConfiguração
        '
        Me.btnSalvarConfiguração.Image = My.Resources.Resources.accept
        Me.btnSalvarConfiguração.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSalvarConfiguração.Location = New System.Drawing.Point(6, 266)
        Me.btnSalvarConfiguração.Name = "btnSalvarConfiguração"
        Me.btnSalvarConfiguração.Size = New System.Drawing.Size(145, 50)
        Me.btnSalvarConfiguração.TabIndex = 10
        Me.btnSalvarConfiguração.Text = "Salvar "
        Me.btnSalvarConfiguração.UseVisualStyleBackColor = True
        '
        'cmbURL
        '
        Me.cmbURL.FormattingEnabled = True
        Me.cmbURL.Location = New System.Drawing.Point(86, 20)
        Me.cmbURL.Name = "cmbURL"
        Me.cmbURL.Size = New System.Drawing.Size(227, 21)
        Me.cmbURL.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Senha  API"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Codigo Local"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Codigo Empresa"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Servidor(URL)"
        '
        'txtCodEmpresa
        '
        Me.txtCodEmpresa.Location = New System.Drawing.Point(96, 51)
        Me.txtCodEmpresa.Name = "txtCodEmpresa"
        Me.txtCodEmpresa.Size = New System.Drawing.Size(100, 20)
        Me.txtCodEmpresa.TabIndex = 3
        '
        'txtSenhaAPI
        '
        Me.txtSenhaAPI.Location = New System.Drawing.Point(96, 113)
        Me.txtSenhaAPI.Name = "txtSenhaAPI"
        Me.txtSenhaAPI.Size = New System.Drawing.Size(100, 20)
        Me.txtSenhaAPI.TabIndex = 2
        '
        'txtCodLocal
        '
        Me.txtCodLocal.Location = New System.Drawing.Point(96, 82)
        Me.txtCodLocal.Name = "txtCodLocal"
        Me.txtCodLocal.Size = New System.Drawing.Size(100, 20)
        Me.txtCodLocal.TabIndex = 1
        '
        'TimerEnviaVendas
        '
        Me.TimerEnviaVendas.Enabled = True
        Me.TimerEnviaVendas.Interval = 60000
        '
        'TimerEnviaFechamento
        '
        Me.TimerEnviaFechamento.Enabled = True
        Me.TimerEnviaFechamento.Interval = 3600000
        '
        'TimerRecebePromo
        '
        Me.TimerRecebePromo.Enabled = True
        Me.TimerRecebePromo.Interval = 365000
        '
        'ntfintegracao
        '
        Me.ntfintegracao.Icon = CType(resources.GetObject("ntfintegracao.Icon"), System.Drawing.Icon)
        Me.ntfintegracao.Text = "Integração Scanntech"
        Me.ntfintegracao.Visible = True
        '
        'FrmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(334, 370)
        Me.Controls.Add(Me.TabGeral)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmPrincipal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Clube de promoções 1.7"
        Me.TopMost = True
        Me.TabGeral.ResumeLayout(False)
        Me.tabEnvio.ResumeLayout(False)
        Me.tabEnvio.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Movimentação.ResumeLayout(False)
        Me.Movimentação.PerformLayout()
        Me.tabRecebimento.ResumeLayout(False)
        Me.tabRecebimento.PerformLayout()
        Me.solicitacao.ResumeLayout(False)
        Me.solicitacao.PerformLayout()
        Me.tabaconfig.ResumeLayout(False)
        Me.tabaconfig.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabGeral As System.Windows.Forms.TabControl
    Friend WithEvents tabEnvio As System.Windows.Forms.TabPage
    Friend WithEvents btnEnviaDados As System.Windows.Forms.Button
    Friend WithEvents txtLogEnvio As System.Windows.Forms.TextBox
    Friend WithEvents tabRecebimento As System.Windows.Forms.TabPage
    Friend WithEvents txtResuldadoRecebePromo As System.Windows.Forms.TextBox
    Friend WithEvents btnRecebePromo As System.Windows.Forms.Button
    Friend WithEvents tabaconfig As System.Windows.Forms.TabPage
    Friend WithEvents btnEnviaFechamento As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCodEmpresa As System.Windows.Forms.TextBox
    Friend WithEvents txtSenhaAPI As System.Windows.Forms.TextBox
    Friend WithEvents txtCodLocal As System.Windows.Forms.TextBox
    Friend WithEvents btnSalvarConfiguração As System.Windows.Forms.Button
    Friend WithEvents cmbURL As System.Windows.Forms.ComboBox
    Friend WithEvents BtnCancelar As System.Windows.Forms.Button
    Friend WithEvents dtpMavimentacao As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnreenviaFechamento As System.Windows.Forms.Button
    Friend WithEvents dtpFechamento As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnReenviaMov As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtNrCxFechamentoCaixa As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Movimentação As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtNrCxMovimentacao As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents solicitacao As System.Windows.Forms.TabPage
    Friend WithEvents txtSolicitacoes As System.Windows.Forms.TextBox
    Friend WithEvents btnVerificaVendasPendentes As System.Windows.Forms.Button
    Friend WithEvents btnVerificaFechamentoPedente As System.Windows.Forms.Button
    Friend WithEvents cmbIntervalo As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TimerEnviaVendas As System.Windows.Forms.Timer
    Friend WithEvents TimerEnviaFechamento As System.Windows.Forms.Timer
    Friend WithEvents TimerRecebePromo As System.Windows.Forms.Timer
    Friend WithEvents ntfintegracao As System.Windows.Forms.NotifyIcon
End Class
