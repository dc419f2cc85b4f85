Imports System.Reflection

Public Class ConfiguracaoTests
    ''' <summary>
    ''' The column order here fixes the order of the "|"-joined strings compared below: address,
    ''' company, local, interval, header.
    ''' </summary>
    Const Configuracao As String = "SELECT ENDERECO_API, IDEMPRESA, IDLOCAL, INTERVALO_ENVIO, SENHA_MC FROM TBL_CDP_CONFIG"

    <Fact>
    Public Sub SalvarGravaConfiguracaoQueOProximoInicioLe()
        LimpaBanco()
        IniciaApi()
        ' Puts an address and a header in the row that differ from those expected after saving, so
        ' the later assertions show that Save overwrote both.
        Executa("UPDATE TBL_CDP_CONFIG SET ENDERECO_API='http://endereco.antigo', SENHA_MC='Basic ZXJyYWRh'")
        File.WriteAllText(Path.Combine(PastaDados, "77_88_solicitudes_movimientos.json"), "[{""caja"":3}]")
        Using formulario = AbreFormulario()
            formulario.TabGeral.SelectedTab = formulario.tabaconfig
            ' Cancel must leave the configuration tab and return to the first tab.
            formulario.BtnCancelar.PerformClick()
            Assert.Equal(0, formulario.TabGeral.SelectedIndex)
            formulario.TabGeral.SelectedTab = formulario.tabaconfig
            formulario.txtCodEmpresa.Text = "77"
            formulario.txtCodLocal.Text = "88"
            formulario.cmbIntervalo.SelectedItem = "15 Minutos"
            formulario.txtSenhaAPI.Text = "loja:segredo"
            Assert.Equal({"Configuração salva com Sucesso!"}, Clica(formulario.btnSalvarConfiguração))
            Assert.Equal(0, formulario.TabGeral.SelectedIndex)
            ' 15 Minutos gives 15 × 60 × 1000 = 900000 milliseconds on the send timer.
            Assert.Equal(900000, formulario.TimerEnviaVendas.Interval)
            formulario.TabGeral.SelectedTab = formulario.solicitacao
            Clica(formulario.btnVerificaVendasPendentes)
            Assert.Equal("[{""caja"":3}]", formulario.txtSolicitacoes.Text)
        End Using
        ' Read after the form is disposed: the row holds the header value that LimpaBanco writes,
        ' built from the text typed above.
        Assert.Equal({"http://localhost:8085|77|88|15 Minutos|Basic bG9qYTpzZWdyZWRv"}, Linhas(Configuracao))
        ' A second form reads the saved row at start, as the next run of the program would.
        Using formulario = AbreFormulario()
            Assert.Equal("77", formulario.txtCodEmpresa.Text)
            Assert.Equal("88", formulario.txtCodLocal.Text)
            Assert.Equal("15 Minutos", formulario.cmbIntervalo.SelectedItem)
            Assert.Equal(900000, formulario.TimerEnviaVendas.Interval)
            formulario.TabGeral.SelectedTab = formulario.tabaconfig
            formulario.txtCodLocal.Text = "89"
            Clica(formulario.btnSalvarConfiguração)
        End Using
        Assert.Equal({"http://localhost:8085|77|89|15 Minutos|Basic bG9qYTpzZWdyZWRv"}, Linhas(Configuracao))
    End Sub

    <Fact>
    Public Sub SalvarComCampoVazioAvisaENaoGrava()
        LimpaBanco()
        Dim antes = Linhas(Configuracao)
        Using formulario = AbreFormulario()
            formulario.TabGeral.SelectedTab = formulario.tabaconfig
            formulario.txtSenhaAPI.Text = "outra:senha"
            ' Empties one field per pass and restores it afterwards, so each click meets exactly
            ' one empty field and its own warning.
            For Each campo In {formulario.txtSenhaAPI, formulario.txtCodEmpresa, formulario.txtCodLocal}
                Dim valor = campo.Text
                campo.Text = ""
                Dim nome = If(campo Is formulario.txtSenhaAPI, "Senha API", If(campo Is formulario.txtCodEmpresa, "Codigo Empresa", "Codigo Local"))
                Assert.Equal({"O Campo " & nome & " não pode estar vazio!"}, Clica(formulario.btnSalvarConfiguração))
                campo.Text = valor
            Next
            ' A refused save keeps the user on the configuration tab.
            Assert.Same(formulario.tabaconfig, formulario.TabGeral.SelectedTab)
        End Using
        ' No refused click may write to the row.
        Assert.Equal(antes, Linhas(Configuracao))
    End Sub

    ''' <summary>
    ''' Invokes the protected OnKeyPress by reflection so the box's KeyPress handlers run as for a
    ''' typed key. Handled = True means the key was refused.
    ''' </summary>
    Function TeclaRecusada(caixa As TextBox, tecla As Char) As Boolean
        Dim evento As New KeyPressEventArgs(tecla)
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(caixa, {evento})
        Return evento.Handled
    End Function

    <Fact>
    Public Sub NumeroCaixaAceitaSoDigitosEApagar()
        LimpaBanco()
        Using formulario = AbreFormulario()
            For Each caixa In {formulario.txtNrCxMovimentacao, formulario.txtNrCxFechamentoCaixa}
                ' ChrW(8) is backspace. In ASCII '/' and ':' lie just below '0' and just above
                ' '9', so the edges of the digit range are checked along with a letter.
                Assert.Equal({False, False, False, True, True, True}, ("09" & ChrW(8) & "/:a").Select(Function(tecla) TeclaRecusada(caixa, tecla)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub DuploCliqueNoIconeMostraAJanela()
        LimpaBanco()
        Using formulario = AbreFormulario()
            formulario.WindowState = FormWindowState.Minimized
            formulario.Visible = False
            ' A click count of 2 makes this a double click with the left button on the tray icon.
            GetType(NotifyIcon).GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(formulario.ntfintegracao, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
            Assert.True(formulario.Visible)
            Assert.Equal(FormWindowState.Normal, formulario.WindowState)
        End Using
    End Sub
End Class
