''' <summary>
''' Jobs 1, 2 and 15: a job built in code, the shapes and declarations of its output, and the
''' enumeration checks.
''' </summary>
Public Class BuildAndOutputTests
    ''' <summary>
    ''' Every xmlns attribute has this namespace in the DOM, so it is used to count namespace
    ''' declarations.
    ''' </summary>
    Private Const mvarNSXmlns As String = "http://www.w3.org/2000/xmlns/"

    <Fact>
    Public Sub JobBuiltInCodeHoldsItsPartsInGenerateOrder()
        Dim objJob As xJobJob = NewFullJob()
        Dim objNSM As XmlNamespaceManager = NewNSM()
        Dim objRoot As XmlElement = objJob.GetXmlDOM.DocumentElement

        Assert.Equal("Job:Job", objRoot.Name)
        Assert.Equal({"Number", "DictatorName", "DictatorID", "MedicalRecordNumber", "ServiceDate", "Priority", "AudioFiles"},
                     objRoot.ChildNodes.Cast(Of XmlNode).Select(Function(n) n.LocalName).ToArray())
        ' The path gives @First no prefix, so the attribute is in no namespace while its element
        ' is in the Job namespace.
        Assert.Equal("John", objRoot.SelectSingleNode("Job:MedicalRecordNumber/@First", objNSM).Value)
        ' AudioFile elements are in the AudioFiles namespace, while their own children are in the
        ' AudioFile namespace.
        Dim objFiles As XmlNodeList = objRoot.SelectNodes("Job:AudioFiles/AudioFiles:AudioFile", objNSM)
        Assert.Equal(2, objFiles.Count)
        ' The node list is zero-based, so index 1 is the second file, whose size is 2048 * 2 =
        ' 4096.
        Assert.Equal("Primary", objFiles(1).Attributes("Class").Value)
        Assert.Equal("4096", objFiles(1).SelectSingleNode("AudioFile:Size", objNSM).InnerText)
        Assert.Equal({"DocumentID", "ID", "Path", "DictationDate", "DictationTime", "Size", "Duration", "File"},
                     objFiles(0).ChildNodes.Cast(Of XmlNode).Select(Function(n) n.LocalName).ToArray())
        ' The job's own xmlNode is queried here, not a GetXmlDOM copy, and it already holds the
        ' attributes set on the nested parts.
        Assert.Equal("KB", objJob.xmlNode.SelectSingleNode("Job:AudioFiles/AudioFiles:AudioFile/AudioFile:Size/@Unit", objNSM).Value)

        ' A part's attributes are copied into the parent's own document, and Nothing clears a number.
        Assert.Same(objJob.xmlNode.OwnerDocument, objJob.xmlNode.SelectSingleNode("Job:MedicalRecordNumber/@First", objNSM).OwnerDocument)
        Dim objFile As xAudioFilesAudioFile = objJob.eAudioFiles.eAudioFileCol(1)
        Assert.Same(objFile.xmlNode.OwnerDocument, objFile.xmlNode.SelectSingleNode("AudioFile:Size/@Unit", objNSM).OwnerDocument)
        objFile.eSize.vPositiveInteger = Nothing
        Assert.Null(objFile.eSize.vPositiveInteger)
    End Sub

    <Fact>
    Public Sub OutputXMLShapesACopyAndLeavesTheJobAsItIs()
        Dim objJob As xJobJob = NewFullJob()

        Dim objGlobal As XmlDocument = objJob.GetXmlDOM
        ' By default the root declares all four prefixes, and the string count of four shows that
        ' no element below repeats a declaration.
        Assert.Equal(4, objGlobal.DocumentElement.Attributes.Cast(Of XmlAttribute).Count(Function(a) a.NamespaceURI = mvarNSXmlns))
        Assert.Equal(4, objGlobal.OuterXml.Split({"xmlns:"}, StringSplitOptions.None).Length - 1)

        ' In the local shape a declaration sits where its namespace is used: xmlns:AudioFiles is
        ' not on the root's start tag but on each AudioFile element.
        objJob.OutputXML = xmlOutputFormat.ComplexXMLLocal
        Dim strLocal As String = objJob.GetXmlDOM.OuterXml
        Assert.DoesNotContain("xmlns:AudioFiles", strLocal.Substring(0, strLocal.IndexOf(">")))
        Assert.Matches("<AudioFiles:AudioFile [^>]*xmlns:AudioFiles=", strLocal)
        Assert.Equal(xmlOutputFormat.ComplexXMLLocal, objJob.OutputXML)

        objJob.OutputXML = xmlOutputFormat.SimpleXML
        Dim objSimple As XmlDocument = objJob.GetXmlDOM
        Assert.DoesNotContain("xmlns", objSimple.OuterXml)
        ' In the simple shape no element has a namespace or a prefix, so the unprefixed paths
        ' below work; AudioFile[2] is one-based and is the second file.
        Assert.True(objSimple.SelectNodes("//*").Cast(Of XmlNode).All(Function(n) n.NamespaceURI = "" And n.Prefix = ""))
        Assert.Equal("KB", objSimple.SelectSingleNode("/Job/AudioFiles/AudioFile[2]/Size/@Unit").Value)
        Assert.Equal("note2.wav", objSimple.SelectSingleNode("/Job/AudioFiles/AudioFile[2]/File").InnerText)
    End Sub

    <Fact>
    Public Sub XmlDeclarationGivesTheAskedDeclaration()
        Dim objJob As xJobJob = NewFullJob()
        ' With no declaration chosen, the output starts with the root element.
        Assert.Equal(XmlNodeType.Element, objJob.GetXmlDOM.FirstChild.NodeType)
        objJob.xmlDeclaration = xmlEncodingFormat.eUtf8
        Assert.Equal("<?xml version=""1.0"" encoding=""UTF-8""?>", objJob.GetXmlDOM.FirstChild.OuterXml)
        objJob.xmlDeclaration = xmlEncodingFormat.eUtf16
        Assert.Equal("<?xml version=""1.0"" encoding=""UTF-16""?>", objJob.GetXmlDOM.FirstChild.OuterXml)
        ' eNone removes the declaration again, so an earlier choice leaves nothing behind in the
        ' output.
        objJob.xmlDeclaration = xmlEncodingFormat.eNone
        Assert.Equal(XmlNodeType.Element, objJob.GetXmlDOM.FirstChild.NodeType)
    End Sub

    <Fact>
    Public Sub SimpleTypeValidationsRejectValuesOutsideTheEnumerations()
        Dim objJob As New xJobJob
        ' The switch is shared by every job, so the Finally turns it off again to keep other tests
        ' from raising.
        objJob.SimpleTypeValidations = True
        Try
            Assert.Contains("Invalid enumeration value 'Camel'", Assert.ThrowsAny(Of Exception)(Sub() objJob.eDictatorName.aKeyCase = "Camel").Message)
            Assert.ThrowsAny(Of Exception)(Sub() objJob.ePriority.vEnumeration = "5")
            ' Title is accepted while validations are on.
            objJob.eAudioFiles.aKeyCase = "Title"
        Finally
            objJob.SimpleTypeValidations = False
        End Try
        ' With validations off, the same values are stored without a check and read back
        ' unchanged.
        objJob.eDictatorName.aKeyCase = "Camel"
        objJob.ePriority.vEnumeration = "5"
        Assert.Equal("Camel", objJob.eDictatorName.aKeyCase)
        Assert.Equal("5", objJob.ePriority.vEnumeration)
    End Sub
End Class
