' Wraps an HTTP JSON API rooted at apiUri. RENVERELRequest turns a dictionary into a form body,
' sends it with the instance's single cookie container and parses the reply into a JObject, and
' most of the small public methods each call one endpoint through it. A session cookie set by
' Login stays in that container, so calls made afterwards carry it. ExcelCreate2 and ExcelReplace2
' chain the wrappers: upload, preview, submit a parse task, poll its status, then create or
' replace a table. They report the stage that failed as a dictionary with a numeric status and a
' reason, and they block the calling thread while polling.
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.Uri

''' <summary>
''' Keeps one cookie container for the life of the instance, so the session cookie set by Login goes
''' along with every later RENVERELRequest and upload made through this instance. isLogin turns true only
''' in Login.
''' </summary>
Public Class RENVERELHelper
    Private cookieContainer = New CookieContainer
    Private isLogin = False
    ''' <summary>
    ''' Public and prefixed to every endpoint path, so "/api/folder/list" becomes apiUri +
    ''' "/api/folder/list"; changing it redirects every call made through this instance, including
    ''' uploads and RegisterPic.
    ''' </summary>
    Public apiUri = "https://www.renverel.cn"
    ''' <summary>
    ''' Reads only the local flag and makes no request, so a session that has ended on the server
    ''' still reads as True here.
    ''' </summary>
    Public Function CheckLogin() As Boolean
        Return isLogin
    End Function

    ''' <summary>
    ''' Builds an optional form body from body and an optional query from parameters, sends both
    ''' through HttpHelper with the shared cookie container, and deserializes the response text; a
    ''' JSON object in the reply comes back as a JObject.
    ''' </summary>
    Public Function RENVERELRequest(ByVal api As String, Optional method As String = "GET", Optional parameters As IDictionary(Of String, String) = Nothing, Optional body As IDictionary(Of String, String) = Nothing) As JObject
        Dim contentType As String = Nothing
        Dim postData As String = Nothing
        If Not contentType Then
            contentType = "application/x-www-form-urlencoded"
        End If
        ' Values are percent-escaped with Uri.EscapeDataString but keys are inserted as they are,
        ' so body {"a": "x y", "b": "1"} gives "a=x%20y&b=1"; the pairs follow the dictionary's
        ' enumeration order.
        If body IsNot Nothing And contentType = "application/x-www-form-urlencoded" Then
            postData = ""
            For Each kvp As KeyValuePair(Of String, String) In body
                ' An empty postData marks the first pair, which gets no leading "&".
                If postData = "" Then
                    postData += String.Format("{0}={1}", kvp.Key, EscapeDataString(kvp.Value.ToString))
                Else
                    postData += String.Format("&{0}={1}", kvp.Key, EscapeDataString(kvp.Value.ToString))
                End If

            Next
        End If
        ' When body is Nothing, postData stays Nothing, so only the URL and query go out.
        Return JsonConvert.DeserializeObject(HttpHelper.HttpRequest(apiUri + api, method, parameters, postData, Nothing, cookieContainer, contentType, AppUserAgent, Nothing, 600000))
    End Function

    ''' <summary>
    ''' Milliseconds since the Unix epoch in UTC, rounded by Convert.ToInt64; 1.5 seconds after the
    ''' epoch gives 1500.
    ''' </summary>
    Public Function GenSessionId() As Long
        Return Convert.ToInt64((DateTime.UtcNow - New DateTime(1970, 1, 1, 0, 0, 0, 0)).TotalMilliseconds) '精确到毫秒
    End Function
    ''' <summary>
    ''' source is an Integer and is converted to its string form when stored in the String
    ''' dictionary, so the default 3 is sent as "3".
    ''' </summary>
    Public Function Login(ByVal domain As String, ByVal username As String, ByVal password As String, Optional ByVal sessionId As String = "", Optional ByVal verifyCodePic As String = "", Optional ByVal source As Integer = 3) As JObject
        Dim dic As New Dictionary(Of String, String) From {
            {"domain", domain},
            {"username", username},
            {"password", password},
            {"source", source}
        }

        ' session_id and verify_code_pic are added only together, and only when a non-empty
        ' sessionId is given; an empty verifyCodePic is still sent in that case.
        If sessionId <> "" Then
            dic("session_id") = sessionId
            dic("verify_code_pic") = verifyCodePic
        End If


        Dim json = RENVERELRequest("/api/user/login", "POST", , dic)
        ' Only status 0 sets the flag. If reading status throws, the exception is swallowed and
        ' json is still returned. A failed later login never clears a flag set earlier.
        Try
            If Int(json("status")) = 0 Then
                isLogin = True
            End If
        Catch ex As Exception
        End Try
        Return json
    End Function

    ''' <summary>
    ''' sessionId is appended to the query string without escaping. The caller gets the
    ''' HttpWebResponse itself and has to close it.
    ''' </summary>
    Public Function RegisterPic(ByVal sessionId As String) As HttpWebResponse
        Return HttpHelper.CreateHttpResponse(apiUri + "/api/register/pic?session_id=" + sessionId, "GET", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 600000)
    End Function

    Public Function FolderList() As JObject
        Return RENVERELRequest("/api/folder/list")
    End Function

    ''' <summary>
    ''' Uses the same cookie container, so the upload carries whatever session cookie Login stored.
    ''' </summary>
    Public Function ExcelUpload(ByVal filePath As String) As JObject
        Return JsonConvert.DeserializeObject(HttpHelper.UploadExcelToRENVEREL(apiUri + "/api/excel/upload", filePath, cookieContainer, AppUserAgent))
    End Function

    Public Function ExcelPreview(ByVal excelId As String) As JObject
        Dim dic As New Dictionary(Of String, String) From {
            {"excel_id", excelId}
        }
        Return RENVERELRequest("/api/excel/preview", "POST", , dic)
    End Function

    'sheet_names是要解析的sheet名List
    'row_offsets是头部偏移行List，按照sheet_names的顺序排列
    'udt是每个sheet每个列头的解析结果，按照sheet_names, sheet中列顺序排列，包括列的名字和解析出的类型。
    'udt格式如下 [[{"type": 1}, {"type": 2}], [{"type": 4}, {"type": 1}]]
    '上面的数组对应的含义是，第一个sheet的两列，分别由用户设置为类型1和类型2，第二个sheet的两列，分别由用户设置为类型4和类型1
    'rowoffsets=["1", "1"], sheetnames=["sheet1", "sheet2"]
    '上面的数组对应的含义是，第一个sheet按照第一行作为表字段，第二个sheet按照第二行作为表字段。
    Public Function ExcelParse(ByVal excelId As String, ByVal sheetNames As List(Of String), ByVal row_offsets As List(Of Integer), ByVal udt As List(Of List(Of Dictionary(Of String, Integer)))) As JObject
        ' Each list is sent as a JSON string inside a form field. For example, sheetNames
        ' ["sheet1"] gives "[\"sheet1\"]", row_offsets [1] gives "[1]", and one sheet with two
        ' columns gives "[[{\"type\":1},{\"type\":2}]]". The three lists are matched up by
        ' position.
        Dim dic As New Dictionary(Of String, String) From {
            {"excel_id", excelId},
            {"sheet_names", JsonConvert.SerializeObject(sheetNames)},
            {"row_offsets", JsonConvert.SerializeObject(row_offsets)},
            {"udt", JsonConvert.SerializeObject(udt)}
        }
        Return RENVERELRequest("/api/excel/parser", "POST", , dic)
    End Function

    ''' <summary>
    ''' sheetNames is serialized to JSON as in ExcelParse, while tbName and folderId go in as plain
    ''' strings.
    ''' </summary>
    Public Function ExcelCreate(ByVal excelId As String, ByVal sheetNames As List(Of String), ByVal tbName As String, ByVal folderId As String) As JObject
        Dim dic As New Dictionary(Of String, String) From {
            {"excel_id", excelId},
            {"sheet_names", JsonConvert.SerializeObject(sheetNames)},
            {"tb_name", tbName},
            {"folder_id", folderId}
        }
        Return RENVERELRequest("/api/excel/create", "POST", , dic)
    End Function

    Public Function TaskStatus(ByVal taskId As String) As JObject
        Dim dic As New Dictionary(Of String, String) From {
            {"task_id", taskId}
        }
        ' The dictionary is passed as the parameters argument of a GET rather than as a body, so
        ' task_id travels in the query string.
        Return RENVERELRequest("/api/task/status", "GET", dic)
    End Function


    Public Function TbSchema(ByVal tbId As String) As JObject
        Dim dic As New Dictionary(Of String, String) From {
            {"tb_id", tbId}
        }
        Return RENVERELRequest("/api/tb/schema", "POST", , dic)
    End Function


    Public Function ExcelReplace(ByVal excelId As String, ByVal tbId As String, ByVal sheetName As String, ByVal tbTitleExTitleMapping As Dictionary(Of String, String), ByVal addFieldTitles As List(Of String), ByVal delFieldTitles As List(Of String), Optional ByVal force As Integer = 1) As JObject
        Dim dic As New Dictionary(Of String, String) From {
            {"excel_id", excelId},
            {"tb_id", tbId},
            {"sheet_name", sheetName},
            {"tb_title_ex_title_mapping", JsonConvert.SerializeObject(tbTitleExTitleMapping)},
            {"add_field_titles", JsonConvert.SerializeObject(addFieldTitles)},
            {"del_field_titles", JsonConvert.SerializeObject(delFieldTitles)},
            {"force", force}
        }
        Return RENVERELRequest("/api/excel/replace", "POST", , dic)
    End Function

    ''' <summary>
    ''' limit is converted to a string, so the default sends "1000".
    ''' </summary>
    Public Function TbPreview(ByVal tbId As String, Optional ByVal limit As Integer = 1000) As JObject
        Dim dic As New Dictionary(Of String, String) From {
            {"tb_id", tbId},
            {"limit", limit}
        }
        Return RENVERELRequest("/api/tb/preview", "POST", , dic)
    End Function

    ''' <summary>
    ''' No return type is declared, so the JObject comes back typed as Object.
    ''' </summary>
    Public Function CheckFieldDependency(ByVal tbId As String, ByVal delFieldTitle As List(Of String))
        Dim dic As New Dictionary(Of String, String) From {
            {"tb_id", tbId},
            {"del_field_titles", JsonConvert.SerializeObject(delFieldTitle)}
        }
        Return RENVERELRequest("/api/tb/check_field_dependency", "POST", , dic)
    End Function

    '======================================================================================================
    Public Function ExcelCreate2(ByVal filePath As String, ByVal tbName As String, ByVal folderId As String, ByVal sheetName As String) As Dictionary(Of String, Object)
        ' Returns status 0 with the create result, or a failing stage: 1 upload, 2 preview,
        ' sheet missing or sheet error, 3 parse submit, 4 three failed status queries, 5 parse task
        ' failed or still running, 6 create call failed, 7 create task failed or still running.
        Dim json As JObject

        '上传excel到BDP
        json = ExcelUpload(filePath)
        If Int(json("status")) <> 0 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 1},
                {"reason", "上传失败：" + json("errstr").ToString()}
            }
        End If
        ' excel_id is the handle that every later call in this method passes back to the server.
        Dim excelId As String = json("result")("excel_id").ToString()

        '预览excel并取返回json
        json = ExcelPreview(excelId)
        If Int(json("status")) <> 0 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 2},
                {"reason", "预览失败：" + json("errstr").ToString()}
            }
        End If

        '根据预览excel的返回json，提取需要的sheet_names，schema_infos，row_offsets
        Dim sheetNames As List(Of String) = New List(Of String) From {sheetName}
        Dim schemaInfos As New List(Of List(Of Dictionary(Of String, Integer)))
        Dim schemaInfo As New List(Of Dictionary(Of String, Integer))
        ' Left as an untyped Nothing so the check below can tell whether the loop found a match.
        Dim sheetJson
        ' Takes the first preview sheet whose name equals sheetName exactly (the comparison is
        ' case-sensitive) and ignores the others.
        For Each sheet In json("result")
            If sheet("name").ToString() = sheetName Then
                sheetJson = sheet
                Exit For
            End If
        Next
        If sheetJson Is Nothing Then
            Return New Dictionary(Of String, Object) From {
                    {"status", 2},
                    {"reason", "预览失败：获取不到符合的sheet"}
                }
        End If
        ' A sheet can come back in a successful preview and still carry its own errmsg, which
        ' stops the method here.
        If sheetJson("errmsg") IsNot Nothing Then
            Return New Dictionary(Of String, Object) From {
                    {"status", 2},
                    {"reason", sheetJson("errmsg").ToString()}
                }
        End If
        ' Copies each column's type in schema order into a one-sheet udt, so schema
        ' [{type:1},{type:2}] becomes [[{"type":1},{"type":2}]].
        For Each colJson In sheetJson("schema")
            schemaInfo.Add(New Dictionary(Of String, Integer) From {{"type", Int(colJson("type"))}})
        Next
        schemaInfos.Add(schemaInfo)
        Dim rowOffsets As List(Of Integer) = New List(Of Integer) From {Int(sheetJson("row_offset"))}

        '将提取的预览返回值提交解析任务，得到解析任务的taskid
        json = ExcelParse(excelId, sheetNames, rowOffsets, schemaInfos)
        If Int(json("status")) <> 0 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 3},
                {"reason", "解析失败：" + json("errstr").ToString()}
            }
        End If
        ' Here the parse call's result is the task id itself, not an object containing one.
        Dim taskId As String = json("result").ToString()

        '轮询taskid的状态，等待任务完成。
        Dim errcount As Integer = 0
        ' Polls at most 600 times with 500 ms sleeps, which is about 300 seconds of waiting plus
        ' request time. Task status 3 keeps the loop going, and any other value ends it; 2 is then
        ' treated as failure, and a task still running after the last poll as a timeout. Failed
        ' queries add up over the whole loop and do not have to come in a row, and the third one
        ' returns 4.
        For i As Integer = 1 To 600
            json = TaskStatus(taskId)
            If Int(json("status")) <> 0 Then
                errcount += 1
                If errcount >= 3 Then
                    Return New Dictionary(Of String, Object) From {
                        {"status", 4},
                        {"reason", "任务失败：" + json("errstr").ToString()}
                    }
                End If
            End If
            ' Leaves the loop on the first successful query whose task status is not 3.
            If Int(json("status")) = 0 AndAlso Int(json("result")("status")) <> 3 Then
                Exit For
            End If
            Thread.Sleep(500)
        Next i
        ' json holds the last query made, so a last query that failed is also reported as a
        ' timeout with status 5.
        If Int(json("status")) <> 0 OrElse Int(json("result")("status")) = 3 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 5},
                {"reason", "解析失败：任务超时"}
            }
        End If

        '如果最终任务失败，则直接退出
        If Int(json("result")("status")) = 2 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 5},
                {"reason", "解析失败：" + json("result")("error_msg").ToString()}
            }
        End If

        '任务成功完成后，调用建表API
        Dim createJson As JObject = ExcelCreate(excelId, sheetNames, tbName, folderId)
        If Int(createJson("status")) <> 0 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 6},
                {"reason", "建表失败：" + createJson("errstr").ToString()}
            }
        End If
        ' The create result is an array, and only its first element is checked, matching the
        ' single sheet sent.
        If Int(createJson("result")(0)("status")) <> 0 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 6},
                {"reason", "建表失败：" + createJson("result")(0)("errmsg").ToString()}
            }
        End If
        ' taskId is reused for the create task, which is polled in the same way as the parse task.
        taskId = createJson("result")(0)("task_id").ToString()

        '轮询taskid的状态，等待任务完成。
        errcount = 0
        ' Same polling rules as the parse loop, with errcount reset; a timeout or a failed task
        ' here reports 7 instead of 5.
        For i As Integer = 1 To 600
            json = TaskStatus(taskId)
            If Int(json("status")) <> 0 Then
                errcount += 1
                If errcount >= 3 Then
                    Return New Dictionary(Of String, Object) From {
                        {"status", 4},
                        {"reason", "任务失败：" + json("errstr").ToString()}
                    }
                End If
            End If
            If Int(json("status")) = 0 AndAlso Int(json("result")("status")) <> 3 Then
                Exit For
            End If
            Thread.Sleep(500)
        Next i
        If Int(json("status")) <> 0 OrElse Int(json("result")("status")) = 3 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 7},
                {"reason", "建表失败：任务超时"}
            }
        End If
        ' A failed create task is described by result("errstr"), whereas a failed parse task above
        ' uses result("error_msg").
        If Int(json("result")("status")) = 2 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 7},
                {"reason", "建表失败：" + json("result")("errstr").ToString()}
            }
        End If

        ' Returns the whole create result array, not only its first element.
        Return New Dictionary(Of String, Object) From {
            {"status", 0},
            {"result", createJson("result")}
            }
    End Function


    ''' <summary>
    ''' Returns status 0 with no result, or a failing stage: 1 upload, 2 preview or sheet missing
    ''' from it, 3 parse submit, 4 three failed status queries, 5 parse task failed or still running
    ''' or sheet missing or sheet error, 6 schema query failed, 7 dependency block, title clash or
    ''' replace call failed.
    ''' </summary>
    Function ExcelReplace2(ByVal filePath As String, ByVal tbId As String, ByVal sheetName As String) As Dictionary(Of String, Object)
        Dim json As JObject

        '上传excel到BDP
        json = ExcelUpload(filePath)
        If Int(json("status")) <> 0 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 1},
                {"reason", "上传失败：" + json("errstr").ToString()}
            }
        End If
        Dim excelId As String = json("result")("excel_id").ToString()

        '预览excel并取返回json
        json = ExcelPreview(excelId)
        If Int(json("status")) <> 0 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 2},
                {"reason", "预览失败：" + json("errstr").ToString()}
            }
        End If

        '根据预览excel的返回json，提取需要的sheet_names，schema_infos，row_offsets
        Dim previewJson = json("result")
        Dim sheetNames As List(Of String) = New List(Of String) From {sheetName}
        Dim schemaInfos As New List(Of List(Of Dictionary(Of String, Integer)))
        Dim schemaInfo As New List(Of Dictionary(Of String, Integer))
        Dim sheetJson
        For Each sheet In previewJson
            If sheet("name").ToString() = sheetName Then
                sheetJson = sheet
                Exit For
            End If
        Next
        If sheetJson Is Nothing Then
            Return New Dictionary(Of String, Object) From {
                    {"status", 2},
                    {"reason", "预览失败：获取不到符合的sheet"}
                }
        End If
        For Each colJson In sheetJson("schema")
            schemaInfo.Add(New Dictionary(Of String, Integer) From {{"type", Int(colJson("type"))}})
        Next
        schemaInfos.Add(schemaInfo)
        Dim rowOffsets As List(Of Integer) = New List(Of Integer) From {Int(sheetJson("row_offset"))}


        '将提取的预览返回值提交解析任务，得到解析任务的taskid
        json = ExcelParse(excelId, sheetNames, rowOffsets, schemaInfos)
        If Int(json("status")) <> 0 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 3},
                {"reason", "解析失败：" + json("errstr").ToString()}
            }
        End If
        Dim taskId As String = json("result").ToString()

        '轮询taskid的状态，等待任务完成。
        Dim errcount As Integer = 0
        For i As Integer = 1 To 600
            json = TaskStatus(taskId)
            If Int(json("status")) <> 0 Then
                errcount += 1
                If errcount >= 3 Then
                    Return New Dictionary(Of String, Object) From {
                        {"status", 4},
                        {"reason", "任务失败：" + json("errstr").ToString()}
                    }
                End If
            End If
            If Int(json("status")) = 0 AndAlso Int(json("result")("status")) <> 3 Then
                Exit For
            End If
            Thread.Sleep(500)
        Next i
        If Int(json("status")) <> 0 OrElse Int(json("result")("status")) = 3 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 5},
                {"reason", "解析失败：任务超时"}
            }
        End If
        '如果任务中止则失败退出
        If Int(json("result")("status")) = 2 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 5},
                {"reason", "解析失败：" + json("result")("error_msg").ToString()}
            }
        End If

        'excel 任务结果预处理
        Dim fields As New Dictionary(Of String, Object)
        Dim schema As New Dictionary(Of String, Object)
        Dim subFields As New Dictionary(Of String, Object)

        Dim result = json("result") 'excel解析结果
        ' Clears the preview match so that the search below reports a missing sheet instead of
        ' reusing the preview entry.
        sheetJson = Nothing
        '筛选本sheet的excel解析结果
        For Each info In result("info")
            If info("name") = sheetName Then
                sheetJson = info
                Exit For
            End If
        Next
        If sheetJson Is Nothing Then
            Return New Dictionary(Of String, Object) From {
                    {"status", 5},
                    {"reason", "解析失败：获取不到符合的sheet"}
                }
        End If

        If sheetJson("errmsg") IsNot Nothing Then
            Return New Dictionary(Of String, Object) From {
                    {"status", 5},
                    {"reason", sheetJson("errmsg").ToString()}
                }
        End If

        '根据网站表id获取网站表结构信息
        json = TbSchema(tbId)
        ' json now holds the table schema; the parse result is still available through sheetJson.
        If Int(json("status")) <> 0 Then
            Return New Dictionary(Of String, Object) From {
                    {"status", 6},
                    {"reason", "查询表结构失败：" + json("errstr").ToString()}
                }
        End If

        'schema生成副字典FieldTitle2Json
        'FieldTitle2Json以字符串fieldtitle作key
        'json对应的内容作value
        For Each obj In sheetJson("schema")
            ' Keys are column titles from the parsed sheet, and a duplicate title keeps the last
            ' column seen.
            schema(obj("name").ToString()) = obj
        Next

        'BDP表字段分类
        '主字段fields和副字段subfields
        '其中fields需排除掉主键以及刷新字段
        For Each obj In json("result")("fields")
            ' Table fields that have a "flag" go into subFields. Unflagged fields go into fields,
            ' and only those take part in the add, delete and mapping steps.
            If obj("flag") IsNot Nothing Then
                subFields(obj("title").ToString()) = obj
            Else
                fields(obj("title").ToString()) = obj
            End If
        Next

        '计算excel表和BDP表求差集，得到删除字段列表
        Dim delFieldTitles As New List(Of String)
        Dim addFieldTitles As New List(Of String)
        Dim tbTitleExTitleMapping As New Dictionary(Of String, String)

        ' Unflagged table fields with no same-titled sheet column are deleted. With fields {A, B}
        ' and sheet columns {B, C}, delFieldTitles is [A].
        For Each kvp As KeyValuePair(Of String, Object) In fields
            If Not schema.ContainsKey(kvp.Key) Then
                delFieldTitles.Add(kvp.Key)
            End If
        Next

        '如果要删除的字段有依赖关系，则不能替换，退出
        If delFieldTitles.Count > 0 Then
            ' The check goes through renverel, not this instance. Any exception here, such as a missing
            ' key, is swallowed and the replace goes ahead. Only can_del = 0 blocks it.
            Try
                If Int(renverel.CheckFieldDependency(tbId, delFieldTitles)("result")("can_del")) = 0 Then
                    Return New Dictionary(Of String, Object) From {
                    {"status", 7},
                    {"reason", "替换失败，请检查删除的字段是否有依赖"}
                }
                End If
            Catch ex As Exception
            End Try
        End If


        '遍历求新字段和保留字段
        Dim reservedFieldTitles As New List(Of String)
        ' Continuing the example: C is not a field, so it goes to addFieldTitles, and B maps to
        ' itself in tbTitleExTitleMapping. Titles are matched exactly, never renamed.
        For Each kvp As KeyValuePair(Of String, Object) In schema
            ' A sheet column whose title matches a flagged table field is collected here and then
            ' stops the replace below.
            If subFields.ContainsKey(kvp.Key) Then
                reservedFieldTitles.Add(kvp.Key)
            End If
            If Not fields.ContainsKey(kvp.Key) Then
                addFieldTitles.Add(kvp.Key)
            Else
                '构建fname_title_mapping
                tbTitleExTitleMapping(kvp.Key) = kvp.Key
            End If
        Next

        '如果保留的字段存在于副字段，则退出，不支持
        If reservedFieldTitles.Count > 0 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 7},
                {"reason", "替换失败，已存在字段：" + String.Join(",", reservedFieldTitles)}
            }
        End If

        '开始替换API
        json = ExcelReplace(excelId, tbId, sheetName, tbTitleExTitleMapping, addFieldTitles, delFieldTitles, 1)
        If Int(json("status")) <> 0 Then
            Return New Dictionary(Of String, Object) From {
                {"status", 7},
                {"reason", "替换失败：" + json("errstr").ToString()}
            }
        End If

        ' Success carries no result; the replace response itself is not returned.
        Return New Dictionary(Of String, Object) From {
            {"status", 0}
        }
    End Function

End Class
