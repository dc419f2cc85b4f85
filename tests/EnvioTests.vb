Public Class EnvioTests
    ''' <summary>
    ''' Sales are dated yesterday by default, and the closing notice and the posted fechaVentas are
    ''' both expected for this day.
    ''' </summary>
    Private ReadOnly ontem As Date = Today.AddDays(-1)

    ''' <summary>
    ''' The hour is added to the start of the day. A dia left as Nothing (the default Date) falls
    ''' back to ontem.
    ''' </summary>
    Sub InsereVenda(nota As String, hora As Integer, total As Decimal, desconto As Decimal, cancelado As String, caixa As Integer, enviado As String, Optional dia As Date = Nothing)
        Executa("INSERT INTO TBL_CDP_VENDA (NOTA, EMISSAO, TOTAL, DESCONTO, DOC_CLIENTE, CANCELADO, NR_CAIXA, ENVIADO) VALUES (@p0, @p1, @p2, @p3, '', @p4, @p5, @p6)",
                nota, If(dia = Nothing, ontem, dia).AddHours(hora), total, desconto, cancelado, caixa, enviado)
    End Sub

    ' One sale of 50.00 less 5.00 discount, two items, paid 60.00 cash with 15.00 change.
    Sub InsereVendaComItensEPagamentos()
        ' Posted as total 45 (50 − 5). The second item carries the discount: importe 25 = 30 − 5.
        InsereVenda("001 1001", 10, 50D, 5D, "N", 1, "N")
        Executa("INSERT INTO TBL_CDP_ITENSVENDA VALUES ('001 1001', '10', '7891000100103', 'Refrigerante Cola 2L', 2, 10, 20, 0)")
        Executa("INSERT INTO TBL_CDP_ITENSVENDA VALUES ('001 1001', '20', '7896005800017', 'Cafe Torrado 500g', 1, 30, 30, 5)")
        Executa("INSERT INTO MC44FRPGTO VALUES (1, 1)")
        ' The 60 in 'V' and the −15 in 'T' net to a single pagos entry of 45, posted with
        ' codigoTipoPago 1.
        Executa("INSERT INTO MC13_PARCELAS VALUES ('001 1001', 1, 60, 'V')")
        Executa("INSERT INTO MC13_PARCELAS VALUES ('001 1001', 1, -15, 'T')")
    End Sub

    <Fact>
    Public Sub EnviaMovimentacaoPostaVendasEMarcaEnviadas()
        LimpaBanco()
        IniciaApi()
        InsereVendaComItensEPagamentos()
        ' A cancelled sale on register 2 is still posted, with numero "-1002", cancelacion true
        ' and its full total of 20.
        InsereVenda("001 1002", 11, 20D, 0D, "S", 2, "N")
        InsereVenda("001 1003", 12, 10D, 0D, "N", 1, "N")
        Using formulario = AbreFormulario()
            Assert.Equal({"Envio de movimentação realizado com sucesso! "}, Clica(formulario.btnEnviaDados))
            Assert.Contains("CX:1-001 1001 OK", formulario.txtLogEnvio.Text)
            Assert.Contains("CX:2-001 1002 OK", formulario.txtLogEnvio.Text)
        End Using
        ' Every pending sale ends up 'S', including 1003, which the log lines do not cover.
        Assert.Equal({"001 1001|S", "001 1002|S", "001 1003|S"}, Linhas("SELECT NOTA, ENVIADO FROM TBL_CDP_VENDA ORDER BY NOTA"))
        Dim postados = Recebidos()
        ' The expected line is the recorded path, a tab, and the body exactly as sent. numero is
        ' the part of NOTA after the space, and fecha carries a -0300 offset.
        Assert.Contains("/api-minoristas/api/v2/minoristas/1/locales/1/cajas/1/movimientos" & vbTab &
            "{""fecha"":""" & ontem.ToString("yyyy-MM-dd") & "T10:00:00.000-0300"",""numero"":""1001"",""descuentoTotal"":5,""recargoTotal"":0,""codigoMoneda"":""986"",""cotizacion"":1,""total"":45,""cancelacion"":false,""documentoCliente"":""""," &
            """detalles"":[{""codigoArticulo"":""10"",""codigoBarras"":""7891000100103"",""descripcionArticulo"":""Refrigerante Cola 2L"",""cantidad"":2,""importeUnitario"":10,""importe"":20,""descuento"":0,""recargo"":0}," &
            "{""codigoArticulo"":""20"",""codigoBarras"":""7896005800017"",""descripcionArticulo"":""Cafe Torrado 500g"",""cantidad"":1,""importeUnitario"":30,""importe"":25,""descuento"":5,""recargo"":0}]," &
            """pagos"":[{""codigoTipoPago"":1,""codigoMoneda"":""986"",""importe"":45,""cotizacion"":1,""documentoCliente"":null,""bin"":null,""ultimosDigitosTarjeta"":null,""numeroAutorizacion"":null,""codigoTarjeta"":null}]}", postados)
        Assert.Contains("/cajas/2/movimientos" & vbTab & "{""fecha"":""" & ontem.ToString("yyyy-MM-dd") & "T11:00:00.000-0300"",""numero"":""-1002"",""descuentoTotal"":0,""recargoTotal"":0,""codigoMoneda"":""986"",""cotizacion"":1,""total"":20,""cancelacion"":true,", postados)
    End Sub

    <Fact>
    Public Sub VendaRecusadaPelaApiFicaComErro()
        LimpaBanco()
        IniciaApi()
        Executa("UPDATE TBL_CDP_CONFIG SET SENHA_MC='Basic ZXJyYWRh'")
        InsereVenda("001 1001", 10, 50D, 5D, "N", 1, "N")
        Using formulario = AbreFormulario()
            Clica(formulario.btnEnviaDados)
            Assert.Contains("CX:1-001 1001 ERRO", formulario.txtLogEnvio.Text)
        End Using
        Assert.Equal({"E"}, Linhas("SELECT ENVIADO FROM TBL_CDP_VENDA"))
        Assert.Equal("", Recebidos())
    End Sub

    <Fact>
    Public Sub VendaComApiForaDoArFicaComErro()
        LimpaBanco()
        Executa("UPDATE TBL_CDP_CONFIG SET ENDERECO_API='http://localhost:8086'")
        InsereVenda("001 1001", 10, 50D, 5D, "N", 1, "N")
        Using formulario = AbreFormulario()
            Assert.Equal({"Envio de movimentação realizado com sucesso! "}, Clica(formulario.btnEnviaDados))
            Assert.Contains("CX:1-001 1001 ERRO", formulario.txtLogEnvio.Text)
        End Using
        Assert.Equal({"E"}, Linhas("SELECT ENVIADO FROM TBL_CDP_VENDA"))
    End Sub

    <Fact>
    Public Sub EnviaFechamentoGravaUmaLinhaPorCaixaEPostaUmaVez()
        LimpaBanco()
        IniciaApi()
        InsereVenda("001 1001", 10, 50D, 5D, "N", 1, "S")
        InsereVenda("001 1002", 11, 30D, 0D, "N", 1, "S")
        InsereVenda("001 1003", 12, 20D, 0D, "N", 1, "S")
        ' Register 1 closes at 45 + 30 + 20 − 20 = 75 over 3 sales, with the cancelled copy of
        ' 1003 counted once (20). On register 2 only 12.5 counts: the 99 sale, still 'N', is left
        ' out.
        InsereVenda("001 1003", 13, 20D, 0D, "S", 1, "S")
        InsereVenda("002 2001", 14, 12.5D, 0D, "N", 2, "S")
        InsereVenda("002 2002", 15, 99D, 0D, "N", 2, "N")
        Using formulario = AbreFormulario()
            ' The first click warns that the closing goes out in later cycles. The second click
            ' makes the posting happen.
            Dim aviso = Clica(formulario.btnEnviaFechamento)
            Assert.Equal({"O fechamento do dia: " & ontem.ToString("dd/MM/yyyy") & " vai ser enviados nos proximos ciclos de Envio! "}, aviso)
            Clica(formulario.btnEnviaFechamento)
        End Using
        Assert.Equal({"1|75|3|20|1|S", "2|12.5|1|0|0|S"},
                     Linhas("SELECT NR_CAIXA, VALORMOV, MOVIMENTO, VALOR_CANCELADO, MOVIMENTO_CANCELADO, ENVIADO FROM TBL_CDP_FECHAMENTO ORDER BY NR_CAIXA"))
        Dim dia = ontem.ToString("yyyy-MM-dd")
        Assert.Equal({"/api-minoristas/api/v2/minoristas/1/locales/1/cajas/1/cierresDiarios" & vbTab & "{""fechaVentas"":""" & dia & """,""montoVentaLiquida"":75,""cantidadMovimientos"":3,""montoCancelaciones"":20,""cantidadCancelaciones"":1}",
                      "/api-minoristas/api/v2/minoristas/1/locales/1/cajas/2/cierresDiarios" & vbTab & "{""fechaVentas"":""" & dia & """,""montoVentaLiquida"":12.5,""cantidadMovimientos"":1,""montoCancelaciones"":0,""cantidadCancelaciones"":0}"},
                     File.ReadAllLines(ArquivoRecebidos))
    End Sub

    <Fact>
    Public Sub ReenviarMovimentacaoVoltaAsVendasDoDiaECaixaParaOProximoEnvio()
        LimpaBanco()
        IniciaApi()
        Dim dia = Today.AddDays(-5)
        InsereVenda("001 1001", 10, 50D, 0D, "N", 1, "N", dia)
        InsereVenda("002 2001", 10, 50D, 0D, "N", 2, "S", dia)
        ' A sale on register 1 from the day before must stay untouched by the resend.
        InsereVenda("001 1000", 10, 50D, 0D, "N", 1, "S", dia.AddDays(-1))
        Using formulario = AbreFormulario()
            Clica(formulario.btnEnviaDados)
            formulario.dtpMavimentacao.Value = dia
            formulario.txtNrCxMovimentacao.Text = "1"
            ' Only register 1 sales of the chosen day go back to 'N'. Register 2 and the other day
            ' keep 'S'.
            Clica(formulario.btnReenviaMov)
            Assert.Equal({"001 1000|S", "001 1001|N", "002 2001|S"}, Linhas("SELECT NOTA, ENVIADO FROM TBL_CDP_VENDA ORDER BY NOTA"))
            Clica(formulario.btnEnviaDados)
        End Using
        Assert.Equal({"001 1000|S", "001 1001|S", "002 2001|S"}, Linhas("SELECT NOTA, ENVIADO FROM TBL_CDP_VENDA ORDER BY NOTA"))
        Assert.Single(File.ReadAllLines(ArquivoRecebidos), Function(linha) linha.Contains("""numero"":""1001"""))
    End Sub

    <Fact>
    Public Sub ReenviarFechamentoRefazEPostaOFechamentoDoDia()
        LimpaBanco()
        IniciaApi()
        Dim dia = Today.AddDays(-5)
        InsereVenda("001 1001", 10, 50D, 5D, "N", 1, "S", dia)
        InsereVenda("002 2001", 10, 20D, 0D, "N", 2, "S", dia)
        ' The rows start with 10 and 1, values that differ from those the sales give, so any
        ' rebuilt row shows up in the check.
        Executa("INSERT INTO TBL_CDP_FECHAMENTO VALUES (1, @p0, 10, 1, 0, 0, 'S')", dia)
        Executa("INSERT INTO TBL_CDP_FECHAMENTO VALUES (2, @p0, 10, 1, 0, 0, 'S')", dia)
        Using formulario = AbreFormulario()
            formulario.dtpFechamento.Value = dia
            formulario.txtNrCxFechamentoCaixa.Text = "2"
            ' Register 2 alone is rebuilt from sale 2001, giving 20. Register 1 keeps its
            ' placeholder 10.
            Clica(formulario.btnreenviaFechamento)
            Assert.Equal({"1|10|1|S", "2|20|1|S"}, Linhas("SELECT NR_CAIXA, VALORMOV, MOVIMENTO, ENVIADO FROM TBL_CDP_FECHAMENTO ORDER BY NR_CAIXA"))
            Assert.DoesNotContain("/cajas/1/", Recebidos())
            ' Register "0" rebuilds every register of the day, so register 1 becomes 50 − 5 = 45
            ' and is posted.
            formulario.txtNrCxFechamentoCaixa.Text = "0"
            Clica(formulario.btnreenviaFechamento)
        End Using
        Assert.Equal({"1|45|1|S", "2|20|1|S"}, Linhas("SELECT NR_CAIXA, VALORMOV, MOVIMENTO, ENVIADO FROM TBL_CDP_FECHAMENTO ORDER BY NR_CAIXA"))
        Assert.Contains("/cajas/1/cierresDiarios" & vbTab & "{""fechaVentas"":""" & dia.ToString("yyyy-MM-dd") & """,""montoVentaLiquida"":45,", Recebidos())
    End Sub
End Class
