Public Class PromocoesTests
    <Fact>
    Public Sub RecebePromocoesGravaTabelasLogETela()
        LimpaBanco()
        IniciaApi()
        ' Promotion 999 is not in the data file, so its absence afterwards shows that the table
        ' was replaced rather than added to.
        Executa("INSERT INTO TBL_CDP_PROMOCAO (ID, TITULO) VALUES (999, 'vencida')")
        ' The old title of 101 must give way, leaving both tables identical row for row.
        Executa("INSERT INTO TBL_CDP_LISTA_PROMOCAO (ID, TITULO) VALUES (101, 'titulo antigo')")
        Using formulario = AbreFormulario()
            formulario.TabGeral.SelectedTab = formulario.tabRecebimento
            formulario.btnRecebePromo.PerformClick()
            Assert.Contains("Cafe por preco fixo", formulario.txtResuldadoRecebePromo.Text)
            Assert.True(formulario.btnRecebePromo.Enabled)
        End Using
        ' The dates read as MM/dd/yyyy because Linhas converts each value with the invariant
        ' culture.
        Assert.Equal({"101|Leve 3 pague 2 Refrigerante|LLEVA_PAGA|12/01/2026 00:00:00|12/31/2026 00:00:00|2|2|Scanntech",
                      "102|Cafe por preco fixo|PRECIO_FIJO|12/10/2026 00:00:00|01/10/2027 00:00:00|1|5|Scanntech",
                      "103|Desconto de 10% no arroz|DESCUENTO_VARIABLE|12/01/2026 00:00:00|12/20/2026 00:00:00|0|3|Scanntech"},
                     Linhas("SELECT ID, TITULO, TIPO, DT_INI, DT_FIM, LIMITE_CUPOM, NR_PROMO, AUTOR FROM TBL_CDP_PROMOCAO ORDER BY ID"))
        Assert.Equal(Linhas("SELECT * FROM TBL_CDP_PROMOCAO ORDER BY ID"), Linhas("SELECT * FROM TBL_CDP_LISTA_PROMOCAO ORDER BY ID"))
        Assert.Equal({"7891000100103|Refrigerante Cola 2L|0|0|2|N|3|101|2",
                      "7891000100110|Refrigerante Guarana 2L|0|0|2|N|3|101|2",
                      "7896005800017|Cafe Torrado 500g|12.9|0|0|N|1|102|5",
                      "7896006711112|Arroz Tipo 1 5kg|0|10|0|N|2|103|3"},
                     Linhas("SELECT CODBARRAS, NOME, PRECO, DESCONTO, PAGA, BENEFICIO, QUANTIDADE, ID_PROMOCAO, NR_PROMO FROM TBL_CDP_ITENS ORDER BY CODBARRAS"))
        ' The log name takes its month and day from Now, so the run must end on the same day it
        ' wrote the log.
        Dim log = File.ReadAllText(Path.Combine(PastaLogs, "Log_promocoes" & Format(Now, "MMdd") & ".txt"))
        Assert.Contains("Leve 3 pague 2 Refrigerante", log)
        Assert.Contains("Desconto de 10% no arroz", log)
        Assert.Contains("/ws/" & vbTab & "{""logsincronia"": [{""COD_SCANNTECH"":1,""ID_LOCAL"":1,""NOAPK"":""Clube de promoções 1.7""}]}", Recebidos)
        Assert.Equal({"1|Clube de promoções 1.7"}, Linhas("SELECT ID, VERSAO FROM TBL_CDP_INTEGRADOR"))
    End Sub

    <Fact>
    Public Sub RecebePromocoesComSenhaErradaAvisaENaoMexeNasTabelas()
        LimpaBanco()
        IniciaApi()
        Executa("UPDATE TBL_CDP_CONFIG SET SENHA_MC='Basic ZXJyYWRh'")
        Executa("INSERT INTO TBL_CDP_PROMOCAO (ID, TITULO) VALUES (999, 'vigente')")
        Using formulario = AbreFormulario()
            formulario.TabGeral.SelectedTab = formulario.tabRecebimento
            Assert.Equal({"Não autorizado, favor atualizar token de acesso!"}, Clica(formulario.btnRecebePromo))
            Assert.True(formulario.btnRecebePromo.Enabled)
        End Using
        Assert.Equal({"999"}, Linhas("SELECT ID FROM TBL_CDP_PROMOCAO"))
    End Sub

    <Fact>
    Public Sub RespostaInvalidaMantemAsPromocoesEPromocaoSemTituloEntra()
        LimpaBanco()
        IniciaApi()
        Executa("INSERT INTO TBL_CDP_PROMOCAO (ID, TITULO) VALUES (999, 'vigente')")
        Executa("INSERT INTO TBL_CDP_ITENS (CODBARRAS, ID_PROMOCAO) VALUES ('7891000100103', 999)")
        Dim promocoes = Path.Combine(PastaDados, "1_1_promocionesConLimitePorTicket.json")
        ' A body without results must leave both the promotion and its item in place.
        File.WriteAllText(promocoes, "{""mensaje"":""servicio en mantenimiento""}")
        Using formulario = AbreFormulario()
            formulario.TabGeral.SelectedTab = formulario.tabRecebimento
            formulario.btnRecebePromo.PerformClick()
            Assert.Equal({"999|999"}, Linhas("SELECT P.ID, I.ID_PROMOCAO FROM TBL_CDP_PROMOCAO P, TBL_CDP_ITENS I"))
            ' This promotion has no titulo and an empty item list. It is stored with an empty
            ' title and with NR_PROMO 5, the same as PRECIO_FIJO promotion 102.
            File.WriteAllText(promocoes, "{""results"":[{""id"":104,""tipo"":""PRECIO_FIJO"",""vigenciaDesde"":""2026-12-01T00:00:00"",""vigenciaHasta"":""2026-12-31T00:00:00"",""detalles"":{""condiciones"":{""items"":[]}}}]}")
            formulario.btnRecebePromo.PerformClick()
        End Using
        Assert.Equal({"104||5"}, Linhas("SELECT ID, TITULO, NR_PROMO FROM TBL_CDP_PROMOCAO"))
    End Sub

    <Fact>
    Public Sub SolicitacoesDeReenvioAvisamQuandoNaoHaEMostramAsQueHa()
        LimpaBanco()
        IniciaApi()
        Dim pedidos = "[{""fecha"":""2026-12-10"",""caja"":2}]"
        File.WriteAllText(Path.Combine(PastaDados, "1_1_solicitudes_movimientos.json"), pedidos)
        Using formulario = AbreFormulario()
            formulario.TabGeral.SelectedTab = formulario.solicitacao
            Assert.Equal({"Não foi encontrado solicitaçoes de reenvio de fechamento Diario "}, Clica(formulario.btnVerificaFechamentoPedente))
            Assert.Equal("", formulario.txtSolicitacoes.Text)
            Assert.Empty(Clica(formulario.btnVerificaVendasPendentes))
            Assert.Equal(pedidos, formulario.txtSolicitacoes.Text)
        End Using
    End Sub
End Class
