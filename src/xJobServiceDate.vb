''' <summary>
''' Holds one "Job:ServiceDate" element in its own XmlDocument and maps its attributes and text
''' content to properties. The element comes into being on first property access through
''' InitElement, or is swapped for an imported node by LoadXMLNode. Each setter writes the element
''' and records the name and value in mLstxJobServiceDate, a Shared list that collects entries
''' across all instances and is emptied by every new constructor call. xmlNode returns the element
''' only after its child elements have been removed.
''' </summary>
Public Class xJobServiceDate
#Region "Element Members"
	Private mvarNamespacePrefix As String
	Private mvarNamespace As String
	Private mvarClsNamespace As String
	Private mvarClsSchemaName As String
	''' <summary>
	''' Target of every property; it is created on demand, so the getters never see Nothing.
	''' </summary>
	Private mvarXMLElement As System.Xml.XmlElement
	Private mvarXMLDOM As System.Xml.XmlDocument
	Private mvarIsEmpty As Boolean
	Private iStatus As Integer
#End Region
#Region "Public Members"
	Public Shared mLstxJobServiceDate As Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object))
	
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
	''' With the constructor's settings this builds "Job:ServiceDate" in the class namespace; an
	''' empty prefix would give an unprefixed name instead. The element is created once and becomes
	''' the document root.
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
	Public ReadOnly Property xmlNode() As System.Xml.XmlElement
		Get
			GenerateXML()
			xmlNode = mvarXMLElement
		End Get
	End Property
#End Region
#Region "Load (File, Stream, URL, XMLDoc)"
	''' <summary>
	''' Deep-imports objXMLNode in place of the existing root and rebinds mvarXMLElement to it. With
	''' Nothing the document is left without a root and the next access rebuilds one. Failures
	''' return False instead of throwing.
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
		mvarClsSchemaName = "ServiceDate"
		' Each new instance starts the Shared log afresh, losing what other instances recorded.
		mLstxJobServiceDate = New Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object))
	End Sub
#End Region
#Region "InitDOM()"
	Private Sub InitDOM()
		mvarXMLDOM = New System.Xml.XmlDocument
	End Sub
#End Region
#Region "GenerateXML()"
	''' <summary>
	''' Strips child elements only; text nodes and attributes are untouched. The list copy lets
	''' removal proceed without altering the collection being looped over.
	''' </summary>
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
	Private Function IxJobServiceDate_Validate(ByVal elementName As String) As Boolean
	End Function
#End Region
#Region "IxJobServiceDate Attributes"
#Region "aID"
	Public Property aID() As Object
		Get
			InitElement()
			aID = mvarXMLElement.GetAttribute("ID")
		End Get
		Set(ByVal Value As Object)
			InitElement()
			mvarXMLElement.SetAttribute("ID", Value)
			mLstxJobServiceDate.Add(New Generic.KeyValuePair(Of String, Object)("@ID", Value))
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
			mLstxJobServiceDate.Add(New Generic.KeyValuePair(Of String, Object)("@Class", Value))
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
			mLstxJobServiceDate.Add(New Generic.KeyValuePair(Of String, Object)("@Alias", Value))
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
			mLstxJobServiceDate.Add(New Generic.KeyValuePair(Of String, Object)("@Key", Value))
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
			' Values other than Title, Lower, Upper and Mixed raise only if mvarSTValidations is
			' true, and even then only after InitElement has run.
			Select Case Value
				Case "Title"
				Case "Lower"
				Case "Upper"
				Case "Mixed"
				Case Else
					If mvarSTValidations Then Err.Raise(vbObjectError + 4, ".xJobServiceDate.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.LocalName)
			End Select
			mvarXMLElement.SetAttribute("KeyCase", Value)
			mLstxJobServiceDate.Add(New Generic.KeyValuePair(Of String, Object)("@KeyCase", Value))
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
			mLstxJobServiceDate.Add(New Generic.KeyValuePair(Of String, Object)("@Type", Value))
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
			mLstxJobServiceDate.Add(New Generic.KeyValuePair(Of String, Object)("@Subtype", Value))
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
			mLstxJobServiceDate.Add(New Generic.KeyValuePair(Of String, Object)("@href", Value))
		End Set
	End Property
#End Region
#End Region
#Region "IxJobServiceDate Elements"
#Region "vDateTime"
	''' <summary>
	''' Accepts any string with no format check, so the element's text is exactly what was set.
	''' </summary>
	Public Property vDateTime() As String
	Get
		InitElement()
		Return mvarXMLElement.InnerText
	End Get
	Set(ByVal Value As String)
		InitElement()
		' mvarIsEmpty becomes True only for a zero-length string; Nothing counts as not empty.
		If Not Value Is Nothing Then
			If Value.Length = 0 Or Value = "" Then
				mvarIsEmpty = True
			Else
				mvarIsEmpty = False
			End If
		Else
			mvarIsEmpty = False
		End If
		' Writing "" through InnerXml removes the element's children. A non-empty date string goes
		' through InnerText, so characters such as "<" are escaped rather than parsed as markup.
		If mvarIsEmpty Then
			mvarXMLElement.InnerXml = Value
		Else
			mvarXMLElement.InnerText = Value
		End If
			mLstxJobServiceDate.Add(New Generic.KeyValuePair(Of String, Object)("vDateTime", Value))
	End Set
	End Property
#End Region
#End Region
End Class
