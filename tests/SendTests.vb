''' <summary>
''' Job 9: posting the job to a URL, against listeners of the test's own on 127.0.0.1.
''' </summary>
Public Class SendTests
    Private Function FreePort() As Integer
        ' Binding port 0 lets the operating system choose an unused loopback port. The probe stops
        ' at once so that the HttpListener can claim the port, although another process could take
        ' it in between.
        Dim objProbe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        objProbe.Start()
        FreePort = CType(objProbe.LocalEndpoint, IPEndPoint).Port
        objProbe.Stop()
    End Function

    ''' <summary>
    ''' Answers iRequests requests with iStatus and a short body, and returns what the last one
    ''' received: method, content type and body.
    ''' </summary>
    Private Function Listen(ByVal strUrl As String, ByVal iStatus As Integer, Optional ByVal iRequests As Integer = 1) As Threading.Tasks.Task(Of String())
        Dim objListener As New HttpListener
        objListener.Prefixes.Add(strUrl)
        ' The listener starts before the task runs, so a Send issued as soon as Listen returns
        ' finds the port already open. HttpListener requires the prefix to end with a slash, and
        ' every caller's URL does.
        objListener.Start()
        Return Threading.Tasks.Task.Run(Function()
                                             Dim objContext As HttpListenerContext = Nothing
                                             Dim strBody As String = ""
                                             For iRequest As Integer = 1 To iRequests
                                                 objContext = objListener.GetContext()
                                                 ' Each body is read in full and its response closed
                                                 ' before the next GetContext. Only the last
                                                 ' request's method, content type and body remain
                                                 ' after the loop.
                                                 strBody = New StreamReader(objContext.Request.InputStream).ReadToEnd()
                                                 objContext.Response.StatusCode = iStatus
                                                 ' Every response gets the same two-byte body,
                                                 ' whatever the status.
                                                 objContext.Response.OutputStream.Write({79, 75}, 0, 2)
                                                 objContext.Response.Close()
                                             Next
                                             ' Stopping after the last request frees the port for
                                             ' later tests.
                                             objListener.Stop()
                                             Return {objContext.Request.HttpMethod, objContext.Request.ContentType, strBody}
                                         End Function)
    End Function

    <Fact>
    Public Sub SendPostsTheJobAsXml()
        Dim strUrl As String = "http://127.0.0.1:" & FreePort() & "/jobs/"
        Dim objReceived As Threading.Tasks.Task(Of String()) = Listen(strUrl, 200, 3)
        Dim objJob As xJobJob = NewFullJob()
        ' The non-ASCII letters check that the body arrives unaltered; the listener decodes it
        ' with StreamReader's default UTF-8.
        objJob.eDictatorName.vString = "Dr. Zoë Ångström"
        ' Each send releases its response; else the third waits for a connection the first two hold.
        For iSend As Integer = 1 To 3
            ' Send runs on its own task so that Wait(10000) caps a hang at ten seconds instead of
            ' blocking the test run.
            Dim objSend As Threading.Tasks.Task(Of String) = Threading.Tasks.Task.Run(Function() objJob.Send(strUrl))
            Assert.True(objSend.Wait(10000))
            Assert.Equal("200", objSend.Result)
        Next
        Assert.True(objReceived.Wait(10000))
        ' The listener reports the third post: POST, text/xml and the job's XML text.
        Assert.Equal({"POST", "text/xml", objJob.GetXmlDOM.InnerXml}, objReceived.Result)
    End Sub

    <Fact>
    Public Sub SendFailsWithoutAUrlAServerOrASuccess()
        Dim objJob As xJobJob = NewFullJob()
        ' An empty URL fails with its own message, before any connection is attempted.
        Assert.Equal("URL not supplied", Assert.ThrowsAny(Of Exception)(Function() objJob.Send("")).Message)
        Assert.Equal("Not connected to Internet / Server is down",
                     Assert.ThrowsAny(Of Exception)(Function() objJob.Send("http://127.0.0.1:" & FreePort() & "/")).Message)

        Dim strUrl As String = "http://127.0.0.1:" & FreePort() & "/"
        ' A 500 answer makes Send throw. Waiting on the listener confirms that the request reached
        ' it and that its task finished.
        Dim objReceived As Threading.Tasks.Task(Of String()) = Listen(strUrl, 500)
        Assert.ThrowsAny(Of Exception)(Function() objJob.Send(strUrl))
        Assert.True(objReceived.Wait(10000))
    End Sub
End Class
