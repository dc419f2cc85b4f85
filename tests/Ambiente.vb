Imports System.Net.Sockets
Imports System.Reflection
Imports FirebirdSql.Data.FirebirdClient

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs the program's form on the database made by db/setup.sh and on the stand-in API of stubs/.
Module Ambiente
    Public Const Banco As String = "User=SYSDBA;Password=masterkey;Database=/var/lib/firebird/3.0/data/DORMENOFB.FDB;DataSource=localhost;Port=3050;Dialect=3;"
    Public PastaDados, ArquivoRecebidos As String
    Private api As Process

    ' Empties the tables the program fills and puts back the configuration row of db/schema.sql.
    Sub LimpaBanco()
        For Each tabela In {"TBL_CDP_PROMOCAO", "TBL_CDP_LISTA_PROMOCAO", "TBL_CDP_ITENS", "TBL_CDP_VENDA", "TBL_CDP_ITENSVENDA", "MC13_PARCELAS", "MC44FRPGTO", "TBL_CDP_FECHAMENTO"}
            Executa("DELETE FROM " & tabela)
        Next
        Executa("UPDATE TBL_CDP_CONFIG SET IDEMPRESA='1', IDLOCAL='1', ENDERECO_API='http://localhost:8085', SENHA_MC='Basic bG9qYTpzZWdyZWRv', INTERVALO_ENVIO='5 Minutos'")
    End Sub

    Sub Executa(sql As String, ParamArray valores() As Object)
        Using cn As New FbConnection(Banco)
            cn.Open()
            Dim cmd As New FbCommand(sql, cn)
            For i = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' The rows of a query, each as its values joined by "|".
    Function Linhas(sql As String) As List(Of String)
        Dim resultado As New List(Of String)
        Using cn As New FbConnection(Banco)
            cn.Open()
            Using dr = New FbCommand(sql, cn).ExecuteReader()
                While dr.Read()
                    resultado.Add(String.Join("|", Enumerable.Range(0, dr.FieldCount).Select(Function(i) Convert.ToString(dr(i), Globalization.CultureInfo.InvariantCulture))))
                End While
            End Using
        End Using
        Return resultado
    End Function

    ' Starts a fresh stand-in API, holding the data files of stubs/dados and no postings.
    Sub IniciaApi()
        If api IsNot Nothing Then
            If Not api.HasExited Then api.Kill() : api.WaitForExit()
            Directory.Delete(PastaDados, True)
        Else
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() If Not api.HasExited Then api.Kill()
        End If
        PastaDados = Path.Combine(Path.GetTempPath(), "dados-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(PastaDados)
        For Each arquivo In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dados"))
            File.Copy(arquivo, Path.Combine(PastaDados, Path.GetFileName(arquivo)))
        Next
        ArquivoRecebidos = Path.Combine(PastaDados, "recebidos.txt")
        api = Process.Start(New ProcessStartInfo("mono", "ApiStandIn.exe loja:segredo " & PastaDados & " " & ArquivoRecebidos & " http://localhost:8085/ http://*:80/ws/") With {
            .UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
        For tentativa = 1 To 100
            Try
                Using New TcpClient("localhost", 8085)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Assert.False(api.HasExited, "a API de stubs/ não iniciou")
        Net.ServicePointManager.FindServicePoint(New Uri("http://localhost:8085/")).CloseConnectionGroup("")
    End Sub

    Function Recebidos() As String
        Return If(File.Exists(ArquivoRecebidos), File.ReadAllText(ArquivoRecebidos), "")
    End Function

    ' Puts the ini files beside the exe that hosts the form, as the program finds them, and opens the form.
    Function AbreFormulario() As Clubedepromocoes.FrmPrincipal
        For Each arquivo In {"McBancoFB.ini", "urlScanntech.ini"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, arquivo), Path.Combine(Application.StartupPath, arquivo), True)
        Next
        Directory.CreateDirectory(PastaLogs)
        For Each log In Directory.GetFiles(PastaLogs)
            File.Delete(log)
        Next
        Dim formulario As New Clubedepromocoes.FrmPrincipal
        formulario.Show()
        Return formulario
    End Function

    Function PastaLogs() As String
        Return Path.Combine(Application.StartupPath, "Logs")
    End Function

    ' Clicks botao as its user would, closing each message box the click shows, and gives back their texts.
    Function Clica(botao As Button) As List(Of String)
        Return Mensagens(Sub() botao.PerformClick())
    End Function

    ' Runs acao, closing each message box it shows, and gives back their texts.
    Function Mensagens(acao As Action) As List(Of String)
        Dim textos As New List(Of String)
        Dim fecha As New Timer With {.Interval = 100}
        AddHandler fecha.Tick, Sub()
                                   For Each caixa In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                       textos.Add(CStr(caixa.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(caixa)))
                                       caixa.Close()
                                   Next
                               End Sub
        fecha.Start()
        Try
            acao()
        Finally
            fecha.Stop()
            fecha.Dispose()
            Application.DoEvents()
        End Try
        Return textos
    End Function
End Module
