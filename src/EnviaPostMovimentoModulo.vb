Imports System.IO
Imports System.Net
Imports System.Text

Module EnviaPostMovimentoModulo
    ''' <summary>
    ''' Returns the HTTP status code as text, for example "200", or the WebExceptionStatus number
    ''' when the request failed, for example "7" when the server answered with an error status.
    ''' </summary>
    Public Function EnviaPostMovimento(ByVal empresa As Empresa, ByVal uri As String, ByVal jsonPost As String) As String
        Dim httpResponse As HttpWebResponse
        Dim httpRequest As HttpWebRequest = WebRequest.CreateHttp(empresa.enderecoAPI & uri)
        httpRequest.Headers.Add("pdv-version", empresa.versaoPDV)
        httpRequest.Headers.Add("backEnd-version", empresa.versaobackend)
        httpRequest.Headers.Add("Authorization", empresa.Senha)
        httpRequest.Method = "POST"
        httpRequest.ContentType = "application/json"
        ' Length is the UTF-8 byte count, not the character count: "ação" has 4 characters but 6
        ' bytes.
        httpRequest.ContentLength = System.Text.Encoding.UTF8.GetBytes(jsonPost).Length

        Dim data() As Byte = System.Text.Encoding.UTF8.GetBytes(jsonPost)

        Try
            Dim stream As Stream = httpRequest.GetRequestStream 'retorna a stream do request
            stream.Write(data, 0, data.Length)
            stream.Close()
        Catch ex As Exception
        End Try

        Dim responseString As String
        responseString = 0

        Try
            httpResponse = httpRequest.GetResponse 'obtenho o http response
        Catch ex As WebException
            responseString = ex.Status
            ex.Response?.Close()
        End Try

        Dim statusCode As String
        ' 7 is WebExceptionStatus.ProtocolError, so a rejected request returns "7" instead of its
        ' HTTP code.
        If responseString <> 0 Then
            statusCode = responseString
        Else
            statusCode = httpResponse.StatusCode
            httpResponse.Close()
        End If

        Return statusCode

    End Function
End Module
