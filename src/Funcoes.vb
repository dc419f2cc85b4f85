' Posts one synchronization log entry to a remote web service as a form-encoded HTTP POST, then
' reads the service's reply to the end.
Imports FirebirdSql.Data.FirebirdClient
Imports FirebirdSql.Data
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.Net
Imports System.Web.Script.Serialization


Module Funcoes
    Function EnviaLogSincronismo(ByVal codScanntech As String, ByVal id_local As String) As Boolean
        Dim parametros As String
        Dim resp_txt As String


        parametros = "usuario=1"
        parametros += "&senha=YOUR_PASSWORD"
        parametros &= "&funcao=cadastra_log_sincronismo"
        ' The codes are inserted without quotes, so they must be numeric text for the JSON to
        ' parse; for example "12" and "3" give {"logsincronia":
        ' [{"COD_SCANNTECH":12,"ID_LOCAL":3,"NOAPK":"<main form caption>"}]}.
        parametros &= "&json={""logsincronia"": [{""COD_SCANNTECH"":" & codScanntech & ",""ID_LOCAL"":" & id_local & ",""NOAPK"":""" & FrmPrincipal.Text & """}]} "
        Dim URi As String = "http://sincronismo.example/ws/"
        Dim req As HttpWebRequest = WebRequest.CreateHttp(URi)
        Dim resp As WebResponse
        Dim reader As StreamReader

        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(parametros)
        req.Method = "POST"
        req.ContentType = "application/x-www-form-urlencoded"
        ' ContentLength counts UTF-8 bytes, not characters, so a non-ASCII caption still yields
        ' the correct length.
        req.ContentLength = Encoding.UTF8.GetBytes(parametros).Length
        Try
            Dim writer As Stream = req.GetRequestStream()
            writer.Write(byteArray, 0, byteArray.Length)
            writer.Close()

        Catch ex As Exception

        End Try
        ' This sends the request and waits; network or HTTP error statuses raise here, uncaught.
        resp = req.GetResponse()

        reader = New StreamReader(resp.GetResponseStream())

        resp_txt = reader.ReadToEnd()

        reader.Close()
        ' Reaching this line means the reply was read, so failures surface as exceptions rather
        ' than False.
        Return True
    End Function

End Module
