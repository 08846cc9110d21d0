''' <summary>
''' Jobs 3 and 4: loading a job from text in every input shape, from a file and from a stream.
''' </summary>
Public Class LoadTests
    ''' <summary>
    ''' Checks one value of each kind the full job carries: a positive integer, an attribute, a
    ''' date-time kept as text, the audio file count, and an element and attribute of the second
    ''' audio file. The collection is read at indexes 1 and 2 with a count of 2, so it counts from
    ''' 1. Each load test below holds its input path to these same values.
    ''' </summary>
    Private Sub AssertValuesOfFullJob(ByVal objJob As xJobJob)
        Assert.Equal(12345L, objJob.eNumber.vPositiveInteger)
        Assert.Equal("John", objJob.eMedicalRecordNumber.aFirst)
        Assert.Equal("2026-12-01T10:30:00", objJob.eServiceDate.vDateTime)
        Assert.Equal(2L, objJob.eAudioFiles.eAudioFileCol.Count)
        Assert.Equal("note2.wav", objJob.eAudioFiles.eAudioFileCol(2).eFile.vString)
        Assert.Equal("KB", objJob.eAudioFiles.eAudioFileCol(2).eSize.aUnit)
    End Sub

    <Fact>
    Public Sub LoadXMLReadsEachShapeAndKeepsItForOutput()
        ' A source job writes each of the three output shapes and a fresh job reads it back. The
        ' fresh job must report the same shape and produce identical text, so loading both parses
        ' the values and remembers the shape of the input.
        For Each enumShape As xmlOutputFormat In {xmlOutputFormat.ComplexXMLGlobal, xmlOutputFormat.ComplexXMLLocal, xmlOutputFormat.SimpleXML}
            Dim objSource As xJobJob = NewFullJob()
            objSource.OutputXML = enumShape
            Dim strXML As String = objSource.GetXmlDOM.OuterXml
            Dim objJob As New xJobJob
            Assert.True(objJob.LoadXML(strXML))
            AssertValuesOfFullJob(objJob)
            Assert.Equal(enumShape, objJob.OutputXML)
            Assert.Equal(strXML, objJob.GetXmlDOM.OuterXml)
        Next

        ' Loading a node again replaces what the job and its audio files held before.
        Dim objReloaded As xJobJob = NewFullJob()
        ' The audio files are fed their own current node, which already holds two files; the count
        ' stays 2 instead of rising to 4.
        objReloaded.eAudioFiles.LoadXMLNode(objReloaded.eAudioFiles.xmlNode)
        Assert.Equal(2L, objReloaded.eAudioFiles.eAudioFileCol.Count)
        Dim objFile As xAudioFilesAudioFile = objReloaded.eAudioFiles.eAudioFileCol(1)
        ' This file node carries only a File child. After the load, the file's node must equal the
        ' input exactly, with nothing from its earlier contents left in it.
        Dim objFileOnly As New XmlDocument
        objFileOnly.LoadXml("<AudioFiles:AudioFile xmlns:AudioFiles=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFiles/02/""" &
                            " xmlns:AudioFile=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/""><AudioFile:File>x.wav</AudioFile:File></AudioFiles:AudioFile>")
        Assert.True(objFile.LoadXMLNode(objFileOnly.DocumentElement))
        Assert.Equal(objFileOnly.DocumentElement.OuterXml, objFile.xmlNode.OuterXml)
        ' The same check one level up: a job node holding only Number becomes the job's whole
        ' node, and the audio files no longer appear in it.
        Dim objOther As New XmlDocument
        objOther.LoadXml("<Job:Job xmlns:Job=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/""><Job:Number>7</Job:Number></Job:Job>")
        Assert.True(objReloaded.LoadXMLNode(objOther.DocumentElement))
        Assert.Equal(objOther.DocumentElement.OuterXml, objReloaded.xmlNode.OuterXml)
    End Sub

    <Fact>
    Public Sub LoadXMLOfHybridTextComesOutAsComplexXMLGlobal()
        ' Only Number is prefixed here, while every other element has no namespace. The job still
        ' reads every value, and for this mixed text the test expects ComplexXMLGlobal, with the
        ' root written as Job:Job.
        Dim objJob As New xJobJob
        Assert.True(objJob.LoadXML("<Job xmlns:J=""http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"">" &
                                   "<J:Number>7</J:Number><DictatorName>Dr. X</DictatorName>" &
                                   "<AudioFiles><AudioFile Class=""Primary""><File>h.wav</File></AudioFile></AudioFiles></Job>"))
        Assert.Equal(7L, objJob.eNumber.vPositiveInteger)
        Assert.Equal("Dr. X", objJob.eDictatorName.vString)
        Assert.Equal("h.wav", objJob.eAudioFiles.eAudioFileCol(1).eFile.vString)
        Assert.Equal(xmlOutputFormat.ComplexXMLGlobal, objJob.OutputXML)
        Dim objRoot As XmlElement = objJob.GetXmlDOM.DocumentElement
        Assert.Equal("Job:Job", objRoot.Name)
        ' The Class attribute survives the change of shape; it is found by a prefixed XPath that
        ' resolves through the namespace manager from NewNSM.
        Assert.Equal("Primary", objRoot.SelectSingleNode("Job:AudioFiles/AudioFiles:AudioFile/@Class", NewNSM()).Value)
    End Sub

    <Fact>
    Public Sub PreserveGivesTheOutputTheDeclarationOfTheInput()
        ' A UTF-16 declaration placed before the SimpleXML and ComplexXMLLocal text must come back
        ' as the first node of the output document.
        Dim strDeclaration As String = "<?xml version=""1.0"" encoding=""utf-16""?>"
        Dim objSource As xJobJob = NewFullJob()
        For Each enumShape As xmlOutputFormat In {xmlOutputFormat.SimpleXML, xmlOutputFormat.ComplexXMLLocal}
            objSource.OutputXML = enumShape
            Dim objJob As New xJobJob
            Assert.True(objJob.LoadXML(strDeclaration & objSource.GetXmlDOM.OuterXml))
            Assert.Equal(strDeclaration, objJob.GetXmlDOM.FirstChild.OuterXml)
        Next
        ' objSource is still in ComplexXMLLocal from the loop's last pass. Without a declaration
        ' in the input, the output starts directly with the root element.
        Dim objPlain As New xJobJob
        Assert.True(objPlain.LoadXML(objSource.GetXmlDOM.OuterXml))
        Assert.Equal(XmlNodeType.Element, objPlain.GetXmlDOM.FirstChild.NodeType)
    End Sub

    <Fact>
    Public Sub LoadXMLOfEmptyOrMalformedTextFails()
        Dim objJob As New xJobJob
        ' Empty text and unclosed text both make LoadXML return False. Passing True as the second
        ' argument makes the same bad text throw an XmlException instead.
        Assert.False(objJob.LoadXML(""))
        Assert.False(objJob.LoadXML("<Job><Number>"))
        Assert.ThrowsAny(Of XmlException)(Function() objJob.LoadXML("<Job><Number>", True))
    End Sub

    <Fact>
    Public Sub LoadReadsAFilePathAndAStream()
        ' GetTempFileName creates an empty file, which Save then overwrites with the full job.
        Dim strPath As String = Path.GetTempFileName()
        NewFullJob().Save(strPath)

        Dim objFromPath As New xJobJob
        Assert.True(objFromPath.Load(strPath))
        AssertValuesOfFullJob(objFromPath)

        Dim objFromStream As New xJobJob
        ' The stream is opened only after the path load has finished, and Using closes it before
        ' its values are checked.
        Using objStream As New FileStream(strPath, FileMode.Open)
            Assert.True(objFromStream.Load(objStream))
        End Using
        AssertValuesOfFullJob(objFromStream)
        ' A path below a regular file can never exist, so Load returns False here instead of
        ' throwing.
        Assert.False(New xJobJob().Load(Path.Combine(strPath, "missing.xml")))
    End Sub
End Class
