Imports System.IO
Imports FirebirdSql.Data.FirebirdClient
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json

Public Class FrmPrincipal

    ''' <summary>
    ''' Filled in by the Load handler from the ini file lines that start with HOST, LOCA, TIPO and
    ''' SENH. Each one stays Nothing when the file or its line is missing.
    ''' </summary>
    Dim dbhost As String
    Dim dbLocal As String
    Dim dbtipo As String
    Dim dbSenha As String
    ''' <summary>
    ''' Connection string that every database method in this form opens. It is built once in Load
    ''' and never rebuilt, so a change to the ini file only takes effect after a restart.
    ''' </summary>
    Dim conFB As String
    Dim conDFEFB As String
    ''' <summary>
    ''' Shared settings object. Load fills it from TBL_CDP_CONFIG and the save button updates it. It
    ''' is passed to the GET and POST helpers, and the background threads read it while the UI
    ''' thread may be changing it.
    ''' </summary>
    Dim empresaConfig As Empresa
    ''' <summary>
    ''' Startup runs in this order: single-instance check, database ini, URL list, stored settings,
    ''' combo selection and timer interval, then the table check. The order matters because the
    ''' combos must hold their items before the stored values can be matched against them.
    ''' </summary>
    Private Sub FrmPrincipal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim appContador As Integer
        ' The running copy counts itself, so the first launch sees 1 and continues. A second
        ' launch sees 2 and closes before touching the database.
        For Each processo As Process In Process.GetProcesses
            If processo.ProcessName = "Clubedepromocoes" Then
                appContador = appContador + 1
            End If
        Next

        If appContador > 1 Then
            Me.Close()
            Exit Sub
        End If

        empresaConfig = New Empresa

        ' The first four characters of each line pick the key, and the value is taken after the
        ' key and its "=" sign. HOST=x and TIPO=x skip five characters; LOCAL=x and SENHA=x skip
        ' six. Every line must be at least four characters long, because Substring(0, 4) throws on
        ' a shorter one.
        Dim enderecoBase = Application.StartupPath & "\McBancoFB.ini"
        If System.IO.File.Exists(enderecoBase) = True Then
            Dim sr As StreamReader = New StreamReader(enderecoBase)
            Dim ini As String = sr.ReadLine()
            ' In VB an empty string compares equal to Nothing, so reading stops at the first blank
            ' line as well as at the end of the file. Keys after a blank line are ignored.
            Do Until ini = Nothing
                If ini.Substring(0, 4) = "HOST" Then
                    dbhost = ini.Substring(5)
                ElseIf ini.Substring(0, 4) = "LOCA" Then
                    dbLocal = ini.Substring(6)
                ElseIf ini.Substring(0, 4) = "TIPO" Then
                    dbtipo = ini.Substring(5)
                ElseIf ini.Substring(0, 4) = "SENH" Then
                    dbSenha = ini.Substring(6)
                End If
                ini = sr.ReadLine()
            Loop
            sr.Close()
            ' TIPO=LOCAL connects to localhost, and any other value connects to the HOST entry.
            ' Both cases use port 3050 and SQL dialect 3.
            If dbtipo = "LOCAL" Then
                conFB = "User=SYSDBA;Password=" & dbSenha & ";Database=" & dbLocal & ";DataSource=localhost;Port=3050;Dialect=3;"
                ' Same server and password as conFB, but the database path has one file name
                ' swapped for another in the same folder.
                conDFEFB = "User=SYSDBA;Password=" & dbSenha & ";Database=" & dbLocal.Replace("DORMENOFB.FDB", "MCDFEFB.FDB") & ";DataSource=localhost;Port=3050;Dialect=3;"
            Else
                conFB = "User=SYSDBA;Password=" & dbSenha & ";Database=" & dbLocal & ";DataSource=" & dbhost & ";Port=3050;Dialect=3;"
                conDFEFB = "User=SYSDBA;Password=" & dbSenha & ";Database=" & dbLocal.Replace("DORMENOFB.FDB", "MCDFEFB.FDB") & ";DataSource=" & dbhost & ";Port=3050;Dialect=3;"
            End If
        Else
            MessageBox.Show("Nao foi localizado o arquivo de configuração de base de dados", "MC Integração", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' Each non-blank line becomes one selectable API base address, trimmed of surrounding
        ' spaces. As with the database ini, reading stops at the first blank line.
        Dim endereconotas = Application.StartupPath & "\urlScanntech.ini"
        If System.IO.File.Exists(endereconotas) = True Then
            Dim sr As StreamReader = New StreamReader(endereconotas)
            Dim ini As String = sr.ReadLine()
            Do Until ini = Nothing
                cmbURL.Items.Add(Trim(ini))
                ini = sr.ReadLine()
            Loop
            sr.Close()
        Else
            MessageBox.Show("Nao foi localizado o arquivo de configuração de URL", "MC Integração", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


        Dim select1 As String
        Dim cn As New FbConnection(conFB)
        Dim posurl, posintervalo As Integer
        cn.Open()
        select1 = " SELECT * FROM TBL_CDP_CONFIG "
        Dim cmd As New FbCommand(select1, cn)


        ' Each entry is a number, a space and a unit. Only the number before the first space is
        ' used, as minutes for the send timer.
        cmbIntervalo.Items.Add("5 Minutos")
        cmbIntervalo.Items.Add("10 Minutos")
        cmbIntervalo.Items.Add("15 Minutos")


        Try
            Dim dr As FbDataReader
            dr = cmd.ExecuteReader
            ' Only the first row of TBL_CDP_CONFIG is read. If the table is empty, Item throws,
            ' the catch shows the error, and empresaConfig keeps its default values.
            dr.Read()
            empresaConfig.idEmpresa = dr.Item("IDEMPRESA")
            empresaConfig.idLocal = dr.Item("IDLOCAL")
            empresaConfig.enderecoAPI = dr.Item("ENDERECO_API")
            empresaConfig.Senha = dr.Item("SENHA_MC")
            empresaConfig.intervalo = dr.Item("INTERVALO_ENVIO")

        Catch ex As Exception
            MessageBox.Show("Configuração do WS não Localizada, Favor entrar em contato com o Suporte MC Sistemas", "MC Integração Clube de Promoções", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        cn.Close()

        ' The loop runs from last to first, so the lowest matching index is the one kept. When
        ' nothing matches, posurl stays 0 and the first URL is selected.
        For i = cmbURL.Items.Count - 1 To 0 Step -1
            If cmbURL.Items(i) = empresaConfig.enderecoAPI Then
                posurl = i
            End If
        Next

        ' Example: a stored "10 Minutos" matches item 1. Split gives "10", so the interval becomes
        ' 60000 * 10 = 600000 ms. With no match, the timer keeps the interval it had before Load.
        For i = cmbIntervalo.Items.Count - 1 To 0 Step -1
            If cmbIntervalo.Items(i) = empresaConfig.intervalo Then
                posintervalo = i
                Dim intervalo As String()
                intervalo = empresaConfig.intervalo.Split(" ")
                TimerEnviaVendas.Interval = 60000 * intervalo(0)
            End If
        Next


        txtCodEmpresa.Text = empresaConfig.idEmpresa
        txtCodLocal.Text = empresaConfig.idLocal

        ' The real password is never shown. The save handler treats this exact placeholder as
        ' "unchanged" and leaves SENHA_MC alone.
        txtSenhaAPI.Text = "*****"
        cmbURL.SelectedIndex = posurl
        cmbIntervalo.SelectedIndex = posintervalo
        ' Runs before the form is shown so that TBL_CDP_INTEGRADOR exists before any import writes
        ' to it.
        VerificaBanco()
        Me.Show()
    End Sub

    ''' <summary>
    ''' The button stays disabled until RecebePromo re-enables it, which happens on every path that
    ''' returns normally. Without that, a second click could start an overlapping import.
    ''' </summary>
    Private Sub btnRecebePromo_Click(sender As Object, e As EventArgs) Handles btnRecebePromo.Click
        btnRecebePromo.Enabled = False

        RecebePromo()
        Atualiza_Log_promo()
    End Sub
    ''' <summary>
    ''' A Thread object can be started only once. The tick handler catches the failed restart and
    ''' replaces this field with a fresh thread.
    ''' </summary>
    Dim threadAutomaticaRecebePromo As New Threading.Thread(Sub() RecebePromo())

    ''' <summary>
    ''' Downloads the current promotions and replaces the local promotion tables with them in a
    ''' single transaction. It runs on the UI thread from the button and on a background thread from
    ''' the timer.
    ''' </summary>
    Private Function RecebePromo()
        Dim retornoPromocoes = EnviaGetModule.Enviaget(empresaConfig, "/pmkt-rest-api/minoristas/" & empresaConfig.idEmpresa & "/locales/" & empresaConfig.idLocal & "/promocionesConLimitePorTicket")

        ' The literal text "null" from the GET helper is treated as no answer. The button is
        ' re-enabled and the local tables are left untouched.
        If retornoPromocoes = "null" Then
            Try
                ' Touching a control from the background thread can throw, so the Try stops that
                ' failure from aborting the method.
                btnRecebePromo.Enabled = True
            Catch ex As Exception

            End Try
            Exit Function
        End If
        Dim select1 As String
        Dim cn As New FbConnection(conFB)
        cn.Open()
        ' Every delete and insert below uses this transaction, so readers see either the old set
        ' of promotions or the complete new one, never a mix.
        Dim tr As FbTransaction = cn.BeginTransaction()
        Try

        ' TBL_CDP_PROMOCAO and TBL_CDP_ITENS hold only the latest answer. TBL_CDP_LISTA_PROMOCAO
        ' is not cleared here and accumulates every promotion ever received.
        select1 = "DELETE FROM TBL_CDP_PROMOCAO "
        Dim cmd As New FbCommand(select1, cn, tr)
        cmd.ExecuteNonQuery()
        select1 = "DELETE FROM TBL_CDP_ITENS "
        cmd = New FbCommand(select1, cn, tr)
        cmd.ExecuteNonQuery()

        Dim objRetorPromocao As Resultado
        objRetorPromocao = JsonConvert.DeserializeObject(Of Resultado)(retornoPromocoes)
        ' Writes a separator line with the current time before the titles of this batch.
        Salva_log_Promo(vbNewLine & "----------" & Now() & "----------")
        For i As Integer = 0 To objRetorPromocao.results.Count - 1

            Dim contitem As Integer = 0
            Dim data As String()
            Dim dataH As String()
            Dim tipopromocao As Integer = 0

            ' Only the date part before "T" is kept. For example, "YYYY-MM-DDThh:mm:ss" becomes
            ' "YYYY-MM-DD", which is bound to DT_INI and DT_FIM.
            data = objRetorPromocao.results(i).vigenciaDesde.Split("T")
            dataH = objRetorPromocao.results(i).vigenciaHasta.Split("T")
          
            tipopromocao = 0

            ' Maps the API type name to the numeric code stored in NR_PROMO. An unlisted type
            ' keeps the code 0 but is still stored.
            Select Case objRetorPromocao.results(i).tipo
                Case "LLEVA_PAGA"
                    tipopromocao = 2
                Case "DESCUENTO_VARIABLE"
                    tipopromocao = 3
                Case "PRECIO_FIJO"
                    tipopromocao = 5
                Case "ADICIONAL_REGALO"
                    tipopromocao = 1
                Case "ADICIONAL_DESCUENTO"
                    tipopromocao = 4
                Case "DESCUENTO_FIJO"
                    tipopromocao = 7
            End Select

            Dim insert As String = "INSERT INTO TBL_CDP_PROMOCAO( ID,TITULO,DESCRICAO,TIPO,DT_INI," & _
            "DT_FIM,LIMITE_CUPOM,NR_PROMO,AUTOR)VALUES(@ID,@TITULO,@DESCRICAO,@TIPO,@DT_INI,@DT_FIM,@LIMITE_CUPOM,@NR_PROMO,'Scanntech')"

            Dim cmd2 As New FbCommand(insert, cn, tr)
            cmd2.Parameters.AddWithValue("@ID", objRetorPromocao.results(i).id)
            cmd2.Parameters.AddWithValue("@TITULO", If(objRetorPromocao.results(i).titulo, ""))
            cmd2.Parameters.AddWithValue("@DESCRICAO", If(objRetorPromocao.results(i).descripcion, ""))
            cmd2.Parameters.AddWithValue("@TIPO", objRetorPromocao.results(i).tipo)
            cmd2.Parameters.AddWithValue("@DT_INI", data(0))
            cmd2.Parameters.AddWithValue("@DT_FIM", dataH(0))
            cmd2.Parameters.AddWithValue("@LIMITE_CUPOM", objRetorPromocao.results(i).limitePromocionesPorTicket)
            cmd2.Parameters.AddWithValue("@NR_PROMO", tipopromocao)
            cmd2.ExecuteNonQuery()
                ' Firebird UPDATE OR INSERT ... MATCHING (ID) overwrites the row with the same ID
                ' or adds a new one. Receiving the same promotion again therefore refreshes it
                ' instead of duplicating it.
                Dim InsertListapromo As String = "UPDATE OR INSERT INTO TBL_CDP_LISTA_PROMOCAO( ID,TITULO,DESCRICAO,TIPO,DT_INI," & _
                "DT_FIM,LIMITE_CUPOM,NR_PROMO,AUTOR)VALUES(@ID,@TITULO,@DESCRICAO,@TIPO,@DT_INI,@DT_FIM,@LIMITE_CUPOM,@NR_PROMO,'Scanntech') matching (ID)"

                Dim cmd3 As New FbCommand(InsertListapromo, cn, tr)
                cmd3.Parameters.AddWithValue("@ID", objRetorPromocao.results(i).id)
                cmd3.Parameters.AddWithValue("@TITULO", If(objRetorPromocao.results(i).titulo, ""))
                cmd3.Parameters.AddWithValue("@DESCRICAO", If(objRetorPromocao.results(i).descripcion, ""))
                cmd3.Parameters.AddWithValue("@TIPO", objRetorPromocao.results(i).tipo)
                cmd3.Parameters.AddWithValue("@DT_INI", data(0))
                cmd3.Parameters.AddWithValue("@DT_FIM", dataH(0))
                cmd3.Parameters.AddWithValue("@LIMITE_CUPOM", objRetorPromocao.results(i).limitePromocionesPorTicket)
                cmd3.Parameters.AddWithValue("@NR_PROMO", tipopromocao)

                cmd3.ExecuteNonQuery()
                ' Logs each title; a missing title is logged as an empty line.
                Salva_log_Promo(If(objRetorPromocao.results(i).titulo, ""))

            Dim cont As Integer
            ' Writes one TBL_CDP_ITENS row per article in each condition item, carrying that
            ' item's quantity. Two items with 3 and 1 articles give 4 rows that share the
            ' promotion's price, discount, dates and codes.
            For cont = 0 To objRetorPromocao.results(i).detalles.condiciones.items.Count - 1
                For contproduto As Integer = 0 To objRetorPromocao.results(i).detalles.condiciones.items(cont).articulos.Count - 1

                    ' A missing price, discount or paid quantity is replaced by 0 before binding,
                    ' so every item row gets a number in these columns.
                    If objRetorPromocao.results(i).detalles.precio = Nothing Then
                        objRetorPromocao.results(i).detalles.precio = 0
                    End If
                    If objRetorPromocao.results(i).detalles.descuento = Nothing Then
                        objRetorPromocao.results(i).detalles.descuento = 0
                    End If
                    If objRetorPromocao.results(i).detalles.paga = Nothing Then
                        objRetorPromocao.results(i).detalles.paga = 0
                    End If

                    ' Every new item row starts with BENEFICIO set to 'N'.
                    insert = "INSERT INTO TBL_CDP_ITENS( CODBARRAS,NOME,PRECO,DESCONTO," &
                    "PAGA,BENEFICIO,QUANTIDADE,ID_PROMOCAO,TP_PROMOCAO,DT_INI,DT_FIM,NR_PROMO,LIMITE_CUPOM" &
                    ")VALUES(@CODBARRAS,@NOME,@PRECO,@DESCONTO,@PAGA,'N',@QUANTIDADE,@ID_PROMOCAO,@TP_PROMOCAO,@DT_INI,@DT_FIM,@NR_PROMO,@LIMITE_CUPOM)"
                    cmd2 = New FbCommand(insert, cn, tr)
                    cmd2.Parameters.AddWithValue("@CODBARRAS", objRetorPromocao.results(i).detalles.condiciones.items(cont).articulos(contproduto).codigoBarras)
                    cmd2.Parameters.AddWithValue("@NOME", If(objRetorPromocao.results(i).detalles.condiciones.items(cont).articulos(contproduto).nombre, ""))
                    cmd2.Parameters.AddWithValue("@PRECO", objRetorPromocao.results(i).detalles.precio)
                    cmd2.Parameters.AddWithValue("@DESCONTO", objRetorPromocao.results(i).detalles.descuento)
                    cmd2.Parameters.AddWithValue("@PAGA", objRetorPromocao.results(i).detalles.paga)
                    cmd2.Parameters.AddWithValue("@QUANTIDADE", objRetorPromocao.results(i).detalles.condiciones.items(cont).cantidad)
                    cmd2.Parameters.AddWithValue("@ID_PROMOCAO", objRetorPromocao.results(i).id)
                    cmd2.Parameters.AddWithValue("@TP_PROMOCAO", objRetorPromocao.results(i).tipo)
                    cmd2.Parameters.AddWithValue("@DT_INI", data(0))
                    cmd2.Parameters.AddWithValue("@DT_FIM", dataH(0))
                    cmd2.Parameters.AddWithValue("@NR_PROMO", tipopromocao)
                    cmd2.Parameters.AddWithValue("@LIMITE_CUPOM", objRetorPromocao.results(i).limitePromocionesPorTicket)
                    cmd2.ExecuteNonQuery()
                  
                Next


            Next
        Next
        ' A failure to report the sync is swallowed so that it cannot cancel the commit of the
        ' promotions.
        Try
            Funcoes.EnviaLogSincronismo(empresaConfig.idEmpresa, empresaConfig.idLocal)
        Catch ex As Exception
    
        End Try
        ' A single row with ID 1 records the time of the last successful import and the window
        ' title text. VerificaBanco creates this table when it is missing.
        Dim InsertLog As String = "UPDATE OR INSERT INTO TBL_CDP_INTEGRADOR( ID,HORA,VERSAO)VALUES(1, CURRENT_TIME,'" & Me.Text & "') matching (ID)"
        Dim cmd4 As New FbCommand(InsertLog, cn, tr)
        cmd4.ExecuteNonQuery()
        ' This is the only commit. Any exception above, including a deserialization failure, skips
        ' it.
        tr.Commit()
        Catch ex As Exception
            ' An answer that is not a list of promotions is rolled back, leaving the promotions as they were.
        End Try
        ' Reached on both success and failure, so the connection is always released.
        cn.Close()
        Try
            btnRecebePromo.Enabled = True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Runs the send on the UI thread, so the window is blocked until the batch finishes. The
    ''' success message appears no matter how many sales were accepted or refused.
    ''' </summary>
    Private Sub btnEnviaDados_Click(sender As Object, e As EventArgs) Handles btnEnviaDados.Click

        btnEnviaDados.Enabled = False
        EnviaVendas()
        Atualiza_Log_movimentacao()
        btnEnviaDados.Enabled = True
        MessageBox.Show("Envio de movimentação realizado com sucesso! ", "MC Integração Clube de Promoções", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    'carrega a thread para rodar rotina de envio de movimentação
    Public Function EnviaVendaTread()
        ' Returns False without doing anything while a send is still running, and True once a send
        ' has been started.
        If threadAutomaticaEnviaVendas.IsAlive Then
            Return False
        End If
        Try
            ' Start throws on a thread that has already run. The catch replaces it with a new
            ' thread running the same method.
            threadAutomaticaEnviaVendas.Start()
        Catch ex As Exception
            threadAutomaticaEnviaVendas = New Threading.Thread(Sub() EnviaVendas())
            threadAutomaticaEnviaVendas.Start()
        End Try
        Return True

    End Function
    Dim threadAutomaticaEnviaVendas As New Threading.Thread(Sub() EnviaVendas())
    ''' <summary>
    ''' Sends at most 50 sales marked ENVIADO = 'N' per call, one POST each. Sales left over are
    ''' picked up by later calls. Each sale's status afterwards depends on the HTTP code returned.
    ''' </summary>
    Public Function EnviaVendas()

        '*****************************************************************************************
        ' Cria Json com a estrutura da venda
        '*****************************************************************************************
        Dim JsonEnvio As JavaScriptSerializer = New JavaScriptSerializer()
        Dim retornostatus As String = Nothing

        '*****************************************************************************************
        ' Le e envia os movimentos e fecha no banco se ouve erro no envio
        '*****************************************************************************************

        Dim cn3 As New FbConnection(conFB)
        cn3.Open()
        Dim selectItensNotas = "Select FIRST 50 NOTA,EMISSAO,DESCONTO,TOTAL,DOC_CLIENTE,CANCELADO,NR_CAIXA from TBL_CDP_VENDA where enviado = 'N' "
        Dim cmd100 As New FbCommand(selectItensNotas, cn3)
        Dim dr100 As FbDataReader
        dr100 = cmd100.ExecuteReader
        Do While dr100.Read()

            Dim vendaAtual As New Venda
            Dim NrCaixa As String
            vendaAtual.cancelacion = False
            ' The offset -0300 is written as literal text, not taken from the machine's time zone.
            ' A sale at 14:05 is sent as "…T14:05:00.000-0300".
            Dim data As Date = Date.Parse(dr100.Item("EMISSAO"))
            NrCaixa = dr100.Item("NR_CAIXA")
            vendaAtual.fecha = data.ToString("yyyy-MM-ddTHH:mm:ss.000-0300")
            ' NOTA must contain a space; the part after the first space is sent as the number. For
            ' example, "A 123" gives "123". A value without a space throws here.
            Dim numeroVenda As String() = dr100.Item("NOTA").ToString.Split(" ")
            vendaAtual.numero = numeroVenda(1)
            vendaAtual.descuentoTotal = dr100.Item("DESCONTO")
            ' Surcharges are always sent as zero, at sale level and at item level.
            vendaAtual.recargoTotal = "0.00"
            If dr100.Item("CANCELADO").Equals("S") Then
                vendaAtual.cancelacion = True
            End If
            ' The total is net of the sale discount: TOTAL 100 with DESCONTO 10 is sent as 90.
            vendaAtual.total = dr100.Item("TOTAL") - dr100.Item("DESCONTO")
            vendaAtual.documentoCliente = dr100.Item("DOC_CLIENTE")
            Dim consultaItens = "Select CODIGO,CODIGO_BARRAS,DESCRICAO,QUANTIDADE,VALOR_UNITARIO,VALOR_TOTAL,DESCONTO from TBL_CDP_ITENSVENDA WHERE NOTA ='" & dr100.Item("NOTA") & "'"

            Dim cmd101 As New FbCommand(consultaItens, cn3)
            Dim dr101 As FbDataReader
            dr101 = cmd101.ExecuteReader
            Do While dr101.Read()
                Dim itemVenda As New detallesVenda
                itemVenda.codigoArticulo = dr101.Item("CODIGO")
                itemVenda.codigoBarras = dr101.Item("CODIGO_BARRAS")
                itemVenda.descripcionArticulo = dr101.Item("DESCRICAO")
                itemVenda.cantidad = dr101.Item("QUANTIDADE")
                itemVenda.importeUnitario = dr101.Item("VALOR_UNITARIO")
                itemVenda.descuento = dr101.Item("DESCONTO")
                itemVenda.recargo = "0.00"
                ' The item amount is net of the item discount, the same way as the sale total.
                itemVenda.importe = dr101.Item("VALOR_TOTAL") - dr101.Item("DESCONTO")


                vendaAtual.detalles.Add(itemVenda)

            Loop
            dr101.Close()
            ' Change is read from the installment rows of type T, which hold negative values, so
            ' it is negated. With several T rows, the last one read wins because the value is
            ' assigned, not added.
            Dim TotalTroco As Decimal
            TotalTroco = 0.0
            Dim consultapagamentos = "Select AN44_CODIGO_SCANNTECH,AN13_VALOR_PARC from MC13_PARCELAS 
                        INNER JOIN MC44FRPGTO on AC44CODIGO=AN13_FR_PGTO where AC13_NOTA='" & dr100.Item("NOTA") & "' AND AC13_TIPO_AP ='T'"
            Dim cmdtroco As New FbCommand(consultapagamentos, cn3)
            Dim drtroco As FbDataReader
            drtroco = cmdtroco.ExecuteReader
            Do While drtroco.Read()
                TotalTroco = drtroco.Item("AN13_VALOR_PARC") * (-1)

            Loop
            drtroco.Close()

            consultapagamentos = "Select AN44_CODIGO_SCANNTECH,AN13_VALOR_PARC from MC13_PARCELAS 
                        INNER JOIN MC44FRPGTO on AC44CODIGO=AN13_FR_PGTO where AC13_NOTA='" & dr100.Item("NOTA") & "' AND AC13_TIPO_AP <>'T'"

            cmd101 = New FbCommand(consultapagamentos, cn3)
            dr101 = cmd101.ExecuteReader

            ' Change is taken off the first payment larger than it, and then reset to zero.
            ' Example: change 5 with payments 50 and 20 sends 45 and 20. A payment that is not
            ' larger than the change is sent unchanged.
            Do While dr101.Read()
                Dim pagamentoVenda As New pagos
                pagamentoVenda.codigoTipoPago = dr101.Item("AN44_CODIGO_SCANNTECH")
                pagamentoVenda.importe = dr101.Item("AN13_VALOR_PARC")
                If pagamentoVenda.importe > TotalTroco Then
                    pagamentoVenda.importe = pagamentoVenda.importe - TotalTroco
                    TotalTroco = 0.0
                End If

                vendaAtual.pagos.Add(pagamentoVenda)

            Loop
            ' A cancelled sale is sent with a leading minus on its number: "123" becomes "-123".
            If vendaAtual.cancelacion = True Then
                vendaAtual.numero = "-" & vendaAtual.numero
            End If

            Dim venda1 As String
            venda1 = JsonEnvio.Serialize(vendaAtual)
            Dim urlEnvio As String
            urlEnvio = "/api-minoristas/api/v2/minoristas/" & empresaConfig.idEmpresa & "/locales/" & empresaConfig.idLocal & "/cajas/" & NrCaixa & "/movimientos"

            ' The helper returns the HTTP status code as text, which drives the marking below.
            retornostatus = EnviaPostMovimentoModulo.EnviaPostMovimento(empresaConfig, urlEnvio, venda1)
            Dim updatestring = ""
            ' 200 and 208 mark the sale 'S'. 408 and any 5xx leave it 'N', so a later batch
            ' retries it. Any other code marks it 'E', and the 'N' filter never selects it again.
            ' The CANCELADO condition limits the update to the row with the same cancelled flag
            ' for this note.
            If retornostatus = "200" Or retornostatus = "208" Then
                updatestring = "UPDATE tbl_cdp_venda set tbl_cdp_venda.enviado = 'S' where tbl_cdp_venda.nota = '" & dr100.Item("NOTA") & "' AND CANCELADO='" & dr100.Item("CANCELADO") & "'"
                Dim cmd102 As New FbCommand(updatestring, cn3)
                cmd102.ExecuteNonQuery()
                Salva_log_movimentacao("CX:" & NrCaixa & "-" & dr100.Item("NOTA") & " OK")
            ElseIf retornostatus = "408" Or (CInt(retornostatus) >= 500 And CInt(retornostatus) <= 599) Then
                Continue Do
            Else
                updatestring = "UPDATE tbl_cdp_venda set tbl_cdp_venda.enviado = 'E' where tbl_cdp_venda.nota = '" & dr100.Item("NOTA") & "' AND CANCELADO='" & dr100.Item("CANCELADO") & "'"
                Dim cmd102 As New FbCommand(updatestring, cn3)
                cmd102.ExecuteNonQuery()
                Salva_log_movimentacao("CX:" & NrCaixa & "-" & dr100.Item("NOTA") & " ERRO")
            End If
        Loop
        cn3.Close()

        ' Always returns True, whatever the HTTP results were.
        Return True

    End Function

    ''' <summary>
    ''' All three text fields must be non-empty before anything is written. The settings are then
    ''' saved to TBL_CDP_CONFIG and copied into empresaConfig.
    ''' </summary>
    Private Sub btnSalvarConfiguração_Click(sender As Object, e As EventArgs) Handles btnSalvarConfiguração.Click
        If txtSenhaAPI.Text = "" Then
            MessageBox.Show("O Campo Senha API não pode estar vazio!", "MC Integração Clube de Promoções", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If txtCodEmpresa.Text = "" Then
            MessageBox.Show("O Campo Codigo Empresa não pode estar vazio!", "MC Integração Clube de Promoções", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If txtCodLocal.Text = "" Then
            MessageBox.Show("O Campo Codigo Local não pode estar vazio!", "MC Integração Clube de Promoções", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim cn As New FbConnection(conFB)
        cn.Open()

        ' The UPDATE has no WHERE clause, so it applies to every row of TBL_CDP_CONFIG. Load reads
        ' its settings from the first of those rows.
        Dim sql As String = "UPDATE TBL_CDP_CONFIG SET ENDERECO_API =@ENDERECO_API, " & _
            "IDEMPRESA=@IDEMPRESA, " & _
            "INTERVALO_ENVIO=@INTERVALO_ENVIO, " & _
            "IDLOCAL=@IDLOCAL"
        Dim cmd As FbCommand
        ' Only a password typed over the placeholder is stored. It is ASCII-encoded,
        ' Base64-encoded and prefixed with "Basic ", the same form Load reads back into
        ' empresaConfig.Senha.
        If Not txtSenhaAPI.Text = "*****" Then
            Dim byteArray As Byte() = System.Text.Encoding.ASCII.GetBytes(txtSenhaAPI.Text)
            Dim senhabasica As String = System.Convert.ToBase64String(byteArray)
            sql = sql & ", SENHA_MC ='" & "Basic " & senhabasica & "'"
            empresaConfig.Senha = "Basic " & senhabasica
        End If

        cmd = New FbCommand(sql, cn)
        ' If(SelectedItem, "") stores an empty string when no URL or interval is selected.
        cmd.Parameters.AddWithValue("@ENDERECO_API", If(cmbURL.SelectedItem, ""))
        cmd.Parameters.AddWithValue("@IDEMPRESA", txtCodEmpresa.Text)
        cmd.Parameters.AddWithValue("@INTERVALO_ENVIO", If(cmbIntervalo.SelectedItem, ""))
        cmd.Parameters.AddWithValue("@IDLOCAL", txtCodLocal.Text)
        cmd.ExecuteNonQuery()
        cn.Close()
        ' empresaConfig is updated only after the database write succeeds, so later sends and
        ' imports use the new values without a restart.
        empresaConfig.enderecoAPI = If(cmbURL.SelectedItem, "")
        empresaConfig.idEmpresa = txtCodEmpresa.Text
        empresaConfig.intervalo = If(cmbIntervalo.SelectedItem, "")
        empresaConfig.idLocal = txtCodLocal.Text
        ' The interval changes only when an entry is selected. "15 Minutos" gives 60000 * 15 =
        ' 900000 ms.
        If cmbIntervalo.SelectedIndex >= 0 Then TimerEnviaVendas.Interval = 60000 * empresaConfig.intervalo.Split(" ")(0)
        MessageBox.Show("Configuração salva com Sucesso!", "MC Integração Clube de Promoções", MessageBoxButtons.OK, MessageBoxIcon.Information)
        TabGeral.SelectedIndex = 0
    End Sub

    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        TabGeral.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Resets ENVIADO to 'N' for every sale of the chosen day and register, whatever its current
    ''' status. The next EnviaVendas runs then resend them 50 at a time.
    ''' </summary>
    Private Sub btnReenviaMov_Click(sender As Object, e As EventArgs) Handles btnReenviaMov.Click
        Dim cn As New FbConnection(conFB)
        cn.Open()

        ' Assigning a Date to a String uses the current culture's short date. The time part is
        ' left out because it is midnight. With a dd/MM/yyyy culture, the "/" to "." swap gives
        ' the dd.MM.yyyy text that Firebird accepts as a date literal.
        Dim data As String = dtpMavimentacao.Value.Date
        Dim sql = "UPDATE TBL_CDP_VENDA Set ENVIADO = 'N' where cast(EMISSAO as date)= '" & data.ToString.Replace("/", ".") & _
              "' AND NR_CAIXA =@NR_CAIXA"
        Dim cmd As FbCommand
        cmd = New FbCommand(sql, cn)
        cmd.Parameters.AddWithValue("@NR_CAIXA", txtNrCxMovimentacao.Text)
        cmd.ExecuteNonQuery()
        cn.Close()

        MessageBox.Show("Os Movimentos do dia: " & dtpMavimentacao.Value.Date & " Seram enviados nos proximos Ciclos de Envio! ", "MC Integração Clube de Promoções", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' With reenvio True, enviafechamento deletes the stored closing rows for that date and
    ''' register, then rebuilds and resends them. A blank or 0 register means all registers.
    ''' </summary>
    Private Sub btnreenviaFechamento_Click(sender As Object, e As EventArgs) Handles btnreenviaFechamento.Click
        Dim dt_fecha As String
        Dim data As String = dtpFechamento.Value.Date
        dt_fecha = data.ToString.Replace("/", ".")
        enviafechamento(dt_fecha, txtNrCxFechamentoCaixa.Text, True)
        MessageBox.Show("Os Movimentos do dia: " & data & " Seram enviados nos proximos ciclos de Envio! ", "MC Integração Clube de Promoções", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub
    ''' <summary>
    ''' Builds the closing rows for yesterday for all registers, skipping any that already exist,
    ''' and sends every pending closing row.
    ''' </summary>
    Private Sub btnEnviaFechamento_Click(sender As Object, e As EventArgs) Handles btnEnviaFechamento.Click
        Dim dt_fecha As String
        Dim data As String = Now.Date.AddDays(-1)
        dt_fecha = data.ToString.Replace("/", ".")
        enviafechamento(dt_fecha, 0, False)
        MessageBox.Show("O fechamento do dia: " & data & " vai ser enviados nos proximos ciclos de Envio! ", "MC Integração Clube de Promoções", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Thread field for the automatic closing job. The tick handler replaces it after each run, as
    ''' for the other jobs.
    ''' </summary>
    Dim threadAutomaticaFechamentoCaixa As New Threading.Thread(Sub() enviafechamentoautomatico())
    ''' <summary>
    ''' Covers the last three days, so a day missed because the program was closed is caught up on a
    ''' later run. Days that already have closing rows are skipped.
    ''' </summary>
    Private Function enviafechamentoautomatico()
        Dim dt_fecha As String
        Dim data As String
        data = Now.Date.AddDays(-1)
        dt_fecha = data.ToString.Replace("/", ".")
        enviafechamento(dt_fecha, 0, False)
        data = Now.Date.AddDays(-2)
        dt_fecha = data.ToString.Replace("/", ".")
        enviafechamento(dt_fecha, 0, False)
        data = Now.Date.AddDays(-3)
        dt_fecha = data.ToString.Replace("/", ".")
        enviafechamento(dt_fecha, 0, False)
    End Function

    ''' <summary>
    ''' Phase one creates one TBL_CDP_FECHAMENTO row per register that has sent sales on dt_fecha.
    ''' Phase two posts every closing row not yet marked 'S', for any date. dt_fecha must be a date
    ''' literal Firebird can read, such as the dotted form built by the callers.
    ''' </summary>
    Private Function enviafechamento(dt_fecha As String, nr_caixa_digitado As String, reenvio As Boolean)

        Dim cn As New FbConnection(conFB)
        cn.Open()
        Dim JsonEnvio As JavaScriptSerializer = New JavaScriptSerializer()
        Dim atualizado As Boolean
        atualizado = True
        '*****************************************************************************************
        ' Verifica se tem fechamento pendente
        '*****************************************************************************************
        Dim umCaixa As Boolean = Val(nr_caixa_digitado) <> 0
        ' Only registers with at least one sale marked 'S' that day get a closing row. A register
        ' whose sales are all still 'N' or 'E' is skipped for now.
        Dim selectFechamento = "select distinct tbl_cdp_venda.nr_caixa caixa,cast(emissao as date) dtfecha from tbl_cdp_venda where cast(emissao as date) ='" & dt_fecha & "' AND ENVIADO='S'" & If(umCaixa, " AND NR_CAIXA=@NR_CAIXA", "") & ";"
        Dim cmd5 As FbCommand
        Dim dr5 As FbDataReader
        cmd5 = New FbCommand(selectFechamento, cn)
        If umCaixa Then cmd5.Parameters.AddWithValue("@NR_CAIXA", nr_caixa_digitado)
        dr5 = cmd5.ExecuteReader
        Do While dr5.Read
            atualizado = True
            ' A resend removes the existing row, including one already marked 'S', so it is
            ' recreated as 'N' below. Otherwise an existing row blocks creation, which keeps one
            ' row per register and date.
            If reenvio Then
                Dim sqlDeletaFechamento As String
                sqlDeletaFechamento = "DELETE FROM TBL_CDP_FECHAMENTO where cast(DT_FECHA as date)= '" & dt_fecha & "' AND NR_CAIXA=" & dr5.Item("caixa").ToString
                Dim cmdDF As FbCommand
                cmdDF = New FbCommand(sqlDeletaFechamento, cn)
                cmdDF.ExecuteNonQuery()
            Else
                atualizado = True
                Dim selectFechamendoPRE = "select count(*) contador from TBL_CDP_FECHAMENTO where NR_CAIXA=" & dr5.Item("caixa").ToString & " AND  DT_FECHA = '" & dt_fecha & "' "
                Dim cmd5Pre As FbCommand
                Dim dr5pre As FbDataReader
                cmd5Pre = New FbCommand(selectFechamendoPRE, cn)
                dr5pre = cmd5Pre.ExecuteReader
                Do While dr5pre.Read
                    If dr5pre.Item("contador") > 0 Then
                        atualizado = False
                    End If
                Loop


            End If
            If atualizado Then

                Dim fechamentoCaixa As Fechamento
                fechamentoCaixa = New Fechamento
                ' SUM over no rows gives NULL, which becomes "" through ToString, so valorMov
                ' falls back to "0". Only non-cancelled sales already sent are counted.
                Dim selectValor = "select count(*) movimentos,sum(tbl_cdp_venda.total) - sum(tbl_cdp_venda.desconto) valor from tbl_cdp_venda where cancelado='N' AND nr_caixa =" & dr5.Item("caixa").ToString & " and cast(emissao as date) = '" & dt_fecha & "' AND ENVIADO = 'S'"
                Dim cmd1 As FbCommand
                Dim dr1 As FbDataReader
                cmd1 = New FbCommand(selectValor, cn)
                dr1 = cmd1.ExecuteReader
                Do While dr1.Read
                    fechamentoCaixa.nr_caixa = dr5.Item("caixa").ToString
                    ' Decimal commas are turned into dots so the values can go straight into the
                    ' INSERT as numeric literals.
                    fechamentoCaixa.movimento = dr1.Item("movimentos").ToString.Replace(",", ".")
                    fechamentoCaixa.valorMov = dr1.Item("valor").ToString.Replace(",", ".")
                    If fechamentoCaixa.valorMov = "" Then
                        fechamentoCaixa.valorMov = "0"
                    End If


                Loop

                ' Cancelled sales are counted without the ENVIADO filter, so every cancellation of
                ' that day and register is included.
                selectValor = "select count(*) movimentoscancelados,sum(tbl_cdp_venda.total) - sum(tbl_cdp_venda.desconto) valor from tbl_cdp_venda where cancelado='S' AND nr_caixa =" & dr5.Item("caixa").ToString & " and cast(emissao as date) = '" & dt_fecha & "'"

                cmd1 = New FbCommand(selectValor, cn)
                Dim dr4 As FbDataReader
                dr4 = cmd1.ExecuteReader

                Do While dr4.Read

                    fechamentoCaixa.nr_caixa = dr5.Item("caixa").ToString
                    fechamentoCaixa.movimentoCancelados = dr4.Item("movimentoscancelados").ToString.Replace(",", ".")
                    fechamentoCaixa.valorCancelado = dr4.Item("valor").ToString.Replace(",", ".")
                    If fechamentoCaixa.valorCancelado = "" Then
                        fechamentoCaixa.valorCancelado = "0"
                    End If

                Loop
                Dim valorMovDecimal As Decimal
                Dim valorMovDecimalCanc As Decimal
                ' The dots are turned back into commas before CDec, which parses with the current
                ' culture. Example: "150.50" minus "20.50" gives 130, which is stored back in
                ' valorMov as text.
                valorMovDecimal = CDec(fechamentoCaixa.valorMov.Replace(".", ","))
                valorMovDecimalCanc = CDec(fechamentoCaixa.valorCancelado.Replace(".", ","))
                valorMovDecimal = valorMovDecimal - valorMovDecimalCanc
                fechamentoCaixa.valorMov = valorMovDecimal

                ' The numbers are concatenated into the statement with commas replaced by dots.
                ' The new row starts as ENVIADO 'N', ready for phase two.
                Dim insert As String = "INSERT INTO TBL_CDP_FECHAMENTO(NR_CAIXA,DT_FECHA,VALORMOV,MOVIMENTO," &
                    " VALOR_CANCELADO,MOVIMENTO_CANCELADO,ENVIADO)VALUES(" &
                    fechamentoCaixa.nr_caixa.ToString.Replace(",", ".") & ",'" & dt_fecha & "'," & fechamentoCaixa.valorMov.ToString.Replace(",", ".") & "," & fechamentoCaixa.movimento.ToString.Replace(",", ".") & "," &
                    fechamentoCaixa.valorCancelado.ToString.Replace(",", ".") & "," & fechamentoCaixa.movimentoCancelados.ToString.Replace(",", ".") & ",'N' )"
                Dim cmd2 As New FbCommand(insert, cn)
                cmd2.ExecuteNonQuery()
            End If
        Loop

        '*****************************************************************************************
        ' Envia fechamento
        '*****************************************************************************************

        Dim selectFechamentoenviar = "Select NR_CAIXA,DT_FECHA,VALORMOV,MOVIMENTO,VALOR_CANCELADO,MOVIMENTO_CANCELADO from TBL_CDP_FECHAMENTO WHERE ENVIADO <> 'S'"
        ' Rows marked 'E' also pass the <> 'S' filter, so refused closings are retried on every
        ' call, unlike refused sales.
        Dim cmd3 As FbCommand
        cmd3 = New FbCommand(selectFechamentoenviar, cn)
        Dim dr3 As FbDataReader
        dr3 = cmd3.ExecuteReader
        Do While dr3.Read()
            Dim retornostatus As String = Nothing
            Dim envioFechamento As FechamentoEnvio
            envioFechamento = New FechamentoEnvio

            ' DT_FECHA is read back as text, parsed, and sent as yyyy-MM-dd.
            Dim data1 As Date = Date.Parse(dr3.Item("DT_FECHA"))
            envioFechamento.fechaVentas = data1.ToString("yyyy-MM-dd")
            envioFechamento.montoVentaLiquida = dr3.Item("VALORMOV")
            envioFechamento.cantidadMovimientos = dr3.Item("MOVIMENTO")
            envioFechamento.montoCancelaciones = dr3.Item("VALOR_CANCELADO")
            envioFechamento.cantidadCancelaciones = dr3.Item("MOVIMENTO_CANCELADO")
            Dim urlenvio As String
            urlenvio = "/api-minoristas/api/v2/minoristas/" & empresaConfig.idEmpresa & "/locales/" & empresaConfig.idLocal & "/cajas/" & dr3.Item("NR_CAIXA").ToString & "/cierresDiarios"

            Dim jsonFechamento = JsonEnvio.Serialize(envioFechamento)
            retornostatus = EnviaPostMovimentoModulo.EnviaPostMovimento(empresaConfig, urlenvio, jsonFechamento)
            Dim dtFechaRegistro As String = dr3.Item("DT_FECHA")
            Dim updatestring = ""
            ' Same status rules as for sales: 200 or 208 gives 'S', 408 or 5xx leaves the row as
            ' it was, and anything else gives 'E'.
            If retornostatus = "200" Or retornostatus = "208" Then
                ' The row is matched by register and by the date text read back, with "/" changed
                ' to "." so Firebird can parse it again.
                updatestring = "UPDATE TBL_CDP_FECHAMENTO set TBL_CDP_FECHAMENTO.enviado = 'S' where TBL_CDP_FECHAMENTO.NR_CAIXA = '" & dr3.Item("NR_CAIXA").ToString & "' AND TBL_CDP_FECHAMENTO.DT_FECHA = '" & dtFechaRegistro.Replace("/", ".") & "'"
            ElseIf retornostatus = "408" Or (CInt(retornostatus) >= 500 And CInt(retornostatus) <= 599) Then
                Continue Do
            Else
                updatestring = "UPDATE TBL_CDP_FECHAMENTO set TBL_CDP_FECHAMENTO.enviado = 'E' where TBL_CDP_FECHAMENTO.NR_CAIXA = '" & dr3.Item("NR_CAIXA").ToString & "' AND TBL_CDP_FECHAMENTO.DT_FECHA = '" & dtFechaRegistro.Replace("/", ".") & "'"
            End If
            Dim cmd102 As New FbCommand(updatestring, cn)
            cmd102.ExecuteNonQuery()
        Loop
        cn.Close()

        Return True

    End Function

    ''' <summary>
    ''' Only digits and Backspace are accepted; setting Handled drops any other key.
    ''' </summary>
    Private Sub txtNrCxFechamentoCaixa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNrCxFechamentoCaixa.KeyPress
        If Not e.KeyChar = ControlChars.Back Then
            If Asc(e.KeyChar) < Asc("0"c) Or Asc(e.KeyChar) > Asc("9"c) Then
                e.Handled = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only rule for the register number used when resending sales.
    ''' </summary>
    Private Sub txtNrCxMovimentacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNrCxMovimentacao.KeyPress
        If Not e.KeyChar = ControlChars.Back Then
            If Asc(e.KeyChar) < Asc("0"c) Or Asc(e.KeyChar) > Asc("9"c) Then
                e.Handled = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' A send that is still running makes this tick do nothing, so sends never overlap. Restarting
    ''' a finished thread throws, and the catch replaces it with a new one.
    ''' </summary>
    Private Sub TimerEnviaVendas_Tick(sender As Object, e As EventArgs) Handles TimerEnviaVendas.Tick
        If threadAutomaticaEnviaVendas.IsAlive Then
            Exit Sub
        End If
        Try
            threadAutomaticaEnviaVendas.Start()
        Catch ex As Exception
            threadAutomaticaEnviaVendas = New Threading.Thread(Sub() EnviaVendas())
            threadAutomaticaEnviaVendas.Start()
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for the automatic closing job. Each run covers the three previous days.
    ''' </summary>
    Private Sub TimerEnviaFechamento_Tick(sender As Object, e As EventArgs) Handles TimerEnviaFechamento.Tick
        If threadAutomaticaFechamentoCaixa.IsAlive Then
            Exit Sub
        End If
        Try
            threadAutomaticaFechamentoCaixa.Start()
        Catch ex As Exception
            threadAutomaticaFechamentoCaixa = New Threading.Thread(Sub() enviafechamentoautomatico())
            threadAutomaticaFechamentoCaixa.Start()
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for the automatic promotion import.
    ''' </summary>
    Private Sub TimerRecebePromo_Tick(sender As Object, e As EventArgs) Handles TimerRecebePromo.Tick
        If threadAutomaticaRecebePromo.IsAlive Then
            Exit Sub
        End If
        Try
            threadAutomaticaRecebePromo.Start()
        Catch ex As Exception
            threadAutomaticaRecebePromo = New Threading.Thread(Sub() RecebePromo())
            threadAutomaticaRecebePromo.Start()
        End Try
    End Sub
    ''' <summary>
    ''' Writes to one file per day, named with the MMdd of today. Because the year is missing, the
    ''' same date a year later appends to the same file. A new file starts with a header line and
    ''' the text stamped with the time. Any write error, such as a missing Logs folder, is
    ''' swallowed.
    ''' </summary>
    Sub Salva_log_Promo(Texto As String)
        Dim arquivo As String = Application.StartupPath & "/Logs/Log_promocoes" & Format(Now, "MMdd") & ".txt"

        If File.Exists(arquivo) Then
            Try
                Dim objWriter As New System.IO.StreamWriter(arquivo, True)
                objWriter.WriteLine(Texto)
                objWriter.Close()
            Catch
            End Try
        Else
            Try
                Dim objWriter As New System.IO.StreamWriter(arquivo)
                Try
                    objWriter.WriteLine("LOG do sitema")
                    objWriter.WriteLine(Texto & "-" & Now)
                Finally
                    objWriter.Close()
                End Try
            Catch
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Same file rules as Salva_log_Promo, but for the sales send log.
    ''' </summary>
    Sub Salva_log_movimentacao(Texto As String)
        Dim arquivo As String = Application.StartupPath & "/Logs/Log_movimentacao" & Format(Now, "MMdd") & ".txt"

        If File.Exists(arquivo) Then
            Try
                Dim objWriter As New System.IO.StreamWriter(arquivo, True)
                objWriter.WriteLine(Texto)
                objWriter.Close()
            Catch
            End Try
        Else
            Try
                Dim objWriter As New System.IO.StreamWriter(arquivo)
                Try
                    objWriter.WriteLine("LOG do sitema")
                    objWriter.WriteLine(Texto & "-" & Now)
                Finally
                    objWriter.Close()
                End Try
            Catch
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Loads today's promotion log into the text box, or creates the file with only its header when
    ''' it does not exist yet. The read is not inside a Try, so a locked file throws.
    ''' </summary>
    Sub Atualiza_Log_promo()
        txtResuldadoRecebePromo.Text = ""
        Dim arquivo As String = Application.StartupPath & "/Logs/Log_promocoes" & Format(Now, "MMdd") & ".txt"

        If System.IO.File.Exists(arquivo) Then
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(arquivo)
            txtResuldadoRecebePromo.AppendText(sr.ReadToEnd())
            sr.Close()
        Else
            Try
                Dim objWriter As New System.IO.StreamWriter(arquivo)
                Try
                    objWriter.WriteLine("LOG do sistema")
                Finally
                    objWriter.Close()
                End Try
            Catch
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Same as Atualiza_Log_promo, for the sales send log and its text box.
    ''' </summary>
    Sub Atualiza_Log_movimentacao()
        txtLogEnvio.Text = ""
        Dim arquivo As String = Application.StartupPath & "/Logs/Log_movimentacao" & Format(Now, "MMdd") & ".txt"

        If System.IO.File.Exists(arquivo) Then
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(arquivo)
            txtLogEnvio.AppendText(sr.ReadToEnd())
            sr.Close()
        Else
            Try
                Dim objWriter As New System.IO.StreamWriter(arquivo)
                Try
                    objWriter.WriteLine("LOG do sistema")
                Finally
                    objWriter.Close()
                End Try
            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' The raw JSON answer is shown as it is. "[]" means there are no resend requests, and "null"
    ''' from the helper shows nothing.
    ''' </summary>
    Private Sub btnVerificaFechamentoPedente_Click(sender As Object, e As EventArgs) Handles btnVerificaFechamentoPedente.Click
        Dim retornoSolicitacaoFechamento As String

        retornoSolicitacaoFechamento = EnviaGetModule.Enviaget(empresaConfig, "/api-minoristas/api/v2/minoristas/" & empresaConfig.idEmpresa & "/locales/" & empresaConfig.idLocal & "/solicitudes/cierresDiarios")
        If retornoSolicitacaoFechamento = "[]" Then

            MessageBox.Show("Não foi encontrado solicitaçoes de reenvio de fechamento Diario ", "MC Integração Clube de Promoções", MessageBoxButtons.OK, MessageBoxIcon.Information)

        ElseIf retornoSolicitacaoFechamento <> "null" Then
            txtSolicitacoes.Text = retornoSolicitacaoFechamento
        End If
    End Sub

    ''' <summary>
    ''' Same check as for closings, but for requests to resend sales.
    ''' </summary>
    Private Sub btnVerificaVendasPendentes_Click(sender As Object, e As EventArgs) Handles btnVerificaVendasPendentes.Click
        Dim retornoSolicitacaoVendas As String

        retornoSolicitacaoVendas = EnviaGetModule.Enviaget(empresaConfig, "/api-minoristas/api/v2/minoristas/" & empresaConfig.idEmpresa & "/locales/" & empresaConfig.idLocal & "/solicitudes/movimientos")
        If retornoSolicitacaoVendas = "[]" Then

            MessageBox.Show("Não foi encontrado solicitaçoes de reenvio de vendas ", "MC Integração Clube de Promoções", MessageBoxButtons.OK, MessageBoxIcon.Information)

        ElseIf retornoSolicitacaoVendas <> "null" Then
            txtSolicitacoes.Text = retornoSolicitacaoVendas
        End If

    End Sub

    ''' <summary>
    ''' Restores the window from the tray icon.
    ''' </summary>
    Private Sub ntfintegracao_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ntfintegracao.MouseDoubleClick
        Me.ShowInTaskbar = True
        Me.Visible = True
        Me.WindowState = FormWindowState.Normal
    End Sub
    ''' <summary>
    ''' Looks up the table name in Firebird's rdb$relations catalog and creates the table when the
    ''' count is 0. Unquoted names are stored in upper case, so the literal must be upper case to
    ''' match.
    ''' </summary>
    Public Sub VerificaBanco()
        Dim cn As New FbConnection(conFB)
        Dim cmd As FbCommand
        Dim dr As FbDataReader
        cn.Open()
        cmd = New FbCommand("select count(rdb$relation_name) CONTADOR from rdb$relations where rdb$relation_name ='TBL_CDP_INTEGRADOR'", cn)
        dr = cmd.ExecuteReader
        dr.Read()
        If dr("CONTADOR") = 0 Then
            cmd = New FbCommand("CREATE TABLE  TBL_CDP_INTEGRADOR(ID INTEGER,HORA TIMESTAMP,VERSAO VARCHAR(35))", cn)
            cmd.ExecuteNonQuery()
        End If
        cn.Close()
    End Sub


End Class
