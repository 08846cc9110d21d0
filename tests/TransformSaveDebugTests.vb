''' <summary>
''' Jobs 5, 8 and 14: saving to a file and a repository, XSLT transforms and the debug viewer.
''' </summary>
Public Class TransformSaveDebugTests
    ''' <summary>
    ''' A text-output stylesheet that prints the dictator name, a bar, and the number of audio file
    ''' elements anywhere in the document. Its prefixes are bound to the job's namespaces so the
    ''' XPath matches the prefixed output; for the full job it yields "Dr. Ada Lovelace|2".
    ''' </summary>
    Private Const mvarStylesheet As String =
        "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""" &
        " xmlns:Job=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/""" &
        " xmlns:AudioFiles=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFiles/02/"">" &
        "<xsl:output method=""text""/>" &
        "<xsl:template match=""/""><xsl:value-of select=""/Job:Job/Job:DictatorName""/>|<xsl:value-of select=""count(//AudioFiles:AudioFile)""/></xsl:template>" &
        "</xsl:stylesheet>"

    <Fact>
    Public Sub TransFormAppliesAStylesheetFromADocumentOrAFile()
        Dim objJob As xJobJob = NewFullJob()
        Dim objXSL As New XmlDocument
        objXSL.LoadXml(mvarStylesheet)
        Assert.Equal("Dr. Ada Lovelace|2", objJob.TransForm(objXSL))

        Dim strPath As String = Path.GetTempFileName()
        File.WriteAllText(strPath, mvarStylesheet)
        Assert.Equal("Dr. Ada Lovelace|2", objJob.TransForm(strPath))
        ' A stylesheet path below a regular file cannot be read, and TransForm returns Nothing for
        ' it instead of throwing.
        Assert.Null(objJob.TransForm(Path.Combine(strPath, "missing.xsl")))
    End Sub

    <Fact>
    Public Sub SaveWritesTheJobThatLoadXMLReadsBack()
        Dim strPath As String = Path.GetTempFileName()
        NewFullJob().Save(strPath)
        Dim objJob As New xJobJob
        ' The saved text is read back and compared with a fresh full job's output, so the file
        ' written by Save round-trips text for text.
        Assert.True(objJob.LoadXML(File.ReadAllText(strPath)))
        Assert.Equal(NewFullJob().GetXmlDOM.OuterXml, objJob.GetXmlDOM.OuterXml)
    End Sub

    <Fact>
    Public Sub SaveToRepositoryCreatesTheFolderAndTheFile()
        ' Neither the random folder nor its repository child exists yet. The test expects
        ' SaveToRepository to create both and to return the path of Job_XML.xml inside them.
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "repository")
        Dim strPath As String = NewFullJob().SaveToRepository(strFolder)
        Assert.Equal(Path.Combine(strFolder, "Job_XML.xml"), strPath)
        Dim objSaved As New XmlDocument
        objSaved.Load(strPath)
        Assert.Equal(NewFullJob().GetXmlDOM.OuterXml, objSaved.OuterXml)
    End Sub

    <Fact>
    Public Sub DebugMeOpensTheJobInTheCustomViewer()
        Dim strFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim strViewer As String = Path.Combine(strFolder, "viewer.sh")
        Dim strCopy As String = Path.Combine(strFolder, "seen.xml")
        ' The viewer script copies its first argument to a .part file and then renames it, so
        ' seen.xml appears only when it is complete. The polling loop below therefore never reads
        ' a half-written copy. The script and chmod need a Unix-like host.
        File.WriteAllText(strViewer, "#!/bin/sh" & vbLf & "cp ""$1"" """ & strCopy & ".part"" && mv """ & strCopy & ".part"" """ & strCopy & """" & vbLf)
        Diagnostics.Process.Start("chmod", "+x """ & strViewer & """").WaitForExit()

        Dim objJob As xJobJob = NewFullJob()
        objJob.DebugAppPath = strViewer
        objJob.DebugMe(xmlDebugApp.CustomDebugApp)
        ' The viewer may still be running when DebugMe returns, so the test polls every 50 ms for
        ' up to 20 seconds before loading the copy.
        Dim dtUntil As DateTime = DateTime.Now.AddSeconds(20)
        While Not File.Exists(strCopy) And DateTime.Now < dtUntil
            Threading.Thread.Sleep(50)
        End While
        Dim objSeen As New XmlDocument
        objSeen.Load(strCopy)
        Assert.Equal(objJob.GetXmlDOM.OuterXml, objSeen.OuterXml)
    End Sub
End Class
