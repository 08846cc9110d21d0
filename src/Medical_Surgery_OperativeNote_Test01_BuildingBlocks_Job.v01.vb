' Maps three XML building-block elements, an audio file's Duration and File and a job's Number,
' onto classes with typed properties. Each class owns a private XmlDocument whose single root is
' the element it represents. That root is created on first use, with the class's prefix and
' namespace, or is replaced by a deep copy through LoadXMLNode. Attribute and value properties
' read and write the root directly, and each setter also appends a name/value pair to a list
' shared by all instances of that class. No call order is required, because every element accessor
' first makes sure the root exists.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Xml


#Region " xAudioFileDuration Class "

''' <summary>
''' Represents the AudioFile Duration element: a Unit attribute, the common
''' ID/Class/Alias/Key/KeyCase/Type/Subtype/href attributes, and a whole-number text value.
''' </summary>
Public Class xAudioFileDuration

#Region " Class (Memebers) "

    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String

    'Local copy of the XML node that the class represents
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean                        'returns true if xml node has no children

    Private iStatus As Integer

    ''' <summary>
    ''' Shared by every instance of the class, so setters on different objects append to the same
    ''' list. Each constructor replaces it with a new empty list, so creating another instance
    ''' discards the pairs logged so far.
    ''' </summary>
    Public Shared mLstxAudioFileDuration As List(Of KeyValuePair(Of String, Object))

#End Region

#Region " Namespace and Namespace Prefix "

    Public ReadOnly Property ClsNamespace() As String
        Get
            'Returns the Namespace Name 
            Return mvarClsNamespace
        End Get
    End Property

    Public ReadOnly Property NamespacePrefix() As String
        Get
            'Returns the Namespace Prefix
            Return mvarNamespacePrefix
        End Get
    End Property

#End Region

#Region " Class Initialization "

    ''' <summary>
    ''' Runs at the start of every property access, so callers never need to build the element
    ''' first. It also runs after LoadXMLNode was given Nothing, which leaves no root, and then
    ''' builds a fresh empty element.
    ''' </summary>
    Private Sub InitElement()
        'Initializes the class
        'Ensures creation of the dependent elements

        'Create the top level element and append it
        'to the document if not already defined
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                ' With the prefix "AudioFile" and schema name "Duration", the element is created
                ' as AudioFile:Duration in the class namespace.
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' The new element becomes the document's root. Only one element can be a document
            ' root, which is why the element is made here only when none is held.
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Reading this property is not side-effect free. GenerateXML removes all child elements of the
    ''' root before the root is returned, while its text and attributes stay.
    ''' </summary>
    Public ReadOnly Property xmlNode() As XmlElement
        'Returns the top level element represented by this class
        Get
            GenerateXML()
            Return mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Replaces the document's root with a deep copy of the given node, so later changes here leave
    ''' the caller's node alone. The node's name is not checked, so any element is accepted as the
    ''' new root. Any exception from the removal, import or append is caught and reported as False.
    ''' If the append fails, the old root is already removed and mvarXMLElement still refers to it,
    ''' because LoadNodes is not reached.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        'Loads this element with data from
        ' the passed XML Element
        Try
            'Check existing top level node
            If Not (mvarXMLDOM.DocumentElement Is Nothing) Then
                'Remove it and append the new one
                mvarXMLDOM.RemoveChild(mvarXMLDOM.DocumentElement)
            End If

            'Import node into DOM
            If Not (objXMLNode Is Nothing) Then
                ' ImportNode with True copies the node and all its descendants into this document,
                ' which is needed before AppendChild because a node from another document cannot
                ' be appended directly.
                mvarXMLDOM.AppendChild(mvarXMLDOM.ImportNode(objXMLNode, True))
            End If

            ' Repoints the cached element at the new root. When objXMLNode was Nothing, the
            ' document has no root and the cache becomes Nothing, so the next access builds a
            ' fresh empty element.
            LoadNodes()

            Return True

        Catch ex As Exception
            Return False

        End Try
    End Function

    ''' <summary>
    ''' InitDOM must run first so that InitElement has a document to create nodes in. The root
    ''' element itself is only created on first use.
    ''' </summary>
    Sub New()
        InitDOM()

        mvarNamespacePrefix = "AudioFile"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/"
        mvarClsSchemaName = "Duration"

        mLstxAudioFileDuration = New List(Of KeyValuePair(Of String, Object))
    End Sub

    Private Sub InitDOM()
        'Initializes the local XML Dom
        'with a new document
        mvarXMLDOM = New XmlDocument
    End Sub

#End Region

#Region " XML Generation "

    Private Sub GenerateXML()
        'Generates the Schema Elements

        'Ensure we have the primary elements
        InitElement()

        Dim oNodeList As XmlNodeList
        Dim oNode As XmlNode

        'Remove dependent child nodes
        oNodeList = mvarXMLElement.SelectNodes("./*")
        ' The matches are copied into a list first, so that removing nodes does not alter the
        ' sequence being walked.
        For Each oNode In oNodeList.Cast(Of System.Xml.XmlNode).ToList
            mvarXMLElement.RemoveChild(oNode)
        Next

        'Clear up
        oNodeList = Nothing
        oNode = Nothing
    End Sub

#End Region

#Region " Node Initialize "

    ''' <summary>
    ''' Called only after a load, so the cache always points at whatever root the document now
    ''' holds.
    ''' </summary>
    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement()
    End Sub

#End Region

    ''' <summary>
    ''' The Unit attribute exists only on this class. The other two classes share the remaining
    ''' attribute set.
    ''' </summary>
    Public Property aUnit() As Object
        Get
            Call InitElement()
            ' GetAttribute returns an empty string when the attribute is absent, so the getter
            ' never returns Nothing for a missing attribute.
            Return mvarXMLElement.GetAttribute("Unit")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Unit", Value)
            ' Keys for attributes carry an "@" prefix, while content is logged under the property
            ' name. Setting the same attribute twice adds two entries rather than replacing one.
            mLstxAudioFileDuration.Add(New KeyValuePair(Of String, Object)("@Unit", Value))
        End Set
    End Property

    Public Property aID() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
            mLstxAudioFileDuration.Add(New KeyValuePair(Of String, Object)("@ID", Value))
        End Set
    End Property

    Public Property aClass() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
            mLstxAudioFileDuration.Add(New KeyValuePair(Of String, Object)("@Class", Value))
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
            mLstxAudioFileDuration.Add(New KeyValuePair(Of String, Object)("@Alias", Value))
        End Set
    End Property

    Public Property aKey() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
            mLstxAudioFileDuration.Add(New KeyValuePair(Of String, Object)("@Key", Value))
        End Set
    End Property

    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            ' Accepts only the four listed spellings as valid, matched against the value as given.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    ' The error is raised only when mvarSTValidations is true. Otherwise an
                    ' unlisted value such as "Camel" is still stored and logged. When raised, the
                    ' attribute is left unchanged and nothing is logged, because the raise comes
                    ' before SetAttribute.
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + 4, ".xAudioFileDuration.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            ' Reached for listed values and, with validation off, for any other value too.
            mvarXMLElement.SetAttribute("KeyCase", Value)
            mLstxAudioFileDuration.Add(New KeyValuePair(Of String, Object)("@KeyCase", Value))
        End Set
    End Property

    Public Property aType() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
            mLstxAudioFileDuration.Add(New KeyValuePair(Of String, Object)("@Type", Value))
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
            mLstxAudioFileDuration.Add(New KeyValuePair(Of String, Object)("@Subtype", Value))
        End Set
    End Property

    Public Property ahref() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", Value)
            mLstxAudioFileDuration.Add(New KeyValuePair(Of String, Object)("@href", Value))
        End Set
    End Property

    ''' <summary>
    ''' Reads the element's text as a Long, with Nothing meaning the element has no text.
    ''' </summary>
    Public Property vPositiveInteger() As [Nullable](Of Long)
        Get
            Call InitElement()

            If mvarXMLElement.InnerText <> "" Then
                ' InnerText joins all descendant text. Convert.ToInt64 turns "120" into 120,
                ' allows surrounding whitespace, and throws on text that is not a whole number.
                Return Convert.ToInt64(mvarXMLElement.InnerText)
            Else
                Return Nothing
            End If

        End Get
        Set(ByVal Value As [Nullable](Of Long))
            Call InitElement()
            ' In this class mvarIsEmpty is only ever read, never assigned, so it keeps its default
            ' False and the InnerText branch is the one that runs.
            If mvarIsEmpty = True Then
                ' Nothing clears the content. Example: 120 is stored as the text "120",
                ' replacing all existing children.
                mvarXMLElement.InnerXml = Value.ToString
            Else
                ' Assigning InnerText replaces every child with one text node, so any nested
                ' elements are dropped.
                mvarXMLElement.InnerText = Value.ToString
            End If

            ' The logged value is the Nullable itself, so a cleared value appears in the list as
            ' Nothing.
            mLstxAudioFileDuration.Add(New KeyValuePair(Of String, Object)("vPositiveInteger", Value))
        End Set
    End Property

End Class

#End Region

#Region " xAudioFileFile Class "

''' <summary>
''' Represents the AudioFile File element. It has the common attribute set, without Unit, and free
''' string content.
''' </summary>
Public Class xAudioFileFile

#Region " Class (Memebers) "

    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String

    'Local copy of the XML node that the class represents
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean                        'returns true if xml node has no children

    Private iStatus As Integer

    ''' <summary>
    ''' Shared log for this class, kept apart from the other classes' lists. A new instance empties
    ''' it in the same way.
    ''' </summary>
    Public Shared mLstxAudioFileFile As List(Of KeyValuePair(Of String, Object))

#End Region

#Region " Namespace and Namespace Prefix "

    Public ReadOnly Property ClsNamespace() As String
        Get
            'Returns the Namespace Name 
            Return mvarClsNamespace
        End Get
    End Property

    Public ReadOnly Property NamespacePrefix() As String
        Get
            'Returns the Namespace Prefix
            Return mvarNamespacePrefix
        End Get
    End Property

#End Region

#Region " Class Initialization "

    Private Sub InitElement()
        'Initializes the class
        'Ensures creation of the dependent elements

        'Create the top level element and append it
        'to the document if not already defined
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    Public ReadOnly Property xmlNode() As XmlElement
        'Returns the top level element represented by this class
        Get
            GenerateXML()
            Return mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Behaves the same as the Duration loader: the old root is dropped, a deep copy of the node
    ''' becomes the new root, and any failure is returned as False.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        'Loads this element with data from
        ' the passed XML Element
        Try
            'Check existing top level node
            If Not (mvarXMLDOM.DocumentElement Is Nothing) Then
                'Remove it and append the new one
                mvarXMLDOM.RemoveChild(mvarXMLDOM.DocumentElement)
            End If

            'Import node into DOM
            If Not (objXMLNode Is Nothing) Then
                mvarXMLDOM.AppendChild(mvarXMLDOM.ImportNode(objXMLNode, True))
            End If

            LoadNodes()

            Return True

        Catch ex As Exception
            Return False

        End Try
    End Function

    Sub New()
        InitDOM()

        mvarNamespacePrefix = "AudioFile"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/"
        mvarClsSchemaName = "File"

        ' Resets the log shared by all File instances, not only this one.
        mLstxAudioFileFile = New List(Of KeyValuePair(Of String, Object))
    End Sub

    Private Sub InitDOM()
        'Initializes the local XML Dom
        'with a new document
        mvarXMLDOM = New XmlDocument
    End Sub

#End Region

#Region " XML Generation "

    ''' <summary>
    ''' Strips child elements only. The string content set through vString is a text node, so it
    ''' survives reading xmlNode.
    ''' </summary>
    Private Sub GenerateXML()
        'Generates the Schema Elements

        'Ensure we have the primary elements
        InitElement()

        Dim oNodeList As XmlNodeList
        Dim oNode As XmlNode

        'Remove dependent child nodes
        oNodeList = mvarXMLElement.SelectNodes("./*")
        ' Copying to a list first keeps node removal from changing the sequence being iterated.
        For Each oNode In oNodeList.Cast(Of System.Xml.XmlNode).ToList
            mvarXMLElement.RemoveChild(oNode)
        Next

        'Clear up
        oNodeList = Nothing
        oNode = Nothing
    End Sub

#End Region

#Region " Node Initialize "

    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement()
    End Sub

#End Region

    Public Property aID() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
            mLstxAudioFileFile.Add(New KeyValuePair(Of String, Object)("@ID", Value))
        End Set
    End Property

    Public Property aClass() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
            mLstxAudioFileFile.Add(New KeyValuePair(Of String, Object)("@Class", Value))
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
            mLstxAudioFileFile.Add(New KeyValuePair(Of String, Object)("@Alias", Value))
        End Set
    End Property

    Public Property aKey() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
            mLstxAudioFileFile.Add(New KeyValuePair(Of String, Object)("@Key", Value))
        End Set
    End Property

    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    ' With validation off, an unlisted KeyCase is stored. With it on, the raise
                    ' comes before SetAttribute, so the value is neither stored nor logged.
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + 4, ".xAudioFileFile.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
            mLstxAudioFileFile.Add(New KeyValuePair(Of String, Object)("@KeyCase", Value))
        End Set
    End Property

    Public Property aType() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
            mLstxAudioFileFile.Add(New KeyValuePair(Of String, Object)("@Type", Value))
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
            mLstxAudioFileFile.Add(New KeyValuePair(Of String, Object)("@Subtype", Value))
        End Set
    End Property

    Public Property ahref() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", Value)
            mLstxAudioFileFile.Add(New KeyValuePair(Of String, Object)("@href", Value))
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the concatenated text of the element, which is an empty string when the
    ''' element has no text.
    ''' </summary>
    Public Property vString() As String
        Get
            Call InitElement()
            Return mvarXMLElement.InnerText
        End Get
        Set(ByVal Value As String)
            Call InitElement()
            ' mvarIsEmpty is recomputed on every set. It is True only for an empty string, and
            ' False for Nothing or any non-empty text.
            If Not Value Is Nothing Then
                ' Both tests match the same empty string, so either one alone would give the same
                ' result.
                If Value.Length = 0 Or Value = "" Then
                    mvarIsEmpty = True
                Else
                    mvarIsEmpty = False
                End If
            Else
                mvarIsEmpty = False
            End If


            If mvarIsEmpty = True Then
                ' Assigning an empty InnerXml removes all children, so an empty string leaves the
                ' element with no content at all.
                mvarXMLElement.InnerXml = Value
            Else
                ' InnerText stores the value as literal text. Markup characters are escaped when
                ' serialized, so "a<b" becomes a text node, not an element.
                mvarXMLElement.InnerText = Value
            End If

            ' Logged under the name "vString" with the raw value, including Nothing and the empty
            ' string.
            mLstxAudioFileFile.Add(New KeyValuePair(Of String, Object)("vString", Value))
        End Set
    End Property

End Class

#End Region

#Region " xJobNumber Class "

''' <summary>
''' Represents the Job Number element. It uses the common attribute set and a whole-number text
''' value, in the Job namespace instead of the AudioFile one.
''' </summary>
Public Class xJobNumber

#Region " Class (Memebers) "

    Private mvarNamespacePrefix As String
    Private mvarNamespace As String
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String

    'Local copy of the XML node that the class represents
    Private mvarXMLElement As XmlElement
    Private mvarXMLDOM As XmlDocument
    Private mvarIsEmpty As Boolean                        'returns true if xml node has no children

    Private iStatus As Integer

    ''' <summary>
    ''' Shared across all Job Number instances and replaced by each constructor, so only pairs set
    ''' since the newest instance was created remain.
    ''' </summary>
    Public Shared mLstxJobNumber As List(Of KeyValuePair(Of String, Object))

#End Region

#Region " Namespace and Namespace Prefix "

    Public ReadOnly Property ClsNamespace() As String
        Get
            'Returns the Namespace Name 
            Return mvarClsNamespace
        End Get
    End Property

    Public ReadOnly Property NamespacePrefix() As String
        Get
            'Returns the Namespace Prefix
            Return mvarNamespacePrefix
        End Get
    End Property

#End Region

#Region " Class Initialization "

    Private Sub InitElement()
        'Initializes the class
        'Ensures creation of the dependent elements

        'Create the top level element and append it
        'to the document if not already defined
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                ' With the prefix "Job" and schema name "Number", the root is created as
                ' Job:Number in the Job namespace.
                mvarXMLElement = mvarXMLDOM.CreateNode(XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            mvarXMLDOM.AppendChild(mvarXMLElement)
        End If
    End Sub

    Public ReadOnly Property xmlNode() As XmlElement
        'Returns the top level element represented by this class
        Get
            GenerateXML()
            Return mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' The incoming node replaces the root whatever its name, so loading an element that is not a
    ''' Number still succeeds and returns True.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As XmlNode) As Boolean
        'Loads this element with data from
        ' the passed XML Element
        Try
            'Check existing top level node
            If Not (mvarXMLDOM.DocumentElement Is Nothing) Then
                'Remove it and append the new one
                mvarXMLDOM.RemoveChild(mvarXMLDOM.DocumentElement)
            End If

            'Import node into DOM
            If Not (objXMLNode Is Nothing) Then
                mvarXMLDOM.AppendChild(mvarXMLDOM.ImportNode(objXMLNode, True))
            End If

            LoadNodes()

            Return True

        Catch ex As Exception
            Return False

        End Try
    End Function

    Sub New()
        InitDOM()

        mvarNamespacePrefix = "Job"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
        mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
        ' These values fix the root's qualified name whenever InitElement builds it. Changing them
        ' alters only newly created elements, not one already loaded.
        mvarClsSchemaName = "Number"

        mLstxJobNumber = New List(Of KeyValuePair(Of String, Object))
    End Sub

    Private Sub InitDOM()
        'Initializes the local XML Dom
        'with a new document
        mvarXMLDOM = New XmlDocument
    End Sub

#End Region

#Region " XML Generation "

    Private Sub GenerateXML()
        'Generates the Schema Elements

        'Ensure we have the primary elements
        InitElement()

        Dim oNodeList As XmlNodeList
        Dim oNode As XmlNode

        'Remove dependent child nodes
        oNodeList = mvarXMLElement.SelectNodes("./*")
        ' The matched child elements are listed before removal so the loop is not affected by
        ' nodes leaving the tree.
        For Each oNode In oNodeList.Cast(Of System.Xml.XmlNode).ToList
            mvarXMLElement.RemoveChild(oNode)
        Next

        'Clear up
        oNodeList = Nothing
        oNode = Nothing
    End Sub

#End Region

#Region " Node Initialize "

    Private Sub LoadNodes()
        mvarXMLElement = mvarXMLDOM.DocumentElement()
    End Sub

#End Region

    Public Property aID() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("ID", Value)
            mLstxJobNumber.Add(New KeyValuePair(Of String, Object)("@ID", Value))
        End Set
    End Property

    Public Property aClass() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Class", Value)
            mLstxJobNumber.Add(New KeyValuePair(Of String, Object)("@Class", Value))
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Alias", Value)
            mLstxJobNumber.Add(New KeyValuePair(Of String, Object)("@Alias", Value))
        End Set
    End Property

    Public Property aKey() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Key", Value)
            mLstxJobNumber.Add(New KeyValuePair(Of String, Object)("@Key", Value))
        End Set
    End Property

    Public Property aKeyCase() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            ' Only "Title", "Lower", "Upper" and "Mixed" pass without reaching the validation
            ' check.
            Select Case Value
                Case "Title", "Lower", "Upper", "Mixed"
                Case Else
                    If mvarSTValidations Then
                        Err.Raise(vbObjectError + 4, ".xJobNumber.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
                    End If
            End Select
            mvarXMLElement.SetAttribute("KeyCase", Value)
            mLstxJobNumber.Add(New KeyValuePair(Of String, Object)("@KeyCase", Value))
        End Set
    End Property

    Public Property aType() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Type", Value)
            mLstxJobNumber.Add(New KeyValuePair(Of String, Object)("@Type", Value))
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("Subtype", Value)
            mLstxJobNumber.Add(New KeyValuePair(Of String, Object)("@Subtype", Value))
        End Set
    End Property

    Public Property ahref() As Object
        Get
            Call InitElement()
            Return mvarXMLElement.GetAttribute("href")
        End Get
        Set(ByVal Value As Object)
            Call InitElement()
            mvarXMLElement.SetAttribute("href", Value)
            mLstxJobNumber.Add(New KeyValuePair(Of String, Object)("@href", Value))
        End Set
    End Property

    ''' <summary>
    ''' Stores the number as text. For example, setting 42 makes the element's text "42", and
    ''' reading it back returns 42.
    ''' </summary>
    Public Property vPositiveInteger() As [Nullable](Of Long)
        Get
            Call InitElement()

            ' An element with no text, such as a fresh one or one set to Nothing, reads back as
            ' Nothing instead of throwing.
            If mvarXMLElement.InnerText <> "" Then
                Return Convert.ToInt64(mvarXMLElement.InnerText)
            Else
                Return Nothing
            End If

        End Get
        Set(ByVal Value As [Nullable](Of Long))
            Call InitElement()
            ' mvarIsEmpty is never assigned here, so it stays False and the InnerText assignment
            ' below is taken.
            If mvarIsEmpty = True Then
                ' Nothing clears the content. Example: 120 is stored as the text "120",
                ' replacing all existing children.
                mvarXMLElement.InnerXml = Value.ToString
            Else
                ' Replaces all existing children with a single text node holding the number's
                ' digits.
                mvarXMLElement.InnerText = Value.ToString
            End If

            ' Appends to the Job Number log even when the value is unchanged, so repeated sets
            ' produce repeated entries.
            mLstxJobNumber.Add(New KeyValuePair(Of String, Object)("vPositiveInteger", Value))
        End Set
    End Property

End Class

#End Region
