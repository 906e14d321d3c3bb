' Stand-in for the data platform server (the real one can't be had here): it serves the calls the
' add-in makes, as ../shared/server-api.md lists them, on 127.0.0.1 from data seeded from a JSON
' file, and keeps what uploads create or replace for the rest of its run.
Imports System.Text

Public Module Program
    ''' <summary>Arguments: [port] [seed file]; 8090 and seed.json beside the program by default.</summary>
    Public Sub Main(args As String())
        Dim port = If(args.Length > 0, CInt(args(0)), 8090)
        Dim seed = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "seed.json"))
        Dim server As New Server(seed)
        Console.WriteLine("data platform stand-in on http://127.0.0.1:" & port)
        server.Serve(port)
    End Sub
End Module

Public Class Server
    Private ReadOnly seed As JObject
    Private ReadOnly sessions As New HashSet(Of String)
    ''' <summary>Domain and user of logins that failed, which now need the picture's code.</summary>
    Private ReadOnly needCode As New HashSet(Of String)
    ''' <summary>The code shown in the last picture of each session id.</summary>
    Public ReadOnly Codes As New Dictionary(Of String, String)
    Private ReadOnly excels As New Dictionary(Of String, Byte())
    Private ReadOnly tasks As New Dictionary(Of String, JObject)
    Private ReadOnly random As New Random()
    Private listener As HttpListener

    Public Sub New(seedFile As String)
        seed = JObject.Parse(File.ReadAllText(seedFile))
    End Sub

    ''' <summary>Answers requests on 127.0.0.1:port, one at a time, until Stop.</summary>
    Public Sub Serve(port As Integer)
        listener = New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception When Not listener.IsListening
                Exit While
            End Try
            Try
                Handle(context)
            Catch ex As Exception
                Reply(context, Fail(ex.Message))
            End Try
        End While
    End Sub

    Public Sub [Stop]()
        listener.Stop()
    End Sub

    Private Shared Function Ok(result As JToken) As JObject
        Return New JObject From {{"status", 0}, {"result", result}, {"errstr", ""}}
    End Function

    Private Shared Function Fail(errstr As String) As JObject
        Return New JObject From {{"status", 1}, {"result", Nothing}, {"errstr", errstr}}
    End Function

    Private Shared Sub Reply(context As HttpListenerContext, json As JObject)
        Send(context, Encoding.UTF8.GetBytes(json.ToString()), "application/json; charset=utf-8")
    End Sub

    ''' <summary>The length is set, since an HTTP/1.0 client otherwise waits for the connection to close.</summary>
    Private Shared Sub Send(context As HttpListenerContext, bytes As Byte(), contentType As String)
        context.Response.ContentType = contentType
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Private Shared Function ReadForm(context As HttpListenerContext, body As Byte()) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each key As String In context.Request.QueryString
            form(key) = context.Request.QueryString(key)
        Next
        For Each pair In Encoding.UTF8.GetString(body).Split("&"c).Where(Function(p) p <> "")
            Dim parts = pair.Split({"="c}, 2)
            form(Uri.UnescapeDataString(parts(0))) = Uri.UnescapeDataString(If(parts.Length > 1, parts(1), "").Replace("+", " "))
        Next
        Return form
    End Function

    Private Sub Handle(context As HttpListenerContext)
        Dim body = New BinaryReader(context.Request.InputStream).ReadBytes(CInt(Math.Max(0, context.Request.ContentLength64)))
        Dim api = context.Request.Url.AbsolutePath
        If api = "/api/register/pic" Then
            Send(context, Picture(context.Request.QueryString("session_id")), "image/png")
            Return
        End If
        Dim form = If(api = "/api/excel/upload", Nothing, ReadForm(context, body))
        If api = "/api/user/login" Then
            Reply(context, Login(context, form))
        ElseIf context.Request.Cookies("sid") Is Nothing OrElse Not sessions.Contains(context.Request.Cookies("sid").Value) Then
            Reply(context, Fail("未登录"))
        Else
            Reply(context, Answer(api, form, context, body))
        End If
    End Sub

    Private Function Login(context As HttpListenerContext, form As Dictionary(Of String, String)) As JObject
        Dim who = form("domain") + "/" + form("username")
        If needCode.Contains(who) Then
            Dim sessionId = If(form.ContainsKey("session_id"), form("session_id"), "")
            Dim code As String = Nothing
            If Not Codes.TryGetValue(sessionId, code) OrElse code <> form("verify_code_pic") Then
                Return Fail("需要图片验证码")
            End If
            Codes.Remove(sessionId)
        End If
        Dim user = seed("users").FirstOrDefault(Function(u) u("domain").ToString() = form("domain") AndAlso u("username").ToString() = form("username"))
        If user Is Nothing OrElse user("password").ToString() <> form("password") Then
            needCode.Add(who)
            Return Fail("用户名或密码错误")
        End If
        needCode.Remove(who)
        Dim sid = Guid.NewGuid().ToString("N")
        sessions.Add(sid)
        context.Response.SetCookie(New Cookie("sid", sid, "/"))
        Return Ok(New JObject From {{"username", form("username")}})
    End Function

    ''' <summary>A PNG showing a new four-digit code for the session id.</summary>
    Private Function Picture(sessionId As String) As Byte()
        Dim code = random.Next(10000).ToString("0000")
        Codes(sessionId) = code
        Using bitmap As New Bitmap(68, 38), g = Graphics.FromImage(bitmap), stream As New MemoryStream()
            g.Clear(Color.White)
            g.DrawString(code, New Font(FontFamily.GenericSansSerif, 14), Brushes.Black, 4, 8)
            bitmap.Save(stream, Imaging.ImageFormat.Png)
            Return stream.ToArray()
        End Using
    End Function

    Private Function Answer(api As String, form As Dictionary(Of String, String), context As HttpListenerContext, body As Byte()) As JObject
        Select Case api
            Case "/api/folder/list"
                Return Ok(seed("folders"))
            Case "/api/tb/preview"
                Dim table = FindTable(form("tb_id"))
                Return Ok(New JObject From {{"fields", table("fields")}, {"data", New JArray(table("data").Take(CInt(form("limit"))))}})
            Case "/api/tb/schema"
                Return Ok(New JObject From {{"fields", FindTable(form("tb_id"))("fields")}})
            Case "/api/tb/check_field_dependency"
                Return Ok(New JObject From {{"can_del", If(Depended(form("tb_id"), JArray.Parse(form("del_field_titles"))), 0, 1)}})
            Case "/api/excel/upload"
                Dim excelId = "excel_" + Guid.NewGuid().ToString("N")
                excels(excelId) = UploadedFile(context.Request.ContentType, body)
                Return Ok(New JObject From {{"excel_id", excelId}})
            Case "/api/excel/preview"
                Return Ok(New JArray(OpenExcel(form("excel_id")).Worksheets.Select(Function(ws) SheetInfo(New Sheet(ws), True))))
            Case "/api/excel/parser"
                Dim book = OpenExcel(form("excel_id"))
                Dim info As New JArray
                For Each name In JArray.Parse(form("sheet_names"))
                    Dim ws As IXLWorksheet = Nothing
                    If Not book.TryGetWorksheet(name.ToString(), ws) Then
                        Return Ok(NewTask(New JObject From {{"status", 2}, {"error_msg", "找不到工作表：" + name.ToString()}}))
                    End If
                    info.Add(SheetInfo(New Sheet(ws), False))
                Next
                Return Ok(NewTask(New JObject From {{"status", 1}, {"info", info}}))
            Case "/api/task/status"
                If Not tasks.ContainsKey(form("task_id")) Then Return Fail("任务不存在")
                Return Ok(tasks(form("task_id")))
            Case "/api/excel/create"
                Return Ok(Create(form))
            Case "/api/excel/replace"
                Return Replace(form)
        End Select
        Return Fail("未知接口：" + api)
    End Function

    Private Function NewTask(state As JObject) As String
        Dim taskId = "task_" + Guid.NewGuid().ToString("N")
        tasks(taskId) = state
        Return taskId
    End Function

    Private Function FindTable(tbId As String) As JObject
        If seed("tables")(tbId) Is Nothing Then Throw New Exception("工作表不存在：" + tbId)
        Return seed("tables")(tbId)
    End Function

    Private Function Depended(tbId As String, titles As JArray) As Boolean
        Dim used = If(seed("dependencies")(tbId), New JArray())
        Return titles.Any(Function(t) used.Any(Function(u) u.ToString() = t.ToString()))
    End Function

    Private Function OpenExcel(excelId As String) As XLWorkbook
        If Not excels.ContainsKey(excelId) Then Throw New Exception("文件不存在：" + excelId)
        Return New XLWorkbook(New MemoryStream(excels(excelId)))
    End Function

    ''' <summary>The bytes of the multipart part named "file".</summary>
    Private Shared Function UploadedFile(contentType As String, body As Byte()) As Byte()
        Dim boundary = contentType.Substring(contentType.IndexOf("boundary=") + 9)
        Dim text = Encoding.GetEncoding(28591).GetString(body)
        Dim part = text.IndexOf("name=""file""")
        If part < 0 Then Throw New Exception("缺少文件")
        Dim start = text.IndexOf(vbCrLf + vbCrLf, part) + 4
        Dim finish = text.IndexOf(vbCrLf + "--" + boundary, start)
        Return body.Skip(start).Take(finish - start).ToArray()
    End Function

    ''' <summary>A sheet's entry: name, row_offset, schema and, where it can't be read, errmsg.</summary>
    Private Shared Function SheetInfo(sheet As Sheet, withOffset As Boolean) As JObject
        Dim info As New JObject From {{"name", sheet.Name}}
        If withOffset Then info("row_offset") = sheet.HeaderRow
        info("schema") = New JArray(sheet.Titles.Select(Function(t, i) New JObject From {
            {"name", t}, {"type", If(sheet.Rows.All(Function(r) IsNumeric(r(i))), 2, 1)}}))
        If sheet.Errmsg IsNot Nothing Then info("errmsg") = sheet.Errmsg
        Return info
    End Function

    Private Function Create(form As Dictionary(Of String, String)) As JArray
        Dim folder = seed("folders").SelectTokens("$..[?(@.folder_id)]").FirstOrDefault(Function(f) f("folder_id").ToString() = form("folder_id"))
        Dim book = OpenExcel(form("excel_id"))
        Dim results As New JArray
        For Each name In JArray.Parse(form("sheet_names"))
            Dim sheet As New Sheet(book.Worksheet(name.ToString()))
            If folder Is Nothing OrElse sheet.Errmsg IsNot Nothing Then
                results.Add(New JObject From {{"status", 1}, {"errmsg", If(sheet.Errmsg, "文件夹不存在")}})
                Continue For
            End If
            Dim tbId = "tb_" + Guid.NewGuid().ToString("N").Substring(0, 12)
            seed("tables")(tbId) = New JObject From {
                {"fields", New JArray(sheet.Titles.Select(Function(t) New JObject From {{"title", t}}))},
                {"data", New JArray(sheet.Rows.Select(Function(r) New JArray(r)))}}
            folder("tb_list").Value(Of JArray)().Add(New JObject From {{"tb_id", tbId}, {"name", form("tb_name")}, {"type", "excel"}})
            results.Add(New JObject From {{"status", 0}, {"task_id", NewTask(New JObject From {{"status", 1}})}, {"tb_id", tbId}})
        Next
        Return results
    End Function

    ''' <summary>
    ''' Gives the table the sheet's rows: flagged fields stay and are filled by the platform, mapped
    ''' fields take their sheet column, deleted fields go and added fields come last.
    ''' </summary>
    Private Function Replace(form As Dictionary(Of String, String)) As JObject
        Dim table = FindTable(form("tb_id"))
        Dim sheet As New Sheet(OpenExcel(form("excel_id")).Worksheet(form("sheet_name")))
        If sheet.Errmsg IsNot Nothing Then Return Fail(sheet.Errmsg)
        Dim mapping = JObject.Parse(form("tb_title_ex_title_mapping"))
        Dim deleted = JArray.Parse(form("del_field_titles"))
        If Depended(form("tb_id"), deleted) Then Return Fail("字段被其他对象依赖，不能删除")
        Dim fields As New JArray
        Dim sources As New List(Of String)
        For Each field In table("fields")
            Dim title = field("title").ToString()
            If field("flag") IsNot Nothing Then
                fields.Add(field)
                sources.Add(Nothing)
            ElseIf mapping(title) IsNot Nothing Then
                fields.Add(field)
                sources.Add(mapping(title).ToString())
            ElseIf Not deleted.Any(Function(d) d.ToString() = title) Then
                Return Fail("字段未映射：" + title)
            End If
        Next
        For Each title In JArray.Parse(form("add_field_titles"))
            fields.Add(New JObject From {{"title", title}})
            sources.Add(title.ToString())
        Next
        Dim data As New JArray
        For row = 0 To sheet.Rows.Count - 1
            Dim values = sheet.Rows(row)
            data.Add(New JArray(sources.Select(Function(s) If(s Is Nothing, CObj(row + 1), values(sheet.Titles.IndexOf(s))))))
        Next
        table("fields") = fields
        table("data") = data
        Return Ok(Nothing)
    End Function
End Class

''' <summary>A worksheet read as a header row of titles and the rows of values below it.</summary>
Public Class Sheet
    Public ReadOnly Name As String
    Public ReadOnly HeaderRow As Integer = 1
    Public ReadOnly Titles As New List(Of String)
    Public ReadOnly Rows As New List(Of List(Of String))
    Public ReadOnly Errmsg As String

    Public Sub New(ws As IXLWorksheet)
        Name = ws.Name
        Dim used = ws.RangeUsed()
        If used Is Nothing Then
            Errmsg = "工作表无数据"
            Return
        End If
        HeaderRow = used.FirstRow().RowNumber()
        Titles.AddRange(used.FirstRow().Cells().Select(Function(c) c.GetFormattedString()))
        For Each row In used.Rows().Skip(1)
            Rows.Add(row.Cells().Select(Function(c) c.GetFormattedString()).ToList())
        Next
        If Titles.Where(Function(t, i) t = "" AndAlso Rows.Any(Function(r) r(i) <> "")).Any() Then
            Errmsg = "工作表无数据或存在无表头数据列"
        End If
    End Sub
End Class
