' Wraps one XML element, AudioFile:Size, as the root of a private XmlDocument, and exposes its
' attributes plus its text parsed as a nullable Long. The element is built on first access by
' InitElement, or replaced through LoadXMLNode by an imported copy of another node. Setters write
' to the element and append a key/value entry to a shared list. Any constructor call resets that
' list. xmlNode clears child elements and returns the live element.
Imports System.Xml

Public Class xAudioFileSize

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

    Public Shared mLstxAudioFileSize As List(Of KeyValuePair(Of String, Object))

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
    ''' Creates "AudioFile:Size", or just "Size" when the prefix is empty, only if no element is
    ''' held. It then appends it as the document root, which exists only when an element is held.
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
    ''' The returned element is the object's own live node, with child elements stripped by
    ''' GenerateXML.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get

            GenerateXML()
            Return mvarXMLElement

        End Get
    End Property

    ''' <summary>
    ''' Clears the root and imports a deep copy of objXMLNode, since a foreign node must be imported
    ''' before it can be appended. A Nothing argument leaves the DOM empty until the next property
    ''' access rebuilds it. Failures return False, possibly with the old root already removed.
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
        mvarClsSchemaName = "Size"

        mLstxAudioFileSize = New List(Of KeyValuePair(Of String, Object))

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
    ''' Adopts the loaded root, or Nothing after an empty load.
    ''' </summary>
    Private Sub LoadNodes()

        mvarXMLElement = mvarXMLDOM.DocumentElement

    End Sub
#End Region

#Region " Properties "


    ''' <summary>
    ''' Unit is stored and logged as given, with no check of its value. Like the other getters, it
    ''' reads "" when absent.
    ''' </summary>
    Public Property aUnit() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("Unit"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            Call mvarXMLElement.SetAttribute("Unit", objValue)
            mLstxAudioFileSize.Add(New KeyValuePair(Of String, Object)("@Unit", objValue))

        End Set
    End Property
    Public Property aID() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("ID"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            Call mvarXMLElement.SetAttribute("ID", objValue)
            mLstxAudioFileSize.Add(New KeyValuePair(Of String, Object)("@ID", objValue))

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
            mLstxAudioFileSize.Add(New KeyValuePair(Of String, Object)("@Class", objValue))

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
            mLstxAudioFileSize.Add(New KeyValuePair(Of String, Object)("@Alias", objValue))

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
            mLstxAudioFileSize.Add(New KeyValuePair(Of String, Object)("@Key", objValue))

        End Set
    End Property
    Public Property aKeyCase() As Object
        Get

            Call InitElement()
            Return (mvarXMLElement.GetAttribute("KeyCase"))

        End Get
        Set(ByVal objValue As Object)

            Call InitElement()
            ' Title, Lower, Upper and Mixed are accepted silently. Other values raise
            ' vbObjectError + 4 only when mvarSTValidations is set, and are written otherwise.
            Select Case objValue
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + 4, ".xAudioFileSize.aKeyCase", "Invalid enumeration value '" + objValue + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select

            Call mvarXMLElement.SetAttribute("KeyCase", objValue)
            mLstxAudioFileSize.Add(New KeyValuePair(Of String, Object)("@KeyCase", objValue))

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
            mLstxAudioFileSize.Add(New KeyValuePair(Of String, Object)("@Type", objValue))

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
            mLstxAudioFileSize.Add(New KeyValuePair(Of String, Object)("@Subtype", objValue))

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
            mLstxAudioFileSize.Add(New KeyValuePair(Of String, Object)("@href", objValue))

        End Set
    End Property
    Public Property vPositiveInteger() As System.Nullable(Of Long)

        Get

            ' Empty text reads as Nothing. Other text goes through Convert.ToInt64, so "42" gives
            ' 42, "4.2" throws FormatException, and a number beyond the Long range throws
            ' OverflowException.
            Call InitElement()

            'Return node.
            If mvarXMLElement.InnerText <> "" Then
                vPositiveInteger = Convert.ToInt64(mvarXMLElement.InnerText)
            Else
                vPositiveInteger = Nothing
            End If


        End Get
        Set(ByVal Value As System.Nullable(Of Long))

            ' mvarIsEmpty is not assigned in this class, so it keeps False and the value goes
            ' through InnerText. Value.ToString gives "" for Nothing, which clears the text so the
            ' getter returns Nothing. 42 is stored as "42".
            Call InitElement()


            'Write node.
            If mvarIsEmpty Then
                mvarXMLElement.InnerXml = Value.ToString
            Else
                mvarXMLElement.InnerText = Value.ToString
            End If

            ' Logs the Nullable value itself rather than its string form.
            mLstxAudioFileSize.Add(New KeyValuePair(Of String, Object)("vPositiveInteger", Value))


        End Set
    End Property


#End Region

End Class
