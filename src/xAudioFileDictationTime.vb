' Wraps one XML element, AudioFile:DictationTime, kept as the root of a private XmlDocument, with
' its attributes and text content exposed as properties. The element is created on demand by
' InitElement, or replaced by LoadXMLNode with an imported deep copy of another node. Each setter
' writes to the element and also appends a key/value pair to a shared list. The list is reset
' whenever any instance is constructed, so it logs, in order, the sets made since then. xmlNode
' removes child elements before returning the live element.
Imports System.Xml

Public Class xAudioFileDictationTime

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

    Public Shared mLstxAudioFileDictationTime As List(Of KeyValuePair(Of String, Object))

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
    ''' Runs only while no element is held. Prefix "AudioFile" yields "AudioFile:DictationTime", and
    ''' an empty prefix yields "DictationTime". The new element becomes the document root, which is
    ''' possible because no root exists whenever mvarXMLElement is Nothing.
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
    ''' Hands out the same element the properties edit, not a copy, with its child elements removed
    ''' first.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get

            GenerateXML()
            Return mvarXMLElement

        End Get
    End Property

    ''' <summary>
    ''' Drops the existing root, then imports objXMLNode with all descendants, because a node owned
    ''' by a different XmlDocument cannot be appended as is. Passing Nothing empties the DOM, and a
    ''' later property access recreates the element. Errors are swallowed and reported as False. By
    ''' then the old root may already be gone.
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
        mvarClsSchemaName = "DictationTime"

        mLstxAudioFileDictationTime = New List(Of KeyValuePair(Of String, Object))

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
    ''' Takes the current document element as the held element. After an empty load this is Nothing.
    ''' </summary>
    Private Sub LoadNodes()

        mvarXMLElement = mvarXMLDOM.DocumentElement

    End Sub
#End Region

#Region " Properties "


    ''' <summary>
    ''' Getters call InitElement before reading. An attribute never set reads as "", because
    ''' GetAttribute returns an empty string when the attribute is missing.
    ''' </summary>
    Public Property aID() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("ID"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            Call mvarXMLElement.SetAttribute("ID", objValue)
            mLstxAudioFileDictationTime.Add(New KeyValuePair(Of String, Object)("@ID", objValue))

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
            mLstxAudioFileDictationTime.Add(New KeyValuePair(Of String, Object)("@Class", objValue))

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
            mLstxAudioFileDictationTime.Add(New KeyValuePair(Of String, Object)("@Alias", objValue))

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
            mLstxAudioFileDictationTime.Add(New KeyValuePair(Of String, Object)("@Key", objValue))

        End Set
    End Property
    Public Property aKeyCase() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("KeyCase"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            ' The four listed values fall through with no action. Other values raise vbObjectError
            ' + 4 only if mvarSTValidations is set, and are otherwise stored and logged unchanged.
            Select Case objValue
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + 4, ".xAudioFileDictationTime.aKeyCase", "Invalid enumeration value '" + objValue + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select

            Call mvarXMLElement.SetAttribute("KeyCase", objValue)
            mLstxAudioFileDictationTime.Add(New KeyValuePair(Of String, Object)("@KeyCase", objValue))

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
            mLstxAudioFileDictationTime.Add(New KeyValuePair(Of String, Object)("@Type", objValue))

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
            mLstxAudioFileDictationTime.Add(New KeyValuePair(Of String, Object)("@Subtype", objValue))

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
            mLstxAudioFileDictationTime.Add(New KeyValuePair(Of String, Object)("@href", objValue))

        End Set
    End Property
    Public Property vTime() As String

        Get

            ' Reads InnerText, the joined text of all descendants, which is "" for a new element.
            Call InitElement()

            'Return node.
            vTime = mvarXMLElement.InnerText

        End Get
        Set(ByVal Value As String)

            Call InitElement()

            'var Is empty.
            If Not Value Is Nothing Then
                ' An empty string sets mvarIsEmpty. Nothing does not, and is passed to InnerText
                ' instead.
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
                ' Empty input clears the content via InnerXml. Anything else is set as text, so
                ' "<" and "&" are escaped rather than parsed: "1<2" is serialized as "1&lt;2".
                mvarXMLElement.InnerXml = Value
            Else
                mvarXMLElement.InnerText = Value
            End If

            ' Every assignment is logged after the write, including empty and Nothing values.
            mLstxAudioFileDictationTime.Add(New KeyValuePair(Of String, Object)("vTime", Value))


        End Set
    End Property


#End Region

End Class
