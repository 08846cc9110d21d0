''' <summary>
''' Wraps one AudioFile XML element in its own private XmlDocument and exposes its attributes and
''' eight child parts as properties. Attributes are read and written directly on the element. Each
''' child part is held as a separate object and becomes XML only when xmlNode is read: GenerateXML
''' clears the element's child elements and rebuilds them from every part that is not Nothing.
''' LoadXMLNode works the other way round: it imports a copy of a given node as the document root,
''' and LoadNodes hands each matching child to its part object. Every attribute set and every part
''' read also appends a name/value entry to one shared list.
''' </summary>
Public Class xAudioFilesAudioFile
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    ''' <summary>
    ''' Namespace of the root element built by InitElement and reported by ClsNamespace; child
    ''' elements use the namespace of their own part instead.
    ''' </summary>
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    ''' <summary>
    ''' Nothing until InitElement or LoadNodes sets it; once set, it is the current document element
    ''' of mvarXMLDOM.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    ''' <summary>
    ''' Each instance owns its document, so parts are copied into it rather than shared with their
    ''' own documents.
    ''' </summary>
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ''' <summary>
    ''' Shared by all instances, yet the constructor assigns a new list each time, so creating any
    ''' instance starts a fresh log for every instance; code that kept a reference to the earlier
    ''' list still sees the old one.
    ''' </summary>
    Public Shared mLstxAudioFilesAudioFile As List(Of KeyValuePair(Of String, Object))
    ''' <summary>
    ''' A part left as Nothing produces no child element on output; LoadNodes also sets it back to
    ''' Nothing when the loaded XML lacks it.
    ''' </summary>
    Private mvareDocumentID As xAudioFileDocumentID
    Private mvareID As xAudioFileID
    Private mvarePath As xAudioFilePath
    Private mvareDictationDate As xAudioFileDictationDate
    Private mvareDictationTime As xAudioFileDictationTime
    Private mvareSize As xAudioFileSize
    Private mvareDuration As xAudioFileDuration
    Private mvareFile As xAudioFileFile
    Public ReadOnly Property ClsNamespace() As String
        Get
            ClsNamespace = mvarClsNamespace
        End Get
    End Property
    Public ReadOnly Property NamespacePrefix() As String
        Get
            NamespacePrefix = mvarNamespacePrefix
        End Get
    End Property
    ''' <summary>
    ''' Creates the root lazily, so the getters and setters below can be used before anything is
    ''' loaded. With the default prefix the qualified name is AudioFiles:AudioFile; with an empty
    ''' prefix it is plain AudioFile in the same namespace.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' Becomes the document element; LoadXMLNode removes any older root first, which keeps
            ' the document to one root.
            mvarXMLDOM.appendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the children on every read, so edits made to child elements of the returned element
    ''' are lost on the next read, while attributes set on it persist.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property
    ''' <summary>
    ''' Returns True only if import and parsing complete; any exception gives False with no
    ''' rollback. Passing Nothing removes the root, after which LoadNodes finds no document element
    ''' and throws, so the result is False, the parts keep their previous values, and the next
    ''' InitElement creates a fresh empty root.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If .DocumentElement IsNot Nothing Then
                    ' An XmlDocument holds one document element, so the previous root must go
                    ' before the new one is appended.
                    .removeChild(.DocumentElement)
                End If
                If objXMLNode IsNot Nothing Then
                    ' ImportNode makes a deep copy owned by this document; the caller's node stays
                    ' where it is and is not changed.
                    .appendChild(.importNode(objXMLNode, True))
                End If
                Call LoadNodes()
            End With
            LoadXMLNode = True
        Catch objException As Exception
            LoadXMLNode = False
        End Try
    End Function
    ''' <summary>
    ''' InitDOM must run first because every later step builds nodes from mvarXMLDOM; the root
    ''' element itself is not created until first use.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitDOM()
        Me.mvarNamespacePrefix = "AudioFiles" 'DEVELOPER:  Developer should modify namespace prefix if necessary or desired (12/05/2009)
        Me.mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/" 'DEVELOPER:  The "object" namespace. This is never to be modified. (12/05/2009)
        Me.mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFiles/02/" 'DEVELOPER:  The "class" namespace. By default, the last number of the namespace is incremented (12/05/2009)
        Me.mvarClsSchemaName = "AudioFile" 'DEVELOPER:  Modify the schema name if necessary (12/05/2009)
        mLstxAudioFilesAudioFile = New List(Of KeyValuePair(Of String, Object))
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub
    Private Sub GenerateXML()
        InitElement()
        Dim objXMLNodeList As Xml.XmlNodeList = mvarXMLElement.SelectNodes("./*")
        Dim objXMLNode As System.Xml.XmlNode
        Dim objXMLAttribute As System.Xml.XmlAttribute
        ' The node list is copied to a List first, because removing nodes while iterating a live
        ' XmlNodeList can skip entries.
        For Each objXMLNode In objXMLNodeList.Cast(Of System.Xml.XmlNode).ToList
            mvarXMLElement.RemoveChild(objXMLNode)
        Next
        objXMLNodeList = Nothing
        Dim objXMLParentNode As System.Xml.XmlNode
        ' Parts are written in a fixed order (DocumentID, ID, Path, DictationDate, DictationTime,
        ' Size, Duration, File), whatever order they were set in.
        If mvareDocumentID IsNot Nothing Then
            ' The child's name always uses the AudioFile prefix, whatever NamespacePrefix holds,
            ' and its namespace comes from the part's ClsNamespace; the part's own root name is
            ' not used, only its attributes and children are copied across.
            objXMLParentNode = mvarXMLElement.appendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "AudioFile:DocumentID", mvareDocumentID.ClsNamespace))
            ' Attributes are imported because SetNamedItem needs a node of this document; an
            ' attribute with the same name replaces the earlier one. The part's xmlNode is read
            ' twice per part, once here and once for its children.
            For Each objXMLAttribute In mvareDocumentID.xmlNode.Attributes
                objXMLParentNode.Attributes.SetNamedItem(mvarXMLDOM.ImportNode(objXMLAttribute, True))
            Next
            ' Each child is deep-cloned and then imported, so the part's own document is left
            ' unchanged.
            For Each objXMLNode In mvareDocumentID.xmlNode.ChildNodes
                objXMLParentNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.cloneNode(True), True))
            Next
            objXMLParentNode = Nothing
        End If
        If mvareID IsNot Nothing Then
            objXMLParentNode = mvarXMLElement.appendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "AudioFile:ID", mvareID.ClsNamespace))
            For Each objXMLAttribute In mvareID.xmlNode.Attributes
                objXMLParentNode.Attributes.SetNamedItem(mvarXMLDOM.ImportNode(objXMLAttribute, True))
            Next
            For Each objXMLNode In mvareID.xmlNode.ChildNodes
                objXMLParentNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.cloneNode(True), True))
            Next
            objXMLParentNode = Nothing
        End If
        If mvarePath IsNot Nothing Then
            objXMLParentNode = mvarXMLElement.appendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "AudioFile:Path", mvarePath.ClsNamespace))
            For Each objXMLAttribute In mvarePath.xmlNode.Attributes
                objXMLParentNode.Attributes.SetNamedItem(mvarXMLDOM.ImportNode(objXMLAttribute, True))
            Next
            For Each objXMLNode In mvarePath.xmlNode.ChildNodes
                objXMLParentNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.cloneNode(True), True))
            Next
            objXMLParentNode = Nothing
        End If
        If mvareDictationDate IsNot Nothing Then
            objXMLParentNode = mvarXMLElement.appendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "AudioFile:DictationDate", mvareDictationDate.ClsNamespace))
            For Each objXMLAttribute In mvareDictationDate.xmlNode.Attributes
                objXMLParentNode.Attributes.SetNamedItem(mvarXMLDOM.ImportNode(objXMLAttribute, True))
            Next
            For Each objXMLNode In mvareDictationDate.xmlNode.ChildNodes
                objXMLParentNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.cloneNode(True), True))
            Next
            objXMLParentNode = Nothing
        End If
        If mvareDictationTime IsNot Nothing Then
            objXMLParentNode = mvarXMLElement.appendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "AudioFile:DictationTime", mvareDictationTime.ClsNamespace))
            For Each objXMLAttribute In mvareDictationTime.xmlNode.Attributes
                objXMLParentNode.Attributes.SetNamedItem(mvarXMLDOM.ImportNode(objXMLAttribute, True))
            Next
            For Each objXMLNode In mvareDictationTime.xmlNode.ChildNodes
                objXMLParentNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.cloneNode(True), True))
            Next
            objXMLParentNode = Nothing
        End If
        If mvareSize IsNot Nothing Then
            objXMLParentNode = mvarXMLElement.appendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "AudioFile:Size", mvareSize.ClsNamespace))
            For Each objXMLAttribute In mvareSize.xmlNode.Attributes
                objXMLParentNode.Attributes.SetNamedItem(mvarXMLDOM.ImportNode(objXMLAttribute, True))
            Next
            For Each objXMLNode In mvareSize.xmlNode.ChildNodes
                objXMLParentNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.cloneNode(True), True))
            Next
            objXMLParentNode = Nothing
        End If
        If mvareDuration IsNot Nothing Then
            objXMLParentNode = mvarXMLElement.appendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "AudioFile:Duration", mvareDuration.ClsNamespace))
            For Each objXMLAttribute In mvareDuration.xmlNode.Attributes
                objXMLParentNode.Attributes.SetNamedItem(mvarXMLDOM.ImportNode(objXMLAttribute, True))
            Next
            For Each objXMLNode In mvareDuration.xmlNode.ChildNodes
                objXMLParentNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.cloneNode(True), True))
            Next
            objXMLParentNode = Nothing
        End If
        ' File is the last part written, so it always ends up as the final child element when
        ' present.
        If mvareFile IsNot Nothing Then
            objXMLParentNode = mvarXMLElement.appendChild(mvarXMLDOM.CreateNode(Xml.XmlNodeType.Element, "AudioFile:File", mvareFile.ClsNamespace))
            For Each objXMLAttribute In mvareFile.xmlNode.Attributes
                objXMLParentNode.Attributes.SetNamedItem(mvarXMLDOM.ImportNode(objXMLAttribute, True))
            Next
            For Each objXMLNode In mvareFile.xmlNode.ChildNodes
                objXMLParentNode.appendChild(mvarXMLDOM.ImportNode(objXMLNode.cloneNode(True), True))
            Next
            objXMLParentNode = Nothing
        End If
        objXMLNode = Nothing
        objXMLAttribute = Nothing
    End Sub
    ''' <summary>
    ''' Only direct children are searched, and the AudioFile prefix must be registered in
    ''' modxJob002VBn40a.NSManager. If a name occurs more than once, only the first match is
    ''' read. A part that is absent from the new XML is dropped, so no value from a previous load
    ''' survives.
    ''' </summary>
    Private Sub LoadNodes()
        ' Points the wrapper at the newly imported root; any element InitElement built earlier was
        ' removed with the old root.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Dim objXMLNode As System.Xml.XmlNode
        With mvarXMLElement
            objXMLNode = .SelectSingleNode("AudioFile:DocumentID", modxJob002VBn40a.NSManager)
            If objXMLNode IsNot Nothing Then
                ' An existing part object is reloaded instead of being replaced, so references
                ' handed out earlier by the e-properties stay linked and show the new values.
                If mvareDocumentID Is Nothing Then
                    mvareDocumentID = New xAudioFileDocumentID
                End If
                mvareDocumentID.LoadXMLNode(objXMLNode)
                objXMLNode = Nothing
            Else
                ' Clearing the part keeps a value from an earlier load out of the next xmlNode
                ' output.
                mvareDocumentID = Nothing
            End If
            objXMLNode = .SelectSingleNode("AudioFile:ID", modxJob002VBn40a.NSManager)
            If objXMLNode IsNot Nothing Then
                If mvareID Is Nothing Then
                    mvareID = New xAudioFileID
                End If
                mvareID.LoadXMLNode(objXMLNode)
                objXMLNode = Nothing
            Else
                mvareID = Nothing
            End If
            objXMLNode = .SelectSingleNode("AudioFile:Path", modxJob002VBn40a.NSManager)
            If objXMLNode IsNot Nothing Then
                If mvarePath Is Nothing Then
                    mvarePath = New xAudioFilePath
                End If
                mvarePath.LoadXMLNode(objXMLNode)
                objXMLNode = Nothing
            Else
                mvarePath = Nothing
            End If
            objXMLNode = .SelectSingleNode("AudioFile:DictationDate", modxJob002VBn40a.NSManager)
            If objXMLNode IsNot Nothing Then
                If mvareDictationDate Is Nothing Then
                    mvareDictationDate = New xAudioFileDictationDate
                End If
                mvareDictationDate.LoadXMLNode(objXMLNode)
                objXMLNode = Nothing
            Else
                mvareDictationDate = Nothing
            End If
            objXMLNode = .SelectSingleNode("AudioFile:DictationTime", modxJob002VBn40a.NSManager)
            If objXMLNode IsNot Nothing Then
                If mvareDictationTime Is Nothing Then
                    mvareDictationTime = New xAudioFileDictationTime
                End If
                mvareDictationTime.LoadXMLNode(objXMLNode)
                objXMLNode = Nothing
            Else
                mvareDictationTime = Nothing
            End If
            objXMLNode = .SelectSingleNode("AudioFile:Size", modxJob002VBn40a.NSManager)
            If objXMLNode IsNot Nothing Then
                If mvareSize Is Nothing Then
                    mvareSize = New xAudioFileSize
                End If
                mvareSize.LoadXMLNode(objXMLNode)
                objXMLNode = Nothing
            Else
                mvareSize = Nothing
            End If
            objXMLNode = .SelectSingleNode("AudioFile:Duration", modxJob002VBn40a.NSManager)
            If objXMLNode IsNot Nothing Then
                If mvareDuration Is Nothing Then
                    mvareDuration = New xAudioFileDuration
                End If
                mvareDuration.LoadXMLNode(objXMLNode)
                objXMLNode = Nothing
            Else
                mvareDuration = Nothing
            End If
            objXMLNode = .SelectSingleNode("AudioFile:File", modxJob002VBn40a.NSManager)
            If objXMLNode IsNot Nothing Then
                If mvareFile Is Nothing Then
                    mvareFile = New xAudioFileFile
                End If
                mvareFile.LoadXMLNode(objXMLNode)
                objXMLNode = Nothing
            Else
                mvareFile = Nothing
            End If
        End With
        objXMLNode = Nothing
    End Sub
    ''' <summary>
    ''' Attribute getters call InitElement, so reading one on a fresh instance creates an empty
    ''' root; GetAttribute returns an empty string for a missing attribute.
    ''' </summary>
    Public Property aID() As Object
        Get
            Call InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            ' Value is an Object and is converted to a string for the attribute.
            mvarXMLElement.setAttribute("ID", Value)
            ' Every call adds an entry, so setting the same attribute twice leaves two @ID entries
            ' in the shared list.
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("@ID", Value))
        End Set
    End Property
    Public Property aClass() As Object
        Get
            Call InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.setAttribute("Class", Value)
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("@Class", Value))
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            Call InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.setAttribute("Alias", Value)
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("@Alias", Value))
        End Set
    End Property
    Public Property aKey() As Object
        Get
            Call InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.setAttribute("Key", Value)
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("@Key", Value))
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as the other attributes, except that the setter checks the value against the
    ''' four allowed words.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            ' The allowed values have an empty Case branch; only other values reach the validation
            ' check.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    ' Raises vbObjectError + 4 only while modxJob002VBn40a.mvarSTValidations is
                    ' True; when it is False, any value falls through and is stored.
                    If modxJob002VBn40a.mvarSTValidations Then Err.Raise(vbObjectError + 4, ".xAudioFilesAudioFile.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
            End Select
            ' Reached for allowed values and, with validation off, for unchecked ones as well.
            mvarXMLElement.setAttribute("KeyCase", Value)
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("@KeyCase", Value))
        End Set
    End Property
    Public Property aType() As Object
        Get
            Call InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.setAttribute("Type", Value)
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("@Type", Value))
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            Call InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.setAttribute("Subtype", Value)
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("@Subtype", Value))
        End Set
    End Property
    Public Property ahref() As Object
        Get
            Call InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.setAttribute("href", Value)
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("@href", Value))
        End Set
    End Property
    ''' <summary>
    ''' Reading creates the part if it is missing, so merely reading eDocumentID makes a DocumentID
    ''' element appear in the next xmlNode output.
    ''' </summary>
    Public Property eDocumentID() As xAudioFileDocumentID
        Get
            Call InitElement()
            If mvareDocumentID Is Nothing Then mvareDocumentID = New xAudioFileDocumentID
            eDocumentID = mvareDocumentID
            ' The logged value is the part class's shared list object itself, so later additions
            ' to that list show through this entry. One entry is added on every read.
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("AudioFile:DocumentID", xAudioFileDocumentID.mLstxAudioFileDocumentID))
        End Get
        Set(ByVal Value As xAudioFileDocumentID)
            Call InitElement()
            ' Assigning Nothing removes the part from the output; unlike the getter, the setter
            ' adds no log entry.
            mvareDocumentID = Value
        End Set
    End Property
    ''' <summary>
    ''' Same create-on-read and logging rules as eDocumentID, applied to the ID part.
    ''' </summary>
    Public Property eID() As xAudioFileID
        Get
            Call InitElement()
            If mvareID Is Nothing Then mvareID = New xAudioFileID
            eID = mvareID
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("AudioFile:ID", xAudioFileID.mLstxAudioFileID))
        End Get
        Set(ByVal Value As xAudioFileID)
            Call InitElement()
            mvareID = Value
        End Set
    End Property
    Public Property ePath() As xAudioFilePath
        Get
            Call InitElement()
            If mvarePath Is Nothing Then mvarePath = New xAudioFilePath
            ePath = mvarePath
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("AudioFile:Path", xAudioFilePath.mLstxAudioFilePath))
        End Get
        Set(ByVal Value As xAudioFilePath)
            Call InitElement()
            mvarePath = Value
        End Set
    End Property
    ''' <summary>
    ''' Same create-on-read and logging rules apply; reading eDictationDate is enough to put the
    ''' part into the output.
    ''' </summary>
    Public Property eDictationDate() As xAudioFileDictationDate
        Get
            Call InitElement()
            If mvareDictationDate Is Nothing Then mvareDictationDate = New xAudioFileDictationDate
            eDictationDate = mvareDictationDate
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("AudioFile:DictationDate", xAudioFileDictationDate.mLstxAudioFileDictationDate))
        End Get
        Set(ByVal Value As xAudioFileDictationDate)
            Call InitElement()
            mvareDictationDate = Value
        End Set
    End Property
    Public Property eDictationTime() As xAudioFileDictationTime
        Get
            Call InitElement()
            If mvareDictationTime Is Nothing Then mvareDictationTime = New xAudioFileDictationTime
            eDictationTime = mvareDictationTime
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("AudioFile:DictationTime", xAudioFileDictationTime.mLstxAudioFileDictationTime))
        End Get
        Set(ByVal Value As xAudioFileDictationTime)
            Call InitElement()
            mvareDictationTime = Value
        End Set
    End Property
    Public Property eSize() As xAudioFileSize
        Get
            Call InitElement()
            If mvareSize Is Nothing Then mvareSize = New xAudioFileSize
            eSize = mvareSize
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("AudioFile:Size", xAudioFileSize.mLstxAudioFileSize))
        End Get
        Set(ByVal Value As xAudioFileSize)
            Call InitElement()
            mvareSize = Value
        End Set
    End Property
    Public Property eDuration() As xAudioFileDuration
        Get
            Call InitElement()
            If mvareDuration Is Nothing Then mvareDuration = New xAudioFileDuration
            eDuration = mvareDuration
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("AudioFile:Duration", xAudioFileDuration.mLstxAudioFileDuration))
        End Get
        Set(ByVal Value As xAudioFileDuration)
            Call InitElement()
            mvareDuration = Value
        End Set
    End Property
    ''' <summary>
    ''' File follows the same rules: created on read with one log entry per read, and removed from
    ''' the output when set to Nothing.
    ''' </summary>
    Public Property eFile() As xAudioFileFile
        Get
            Call InitElement()
            If mvareFile Is Nothing Then mvareFile = New xAudioFileFile
            eFile = mvareFile
            mLstxAudioFilesAudioFile.Add(New KeyValuePair(Of String, Object)("AudioFile:File", xAudioFileFile.mLstxAudioFileFile))
        End Get
        Set(ByVal Value As xAudioFileFile)
            Call InitElement()
            mvareFile = Value
        End Set
    End Property
End Class
