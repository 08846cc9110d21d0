' Posts an XmlDocument to a URL and turns the HTTP outcome into either the string "200" or an
' exception. SendXMLToURL checks that the URL is not blank and asks the WinINet
' InternetCheckConnection function whether the URL can be reached. Only then does it build a POST
' whose body is the document's InnerXml, encoded as UTF-8. Every path other than a 200 response
' throws, so callers detect failure by catching, not by reading the return value.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Text
Imports System.Windows.Forms
Module modLM_SendXML
    Private Const FLAG_ICC_FORCE_CONNECTION As Int16 = 1
    ''' <summary>
    ''' A nonzero return means the check succeeded, which is how the call below turns it into a
    ''' Boolean.
    ''' </summary>
    Private Declare Function InternetCheckConnection Lib "wininet.dll" Alias "InternetCheckConnectionA" (ByVal lpszUrl As String, ByVal dwFlags As Int32, ByVal dwReserved As Int32) As Int32
    Public Function SendXMLToURL(ByVal errSrc As String, ByRef xmlDOM As XmlDocument, _
                                 ByVal strUrl As String, Optional ByVal strLoginName As String = "", Optional ByVal strPswd As String = "") As String
        'send it to the URL
        If strUrl.Trim.Length = 0 Then
            Throw New Exception("URL not supplied")
        Else

            ' Lets pending window messages be processed before the connectivity check blocks the
            ' thread.
            Application.DoEvents()
            Dim ConnectionStatus As Boolean = (InternetCheckConnection(strUrl, FLAG_ICC_FORCE_CONNECTION, 0) <> 0)
            If Not ConnectionStatus Then
                Throw New Exception("Not connected to Internet / Server is down")
            Else
                Try
                    Dim HttpWReq As HttpWebRequest = CType(WebRequest.Create(strUrl), HttpWebRequest)

                    ' Credentials are attached only when both the name and the password are
                    ' non-empty; a name without a password sends the request anonymously.
                    If strLoginName.Length > 0 And strPswd.Length > 0 Then
                        HttpWReq.Credentials = New NetworkCredential(strLoginName, strPswd)
                    End If
                    HttpWReq.Method = "POST"

                    Dim strXML As String
                    Dim ByteXML() As Byte = Nothing
                    Dim Post As Stream = Nothing

                    'read the myXML Document object to the strXML variable
                    strXML = xmlDOM.InnerXml
                    Dim encoding As New UTF8Encoding
                    ' A character outside ASCII takes more than one byte, so ContentLength comes
                    ' from the bytes, not from the string length.
                    ByteXML = encoding.GetBytes(strXML)

                    ' ContentLength is set before GetRequestStream and must equal the bytes
                    ' written: a body of ten ASCII characters plus one "é" is 11 characters but 12
                    ' bytes.
                    HttpWReq.ContentType = "text/xml"
                    HttpWReq.ContentLength = ByteXML.Length

                    'Write the xml to the httpwebrequest stream
                    Post = HttpWReq.GetRequestStream
                    Post.Write(ByteXML, 0, ByteXML.Length)
                    ' The body is finished before the response is requested.
                    Post.Close()
                    'Create a response object, check the status 

                    Using HttpWResp As HttpWebResponse = CType(HttpWReq.GetResponse(), HttpWebResponse)

                        ' The 12007 and 12029 cases compare the raw status code with those
                        ' numbers. Any status without its own case gets the generic message.
                        Select Case HttpWResp.StatusCode
                            Case System.Net.HttpStatusCode.OK
                                SendXMLToURL = "200"
                            Case System.Net.HttpStatusCode.NotFound
                                Throw New Exception(HttpWResp.StatusDescription)
                            Case System.Net.HttpStatusCode.MethodNotAllowed
                                Throw New Exception(HttpWResp.StatusDescription)
                            Case System.Net.HttpStatusCode.ProxyAuthenticationRequired
                                Throw New Exception(HttpWResp.StatusDescription)
                            Case System.Net.HttpStatusCode.InternalServerError
                                Throw New Exception("Some error occurred at the web server")
                            Case 12007
                                Throw New Exception("Server could not be contacted")
                            Case 12029
                                Throw New Exception("User might not be connected to Internet/LAN")
                            Case Else
                                Throw New Exception("XML could not be sent. Please make sure that you are connected to the Internet")

                        End Select
                    End Using
                Catch ex As Exception
                    Throw ex

                End Try
            End If
        End If
    End Function

End Module
