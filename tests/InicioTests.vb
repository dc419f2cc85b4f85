''' <summary>
''' Opens the form against prepared database rows and checks what the start-up shows: the
''' configuration fields, the tray icon and the timer interval (10 Minutos = 600000 ms). It also
''' checks that the integrator table is created again when missing. A second test deletes both ini
''' files and checks that each one gets its own warning.
''' </summary>
Public Class InicioTests
    <Fact>
    Public Sub InicioMostraConfiguracaoDoBancoECriaTabelaDoIntegrador()
        LimpaBanco()
        Executa("UPDATE TBL_CDP_CONFIG SET IDEMPRESA='12', IDLOCAL='34', INTERVALO_ENVIO='10 Minutos'")
        ' Closes pooled connections before the table is dropped.
        FirebirdSql.Data.FirebirdClient.FbConnection.ClearAllPools()
        If Linhas("select 1 from rdb$relations where rdb$relation_name='TBL_CDP_INTEGRADOR'").Any() Then Executa("DROP TABLE TBL_CDP_INTEGRADOR")
        Using formulario = AbreFormulario()
            Assert.True(formulario.Visible)
            Assert.True(formulario.ntfintegracao.Visible)
            Assert.Equal("12", formulario.txtCodEmpresa.Text)
            Assert.Equal("34", formulario.txtCodLocal.Text)
            ' The password field shows a mask, not the stored header.
            Assert.Equal("*****", formulario.txtSenhaAPI.Text)
            Assert.Equal("http://localhost:8085", formulario.cmbURL.SelectedItem)
            Assert.Equal("10 Minutos", formulario.cmbIntervalo.SelectedItem)
            Assert.Equal(600000, formulario.TimerEnviaVendas.Interval)
        End Using
        Assert.Single(Linhas("select 1 from rdb$relations where rdb$relation_name='TBL_CDP_INTEGRADOR'"))
    End Sub

    <Fact>
    Public Sub InicioSemOsArquivosIniAvisaDeCadaUm()
        ' The deleted files come back when AbreFormulario next copies them.
        For Each arquivo In {"McBancoFB.ini", "urlScanntech.ini"}
            File.Delete(Path.Combine(Application.StartupPath, arquivo))
        Next
        Using formulario As New Clubedepromocoes.FrmPrincipal
            Assert.Equal({"Nao foi localizado o arquivo de configuração de base de dados", "Nao foi localizado o arquivo de configuração de URL"}, Mensagens(Sub() formulario.Show()))
        End Using
    End Sub
End Class
