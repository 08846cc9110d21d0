''' <summary>
''' Wraps one XML element, qualified as "Job:Priority" in the class namespace, inside a private
''' XmlDocument and exposes its attributes and text as properties. InitElement creates the element
''' lazily on first use, or LoadXMLNode replaces it with an imported copy; every getter and setter
''' then works on that element directly. Each setter also appends a name/value pair to the Shared
''' list mLstxJobPriority, which all instances share and each constructor call replaces. Reading
''' xmlNode hands out the element after stripping its child elements.
''' </summary>
Public Class xJobPriority
#Region "Element Members"
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	''' <summary>
	''' The element every property reads and writes; it stays Nothing until InitElement or
	''' LoadXMLNode sets it.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As System.Xml.XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
#End Region
#Region "Public Members"
	''' <summary>
	''' Keeps every value set through the properties, in call order. Attribute entries are keyed
	''' with a leading "@", and the text with "vEnumeration". Setting the same property twice adds a
	''' second entry rather than replacing the first.
	''' </summary>
	Public Shared mLstxJobPriority As Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object))
	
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
#End Region
#Region "InitElement()"
	''' <summary>
	''' Runs its body only while mvarXMLElement is Nothing, so repeated calls reuse one element.
	''' Appending it to the empty document makes it the DocumentElement, which LoadXMLNode later
	''' removes.
	''' </summary>
	Private Sub InitElement()
		If (mvarXMLElement Is Nothing) Then
			If mvarNamespacePrefix = "" Then
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
			Else
				mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix + ":" + mvarClsSchemaName, mvarClsNamespace)
			End If
			mvarXMLDOM.AppendChild(mvarXMLElement)
		End If
	End Sub
#End Region
#Region "xmlNode"
	''' <summary>
	''' Reading this has a side effect: GenerateXML first removes every child element, while
	''' attributes and text stay.
	''' </summary>
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
#End Region
#Region "Load (File, Stream, URL, XMLDoc)"
	''' <summary>
	''' Removes the current root and imports a deep copy of objXMLNode as the new root, then points
	''' mvarXMLElement at it. Passing Nothing leaves the field Nothing, so the next property access
	''' creates a fresh empty element. Any exception is swallowed and reported as False.
	''' </summary>
	Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
		Try
			With mvarXMLDOM
				If (Not .DocumentElement Is Nothing) Then Call .RemoveChild(.DocumentElement)
				If (Not objXMLNode Is Nothing) Then Call .AppendChild(.ImportNode(objXMLNode, True))
				Call LoadNodes()
			End With
			LoadXMLNode = True
		Catch objException As System.Exception
			LoadXMLNode = False
		End Try
	End Function
#End Region
#Region "Class Initialization and Termination"
	Public Sub New()
		Call InitDOM()
		mvarNamespacePrefix = "Job"
		mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
		mvarClsSchemaName = "Priority"
		' Replacing the Shared list here discards entries logged by any earlier instance.
		mLstxJobPriority = New Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object))
	End Sub
#End Region
#Region "InitDOM()"
	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub
#End Region
#Region "GenerateXML()"
	Private Sub GenerateXML()
		Dim CurChildNodes As System.Xml.XmlNodeList
		Dim curChildNode As System.Xml.XmlNode

		InitElement()
		CurChildNodes = mvarXMLElement.SelectNodes("./*")
		For Each curChildNode In CurChildNodes.Cast(Of System.Xml.XmlNode).ToList
			mvarXMLElement.RemoveChild(curChildNode)
		Next

		CurChildNodes = Nothing
		curChildNode = Nothing
	End Sub
#End Region
#Region "LoadNodes()"
	Private Sub LoadNodes()
		mvarXMLElement = mvarXMLDOM.DocumentElement
	End Sub
#End Region
#Region "Validate()"
	Private Function IxJobPriority_Validate(ByVal elementName As String) As Boolean
	End Function
#End Region
#Region "IxJobPriority Attributes"
#Region "aID"
	Public Property aID() As Object
		Get
			InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("ID", Value)
			mLstxJobPriority.Add(New Generic.KeyValuePair(Of String, Object)("@ID", Value))
		End Set
	End Property
#End Region
#Region "aClass"
	Public Property aClass() As Object
		Get
			InitElement()
			aClass = mvarXMLElement.GetAttribute("Class")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Class", Value)
			mLstxJobPriority.Add(New Generic.KeyValuePair(Of String, Object)("@Class", Value))
		End Set
	End Property
#End Region
#Region "aAlias"
	Public Property aAlias() As Object
		Get
			InitElement()
			aAlias = mvarXMLElement.GetAttribute("Alias")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Alias", Value)
			mLstxJobPriority.Add(New Generic.KeyValuePair(Of String, Object)("@Alias", Value))
		End Set
	End Property
#End Region
#Region "aKey"
	Public Property aKey() As Object
		Get
			InitElement()
			aKey = mvarXMLElement.GetAttribute("Key")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Key", Value)
			mLstxJobPriority.Add(New Generic.KeyValuePair(Of String, Object)("@Key", Value))
		End Set
	End Property
#End Region
#Region "aKeyCase"
	Public Property aKeyCase() As Object
		Get
			InitElement()
			aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			' The four listed values pass silently. Anything else raises only when
			' mvarSTValidations is true; otherwise the value is still set and logged.
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + 4, ".xJobPriority.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
			mvarXMLElement.SetAttribute("KeyCase", Value)
			mLstxJobPriority.Add(New Generic.KeyValuePair(Of String, Object)("@KeyCase", Value))
		End Set
	End Property
#End Region
#Region "aType"
	Public Property aType() As Object
		Get
			InitElement()
			aType = mvarXMLElement.GetAttribute("Type")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Type", Value)
			mLstxJobPriority.Add(New Generic.KeyValuePair(Of String, Object)("@Type", Value))
		End Set
	End Property
#End Region
#Region "aSubtype"
	Public Property aSubtype() As Object
		Get
			InitElement()
			aSubtype = mvarXMLElement.GetAttribute("Subtype")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("Subtype", Value)
			mLstxJobPriority.Add(New Generic.KeyValuePair(Of String, Object)("@Subtype", Value))
		End Set
	End Property
#End Region
#Region "ahref"
	Public Property ahref() As Object
		Get
			InitElement()
			ahref = mvarXMLElement.GetAttribute("href")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("href", Value)
			mLstxJobPriority.Add(New Generic.KeyValuePair(Of String, Object)("@href", Value))
		End Set
	End Property
#End Region
#End Region
#Region "IxJobPriority Elements"
#Region "vEnumeration"
	Public Property vEnumeration() As String
		Get
			InitElement()
			Return mvarXMLElement.InnerText
		End Get
	Set(ByVal Value As String)
		InitElement()
		If Not Value Is Nothing Then
			If Value.Length = 0 Or Value = "" Then
				mvarIsEmpty = True
			Else
				mvarIsEmpty = False
			End If
		Else
			mvarIsEmpty = False
		End If
		' An empty string is marked empty, but it still falls to Case Else with every value other
		' than "0" and "1".
		Select Case Value
			Case "0", "1"
			Case Else
				If mvarSTValidations Then Err.Raise(vbObjectError + 4, ".xJobPriority.eText", "Invalid enumeration value '" & Value & "' for element " & mvarXMLElement.LocalName)
		End Select
		' An empty string goes through InnerXml, clearing the element's children. Other values go
		' through InnerText, which escapes markup, so "a<b" is stored as text, not parsed.
		If mvarIsEmpty Then
			mvarXMLElement.InnerXml = Value
		Else
			mvarXMLElement.InnerText = Value
		End If
			mLstxJobPriority.Add(New Generic.KeyValuePair(Of String, Object)("vEnumeration", Value))
	End Set
	End Property
#End Region
#End Region
End Class
