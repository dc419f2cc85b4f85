' Sends a GET to the company's enderecoAPI plus the given path, with Senha as the Authorization
' header, and returns the response body as text.
Imports System.IO
Imports System.Net

Module EnviaGetModule
    Public Function Enviaget(empresa As empresa, uri As String) As String
        Dim httpRequest As HttpWebRequest = WebRequest.CreateHttp(empresa.enderecoAPI & uri)
        httpRequest.Method = "GET"
        httpRequest.ContentType = "application/json"
        httpRequest.Headers.Add("Authorization", empresa.Senha)
        Dim response As WebResponse
        Dim reader As StreamReader
        Dim responseString As String

        Try
            response = httpRequest.GetResponse
            reader = New StreamReader(response.GetResponseStream)
            responseString = reader.ReadToEnd
            reader.Close()
            Return responseString
        Catch ex As Exception
            ' The number 401 becomes the text "401", so any exception whose text contains it shows
            ' the token message.
            If ex.ToString.Contains(401) Then
                MessageBox.Show("Não autorizado, favor atualizar token de acesso!", "CYNOVIA Integração Clube De Promoçoes", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If

            ' Any failure returns the text "null", not Nothing.
            Return "null"
        End Try
    End Function
End Module
