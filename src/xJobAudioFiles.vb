' Holds one Job-prefixed AudioFiles element inside a private XmlDocument and maps its attributes
' and AudioFile children onto properties. Loading runs LoadXMLNode, which replaces the document
' root with an imported copy, then LoadNodes, which rebuilds the item collection from matching
' children. Writing runs the other way: each read of xmlNode calls GenerateXML, which drops the
' element's child elements and re-imports each item's node. Attribute setters and collection adds
' both append to the shared mLstxJobAudioFiles list, which each constructor replaces.
Imports System.Xml

Public Class xJobAudioFiles
    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ''' <summary>
    ''' Shared by every instance and reset by each constructor; entries accumulate in call order,
    ''' and setting the same attribute twice records two entries.
    ''' </summary>
    Public Shared mLstxJobAudioFiles As Generic.List(Of Generic.KeyValuePair(Of String, Object))
    Private mvareAudioFileCol As xAudioFilesAudioFileCol
    Public ReadOnly Property ClsNamespace As String
        Get
            Return mvarClsNamespace
        End Get
    End Property
    Public ReadOnly Property NamespacePrefix As String
        Get
            Return mvarNamespacePrefix
        End Get
    End Property
    ''' <summary>
    ''' Creates the root element lazily; with prefix "Job" and schema name "AudioFiles" the element
    ''' is named "Job:AudioFiles" in the class namespace. It runs only when no element exists
    ''' because an XmlDocument accepts a single root.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub
    ''' <summary>
    ''' Every read rebuilds the children from the collection, so child elements edited directly on
    ''' the returned element are replaced on the next read.
    ''' </summary>
    Public ReadOnly Property xmlNode As System.Xml.XmlElement
        Get
            GenerateXML()
            Return mvarXMLElement
        End Get
    End Property
    ''' <summary>
    ''' The old root is removed first because the document cannot hold two roots. If objXMLNode is
    ''' Nothing the document is left without a root, LoadNodes then fails on the missing element and
    ''' the function returns False.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then
                    .RemoveChild(.DocumentElement)
                End If
                If Not objXMLNode Is Nothing Then
                    .AppendChild(.ImportNode(objXMLNode, True))
                End If
                'Load Elements
                LoadNodes()
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' InitDOM must run first because InitElement and LoadXMLNode both work on mvarXMLDOM.
    ''' </summary>
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "Job"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFiles/02/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
        mvarClsSchemaName = "AudioFiles"
        mLstxJobAudioFiles = New Generic.List(Of KeyValuePair(Of String, Object))
    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New system.xml.xmldocument
    End Sub
    Private Sub GenerateXML()
        Dim oNode As System.Xml.XmlNode
        InitElement()
        Dim oList As xmlNodeList = mvarXMLElement.SelectNodes("./*")
        For Each oNode In oList.Cast(Of System.Xml.XmlNode).ToList
            mvarXMLElement.RemoveChild(oNode)
        Next
        oList = Nothing
        If Not mvareAudioFileCol Is Nothing Then
            For Each oAudioFile As xAudioFilesAudioFile In mvareAudioFileCol
                If Not oAudioFile.xmlNode Is Nothing Then
                    ' Each item's node belongs to that item's own document, so it is cloned and
                    ' imported before it can be appended here.
                    mvarXMLElement.AppendChild(mvarXMLDOM.ImportNode(oAudioFile.xmlNode.CloneNode(True), True))
                End If
            Next
        End If
    End Sub
    Private Sub LoadNodes()
        ' Pointing the element at the loaded root makes later attribute reads and GenerateXML work
        ' on the loaded data.
        mvarXMLElement = mvarXMLDOM.DocumentElement
        Dim objChildNodeList As System.Xml.XmlNodeList
        Dim objChildNode As xmlNode
        mvareAudioFileCol = Nothing
        With mvarXMLElement
            ' The query depends on NSManager resolving the AudioFiles prefix; each match is loaded
            ' through AddObjectNode.
            objChildNodeList = .SelectNodes("AudioFiles:AudioFile", NSManager)
            For Each objChildNode In objChildNodeList
                ' The collection is created only when at least one child matches; with none it
                ' stays Nothing until eAudioFileCol is read.
                If mvareAudioFileCol Is Nothing Then
                    mvareAudioFileCol = New xAudioFilesAudioFileCol
                End If
                mvareAudioFileCol.AddObjectNode(objChildNode)
            Next
            objChildNodeList = Nothing
        End With
        objChildNodeList = Nothing
        objChildNode = Nothing
    End Sub
    Public Property aID() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal value As Object)
            ' Each set writes the attribute and then records "@ID" with the value; the getter
            ' returns an empty string when the attribute is absent. The other attribute properties
            ' follow the same pattern.
            InitElement()
            mvarXMLElement.SetAttribute("ID", value)
            mLstxJobAudioFiles.Add(New KeyValuePair(Of String, Object)("@ID", value))
        End Set
    End Property
    Public Property aClass() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Class", value)
            mLstxJobAudioFiles.Add(New KeyValuePair(Of String, Object)("@Class", value))
        End Set
    End Property
    Public Property aAlias() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Alias", value)
            mLstxJobAudioFiles.Add(New KeyValuePair(Of String, Object)("@Alias", value))
        End Set
    End Property
    Public Property aKey() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Key", value)
            mLstxJobAudioFiles.Add(New KeyValuePair(Of String, Object)("@Key", value))
        End Set
    End Property
    Public Property aKeyCase() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal value As Object)
            InitElement()
            ' Title, Lower, Upper and Mixed pass silently. Any other value raises only when
            ' mvarSTValidations is set; otherwise it is written and recorded like a valid one.
            Select Case value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    'Invalid enumeration value
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + 4, ".xJobAudioFiles.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            mvarXMLElement.SetAttribute("KeyCase", value)
            mLstxJobAudioFiles.Add(New KeyValuePair(Of String, Object)("@KeyCase", value))
        End Set
    End Property
    Public Property aType() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Type", value)
            mLstxJobAudioFiles.Add(New KeyValuePair(Of String, Object)("@Type", value))
        End Set
    End Property
    Public Property aSubtype() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("Subtype", value)
            mLstxJobAudioFiles.Add(New KeyValuePair(Of String, Object)("@Subtype", value))
        End Set
    End Property
    Public Property ahref() As Object
        Get
            InitElement()
            Return mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal value As Object)
            InitElement()
            mvarXMLElement.SetAttribute("href", value)
            mLstxJobAudioFiles.Add(New KeyValuePair(Of String, Object)("@href", value))
        End Set
    End Property
    'DataRegion - can be changed to have data inside xml attributes or child nodes
    Public Property eAudioFileCol() As xAudioFilesAudioFileCol
        Get
            ' The getter creates an empty collection on demand so callers can add to it directly;
            ' both accessors call InitElement so the element exists before GenerateXML fills it.
            InitElement()
            If mvareAudioFileCol Is Nothing Then
                mvareAudioFileCol = New xAudioFilesAudioFileCol
            End If
            Return mvareAudioFileCol
        End Get
        Set(ByVal value As xAudioFilesAudioFileCol)
            InitElement()
            mvareAudioFileCol = value
        End Set
    End Property
End Class
