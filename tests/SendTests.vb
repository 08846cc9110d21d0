''' <summary>
''' Job 9: posting the job to a URL, against listeners of the test's own on 127.0.0.1.
''' </summary>
Public Class SendTests
    Private Function FreePort() As Integer
        Dim objProbe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        objProbe.Start()
        FreePort = CType(objProbe.LocalEndpoint, IPEndPoint).Port
        objProbe.Stop()
    End Function

    ''' <summary>
    ''' Answers one request with iStatus and returns what it received: method, content type and body.
    ''' </summary>
    Private Function Listen(ByVal strUrl As String, ByVal iStatus As Integer) As Threading.Tasks.Task(Of String())
        Dim objListener As New HttpListener
        objListener.Prefixes.Add(strUrl)
        objListener.Start()
        Return Threading.Tasks.Task.Run(Function()
                                             Dim objContext As HttpListenerContext = objListener.GetContext()
                                             Dim strBody As String = New StreamReader(objContext.Request.InputStream).ReadToEnd()
                                             objContext.Response.StatusCode = iStatus
                                             objContext.Response.Close()
                                             objListener.Stop()
                                             Return {objContext.Request.HttpMethod, objContext.Request.ContentType, strBody}
                                         End Function)
    End Function

    <Fact>
    Public Sub SendPostsTheJobAsXml()
        Dim strUrl As String = "http://127.0.0.1:" & FreePort() & "/jobs/"
        Dim objReceived As Threading.Tasks.Task(Of String()) = Listen(strUrl, 200)
        Dim objJob As xJobJob = NewFullJob()
        Assert.Equal("200", objJob.Send(strUrl))
        Assert.True(objReceived.Wait(10000))
        Assert.Equal({"POST", "text/xml", objJob.GetXmlDOM.InnerXml}, objReceived.Result)
    End Sub

    <Fact>
    Public Sub SendFailsWithoutAUrlAServerOrASuccess()
        Dim objJob As xJobJob = NewFullJob()
        Assert.Equal("URL not supplied", Assert.ThrowsAny(Of Exception)(Function() objJob.Send("")).Message)
        Assert.Equal("Not connected to Internet / Server is down",
                     Assert.ThrowsAny(Of Exception)(Function() objJob.Send("http://127.0.0.1:" & FreePort() & "/")).Message)

        Dim strUrl As String = "http://127.0.0.1:" & FreePort() & "/"
        Dim objReceived As Threading.Tasks.Task(Of String()) = Listen(strUrl, 500)
        Assert.ThrowsAny(Of Exception)(Function() objJob.Send(strUrl))
        Assert.True(objReceived.Wait(10000))
    End Sub
End Class
