' Sends HTTP requests through HttpWebRequest and returns the reply as text, as a file on disk, or
' after a multipart file upload. CreateHttpResponse does the shared work: it configures and sends
' one request, optionally writing a body that is gzip-compressed when a content encoding is given.
' HttpRequest and DownloadFile first append parameters to the URL as a query string, then call
' CreateHttpResponse, and then read its response stream. UploadExcelToRENVEREL builds its own
' multipart POST. Each CreateHttpResponse call sets the process-wide certificate callback, so the
' callback also covers every later request in the process.
Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Public Class HttpHelper

    ''' <summary>
    ''' Accepts a server certificate only when the platform reported no SSL policy errors, so an
    ''' untrusted chain or a name mismatch makes the request throw.
    ''' </summary>
    Private Shared Function CheckValidationResult(sender As Object, certificate As X509Certificate, chain As X509Chain, errors As SslPolicyErrors) As Boolean
        Return errors = SslPolicyErrors.None
    End Function

    Public Shared Function CreateHttpResponse(url As String, Optional method As String = "GET", Optional parameters As IDictionary(Of String, String) = Nothing, Optional body As String = Nothing, Optional charset As Encoding = Nothing, Optional cookieContainer As CookieContainer = Nothing, Optional contentType As String = Nothing, Optional userAgent As String = Nothing, Optional contentEncoding As String = Nothing, Optional timeOut As Integer = 600000) As System.Net.HttpWebResponse
        ' This replaces any callback assigned elsewhere in the process, because
        ' ServicePointManager settings are global.
        ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf CheckValidationResult)
        ' The url must use http or https, since the result is treated as an HttpWebRequest.
        Dim request As HttpWebRequest = WebRequest.Create(url)
        ' Every request sent through this method uses HTTP/1.0.
        request.ProtocolVersion = HttpVersion.Version10
        request.Method = method
        request.Timeout = timeOut
        If Not (contentType Is Nothing) Then
            request.ContentType = contentType
        End If
        If Not (userAgent Is Nothing) Then
            request.UserAgent = userAgent
        End If
        If Not (cookieContainer Is Nothing) Then
            request.CookieContainer = cookieContainer
        End If
        If Not (body Is Nothing) Then
            ' Headers can't change once the request stream is open.
            If Not (contentEncoding Is Nothing) Then
                request.Headers.Add(HttpRequestHeader.ContentEncoding, contentEncoding)
                request.Headers.Add(HttpRequestHeader.AcceptEncoding, "gzip, deflate")
            End If
            ' Opening the request stream commits the headers, so content type, user agent, cookies
            ' and encoding must all be set before this line.
            Dim requestStream As Stream = request.GetRequestStream()
            If charset Is Nothing Then
                charset = Encoding.GetEncoding("utf-8")
            End If
            Try
                If Not (contentEncoding Is Nothing) Then
                    Dim data() As Byte = charset.GetBytes(body)
                    Dim stream As New System.IO.Compression.GZipStream(requestStream, System.IO.Compression.CompressionMode.Compress)
                    stream.Write(data, 0, data.Length)
                    ' Closing the GZipStream writes the final compressed block and gzip footer
                    ' into the request stream.
                    stream.Close()
                Else
                    Dim data() As Byte = charset.GetBytes(body)
                    requestStream.Write(data, 0, data.Length)
                End If
            Finally
                requestStream.Close()
            End Try
        End If
        ' For 4xx and 5xx statuses GetResponse throws a WebException instead of returning. A
        ' returned response belongs to the caller, who must close it.
        Return request.GetResponse()
    End Function

    Public Shared Function HttpRequest(url As String, Optional method As String = "GET", Optional parameters As IDictionary(Of String, String) = Nothing, Optional body As String = Nothing, Optional charset As Encoding = Nothing, Optional cookieContainer As CookieContainer = Nothing, Optional contentType As String = Nothing, Optional userAgent As String = Nothing, Optional contentEncoding As String = Nothing, Optional timeOut As Integer = 600000) As String
        ' Builds "k=v" pairs joined by '&'. Only values are escaped, not keys. For {"a":"1","b":"x
        ' y"} the url becomes "url?a=1&b=x%20y". An empty dictionary still appends a bare '?'. No
        ' value may be Nothing, because ToString is called on each one.
        If Not (parameters Is Nothing) Then
            Dim buffer As New StringBuilder()
            Dim i As Integer = 0
            For Each item As KeyValuePair(Of String, String) In parameters
                If i > 0 Then
                    buffer.AppendFormat("&{0}={1}", item.Key, Uri.EscapeDataString(item.Value.ToString()))
                Else
                    buffer.AppendFormat("{0}={1}", item.Key, Uri.EscapeDataString(item.Value.ToString()))
                    i = 1
                End If
            Next
            url = String.Format("{0}?{1}", url, buffer.ToString())
        End If
        ' Nothing is passed for parameters because the query string is already part of url.
        Dim hr As System.Net.HttpWebResponse = CreateHttpResponse(url, method, Nothing, body, charset, cookieContainer, contentType, userAgent, contentEncoding, timeOut)
        Dim respHTML As String = ""
        Dim sr As Stream = hr.GetResponseStream()
        Try
            ' The StreamReader decodes as UTF-8 unless a byte order mark says otherwise. The
            ' charset argument only affects the request body.
            Dim reader As StreamReader = New StreamReader(sr)
            respHTML = reader.ReadToEnd()
        Finally
            sr.Close()
        End Try
        Return respHTML
    End Function

    ''' <summary>
    ''' 下载文件
    ''' </summary>
    Public Shared Function DownloadFile(url As String, path As String, Optional method As String = "GET", Optional parameters As IDictionary(Of String, String) = Nothing, Optional body As String = Nothing, Optional charset As Encoding = Nothing, Optional cookieContainer As CookieContainer = Nothing, Optional contentType As String = Nothing, Optional userAgent As String = Nothing)
        ' Unlike HttpRequest, values are appended without escaping, so the caller must pass them
        ' already URL-encoded.
        If Not (parameters Is Nothing) Then
            Dim buffer As New StringBuilder()
            Dim i As Integer = 0
            For Each item As KeyValuePair(Of String, String) In parameters
                If i > 0 Then
                    buffer.AppendFormat("&{0}={1}", item.Key, item.Value)
                Else
                    buffer.AppendFormat("{0}={1}", item.Key, item.Value)
                    i = 1
                End If
            Next
            url = String.Format("{0}?{1}", url, buffer.ToString())
        End If

        ' No content encoding is passed, so any body is sent uncompressed. The timeout is fixed at
        ' 600000 ms (ten minutes).
        Dim stream As System.IO.Stream = CreateHttpResponse(url, method, Nothing, body, charset, cookieContainer, contentType, userAgent, Nothing, 600000).GetResponseStream()
        Dim fs As FileStream = Nothing
        Dim bufflenth As Integer = 1024
        ' VB array bounds are inclusive, so buff(1024) holds 1025 bytes, and each Read asks for up
        ' to 1025 bytes.
        Dim buff(bufflenth) As Byte
        Dim readnum As Integer = 0
        Try
            ' FileMode.Create overwrites an existing file. The file is opened only after the
            ' response arrives, so a failed request leaves any existing file unchanged.
            fs = New FileStream(path, FileMode.Create)
            While True
                readnum = stream.Read(buff, 0, buff.Length)
                ' Read returns 0 only at the end of the response stream.
                If readnum <= 0 Then
                    Exit While
                End If
                fs.Write(buff, 0, readnum)
                fs.Flush()
            End While
        Finally
            If fs IsNot Nothing Then fs.Close()
            stream.Close()
        End Try
    End Function

    ''' <summary>
    ''' Builds the request directly instead of through CreateHttpResponse, so it keeps the default
    ''' protocol version and timeout. A certificate callback set by an earlier CreateHttpResponse
    ''' call still applies.
    ''' </summary>
    Public Shared Function UploadExcelToRENVEREL(url As String, path As String, cookieContainer As System.Net.CookieContainer, Optional userAgent As String = Nothing) As String
        Dim request As HttpWebRequest = WebRequest.Create(url)
        request.CookieContainer = cookieContainer
        request.AllowAutoRedirect = True
        request.Method = "POST"
        If Not (userAgent Is Nothing) Then
            request.UserAgent = userAgent
        End If

        '处理文件
        '定义post的数据边界，用于分割数据
        Dim boundary As String = DateTime.Now.Ticks.ToString("X")
        '为防止中文乱码，特别指出是utf-8
        request.ContentType = "multipart/form-data;charset=utf-8;boundary=" + boundary
        ' Each part starts with CRLF, "--boundary", CRLF. The closing marker adds "--" after the
        ' boundary to end the body.
        Dim beginboundary() As Byte = System.Text.Encoding.UTF8.GetBytes(vbCrLf + "--" + boundary + vbCrLf)
        Dim endboundary() As Byte = System.Text.Encoding.UTF8.GetBytes(vbCrLf + "--" + boundary + "--" + vbCrLf)
        ' Takes the text after the last backslash. With no backslash, i is -1 and the whole path
        ' becomes the file name.
        Dim i As Integer = path.LastIndexOf("\")
        Dim filename As String = path.Substring(i + 1)

        Dim stream As Stream = request.GetRequestStream()
        Try
            stream.Write(beginboundary, 0, beginboundary.Length)
            ' Four parts are written in this order: "key" holding the file name, "Content-Type"
            ' holding the spreadsheet MIME type, "filename", and finally "file" with the raw file
            ' bytes.
            Dim body As StringBuilder = New StringBuilder(String.Format("Content-Disposition:form-data;name=""key""" + vbCrLf + vbCrLf))
            Dim data() As Byte = System.Text.Encoding.UTF8.GetBytes(body.ToString())
            stream.Write(data, 0, data.Length)
            Dim partData() As Byte = System.Text.Encoding.UTF8.GetBytes(filename)
            stream.Write(partData, 0, partData.Length)

            stream.Write(beginboundary, 0, beginboundary.Length)
            body = New StringBuilder(String.Format("Content-Disposition:form-data;name=""Content-Type""" + vbCrLf + vbCrLf))
            data = System.Text.Encoding.UTF8.GetBytes(body.ToString())
            stream.Write(data, 0, data.Length)
            partData = System.Text.Encoding.UTF8.GetBytes("application/vnd.openxmlformats-officedocument.spreadsheetml.sheet")
            stream.Write(partData, 0, partData.Length)

            stream.Write(beginboundary, 0, beginboundary.Length)
            body = New StringBuilder(String.Format("Content-Disposition:form-data;name=""filename""" + vbCrLf + vbCrLf))
            data = System.Text.Encoding.UTF8.GetBytes(body.ToString())
            stream.Write(data, 0, data.Length)
            partData = System.Text.Encoding.UTF8.GetBytes(filename)
            stream.Write(partData, 0, partData.Length)

            stream.Write(beginboundary, 0, beginboundary.Length)
            body = New StringBuilder(String.Format("Content-Disposition:form-data;name=""file"";filename=""{0}""" + vbCrLf + "Content-Type:application/vnd.openxmlformats-officedocument.spreadsheetml.sheet" + vbCrLf + vbCrLf, filename))
            data = System.Text.Encoding.UTF8.GetBytes(body.ToString())
            stream.Write(data, 0, data.Length)
            ' FileShare.ReadWrite allows the file to be read while another process still has it
            ' open for writing.
            Dim fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Try
                ' ReDim to Length - 1 gives exactly Length bytes, because VB bounds are inclusive.
                ' The whole file is held in memory before it is written to the request.
                ReDim partData(fs.Length - 1)
                fs.Read(partData, 0, partData.Length)
            Finally
                fs.Close()
            End Try
            stream.Write(partData, 0, partData.Length)

            stream.Write(endboundary, 0, endboundary.Length)
        Finally
            stream.Close()
        End Try

        ' The reply is decoded as UTF-8, matching the charset declared in the request's content
        ' type.
        Dim respStream As Stream = request.GetResponse().GetResponseStream()
        Dim respHTML As String = ""
        Try
            Dim reader As StreamReader = New StreamReader(respStream, Encoding.UTF8)
            respHTML = reader.ReadToEnd()
        Finally
            respStream.Close()
        End Try

        Return respHTML
    End Function
End Class
