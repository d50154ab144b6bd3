' Forms, the registry, the temp variable and the web proxy are shared by the whole process.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MainFrmTests
    ''' <summary>
    ''' Calls a non-public instance method by reflection. GetType(Control) is passed to reach the
    ''' protected mouse handlers that Control declares, and GetType(Main_Frm) to reach the form's
    ''' own methods. A name that matches nothing makes GetMethod return Nothing, so the call fails
    ''' with NullReferenceException.
    ''' </summary>
    Private Shared Function Invoke(form As Main_Frm, type As Type, name As String, ParamArray args As Object()) As Object
        Return type.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Function

    ''' <summary>
    ''' Each test gets an empty, randomly named folder under the temp path, so no test sees
    ''' another's files.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Waits until exactly the given panel is white and the other three are black, or until 10
    ''' seconds pass. DoEvents is needed because the watcher's events reach the form through this
    ''' thread's message queue, so without pumping nothing would be painted.
    ''' </summary>
    Private Shared Sub ExpectLit(form As Main_Frm, lit As PictureBox)
        Dim panels As PictureBox() = {form.picCol_1, form.picCol_2, form.picCol_3, form.picCol_4}
        Dim deadline As Date = Now.AddSeconds(10)
        Do Until Array.TrueForAll(panels, Function(p) p.BackColor = If(p Is lit, Color.White, Color.Black)) OrElse Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        ' After a timeout these asserts name the panel that is wrong instead of letting the wait
        ' end silently.
        For Each panel As PictureBox In panels
            Assert.Equal(If(panel Is lit, Color.White, Color.Black), panel.BackColor)
        Next
    End Sub

    <Fact>
    Public Sub Watch_LightsOnePanelPerKindOfEvent()
        Dim folder As String = NewFolder()
        Dim sub1 As String = Path.Combine(folder, "sub")
        Dim paintedFrom As New List(Of Integer)
        Using form As New Main_Frm()
            Assert.NotEqual(IntPtr.Zero, form.Handle) ' the watcher hands its events to this handle's thread
            ' Records the thread of every repaint of picCol_1, so the check after the form is
            ' disposed covers all of them.
            AddHandler form.picCol_1.BackColorChanged, Sub() paintedFrom.Add(Threading.Thread.CurrentThread.ManagedThreadId)
            ' Each step waits for its panel before the next one starts, so each event kind must
            ' light one panel: a new folder lights picCol_2, a new write time lights picCol_1, a
            ' move within the folder lights picCol_4, and a deletion lights picCol_3.
            form.Watch(folder)
            Directory.CreateDirectory(sub1)
            ExpectLit(form, form.picCol_2)
            Directory.SetLastWriteTime(sub1, New Date(2020, 1, 1))
            ExpectLit(form, form.picCol_1)
            Directory.Move(sub1, sub1 & "2")
            ExpectLit(form, form.picCol_4)
            Directory.Delete(sub1 & "2")
            ExpectLit(form, form.picCol_3)
        End Using
        ' The panels and counters are only touched on the form's own thread.
        Assert.All(paintedFrom, Sub(id) Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, id))
    End Sub

    <Fact>
    Public Sub Start_FolderThatDoesNotExist_SaysSoAndEnds()
        ' Points the temp variable at a fresh folder and downloads at a local proxy, so the files
        ' and requests made during Show stay inside the test.
        Environment.SetEnvironmentVariable("temp", NewFolder())
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:8642")
        Dim dialogs As New List(Of String)
        ' The timer ticks through whichever message loop is running, including a modal dialog's
        ' loop, so it can answer dialogs that form.Show opens. Exit For limits it to one dialog
        ' per tick.
        Using answer As New Timer With {.Interval = 200}, form As New Main_Frm()
            ' Answers the folder question with a folder that does not exist, then closes the message.
            AddHandler answer.Tick, Sub()
                                        For Each dialog As Form In Application.OpenForms
                                            If dialog IsNot form Then
                                                Dim box As TextBox = dialog.Controls.OfType(Of TextBox)().FirstOrDefault()
                                                If box IsNot Nothing Then box.Text = "/no/such/folder"
                                                ' A dialog with a text box counts as the question
                                                ' and one without as the message. The expected list
                                                ' requires one of each, in that order, both titled
                                                ' SurveyColor.
                                                dialogs.Add(If(box Is Nothing, "message ", "question ") & dialog.Text)
                                                dialog.AcceptButton.PerformClick()
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            answer.Start()
            form.Show()
            Assert.Equal({"question SurveyColor", "message SurveyColor"}, dialogs)
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub EachKindCyclesItsOwnColoursBackToWhite()
        ' Each panel gets five calls. The first is expected to turn it white, the next three
        ' DimGray, Silver and Gainsboro, and the fifth white again, so each cycle has four
        ' colours. Nothing is passed for sender and arguments, so the handlers must not read them.
        Dim cycle As Color() = {Color.White, Color.DimGray, Color.Silver, Color.Gainsboro, Color.White}
        Using form As New Main_Frm()
            Dim kinds As New List(Of KeyValuePair(Of Action, PictureBox)) From {
                New KeyValuePair(Of Action, PictureBox)(Sub() form.OnChanged(Nothing, Nothing), form.picCol_1),
                New KeyValuePair(Of Action, PictureBox)(Sub() form.OnCreated(Nothing, Nothing), form.picCol_2),
                New KeyValuePair(Of Action, PictureBox)(Sub() form.OnDeleted(Nothing, Nothing), form.picCol_3),
                New KeyValuePair(Of Action, PictureBox)(Sub() form.OnRenamed(Nothing, Nothing), form.picCol_4)}
            ' All four kinds run on the same form one after another, so one panel's cycle must not
            ' move another's.
            For Each kind In kinds
                For Each expected As Color In cycle
                    kind.Key.Invoke()
                    Assert.Equal(expected, kind.Value.BackColor)
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub LeftDragMovesTheFormByTheRecordedOffset()
        Using form As New Main_Frm()
            ' With the cursor at (500, 300) and a left press at client point (20, 10), the drag
            ' should move the form to 500−20, 300−10 = (480, 290), which keeps the grabbed point
            ' under the cursor.
            Cursor.Position = New Point(500, 300)
            Invoke(form, GetType(Control), "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 20, 10, 0))
            Invoke(form, GetType(Control), "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 20, 10, 0))
            Assert.Equal(New Point(480, 290), form.Location)
        End Using
    End Sub

    ' Runs the update check as Main_Frm_Load does, with downloads going through the given proxy,
    ' and returns False when it does not come back (a question is waiting for an answer).
    Private Shared Function CheckUpdate(temp As String, proxy As String) As Boolean
        Environment.SetEnvironmentVariable("temp", temp)
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy(proxy)
        ' Writing "old" first lets each test tell whether the check rewrote the file or emptied
        ' it.
        File.WriteAllText(Path.Combine(temp, "updatSurveyColor.ini"), "old")
        Dim form As New Main_Frm()
        ' Running on a pool thread lets Wait give up after 20 seconds instead of hanging the test
        ' when a question blocks the check.
        Return Threading.Tasks.Task.Run(Sub()
                                            Invoke(form, GetType(Main_Frm), "CreaUpdate")
                                            Invoke(form, GetType(Main_Frm), "UpdateVerif")
                                        End Sub).Wait(20000)
    End Function

    <Fact>
    Public Sub UpdateCheck_SameVersion_DownloadsWithoutAsking()
        Dim temp As String = NewFolder()
        ' Through the 8642 proxy the check is expected to return and leave "0" in the ini file.
        Assert.True(CheckUpdate(temp, "http://127.0.0.1:8642"))
        Assert.Equal("0", File.ReadAllText(Path.Combine(temp, "updatSurveyColor.ini")).Trim())
    End Sub

    <Fact>
    Public Sub UpdateCheck_NotANumber_LeavesEmptyFileAndGoesOn()
        Dim temp As String = NewFolder()
        Dim site As New Net.HttpListener()
        site.Prefixes.Add("http://*:8643/")
        site.Start()
        ' Only one request is answered, and its body "abc" is not a number. The check must still
        ' return and leave the ini file empty.
        site.BeginGetContext(Sub(request)
                                 Dim answer As Net.HttpListenerResponse = site.EndGetContext(request).Response
                                 answer.OutputStream.Write(Text.Encoding.ASCII.GetBytes("abc"), 0, 3)
                                 answer.Close()
                             End Sub, Nothing)
        Assert.True(CheckUpdate(temp, "http://127.0.0.1:8643"))
        site.Stop()
        Assert.Equal(0, New FileInfo(Path.Combine(temp, "updatSurveyColor.ini")).Length)
    End Sub

    <Fact>
    Public Sub UpdateCheck_SiteNotAnswering_LeavesEmptyFileAndGoesOn()
        Dim temp As String = NewFolder()
        ' Port 1 on loopback stands for a site that does not answer. The check must still return
        ' within the wait and leave the file empty.
        Assert.True(CheckUpdate(temp, "http://127.0.0.1:1"))
        Assert.Equal(0, New FileInfo(Path.Combine(temp, "updatSurveyColor.ini")).Length)
    End Sub
End Class
