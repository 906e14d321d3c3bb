' Wraps the data platform's HTTP API as shared functions. Each function builds parameters or a
' JSON body and sends it through OpenDSRequest, which joins apiUri with the endpoint path and
' parses the reply into a JObject. Every call except ServiceUri and Login takes an access token as
' a parameter. Requests carry AppUserAgent from PluginModule, so MakeUserAgent has to run first
' for that header to be filled.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System
Public Class OpenDS
   Public Shared apiUri = "https://open.dataplatform.example/api"
   ''' <summary>
   ''' The function returns its result by assigning to its own name. Requests to "/data/insert" are
   ''' always sent with gzip content encoding and a text/html UTF-8 content type, which replaces any
   ''' type the caller passed. Every other path passes the caller's type through unchanged.
   ''' </summary>
   Public Shared Function OpenDSRequest(ByVal api As String, Optional method As String = "POST", Optional parameters As IDictionary(Of String, String) = Nothing, Optional body As String = Nothing, Optional contenType As String = Nothing) As JObject
       Dim ContentEncoding As String = Nothing
       If api = "/data/insert" Then
           ContentEncoding = "gzip"
           contenType = "text/html;charset=utf-8"
       End If
       OpenDSRequest = JsonConvert.DeserializeObject(HttpHelper.HttpRequest((apiUri + api), method, parameters, body, Nothing, Nothing, contenType, AppUserAgent, ContentEncoding, 600000))
   End Function
   Public Shared Function ServiceUri(ByVal domain As String)
       Dim parameters As New Dictionary(Of String, String)
       parameters.Add("domain", domain)
       Return OpenDSRequest("/service/uri", "POST", parameters)
   End Function
   Public Shared Function Login(ByVal domain As String, ByVal username As String, ByVal password As String) As JObject
       ' Each value is percent-escaped, so an "&" or "=" in a password cannot split the form body
       ' into extra fields.
       Dim body As String = String.Format("domain={0}&username={1}&password={2}", Uri.EscapeDataString(domain), Uri.EscapeDataString(username), Uri.EscapeDataString(password))
       Return OpenDSRequest("/opends_token/login", "POST", Nothing, body, "application/x-www-form-urlencoded")
   End Function
   Public Shared Function DsCreate(ByVal token As String, ByVal dsName As String) As JObject
       Dim parameters As New Dictionary(Of String, String)
       parameters.Add("access_token", token)
       parameters.Add("name", dsName)
       Return OpenDSRequest("/ds/create", "POST", parameters)
   End Function
   Public Shared Function TbCreate(ByVal token As String, ByVal tbName As String, ByVal dsId As String, ByVal schema As List(Of Dictionary(Of String, String)), Optional uniqKey As List(Of String) = Nothing, Optional title As String = Nothing, Optional remark As String = Nothing, Optional dereplication As Integer = 1) As JObject
       Dim parameters As New Dictionary(Of String, String)
       parameters.Add("access_token", token)
       ' Optional arguments left as Nothing are still sent, as JSON nulls under their keys, and
       ' dereplication defaults to 1.
       Dim body As New Dictionary(Of String, Object)
       body.Add("name", tbName)
       body.Add("ds_id", dsId)
       body.Add("schema", schema)
       body.Add("uniq_key", uniqKey)
       body.Add("title", title)
       body.Add("remark", remark)
       body.Add("dereplication", dereplication)
       Return OpenDSRequest("/tb/create", "POST", parameters, JsonConvert.SerializeObject(body))
   End Function

   Public Shared Function DataInsert(ByVal token As String, ByVal tbId As String, ByVal fields As List(Of String), ByVal data As List(Of ArrayList)) As JObject
       Dim parameters As New Dictionary(Of String, String)
       parameters.Add("access_token", token)
       parameters.Add("tb_id", tbId)
       ' Field names go as a JSON array in the parameters, and rows go as a JSON array of arrays
       ' in the body; the two are matched by position. For example, fields ["a","b"] with one row
       ' [1, "x"] sends the body [[1,"x"]].
       parameters.Add("fields", JsonConvert.SerializeObject(fields))
       Return OpenDSRequest("/data/insert", "POST", parameters, JsonConvert.SerializeObject(data))
   End Function

   Public Shared Function TbCommit(ByVal token As String, ByVal tbId As String) As JObject
       Dim parameters As New Dictionary(Of String, String)
       parameters.Add("access_token", token)
       parameters.Add("tb_id", tbId)
       Return OpenDSRequest("/tb/commit", "POST", parameters)
   End Function
   Public Shared Function FieldList(ByVal token As String, ByVal tbId As String) As JObject
       Dim parameters As New Dictionary(Of String, String)
       parameters.Add("access_token", token)
       parameters.Add("tb_id", tbId)
       Return OpenDSRequest("/field/list", "POST", parameters)
   End Function
   Public Shared Function TbQuery(ByVal token As String, ByVal tbId As String, ByVal fields As List(Of String)) As JObject
       Dim parameters As New Dictionary(Of String, String)
       parameters.Add("access_token", token)
       parameters.Add("tb_id", tbId)
       ' The fields are serialized the same way as in DataInsert, and no body is sent.
       parameters.Add("fields", JsonConvert.SerializeObject(fields))
       Return OpenDSRequest("/tb/query", "POST", parameters)
   End Function
End Class
