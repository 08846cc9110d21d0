' Wraps one XML element, AudioFile:DocumentID in the namespace held in mvarClsNamespace, as the
' root of a private XmlDocument, and exposes its attributes and text content as properties. The
' element is built lazily by InitElement on first access, or swapped out by LoadXMLNode, which
' imports a copy of a given node and repoints the element through LoadNodes. Every setter writes
' straight into the element and also appends a key/value pair to a shared list, with attribute
' keys prefixed by @ and the text keyed as vString. xmlNode strips child elements before handing
' the element out.
Imports System.Xml
Public Class xAudioFileDocumentID

    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    ''' <summary>
    ''' Records whether the last vString assignment was an empty string, which decides between
    ''' InnerXml and InnerText.
    ''' </summary>
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
    ''' <summary>
    ''' Shared by all instances and replaced by each constructor call, so pairs logged by earlier
    ''' instances are discarded once another instance is created. Pairs are only appended, so
    ''' setting the same property twice leaves two entries.
    ''' </summary>
    Public Shared mLstxAudioFileDocumentID As List(Of KeyValuePair(Of String, Object))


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
    ''' Runs only while mvarXMLElement is Nothing, that is after construction or after LoadXMLNode
    ''' was given Nothing. With the prefix set in New, the qualified name becomes
    ''' AudioFile:DocumentID.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            'Create XMLNode for instanciated class and append to the DOM
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' The document has no root at this point: New starts with an empty DOM, and the
            ' element is only Nothing again after LoadXMLNode removed the old root.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Returns the live element, not a copy, after GenerateXML has removed its child elements;
    ''' attributes and text content stay in place.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        Get
            GenerateXML()
            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the content with a deep copy of objXMLNode imported into this instance's document,
    ''' so later edits do not reach the caller's node. Passing Nothing only removes the current
    ''' root, and the element is rebuilt empty on next access. Any exception yields False rather
    ''' than propagating, possibly after the old root was already removed.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean

        Try
            With mvarXMLDOM
                If Not .DocumentElement Is Nothing Then
                    ' The old root has to go first because an XmlDocument holds only one document
                    ' element.
                    .RemoveChild(.DocumentElement)
                End If
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))
                LoadNodes()
            End With
            'If no error assume True
            LoadXMLNode = True
        Catch objError As Exception
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' Sets the prefix, namespace and element name used by InitElement; the element itself is not
    ''' created here.
    ''' </summary>
    Public Sub New()

        InitDOM()

        'Instantiate a new DOM for instanciated class
        mvarNamespacePrefix = "AudioFile"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/"
        mvarClsSchemaName = "DocumentID"
        mLstxAudioFileDocumentID = New List(Of KeyValuePair(Of String, Object))


    End Sub

    Private Sub InitDOM()
        'Create an empty DOM
        mvarXMLDOM = New XmlDocument
    End Sub

    Private Sub GenerateXML()
        Dim objNodeList As XmlNodeList
        Dim objNode As System.Xml.XmlNode

        InitElement()

        'Delete child nodes of the instanciated class element
        objNodeList = mvarXMLElement.SelectNodes("./*")

        ' ToList takes a snapshot of the matches so removing nodes does not disturb the
        ' enumeration.
        For Each objNode In objNodeList.Cast(Of System.Xml.XmlNode).ToList
            mvarXMLElement.RemoveChild(objNode)
        Next


        objNodeList = Nothing

    End Sub

    ''' <summary>
    ''' Points the wrapper at whatever root the document now holds, which is Nothing when
    ''' LoadXMLNode received Nothing.
    ''' </summary>
    Private Sub LoadNodes()

        mvarXMLElement = mvarXMLDOM.DocumentElement


    End Sub


    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal value As Object)
            InitElement()

            'Copy property into XML
            mvarXMLElement.SetAttribute("ID", value)
            xAudioFileDocumentID.mLstxAudioFileDocumentID.Add(New KeyValuePair(Of String, Object)("@ID", value))

        End Set
    End Property

    Public Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal value As Object)
            InitElement()

            'Copy property into XML
            mvarXMLElement.SetAttribute("Class", value)
            xAudioFileDocumentID.mLstxAudioFileDocumentID.Add(New KeyValuePair(Of String, Object)("@Class", value))

        End Set
    End Property

    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal value As Object)
            InitElement()

            'Copy property into XML
            mvarXMLElement.SetAttribute("Alias", value)
            xAudioFileDocumentID.mLstxAudioFileDocumentID.Add(New KeyValuePair(Of String, Object)("@Alias", value))

        End Set
    End Property

    Public Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal value As Object)
            InitElement()

            'Copy property into XML
            mvarXMLElement.SetAttribute("Key", value)
            xAudioFileDocumentID.mLstxAudioFileDocumentID.Add(New KeyValuePair(Of String, Object)("@Key", value))

        End Set
    End Property

    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal value As Object)
            InitElement()
            ' Title, Lower, Upper and Mixed pass with no action. Any other value raises error
            ' vbObjectError + 4, naming the element's local name, only while mvarSTValidations is
            ' set; otherwise it is written anyway, so Camel with validation off is stored as
            ' KeyCase="Camel".
            Select Case value
                Case Is = "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + 4, ".xAudioFileDocumentID.aKeyCase", "Invalid enumeration value '" + value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            'Copy property into XML
            mvarXMLElement.SetAttribute("KeyCase", value)
            xAudioFileDocumentID.mLstxAudioFileDocumentID.Add(New KeyValuePair(Of String, Object)("@KeyCase", value))

        End Set
    End Property

    Public Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal value As Object)
            InitElement()

            'Copy property into XML
            mvarXMLElement.SetAttribute("Type", value)
            xAudioFileDocumentID.mLstxAudioFileDocumentID.Add(New KeyValuePair(Of String, Object)("@Type", value))

        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal value As Object)
            InitElement()

            'Copy property into XML
            mvarXMLElement.SetAttribute("Subtype", value)
            xAudioFileDocumentID.mLstxAudioFileDocumentID.Add(New KeyValuePair(Of String, Object)("@Subtype", value))

        End Set
    End Property

    Public Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal value As Object)
            InitElement()

            'Copy property into XML
            mvarXMLElement.SetAttribute("href", value)
            xAudioFileDocumentID.mLstxAudioFileDocumentID.Add(New KeyValuePair(Of String, Object)("@href", value))

        End Set
    End Property


    ''' <summary>
    ''' The getter returns InnerText, which joins the text of all descendants.
    ''' </summary>
    Public Property vString() As String
        Get
            InitElement()
            vString = mvarXMLElement.InnerText
        End Get
        Set(ByVal Value As String)
            InitElement()

            ' Nothing skips the length test and is treated as not empty.
            If Not Value Is Nothing Then
                'Set empty string constant
                If Value.Length = 0 Or Value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If

            ' An empty string goes through InnerXml, clearing all children so the element is left
            ' empty. Any other value goes through InnerText, which replaces the content with one
            ' text node, so a<b stays literal text instead of being parsed as markup. The value,
            ' even Nothing, is then logged under the key vString.
            If mvarIsEmpty Then
                'If string is empty then set InnerXML so XML nodes dont get created
                mvarXMLElement.InnerXml = Value
            Else
                'Copy property into XML
                mvarXMLElement.InnerText = Value
            End If
            'Store property in the shared list - key is the value code
            xAudioFileDocumentID.mLstxAudioFileDocumentID.Add(New KeyValuePair(Of String, Object)("vString", Value))

        End Set
    End Property
End Class
