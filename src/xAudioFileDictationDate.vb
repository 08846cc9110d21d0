' Wraps one XML element, AudioFile:DictationDate in the class namespace, held as the document
' element of a private XmlDocument, and exposes its attributes and text as properties. InitElement
' creates the element lazily on first property access, and LoadXMLNode can replace it with a deep
' copy of an outside node. Every setter also appends a name/value pair to a shared list, so that
' list records, in call order, values set on any instance since the last constructor ran. xmlNode
' strips child elements and then hands out the live element.
Imports System.Xml

Public Class xAudioFileDictationDate

    Private mvarNamespacePrefix As String
    Private mvarNamespace As String

    'Class Schema Namespace URL
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String

    'XMLDOM
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument

    Private mvarIsEmpty As Boolean
    Dim iStatus As Integer

    ''' <summary>
    ''' Shared by all instances and replaced with an empty list by every constructor call, so
    ''' creating a second instance drops entries logged through the first. Keys are "@" plus the
    ''' attribute name, or "vDate" for the text. Setting the same attribute twice adds two entries
    ''' rather than replacing one.
    ''' </summary>
    Public Shared mLstxAudioFileDictationDate As List(Of KeyValuePair(Of String, Object))

#Region " XML Framework Scaffolding "
    Public ReadOnly Property ClsNamespace() As String
        Get
            Return mvarClsNamespace
        End Get
    End Property
    Public ReadOnly Property NamespacePrefix() As String
        Get
            Return mvarNamespacePrefix
        End Get
    End Property

    ''' <summary>
    ''' Builds the element only when none is held: prefix "AudioFile" gives the qualified name
    ''' "AudioFile:DictationDate", and an empty prefix gives just "DictationDate". It is appended as
    ''' the document element, which works because mvarXMLElement is Nothing only while the DOM has
    ''' no document element.
    ''' </summary>
    Private Sub InitElement()

        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If

    End Sub
    ''' <summary>
    ''' Returns the live element, not a copy, after GenerateXML has removed its child elements.
    ''' Changes the caller makes to it therefore change this object.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get

            GenerateXML()
            Return mvarXMLElement

        End Get
    End Property

    ''' <summary>
    ''' Removes the current root and imports a deep copy of objXMLNode. ImportNode is needed because
    ''' a node from another document cannot be appended directly. With Nothing the DOM stays empty,
    ''' and the next property access builds a fresh element. Any exception is returned as False,
    ''' possibly after the old root was already removed.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean

        Try

            With mvarXMLDOM

                ' Clear the DOM.
                If Not .DocumentElement Is Nothing Then .RemoveChild(.DocumentElement)

                ' Add the document element to the DOM.
                If Not objXMLNode Is Nothing Then .AppendChild(.ImportNode(objXMLNode, True))

                ' Reload the nodes.
                LoadNodes()


            End With

            LoadXMLNode = True

        Catch ex As Exception
            LoadXMLNode = False
        End Try

    End Function
#End Region '  XML Framework Scaffolding

    Public Sub New()
        MyBase.New()

        InitDOM()

        mvarNamespacePrefix = "AudioFile"

        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/"

        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/"
        mvarClsSchemaName = "DictationDate"

        mLstxAudioFileDictationDate = New List(Of KeyValuePair(Of String, Object))

    End Sub
    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

#Region " XML Generation "
    Private Sub GenerateXML()

        Call InitElement()

        Dim oNode As System.Xml.XmlNode

        Dim oNodeList As System.Xml.XmlNodeList = mvarXMLElement.SelectNodes("./*")

        For Each oNode In oNodeList.Cast(Of System.Xml.XmlNode).ToList
            mvarXMLElement.RemoveChild(oNode)
        Next

        oNodeList = Nothing

    End Sub
    ''' <summary>
    ''' Repoints the held element at the root that LoadXMLNode left, which is Nothing when no node
    ''' was given.
    ''' </summary>
    Private Sub LoadNodes()

        mvarXMLElement = mvarXMLDOM.DocumentElement

    End Sub
#End Region

#Region " Properties "


    ''' <summary>
    ''' Each getter calls InitElement first, so reading can create the element. GetAttribute returns
    ''' "" for an absent attribute, so an unset ID reads as an empty string.
    ''' </summary>
    Public Property aID() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("ID"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            Call mvarXMLElement.SetAttribute("ID", objValue)
            mLstxAudioFileDictationDate.Add(New KeyValuePair(Of String, Object)("@ID", objValue))

        End Set
    End Property
    Public Property aClass() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("Class"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            Call mvarXMLElement.SetAttribute("Class", objValue)
            mLstxAudioFileDictationDate.Add(New KeyValuePair(Of String, Object)("@Class", objValue))

        End Set
    End Property
    Public Property aAlias() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("Alias"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            Call mvarXMLElement.SetAttribute("Alias", objValue)
            mLstxAudioFileDictationDate.Add(New KeyValuePair(Of String, Object)("@Alias", objValue))

        End Set
    End Property
    Public Property aKey() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("Key"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            Call mvarXMLElement.SetAttribute("Key", objValue)
            mLstxAudioFileDictationDate.Add(New KeyValuePair(Of String, Object)("@Key", objValue))

        End Set
    End Property
    Public Property aKeyCase() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("KeyCase"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            ' Title, Lower, Upper and Mixed pass without action. Any other value raises
            ' vbObjectError + 4 only when mvarSTValidations is set. Otherwise it is written and
            ' logged like an accepted value.
            Select Case objValue
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + 4, ".xAudioFileDictationDate.aKeyCase", "Invalid enumeration value '" + objValue + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select

            Call mvarXMLElement.SetAttribute("KeyCase", objValue)
            mLstxAudioFileDictationDate.Add(New KeyValuePair(Of String, Object)("@KeyCase", objValue))

        End Set
    End Property
    Public Property aType() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("Type"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            Call mvarXMLElement.SetAttribute("Type", objValue)
            mLstxAudioFileDictationDate.Add(New KeyValuePair(Of String, Object)("@Type", objValue))

        End Set
    End Property
    Public Property aSubtype() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("Subtype"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            Call mvarXMLElement.SetAttribute("Subtype", objValue)
            mLstxAudioFileDictationDate.Add(New KeyValuePair(Of String, Object)("@Subtype", objValue))

        End Set
    End Property
    Public Property ahref() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("href"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            Call mvarXMLElement.SetAttribute("href", objValue)
            mLstxAudioFileDictationDate.Add(New KeyValuePair(Of String, Object)("@href", objValue))

        End Set
    End Property
    Public Property vDate() As String

        Get

            ' InnerText joins the text of all descendants, so a new element reads as "".
            Call InitElement()

            'Return node.
            vDate = mvarXMLElement.InnerText

        End Get
        Set(ByVal Value As String)

            Call InitElement()

            'var Is empty.
            If Not Value Is Nothing Then
                ' Only a non-Nothing, zero-length string counts as empty. Nothing leaves
                ' mvarIsEmpty False and goes through InnerText.
                If Value.Length = 0 Or Value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If


            'Write node.
            If mvarIsEmpty Then
                ' An empty string through InnerXml clears the content. Other text goes through
                ' InnerText, so markup characters are escaped: "a<b" is serialized as "a&lt;b".
                mvarXMLElement.InnerXml = Value
            Else
                mvarXMLElement.InnerText = Value
            End If

            ' Logged after the write, including Nothing and "", so the list shows every assignment
            ' in order.
            mLstxAudioFileDictationDate.Add(New KeyValuePair(Of String, Object)("vDate", Value))


        End Set
    End Property


#End Region

End Class
