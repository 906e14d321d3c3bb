' Runs the add-in in the Excel stand-in as the README's start does, against the server stand-in,
' and answers its dialogs from a timer on the one UI thread.
Public Module Ui
    Private pump As Form
    Public ReadOnly Platform As New DataServer.Server(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "seed.json"))
    Public Const Address = "http://127.0.0.1:8097"

    Sub New()
        ' The thread must not touch this module's fields while its constructor waits.
        Dim ready As New Threading.ManualResetEvent(False)
        Dim created As New Form()
        Dim thread As New Threading.Thread(Sub()
                                               Dim handle = created.Handle
                                               ready.Set()
                                               Application.Run()
                                           End Sub) With {.IsBackground = True}
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        ready.WaitOne()
        pump = created
        Dim server = Platform
        Call New Threading.Thread(Sub() server.Serve(8097)) With {.IsBackground = True}.Start()
        IO.File.WriteAllText("C:\excel_plugin.txt", Address + "," + Address + "/api")
    End Sub

    Public Sub Run(action As Action)
        pump.Invoke(action)
    End Sub

    ''' <summary>
    ''' Runs action on the UI thread. Each dialog it opens goes to the next step: a Sub taking that
    ''' form's type, or for a message box "OK" or "Cancel". Returns the message boxes' texts.
    ''' </summary>
    Public Function Drive(action As Action, ParamArray steps() As Object) As List(Of String)
        Dim texts As New List(Of String)
        Dim queue As New Queue(Of Object)(steps)
        Dim answered As New HashSet(Of Form)
        Dim pending = False
        Dim started = Now
        Run(Sub()
                Dim timer As New Timer With {.Interval = 100}
                ' A tick doesn't come again while one runs, so a step that opens a dialog is posted.
                AddHandler timer.Tick, Sub()
                                           Dim top = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f IsNot pump AndAlso Not TypeOf f Is ExcelWindow)
                                           If top Is Nothing OrElse pending OrElse answered.Contains(top) Then Return
                                           Dim isMessage = top.GetType().Name = "MessageBoxForm"
                                           If (Now - started).TotalSeconds > 20 Then
                                               texts.Add("unexpected " + top.Text)
                                               top.Close()
                                           ElseIf queue.Count > 0 AndAlso isMessage AndAlso TypeOf queue.Peek() Is String Then
                                               texts.Add(top.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(top))
                                               answered.Add(top)
                                               top.DialogResult = If(queue.Dequeue() = "Cancel", DialogResult.Cancel, DialogResult.OK)
                                           ElseIf queue.Count > 0 AndAlso Not isMessage AndAlso TypeOf queue.Peek() Is [Delegate] AndAlso
                                                   queue.Peek().GetType().GetMethod("Invoke").GetParameters()(0).ParameterType.IsInstanceOfType(top) Then
                                               Dim [step] = queue.Dequeue()
                                               pending = True
                                               pump.BeginInvoke(Sub()
                                                                    pending = False
                                                                    [step].DynamicInvoke(top)
                                                                End Sub)
                                           End If
                                       End Sub
                timer.Start()
                Try
                    action()
                Finally
                    timer.Dispose()
                End Try
            End Sub)
        Assert.Empty(queue)
        Return texts
    End Function
End Module

''' <summary>The Excel stand-in with a workbook and the add-in loaded, its window on screen.</summary>
Public Class Excel
    Implements IDisposable
    Public App As Microsoft.Office.Interop.Excel.Application
    Public Ribbon As MainRibbon
    Public Window As ExcelWindow

    ''' <summary>Opens a new saved workbook whose first rows are given, or an unsaved one.</summary>
    Public Sub New(Optional rows As Object(,) = Nothing, Optional saved As Boolean = True)
        Dim book As New Microsoft.Office.Interop.Excel.Workbook()
        If saved Then
            book.File = IO.Path.Combine(IO.Path.GetTempPath(), "book" + Guid.NewGuid().ToString("N").Substring(0, 6) + ".xlsx")
            book.Save()
        End If
        App = New Microsoft.Office.Interop.Excel.Application With {.ActiveWorkbook = book}
        If rows IsNot Nothing Then Sheet.Range("A1", "A1").Value = rows
        Run(Sub()
                Ribbon = ExcelHost.LoadAddIn(App)
                Window = New ExcelWindow(App, Ribbon)
                Window.Show()
            End Sub)
    End Sub

    Public ReadOnly Property Sheet As Microsoft.Office.Interop.Excel.Worksheet
        Get
            Return App.ActiveWorkbook.ActiveSheet
        End Get
    End Property

    ''' <summary>The sheet's used cells, row by row, as shown.</summary>
    Public Function Cells() As String()()
        Dim used = Sheet.Sheet.RangeUsed()
        If used Is Nothing Then Return {}
        Return used.Rows().Select(Function(r) r.Cells().Select(Function(c) c.GetFormattedString()).ToArray()).ToArray()
    End Function

    ''' <summary>The ribbon buttons on screen: their text, and " off" where disabled.</summary>
    Public Function Shown() As String()
        Return Window.Buttons.Values.Select(Function(b) b.Text + If(b.Enabled, "", " off")).ToArray()
    End Function

    ''' <summary>Clicks the ribbon button on screen, answering the dialogs with steps.</summary>
    Public Function Click(button As Microsoft.Office.Tools.Ribbon.RibbonButton, ParamArray steps() As Object) As List(Of String)
        Return Drive(Sub() Window.Buttons(button).PerformClick(), steps)
    End Function

    Public Function Connect(Optional user As String = "alice", Optional password As String = "alice123", Optional remember As Boolean = False) As List(Of String)
        Return Click(Ribbon.ConnectButton, Sub(f As ConnectForm)
                                               f.DomainTextBox.Text = "demo"
                                               f.UsernameTextBox.Text = user
                                               f.PasswordTextBox.Text = password
                                               f.RememberCheckBox.Checked = remember
                                               f.LoginButton.PerformClick()
                                           End Sub)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub() Window.Close())
    End Sub
End Class
