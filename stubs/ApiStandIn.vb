' Stand-in (not the real service) for the promotions API and the sync-log service that the
' program calls. It answers only the calls the program makes, from the data files it is given
' and the postings it keeps, for runs and tests on this machine.
' Use: mono ApiStandIn.exe usuario:senha pasta_dados arquivo_recebidos prefixo [prefixo...]
'   e.g. mono ApiStandIn.exe loja:segredo stubs/dados /tmp/recebidos.txt http://localhost:8085/ http://*:80/ws/
' API calls need "Authorization: Basic " + Base64(usuario:senha), else 401.
' GET .../minoristas/{e}/locales/{l}/promocionesConLimitePorTicket serves pasta_dados/{e}_{l}_promocionesConLimitePorTicket.json
' GET .../minoristas/{e}/locales/{l}/solicitudes/{x} serves pasta_dados/{e}_{l}_solicitudes_{x}.json, [] without one.
' POST .../cajas/{c}/movimientos and .../cajas/{c}/cierresDiarios: 400 for a body it can't read, 208 for
' one it already holds (same register and number, or same register and date), else 200.
' POST /ws/ (form fields usuario, senha, funcao, json) keeps the sync log.
' Every posting kept is a line "path<TAB>body as sent" of arquivo_recebidos, read back at start.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq

Module ApiStandIn
    ReadOnly camposPostagem As New Dictionary(Of String, String()) From {
        {"movimientos", {"fecha", "numero", "total", "detalles", "pagos"}},
        {"cierresDiarios", {"fechaVentas", "montoVentaLiquida", "cantidadMovimientos", "montoCancelaciones", "cantidadCancelaciones"}}}
    ReadOnly rotaLoja As New Regex("^/(?:pmkt-rest-api|api-minoristas/api/v2)/minoristas/(\w+)/locales/(\w+)/(.+)$")
    ReadOnly recebidos As New HashSet(Of String)
    Dim autorizacao, pastaDados, arquivoRecebidos As String

    Sub Main(args As String())
        autorizacao = "Basic " & Convert.ToBase64String(Encoding.ASCII.GetBytes(args(0)))
        pastaDados = args(1)
        arquivoRecebidos = args(2)
        If File.Exists(arquivoRecebidos) Then
            For Each linha In File.ReadAllLines(arquivoRecebidos)
                Dim partes = linha.Split(ControlChars.Tab)
                recebidos.Add(Chave(partes(0), JObject.Parse(partes(1))))
            Next
        End If
        Dim listener As New HttpListener
        For Each prefixo In args.Skip(3)
            listener.Prefixes.Add(prefixo)
        Next
        listener.Start()
        Console.WriteLine("ouvindo " & String.Join(" ", args.Skip(3)))
        Do
            Dim ctx = listener.GetContext()
            Dim resposta = ""
            Try
                Dim corpo = New StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd()
                ctx.Response.StatusCode = Responde(ctx.Request, corpo, resposta)
            Catch ex As Exception
                ctx.Response.StatusCode = 500
                resposta = ex.Message
            End Try
            Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.Url.AbsolutePath & " -> " & ctx.Response.StatusCode)
            Dim bytes = Encoding.UTF8.GetBytes(resposta)
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Loop
    End Sub

    Function Responde(pedido As HttpListenerRequest, corpo As String, ByRef resposta As String) As Integer
        Dim caminho = pedido.Url.AbsolutePath
        If caminho = "/ws/" AndAlso pedido.HttpMethod = "POST" Then
            Dim form = Web.HttpUtility.ParseQueryString(corpo)
            Dim log As JObject
            Try
                log = JObject.Parse(form("json"))
            Catch ex As Exception
                Return 400
            End Try
            If form("funcao") <> "cadastra_log_sincronismo" OrElse log("logsincronia") Is Nothing Then Return 400
            Guarda(caminho, log, form("json"))
            resposta = "1"
            Return 200
        End If
        Dim rota = rotaLoja.Match(caminho)
        If Not rota.Success Then Return 404
        If pedido.Headers("Authorization") <> autorizacao Then Return 401
        Dim recurso = rota.Groups(3).Value
        If pedido.HttpMethod = "GET" Then
            Dim arquivo = Path.Combine(pastaDados, rota.Groups(1).Value & "_" & rota.Groups(2).Value & "_" & recurso.Replace("/", "_") & ".json")
            If File.Exists(arquivo) Then
                resposta = File.ReadAllText(arquivo)
                Return 200
            End If
            If Not recurso.StartsWith("solicitudes/") Then Return 404
            resposta = "[]"
            Return 200
        End If
        Dim tipo = recurso.Split("/"c).Last()
        If pedido.HttpMethod <> "POST" OrElse Not recurso.StartsWith("cajas/") OrElse Not camposPostagem.ContainsKey(tipo) Then Return 404
        Dim postagem As JObject
        Try
            postagem = JObject.Parse(corpo)
        Catch ex As Exception
            Return 400
        End Try
        If camposPostagem(tipo).Any(Function(campo) postagem(campo) Is Nothing) Then Return 400
        If recebidos.Contains(Chave(caminho, postagem)) Then Return 208
        Guarda(caminho, postagem, corpo)
        Return 200
    End Function

    ' A sale is the same by register and number, a closing by register and date.
    Function Chave(caminho As String, corpo As JObject) As String
        If caminho.EndsWith("/movimientos") Then Return caminho & " " & corpo("numero").ToString()
        If caminho.EndsWith("/cierresDiarios") Then Return caminho & " " & corpo("fechaVentas").ToString()
        Return caminho & " " & corpo.ToString()
    End Function

    Sub Guarda(caminho As String, lido As JObject, corpo As String)
        recebidos.Add(Chave(caminho, lido))
        File.AppendAllText(arquivoRecebidos, caminho & ControlChars.Tab & corpo.Trim() & vbLf)
    End Sub
End Module
