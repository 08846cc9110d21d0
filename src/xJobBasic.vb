' Three classes wrap the XML elements DictatorName, DictatorID and MedicalRecordNumber. Each class
' owns a private XmlDocument whose root is the element it reads and writes. That element is built
' on first use under the "Job" prefix and the class namespace, or it is replaced by a deep copy of
' a caller's node through LoadXMLNode. Getters read attributes or text straight from the element.
' Setters write to it and also append a name/value pair to a Shared list kept per class, which
' every constructor replaces. Reading xmlNode strips child elements and returns the live root, so
' only attributes and text leave through it.
Option Explicit On


''' <summary>
''' Each instance holds one root element in its own XmlDocument, and every property works on
''' whatever that root currently is, whether it was built here or loaded.
''' </summary>
Public Class xJobDictatorName
        Private mvarNamespacePrefix As String 'local copy
        Private mvarNamespace As String 'local copy
        Private mvarClsNamespace As String
        Private mvarClsSchemaName As String
        Private mvarXMLElement As System.Xml.XmlElement
        Private mvarXMLDOM As System.Xml.XmlDocument
        ''' <summary>
        ''' Set only by the vString setter, to choose between InnerXml and InnerText; it is True
        ''' only for a value that is not Nothing and has zero length.
        ''' </summary>
        Private mvarIsEmpty As Boolean
        Private iStatus As Integer
        ''' <summary>
        ''' Shared by all instances of the class, so one list records every set made through any
        ''' instance, in call order. Attribute names get an "@" in front and text is recorded as
        ''' "vString". Duplicates are kept: setting ID twice adds two entries instead of replacing
        ''' the first.
        ''' </summary>
        Public Shared mLstxJobDictatorName As List(Of KeyValuePair(Of String, Object))
        ''' <summary>
        ''' Returns the namespace fixed in the constructor; it is not updated when LoadXMLNode
        ''' brings in a node from another namespace.
        ''' </summary>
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
        ''' Builds the root only when none exists, so every property can call this first. LoadNodes
        ''' keeps the field equal to the document root, so this check also stops the document from
        ''' getting a second root, which XmlDocument would reject.
        ''' </summary>
        Private Sub InitElement()
            If mvarXMLElement Is Nothing Then
                ' With the constructor's "Job" prefix the Else branch runs and gives the qualified
                ' name "Job:DictatorName" in the class namespace, serialized with an xmlns:Job
                ' declaration. An empty prefix instead makes that URI the element's default
                ' namespace.
                If mvarNamespacePrefix = "" Then
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
                Else
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix + ":" + mvarClsSchemaName, mvarClsNamespace)
                End If
                ' Appending makes the new element the document root, so DocumentElement and the
                ' field refer to the same node.
                mvarXMLDOM.AppendChild(mvarXMLElement)
            End If
        End Sub
        ''' <summary>
        ''' Each read first runs GenerateXML, which creates the element if needed and removes its
        ''' child elements. The value returned is the internal element itself, not a copy, and it
        ''' stays owned by this class's XmlDocument.
        ''' </summary>
        Public ReadOnly Property xmlNode() As System.Xml.XmlElement
            Get
                GenerateXML()
                xmlNode = mvarXMLElement
            End Get
        End Property
        ''' <summary>
        ''' Replaces the root with a copy of objXMLNode made by ImportNode, so later setters change
        ''' the copy and never the caller's node. The ByRef parameter is not reassigned. Passing
        ''' Nothing just clears the root; LoadNodes then sets the element to Nothing, and the next
        ''' property call builds a fresh empty one.
        ''' </summary>
        Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
            Try
                ' The old root has to be removed first because an XmlDocument accepts only one
                ' document element.
                If Not mvarXMLDOM.DocumentElement Is Nothing Then
                    mvarXMLDOM.RemoveChild(mvarXMLDOM.DocumentElement)
                End If
                If Not objXMLNode Is Nothing Then
                    mvarXMLDOM.AppendChild(mvarXMLDOM.ImportNode(objXMLNode, True))
                End If
                LoadNodes()
                LoadXMLNode = True
            Catch e As Exception
                LoadXMLNode = False
            End Try
        End Function
''' <summary>
''' InitDOM must run first because InitElement works on mvarXMLDOM. The element itself is not
''' created here; it is created on the first property or xmlNode access.
''' </summary>
Public Sub New()
    MyBase.New()
    InitDOM()
    mvarNamespacePrefix = "Job"
    mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
    mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
    mvarClsSchemaName = "DictatorName"

        ' This replaces the Shared log for the whole class, not just for this instance, so each
        ' new object clears the entries gathered by earlier ones.
        mLstxJobDictatorName = New List(Of KeyValuePair(Of String, Object))
    End Sub
        Private Sub InitDOM()
            mvarXMLDOM = New System.Xml.XmlDocument
        End Sub
        ''' <summary>
        ''' Called only from the xmlNode getter, so stripping happens on each read of that property
        ''' and never on attribute or text access.
        ''' </summary>
        Private Sub GenerateXML()
            InitElement()
            Dim objChildren As System.Xml.XmlNodeList
            Dim objChild As System.Xml.XmlNode
            objChildren = mvarXMLElement.SelectNodes("./*")
                ' The matches are copied into a List before removal, so the loop does not walk the
                ' node list while children are being detached from it.
                For Each objChild In objChildren.Cast(Of System.Xml.XmlNode).ToList
                    mvarXMLElement.RemoveChild(objChild)
                Next
                objChildren = Nothing
                objChild = Nothing
        End Sub
        ''' <summary>
        ''' Points the element field at whatever root LoadXMLNode left, including Nothing, so every
        ''' property afterwards works on the loaded node.
        ''' </summary>
        Private Sub LoadNodes()
            mvarXMLElement = mvarXMLDOM.DocumentElement
        End Sub
            '' Exposed Properties
        Public Property aID() As Object
            Get
                InitElement()
                ' GetAttribute returns an empty string when the attribute is absent, so a fresh
                ' element reads "" here rather than Nothing. Calling InitElement first means even
                ' a get on a new instance creates the root.
                aID = mvarXMLElement.GetAttribute("ID")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                ' Value is an Object passed where SetAttribute expects a String, so it is
                ' converted implicitly. The log on the next line keeps the original object, not
                ' the converted text.
                mvarXMLElement.SetAttribute("ID", Value)
                ' One entry is added per set, even when the value is the same as the one already
                ' stored.
                mLstxJobDictatorName.Add(New KeyValuePair(Of String, Object)("@ID", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aClass() As Object
            Get
                InitElement()
                aClass = mvarXMLElement.GetAttribute("Class")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Class", Value)
                mLstxJobDictatorName.Add(New KeyValuePair(Of String, Object)("@Class", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aAlias() As Object
            Get
                InitElement()
                aAlias = mvarXMLElement.GetAttribute("Alias")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Alias", Value)
                mLstxJobDictatorName.Add(New KeyValuePair(Of String, Object)("@Alias", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aKey() As Object
            Get
                InitElement()
                aKey = mvarXMLElement.GetAttribute("Key")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Key", Value)
                mLstxJobDictatorName.Add(New KeyValuePair(Of String, Object)("@Key", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aKeyCase() As Object
            Get
                InitElement()
                aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                ' Only Title, Lower, Upper and Mixed pass. Any other value raises error
                ' vbObjectError + 4 when modxJob002VBn40a.mvarSTValidations is true, before
                ' anything is stored or logged. With it false the value is stored as given. For example,
                ' "Camel" on a new instance raises "Invalid enumeration value 'Camel' for element
                ' DictatorName".
                Select Case value
                    Case "Title"
                    Case "Lower"
                    Case "Upper"
                    Case "Mixed"
                    Case Else
                    If (modxJob002VBn40a.mvarSTValidations) Then
                        ' The message uses the current element's LocalName, so after LoadXMLNode
                        ' it names the loaded node rather than DictatorName.
                        Err.Raise(vbObjectError + 4, ".xJobDictatorName.aKeyCase","Invalid enumeration value '"+value+"'"+" for element "+mvarXMLElement.LocalName)
                    End If
                End Select
                mvarXMLElement.SetAttribute("KeyCase", Value)
                mLstxJobDictatorName.Add(New KeyValuePair(Of String, Object)("@KeyCase", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aType() As Object
            Get
                InitElement()
                aType = mvarXMLElement.GetAttribute("Type")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Type",Value)
                mLstxJobDictatorName.Add(New KeyValuePair(Of String, Object)("@Type", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aSubtype() As Object
            Get
                InitElement()
                aSubtype = mvarXMLElement.GetAttribute("Subtype")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Subtype",Value)
                mLstxJobDictatorName.Add(New KeyValuePair(Of String, Object)("@Subtype", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property ahref() As Object
            Get
                InitElement()
                ahref = mvarXMLElement.GetAttribute("href")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("href",Value)
                mLstxJobDictatorName.Add(New KeyValuePair(Of String, Object)("@href", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property vString() As String
            Get
                InitElement()
                ' InnerText joins the text of all descendants, so text inside any child elements
                ' of a loaded node is included until xmlNode strips those children.
                vString = mvarXMLElement.InnerText
            End Get
            Set(ByVal Value As String)
                InitElement()
                ' Only a value that is not Nothing and has zero length counts as empty; for any
                ' such string the two tests below agree. Nothing goes to the outer Else branch
                ' with mvarIsEmpty False.
                If (  Not (Value)  Is   Nothing ) Then
                    If (Value.Length = 0) Or (Value = "") Then
                        mvarIsEmpty = True
                    Else
                     mvarIsEmpty = false
                    End If
                Else
                    mvarIsEmpty = false
                End If
                If (mvarIsEmpty = True) Then
                    ' Setting InnerXml to "" removes every child node and leaves an empty element,
                    ' e.g. one carrying only ID="7". Non-empty text goes through InnerText, which
                    ' stores it as a text node with markup characters escaped, so "A<B" serializes
                    ' as A&lt;B.
                    mvarXMLElement.InnerXml=Value
                Else
                    mvarXMLElement.InnerText = Value
                End If
                ' Recorded under "vString" with no "@", which keeps text entries apart from
                ' attribute entries in the same list.
                mLstxJobDictatorName.Add(New KeyValuePair(Of String, Object)("vString", Value))
            End Set
        End Property
End Class
''' <summary>
''' Same design as the DictatorName wrapper, but with its own Shared log and the schema name
''' DictatorID, so entries from the two classes never mix.
''' </summary>
Public Class xJobDictatorID
        Private mvarNamespacePrefix As String 'local copy
        Private mvarNamespace As String 'local copy
        Private mvarClsNamespace As String
        Private mvarClsSchemaName As String
        Private mvarXMLElement As System.Xml.XmlElement
        Private mvarXMLDOM As System.Xml.XmlDocument
        Private mvarIsEmpty As Boolean
        Private iStatus As Integer
        Public Shared mLstxJobDictatorID As List(Of KeyValuePair(Of String, Object))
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
        Private Sub InitElement()
            ' The root is created lazily, so no element exists until a property, xmlNode or
            ' LoadXMLNode touches this object.
            If mvarXMLElement Is Nothing Then
                If mvarNamespacePrefix = "" Then
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
                Else
                    ' With the default prefix this yields "Job:DictatorID" in the class namespace.
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix + ":" + mvarClsSchemaName, mvarClsNamespace)
                End If
                mvarXMLDOM.AppendChild(mvarXMLElement)
            End If
        End Sub
        Public ReadOnly Property xmlNode() As System.Xml.XmlElement
            Get
                ' Stripping happens before the element is returned, so a caller always receives it
                ' without child elements.
                GenerateXML()
                xmlNode = mvarXMLElement
            End Get
        End Property
        Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
            Try
                If Not mvarXMLDOM.DocumentElement Is Nothing Then
                    mvarXMLDOM.RemoveChild(mvarXMLDOM.DocumentElement)
                End If
                If Not objXMLNode Is Nothing Then
                    ' Passing True to ImportNode copies the whole subtree, attributes and
                    ' descendants included, into this document.
                    mvarXMLDOM.AppendChild(mvarXMLDOM.ImportNode(objXMLNode, True))
                End If
                LoadNodes()
                LoadXMLNode = True
            Catch e As Exception
                ' Returning False leaves the element field as it was, because LoadNodes does not
                ' run on this path.
                LoadXMLNode = False
            End Try
        End Function
Public Sub New()
    MyBase.New()
    InitDOM()
    mvarNamespacePrefix = "Job"
    mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
    mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
    mvarClsSchemaName = "DictatorID"

        ' All existing xJobDictatorID instances now log into this new list.
        mLstxJobDictatorID = New List(Of KeyValuePair(Of String, Object))
    End Sub
        Private Sub InitDOM()
            mvarXMLDOM = New System.Xml.XmlDocument
        End Sub
        Private Sub GenerateXML()
            InitElement()
            Dim objChildren As System.Xml.XmlNodeList
            Dim objChild As System.Xml.XmlNode
            objChildren = mvarXMLElement.SelectNodes("./*")
                ' The List snapshot lets removal proceed without disturbing the enumeration.
                For Each objChild In objChildren.Cast(Of System.Xml.XmlNode).ToList
                    mvarXMLElement.RemoveChild(objChild)
                Next
                objChildren = Nothing
                objChild = Nothing
        End Sub
        Private Sub LoadNodes()
            ' After a successful load this may name an element other than DictatorID; the
            ' properties still use the same attribute names on it.
            mvarXMLElement = mvarXMLDOM.DocumentElement
        End Sub
            '' Exposed Properties
        Public Property aID() As Object
            Get
                InitElement()
                ' An absent ID attribute reads back as an empty string.
                aID = mvarXMLElement.GetAttribute("ID")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("ID", Value)
                ' The pair stores the raw Object given to the setter.
                mLstxJobDictatorID.Add(New KeyValuePair(Of String, Object)("@ID", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aClass() As Object
            Get
                InitElement()
                aClass = mvarXMLElement.GetAttribute("Class")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Class", Value)
                mLstxJobDictatorID.Add(New KeyValuePair(Of String, Object)("@Class", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aAlias() As Object
            Get
                InitElement()
                aAlias = mvarXMLElement.GetAttribute("Alias")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Alias", Value)
                mLstxJobDictatorID.Add(New KeyValuePair(Of String, Object)("@Alias", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aKey() As Object
            Get
                InitElement()
                aKey = mvarXMLElement.GetAttribute("Key")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Key", Value)
                ' Repeated sets of Key each add a log entry.
                mLstxJobDictatorID.Add(New KeyValuePair(Of String, Object)("@Key", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aKeyCase() As Object
            Get
                InitElement()
                aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                ' The four accepted names match cases with empty bodies and fall through to the
                ' store. Only the Case Else path can raise.
                Select Case value
                    Case "Title"
                    Case "Lower"
                    Case "Upper"
                    Case "Mixed"
                    Case Else
                    If (modxJob002VBn40a.mvarSTValidations) Then
                        ' With the module flag on, setting "Proper" raises with the message
                        ' "Invalid enumeration value 'Proper' for element DictatorID" and source
                        ' ".xJobDictatorID.aKeyCase".
                        Err.Raise(vbObjectError + 4, ".xJobDictatorID.aKeyCase","Invalid enumeration value '"+value+"'"+" for element "+mvarXMLElement.LocalName)
                    End If
                End Select
                ' This point is reached for the four accepted names and for any value when the
                ' module flag is off.
                mvarXMLElement.SetAttribute("KeyCase", Value)
                mLstxJobDictatorID.Add(New KeyValuePair(Of String, Object)("@KeyCase", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aType() As Object
            Get
                InitElement()
                aType = mvarXMLElement.GetAttribute("Type")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Type",Value)
                mLstxJobDictatorID.Add(New KeyValuePair(Of String, Object)("@Type", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aSubtype() As Object
            Get
                InitElement()
                aSubtype = mvarXMLElement.GetAttribute("Subtype")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Subtype",Value)
                mLstxJobDictatorID.Add(New KeyValuePair(Of String, Object)("@Subtype", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property ahref() As Object
            Get
                InitElement()
                ahref = mvarXMLElement.GetAttribute("href")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("href",Value)
                mLstxJobDictatorID.Add(New KeyValuePair(Of String, Object)("@href", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property vString() As String
            Get
                InitElement()
                ' An element holding no text reads back as "".
                vString = mvarXMLElement.InnerText
            End Get
            Set(ByVal Value As String)
                InitElement()
                ' The outer test keeps Nothing away from Value.Length, which would throw on a
                ' Nothing string.
                If (  Not (Value)  Is   Nothing ) Then
                    If (Value.Length = 0) Or (Value = "") Then
                        mvarIsEmpty = True
                    Else
                     mvarIsEmpty = false
                    End If
                Else
                    mvarIsEmpty = false
                End If
                If (mvarIsEmpty = True) Then
                    ' InnerXml "" clears all child nodes; any non-empty value takes the InnerText
                    ' branch.
                    mvarXMLElement.InnerXml=Value
                Else
                    mvarXMLElement.InnerText = Value
                End If
                ' The value is recorded exactly as passed, including Nothing.
                mLstxJobDictatorID.Add(New KeyValuePair(Of String, Object)("vString", Value))
            End Set
        End Property
End Class
    ''' <summary>
    ''' Same lazy-root and logging design as the two dictator wrappers, plus five extra attribute
    ''' properties (PatientID through Suffix) ahead of the shared ones.
    ''' </summary>
    Public Class xJobMedicalRecordNumber
        Private mvarNamespacePrefix As String 'local copy
        Private mvarNamespace As String 'local copy
        Private mvarClsNamespace As String
        Private mvarClsSchemaName As String
        Private mvarXMLElement As System.Xml.XmlElement
        Private mvarXMLDOM As System.Xml.XmlDocument
        Private mvarIsEmpty As Boolean
        Private iStatus As Integer
        ''' <summary>
        ''' A separate Shared log for this class only; every xJobMedicalRecordNumber constructor
        ''' replaces it.
        ''' </summary>
        Public Shared mLstxJobMedicalRecordNumber As List(Of KeyValuePair(Of String, Object))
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
        Private Sub InitElement()
            ' The field is Nothing only before first use or after loading Nothing, and in both
            ' cases a new root is created here.
            If mvarXMLElement Is Nothing Then
                If mvarNamespacePrefix = "" Then
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
                Else
                    ' The default build gives "Job:MedicalRecordNumber" in the class namespace.
                    mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix + ":" + mvarClsSchemaName, mvarClsNamespace)
                End If
                mvarXMLDOM.AppendChild(mvarXMLElement)
            End If
        End Sub
        Public ReadOnly Property xmlNode() As System.Xml.XmlElement
            Get
                GenerateXML()
                xmlNode = mvarXMLElement
            End Get
        End Property
        Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
            Try
                ' The existing root must be detached before the imported copy can become the
                ' document element.
                If Not mvarXMLDOM.DocumentElement Is Nothing Then
                    mvarXMLDOM.RemoveChild(mvarXMLDOM.DocumentElement)
                End If
                If Not objXMLNode Is Nothing Then
                    mvarXMLDOM.AppendChild(mvarXMLDOM.ImportNode(objXMLNode, True))
                End If
                LoadNodes()
                LoadXMLNode = True
            Catch e As Exception
                ' A failure leaves the old element in the field and the document possibly without
                ' a root.
                LoadXMLNode = False
            End Try
        End Function
Public Sub New()
    MyBase.New()
    InitDOM()
    mvarNamespacePrefix = "Job"
    mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
    mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
    mvarClsSchemaName = "MedicalRecordNumber"

        ' Constructing a second object empties the log that the first one was filling.
        mLstxJobMedicalRecordNumber = New List(Of KeyValuePair(Of String, Object))
    End Sub
        Private Sub InitDOM()
            mvarXMLDOM = New System.Xml.XmlDocument
        End Sub
        Private Sub GenerateXML()
            InitElement()
            Dim objChildren As System.Xml.XmlNodeList
            Dim objChild As System.Xml.XmlNode
            objChildren = mvarXMLElement.SelectNodes("./*")
                ' Only element children are removed; text and attributes stay on the root.
                For Each objChild In objChildren.Cast(Of System.Xml.XmlNode).ToList
                    mvarXMLElement.RemoveChild(objChild)
                Next
                objChildren = Nothing
                objChild = Nothing
        End Sub
        Private Sub LoadNodes()
            ' Loading Nothing makes this Nothing, so the next property call rebuilds a fresh
            ' MedicalRecordNumber element.
            mvarXMLElement = mvarXMLDOM.DocumentElement
        End Sub
            '' Exposed Properties
        Public Property aPatientID() As Object
            Get
                InitElement()
                ' An empty string means the attribute is missing or was set to "".
                aPatientID = mvarXMLElement.GetAttribute("PatientID")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                ' Each setter converts the Object to the attribute's string value through
                ' SetAttribute, overwriting any earlier value of PatientID.
                mvarXMLElement.SetAttribute("PatientID", Value)
                ' Each of these setters logs under the attribute name with an "@" prefix, here
                ' "@PatientID".
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@PatientID", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aFirst() As Object
            Get
                InitElement()
                aFirst = mvarXMLElement.GetAttribute("First")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("First", Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@First", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aMiddle() As Object
            Get
                InitElement()
                aMiddle = mvarXMLElement.GetAttribute("Middle")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Middle", Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@Middle", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aLast() As Object
            Get
                InitElement()
                aLast = mvarXMLElement.GetAttribute("Last")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Last", Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@Last", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aSuffix() As Object
            Get
                InitElement()
                aSuffix = mvarXMLElement.GetAttribute("Suffix")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                ' The attribute is overwritten, but the log keeps every earlier value as its own
                ' entry.
                mvarXMLElement.SetAttribute("Suffix", Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@Suffix", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aID() As Object
            Get
                InitElement()
                aID = mvarXMLElement.GetAttribute("ID")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("ID", Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@ID", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aClass() As Object
            Get
                InitElement()
                aClass = mvarXMLElement.GetAttribute("Class")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Class", Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@Class", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aAlias() As Object
            Get
                InitElement()
                aAlias = mvarXMLElement.GetAttribute("Alias")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Alias", Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@Alias", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aKey() As Object
            Get
                InitElement()
                aKey = mvarXMLElement.GetAttribute("Key")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Key", Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@Key", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aKeyCase() As Object
            Get
                InitElement()
                aKeyCase = mvarXMLElement.GetAttribute("KeyCase")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                ' Any value outside the four names reaches Case Else, and only that branch checks
                ' the module validation flag.
                Select Case value
                    Case "Title"
                    Case "Lower"
                    Case "Upper"
                    Case "Mixed"
                    Case Else
                    If (modxJob002VBn40a.mvarSTValidations) Then
                        ' With the flag on, "Proper" raises "Invalid enumeration value 'Proper'
                        ' for element MedicalRecordNumber", or the loaded element's local name if
                        ' LoadXMLNode replaced the root.
                        Err.Raise(vbObjectError + 4, ".xJobMedicalRecordNumber.aKeyCase","Invalid enumeration value '"+value+"'"+" for element "+mvarXMLElement.LocalName)
                    End If
                End Select
                mvarXMLElement.SetAttribute("KeyCase", Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@KeyCase", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aType() As Object
            Get
                InitElement()
                aType = mvarXMLElement.GetAttribute("Type")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Type",Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@Type", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property aSubtype() As Object
            Get
                InitElement()
                aSubtype = mvarXMLElement.GetAttribute("Subtype")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("Subtype",Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@Subtype", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property ahref() As Object
            Get
                InitElement()
                ahref = mvarXMLElement.GetAttribute("href")
            End Get
            Set(ByVal Value As Object)
                InitElement()
                mvarXMLElement.SetAttribute("href",Value)
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("@href", Value))
            End Set
        End Property
        '' Exposed Properties
        Public Property vString() As String
            Get
                InitElement()
                ' InnerText returns the text of every descendant, concatenated.
                vString = mvarXMLElement.InnerText
            End Get
            Set(ByVal Value As String)
                InitElement()
                If (  Not (Value)  Is   Nothing ) Then
                    If (Value.Length = 0) Or (Value = "") Then
                        mvarIsEmpty = True
                    Else
                     mvarIsEmpty = false
                    End If
                Else
                    mvarIsEmpty = false
                End If
                If (mvarIsEmpty = True) Then
                    ' An empty value clears the element's content through InnerXml, so it
                    ' serializes as a self-closing element that keeps its attributes.
                    mvarXMLElement.InnerXml=Value
                Else
                    mvarXMLElement.InnerText = Value
                End If
                ' Text sets are logged as "vString" in the same Shared list as the attribute
                ' entries.
                mLstxJobMedicalRecordNumber.Add(new KeyValuePair(Of String, Object)("vString", Value))
            End Set
        End Property
End Class
