''' <summary>
''' Shared services of the Job classes: the namespace manager and the simple type validation switch,
''' the input shapes and the output shaping, schema validation, transform, repository and debug.
''' </summary>
Module modxJob002VBn40a
    Private Const mvarNSJob As String = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
    Private Const mvarNSAttributes As String = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Attributes/01/"
    Private Const mvarNSAudioFiles As String = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFiles/02/"
    Private Const mvarNSAudioFile As String = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/"
    Private Const mvarNSXmlns As String = "http://www.w3.org/2000/xmlns/"
    Private ReadOnly mvarPrefixes As String() = {"Job", "Attributes", "AudioFiles", "AudioFile"}

    ''' <summary>
    ''' Set through xJobJob.SimpleTypeValidations; the enumeration setters raise only while it is True.
    ''' </summary>
    Public mvarSTValidations As Boolean
    ''' <summary>
    ''' Built when the module is first used, so the classes can read it before any xJobJob exists.
    ''' </summary>
    Public NSManager As XmlNamespaceManager = CreateNSM()
    ''' <summary>
    ''' The declaration of the last loaded input, Nothing when it had none.
    ''' </summary>
    Private mvarInputDeclaration As XmlDeclaration

    Private Function CreateNSM() As XmlNamespaceManager
        Dim objNSM As New XmlNamespaceManager(New NameTable)
        objNSM.AddNamespace("Job", mvarNSJob)
        objNSM.AddNamespace("Attributes", mvarNSAttributes)
        objNSM.AddNamespace("AudioFiles", mvarNSAudioFiles)
        objNSM.AddNamespace("AudioFile", mvarNSAudioFile)
        Return objNSM
    End Function

    Public Function GetNSM() As XmlNamespaceManager
        Return NSManager
    End Function

    Public Sub PreserveEncoding(ByVal xmlDOM As XmlDocument)
        If TypeOf xmlDOM.FirstChild Is XmlDeclaration Then
            mvarInputDeclaration = CType(xmlDOM.FirstChild.CloneNode(True), XmlDeclaration)
        Else
            mvarInputDeclaration = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Decrypts the XML-Encryption EncryptedData elements in place; a plain document is returned as it is.
    ''' </summary>
    Public Function GetEncryptedDOM(ByVal xmlDOM As XmlDocument) As XmlDocument
        If xmlDOM.GetElementsByTagName("EncryptedData", Security.Cryptography.Xml.EncryptedXml.XmlEncNamespaceUrl).Count > 0 Then
            Dim objEncryptedXml As New Security.Cryptography.Xml.EncryptedXml(xmlDOM)
            objEncryptedXml.DecryptDocument()
        End If
        Return xmlDOM
    End Function

    ''' <summary>
    ''' "Simple XML", "Hybrid XML", "Complex XML Global" or "Complex XML Local".
    ''' </summary>
    Public Function InputXMLType(ByVal xmlDOM As XmlDocument) As String
        Dim iQualified As Integer = 0
        Dim iUnqualified As Integer = 0
        Dim blnLocalDeclaration As Boolean = False
        For Each objElement As XmlElement In xmlDOM.DocumentElement.SelectNodes("descendant-or-self::*")
            If objElement.NamespaceURI.Length > 0 Then
                iQualified = iQualified + 1
            Else
                iUnqualified = iUnqualified + 1
            End If
            If Not objElement Is xmlDOM.DocumentElement Then
                For Each objAttribute As XmlAttribute In objElement.Attributes
                    If objAttribute.NamespaceURI = mvarNSXmlns Then blnLocalDeclaration = True
                Next
            End If
        Next
        If iQualified = 0 Then
            Return "Simple XML"
        ElseIf iUnqualified > 0 Then
            Return "Hybrid XML"
        ElseIf blnLocalDeclaration Then
            Return "Complex XML Local"
        Else
            Return "Complex XML Global"
        End If
    End Function

    ''' <summary>
    ''' Copies an element into objTarget. strShape "Simple XML" drops every namespace, "Qualify" names it
    ''' strPrefix:LocalName in that prefix's namespace and its children after its own local name, any other
    ''' shape keeps the names; only "Complex XML Local" keeps the xmlns attributes.
    ''' </summary>
    Private Function CopyElement(ByVal objSource As XmlElement, ByVal objTarget As XmlDocument, ByVal strShape As String, ByVal strPrefix As String) As XmlElement
        Dim objElement As XmlElement
        Dim strNamespace As String = NSManager.LookupNamespace(strPrefix)
        If strShape = "Simple XML" Or (strShape = "Qualify" And strNamespace Is Nothing) Then
            objElement = objTarget.CreateElement(objSource.LocalName)
        ElseIf strShape = "Qualify" Then
            objElement = objTarget.CreateElement(strPrefix, objSource.LocalName, strNamespace)
        Else
            objElement = objTarget.CreateElement(objSource.Prefix, objSource.LocalName, objSource.NamespaceURI)
        End If
        For Each objAttribute As XmlAttribute In objSource.Attributes
            If objAttribute.NamespaceURI <> mvarNSXmlns Or strShape = "Complex XML Local" Then
                objElement.Attributes.Append(CType(objTarget.ImportNode(objAttribute, True), XmlAttribute))
            End If
        Next
        For Each objNode As XmlNode In objSource.ChildNodes
            If TypeOf objNode Is XmlElement Then
                objElement.AppendChild(CopyElement(CType(objNode, XmlElement), objTarget, strShape, objSource.LocalName))
            Else
                objElement.AppendChild(objTarget.ImportNode(objNode, True))
            End If
        Next
        Return objElement
    End Function

    ''' <summary>
    ''' Gives a new document in the form the classes generate: from "Simple XML" every element takes the
    ''' local name of its parent as prefix (the root its own), from "Complex XML Global" the names stay and
    ''' the declarations go, so each namespace is declared where it is used.
    ''' </summary>
    Public Function MakeComplexXMLLocal(ByVal xmlDOM As XmlDocument, ByVal strInputFormat As String) As XmlDocument
        Dim objLocal As New XmlDocument
        If Not mvarInputDeclaration Is Nothing Then objLocal.AppendChild(objLocal.ImportNode(mvarInputDeclaration, True))
        If strInputFormat = "Simple XML" Then
            objLocal.AppendChild(CopyElement(xmlDOM.DocumentElement, objLocal, "Qualify", xmlDOM.DocumentElement.LocalName))
        Else
            objLocal.AppendChild(CopyElement(xmlDOM.DocumentElement, objLocal, "Complex XML Global", ""))
        End If
        Return objLocal
    End Function

    ''' <summary>
    ''' A copy of the generated document in the asked shape and declaration; xmlDOM itself is not changed.
    ''' </summary>
    Public Function GetRequiredOutputXML(ByVal xmlDOM As XmlDocument, ByVal strOutputFormat As String, ByVal strDeclaration As String) As XmlDocument
        Dim objOutput As New XmlDocument
        Select Case strDeclaration
            Case "Utf8"
                objOutput.AppendChild(objOutput.CreateXmlDeclaration("1.0", "UTF-8", Nothing))
            Case "Utf16"
                objOutput.AppendChild(objOutput.CreateXmlDeclaration("1.0", "UTF-16", Nothing))
            Case "Preserve"
                If TypeOf xmlDOM.FirstChild Is XmlDeclaration Then objOutput.AppendChild(objOutput.ImportNode(xmlDOM.FirstChild, True))
        End Select
        Dim objRoot As XmlElement = CopyElement(xmlDOM.DocumentElement, objOutput, strOutputFormat, "")
        If strOutputFormat = "Complex XML Global" Then
            For Each strPrefix As String In mvarPrefixes
                objRoot.SetAttribute("xmlns:" & strPrefix, NSManager.LookupNamespace(strPrefix))
            Next
        End If
        objOutput.AppendChild(objRoot)
        Return objOutput
    End Function

    ''' <summary>
    ''' The schema at strSchemaLocation, with its imports resolved beside it.
    ''' </summary>
    Private Function LoadSchemas(ByVal strSchemaLocation As String, ByVal strTargetNamespace As String) As XmlSchemaSet
        Dim objSchemas As New XmlSchemaSet
        objSchemas.XmlResolver = New XmlUrlResolver
        objSchemas.Add(strTargetNamespace, strSchemaLocation)
        objSchemas.Compile()
        Return objSchemas
    End Function

    ''' <summary>
    ''' Reads objReader to its end and returns the first error or warning of its validation, Nothing when
    ''' there was none.
    ''' </summary>
    Private Function ValidateReader(ByVal objReader As XmlReader, ByVal objSchemas As XmlSchemaSet) As XmlSchemaException
        Dim objFirst As XmlSchemaException = Nothing
        Dim objSettings As New XmlReaderSettings
        objSettings.ValidationType = ValidationType.Schema
        objSettings.ValidationFlags = objSettings.ValidationFlags Or XmlSchemaValidationFlags.ReportValidationWarnings
        objSettings.Schemas = objSchemas
        AddHandler objSettings.ValidationEventHandler, Sub(sender As Object, e As ValidationEventArgs) If objFirst Is Nothing Then objFirst = e.Exception
        Using objValidatingReader As XmlReader = XmlReader.Create(objReader, objSettings)
            While objValidatingReader.Read()
            End While
        End Using
        Return objFirst
    End Function

    ''' <summary>
    ''' Returns an exception whose Message is "Success" when xmlDOM is valid, else the first validation
    ''' error; with blnRaiseError a failure is thrown instead.
    ''' </summary>
    Public Function ValidateAgainstSchema(ByVal xmlDOM As XmlDocument, ByVal strSchemaLocation As String, ByVal strTargetNamespace As String, ByVal strErrSrc As String, ByVal blnRaiseError As Boolean) As XmlSchemaException
        Dim objResult As XmlSchemaException
        Try
            objResult = ValidateReader(New XmlNodeReader(xmlDOM), LoadSchemas(strSchemaLocation, strTargetNamespace))
        Catch ex As Exception
            objResult = New XmlSchemaException(ex.Message, ex)
        End Try
        If objResult Is Nothing Then Return New XmlSchemaException("Success")
        If blnRaiseError Then
            Throw New XmlSchemaException(strErrSrc & ": " & objResult.Message, objResult, objResult.LineNumber, objResult.LinePosition)
        End If
        Return objResult
    End Function

    ''' <summary>
    ''' Validates the file at strXmlPath, "DOM" through an XmlDocument, "SAX" in one pass of a validating
    ''' reader; "Success" as in ValidateAgainstSchema.
    ''' </summary>
    Public Function ValidateQuickForMethod(ByVal strXmlPath As String, ByVal strSchemaLocation As String, ByVal strMethod As String) As XmlSchemaException
        Dim objResult As XmlSchemaException = Nothing
        Try
            Select Case strMethod
                Case "DOM"
                    Dim objDOM As New XmlDocument
                    objDOM.Load(strXmlPath)
                    objResult = ValidateReader(New XmlNodeReader(objDOM), LoadSchemas(strSchemaLocation, Nothing))
                Case "SAX"
                    objResult = ValidateReader(XmlReader.Create(strXmlPath), LoadSchemas(strSchemaLocation, Nothing))
                Case Else
                    objResult = New XmlSchemaException("Unknown validation method '" & strMethod & "'")
            End Select
        Catch ex As Exception
            objResult = New XmlSchemaException(ex.Message, ex)
        End Try
        If objResult Is Nothing Then Return New XmlSchemaException("Success")
        Return objResult
    End Function

    Public Function TransformToString(ByVal xmlDOM As XmlDocument, ByVal xslDOM As XmlDocument) As String
        Dim objTransform As New Xml.Xsl.XslCompiledTransform
        Dim objWriter As New IO.StringWriter
        objTransform.Load(xslDOM)
        objTransform.Transform(xmlDOM, Nothing, objWriter)
        Return objWriter.ToString
    End Function

    ''' <summary>
    ''' strRepositoryPath\fileName_fileSuffix.ext; the folder is created when it is missing.
    ''' </summary>
    Public Function CreateRepositoryFilePath(ByVal strRepositoryPath As String, ByVal fileName As String, ByVal fileSuffix As String, ByVal fileExtensionWithDot As String) As String
        IO.Directory.CreateDirectory(strRepositoryPath)
        Return IO.Path.Combine(strRepositoryPath, fileName & "_" & fileSuffix & fileExtensionWithDot)
    End Function

    Public Sub Save2Repository(ByVal strPath As String, ByVal xmlDOM As XmlDocument, ByVal strErrSrc As String)
        Try
            xmlDOM.Save(strPath)
        Catch ex As Exception
            Throw New Exception(strErrSrc & ": could not save '" & strPath & "': " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the document to a temporary .xml file and opens it in the chosen viewer.
    ''' </summary>
    Public Sub DebugMe(ByVal xmlDOM As XmlDocument, ByVal DebugApp As xmlDebugApp, ByVal strDebugAppPath As String)
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".xml")
        Dim strApp As String = strDebugAppPath
        xmlDOM.Save(strFile)
        Select Case DebugApp
            Case xmlDebugApp.Notepad
                strApp = "notepad.exe"
            Case xmlDebugApp.InternetExplorer
                strApp = "iexplore.exe"
            Case xmlDebugApp.XMLSpy
                strApp = "XMLSpy.exe"
        End Select
        Dim objStartInfo As New Diagnostics.ProcessStartInfo(strApp, """" & strFile & """")
        objStartInfo.UseShellExecute = False
        Diagnostics.Process.Start(objStartInfo)
    End Sub
End Module
