' Wraps one Job XML element in a private XmlDocument and mirrors its seven child elements as child
' wrapper objects. Loading with Load, LoadXML or LoadXMLNode clears the child references,
' normalizes and parses the input, and then LoadNodes hands each namespaced child element to its
' child object. Writing goes the other way: GenerateXML rebuilds the element's children from the
' child objects every time xmlNode or GetXmlDOM is read, and saving, sending, validating and
' transforming all start from that rebuilt document. Attribute properties read and write the root
' element directly. Each attribute setter and each child getter also appends a key/value pair to
' the shared list mLstxJobJob.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Xml.Schema

''' <summary>
''' Each instance owns its own document and child objects, but every instance shares mLstxJobJob.
''' </summary>
Public Class xJobJob
    
    ''' <summary>
    ''' Prefix that InitElement puts on the root element's name; an empty prefix yields an
    ''' unprefixed root element.
    ''' </summary>
    Private mvarNamespacePrefix As String
    ''' <summary>
    ''' Namespace written in front of the schema file in aSchemaLocation, and the default for
    ''' aXMLNamespace.
    ''' </summary>
    Private mvarNamespace As String

    ''' <summary>
    ''' Namespace and local name of the root element built by InitElement; Validate also passes the
    ''' namespace on.
    ''' </summary>
    Private mvarClsNamespace As String
    Private mvarClsSchemaName As String

    ''' <summary>
    ''' Root element; InitElement creates it lazily, and LoadNodes replaces it with the loaded
    ''' document element.
    ''' </summary>
    Private mvarXMLElement As System.Xml.XmlElement
    Private mvarXMLDOM As System.Xml.XmlDocument
    Private mvarIsEmpty As Boolean
    Private iStatus As Integer
	
	''' <summary>
	''' There is one list for the whole class, and each constructor call replaces it, so creating a
	''' second instance discards the pairs recorded through the first.
	''' </summary>
	Public Shared mLstxJobJob As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object))
    Private mvarRootClsNamespace As String = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"

    ''' <summary>
    ''' Output format name. New sets it to "Complex XML Global", a load replaces it with the type
    ''' detected by InputXMLType, and Save and SaveToRepository branch on it.
    ''' </summary>
    Private mvarOutputXML As String
    Private mvarDebugApplication As String
    ''' <summary>
    ''' Holds one of "None", "Utf8", "Utf16" or "Preserve"; it is passed to GetRequiredOutputXML
    ''' whenever the document is produced.
    ''' </summary>
    Private mvarXMLDeclaration As String
    Private Const mvarExternalSchemaNamespace As String = ""
	
	
	
	
	
    ''' <summary>
    ''' A child left as Nothing produces no element in GenerateXML and is skipped by nothing else.
    ''' </summary>
    Private mvareNumber As xJobNumber
    Private mvareDictatorName As xJobDictatorName
    Private mvareDictatorID As xJobDictatorID
    Private mvareMedicalRecordNumber As xJobMedicalRecordNumber
    Private mvareServiceDate As xJobServiceDate
    Private mvarePriority As xJobPriority
    Private mvareAudioFiles As xJobAudioFiles
	
    ''' <summary>
    ''' Clears all seven child references so that LoadNodes builds fresh child objects; every load
    ''' method calls this before parsing, even when parsing then fails.
    ''' </summary>
    Private Sub DistroyContainerObjects()
        mvareNumber = Nothing
        mvareDictatorName = Nothing
        mvareDictatorID = Nothing
        mvareMedicalRecordNumber = Nothing
        mvareServiceDate = Nothing
        mvarePriority = Nothing
        mvareAudioFiles = Nothing
    End Sub
    Public WriteOnly Property DebugAppPath() As String
        Set(value As String)
            mvarDebugApplication = value
        End Set
    End Property
    ''' <summary>
    ''' Builds the full output document through GetXmlDOM, so the debug view shows what Save would
    ''' write, and passes along the path set through DebugAppPath.
    ''' </summary>
    Public Sub DebugMe(Optional ByVal DebugApp As xmlDebugApp = xmlDebugApp.Notepad)
        modxJob002VBn40a.DebugMe(Me.GetXmlDOM, DebugApp, mvarDebugApplication)
    End Sub

    Public ReadOnly Property GetNSM() As System.Xml.XmlNamespaceManager
        Get
            GetNSM = modxJob002VBn40a.GetNSM()
        End Get
    End Property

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
    ''' Creates the root element only once; later calls do nothing. After a load, mvarXMLElement
    ''' already holds the document element, so no second root is appended. With prefix "Job" and
    ''' schema name "Job", the element is named "Job:Job" in the class namespace.
    ''' </summary>
    Private Sub InitElement()
        If mvarXMLElement Is Nothing Then
            If mvarNamespacePrefix = "" Then
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarClsSchemaName, mvarClsNamespace)
            Else
                mvarXMLElement = mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, mvarNamespacePrefix & ":" & mvarClsSchemaName, mvarClsNamespace)
            End If
            ' The new element becomes the document element, because the document has no other root
            ' at this point.
            mvarXMLDOM.appendChild(mvarXMLElement)
        End If
    End Sub

    ''' <summary>
    ''' Reading this property rebuilds the child elements first, so the element it returns reflects
    ''' the current child objects.
    ''' </summary>
    Public ReadOnly Property xmlNode() As System.Xml.XmlElement
        Get
            'Always generate the XML
            GenerateXML()

            xmlNode = mvarXMLElement
        End Get
    End Property

    ''' <summary>
    ''' Takes a node from any document, removes the current root, imports a deep copy as the new
    ''' root and reloads the children. Any exception gives False and is never rethrown. If
    ''' objXMLNode is Nothing, the document is left without a root, LoadNodes then fails on the
    ''' missing document element, and the result is False.
    ''' </summary>
    Public Function LoadXMLNode(ByRef objXMLNode As System.Xml.XmlNode) As Boolean
        Call DistroyContainerObjects()
        Try
            ' The existing root must be removed first, because an XmlDocument accepts only one
            ' document element.
            If Not mvarXMLDOM.DocumentElement Is Nothing Then mvarXMLDOM.RemoveChild(mvarXMLDOM.DocumentElement)
            ' ImportNode is required because the node belongs to another document; appending it
            ' directly would throw.
            If Not objXMLNode Is Nothing Then mvarXMLDOM.AppendChild(mvarXMLDOM.ImportNode(objXMLNode, True))
            Me.LoadNodes()
            LoadXMLNode = True
        Catch ex As System.Exception
            LoadXMLNode = False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the child elements, then passes the private document with the format and
    ''' declaration strings to GetRequiredOutputXML. Validate, TransForm, Send, DebugMe, Save and
    ''' SaveToRepository all work on the document this returns.
    ''' </summary>
    Public ReadOnly Property GetXmlDOM() As System.Xml.XmlDocument
        Get
            GenerateXML()
            GetXmlDOM = GetRequiredOutputXML(mvarXMLDOM, mvarOutputXML, mvarXMLDeclaration)
        End Get
    End Property

    ''' <summary>
    ''' Writes only when the format name contains "xml" after lowercasing and trimming. "Complex XML
    ''' Global" becomes "complex xml global", which matches, so the file is written; "JSON" writes
    ''' nothing.
    ''' </summary>
    Public Sub Save(ByVal destination As String)
        If mvarOutputXML.ToLower.Trim.Contains("xml") = True Then
            GetXmlDOM.Save(destination)
        End If

    End Sub

    ''' <summary>
    ''' Maps the stored string to the enum; a string outside the four cases returns the enum's
    ''' default value.
    ''' </summary>
    Public Property xmlDeclaration() As xmlEncodingFormat
        Get
            Select Case mvarXMLDeclaration
                Case "None"
                    xmlDeclaration = xmlEncodingFormat.eNone
                Case "Utf8"
                    xmlDeclaration = xmlEncodingFormat.eUtf8
                Case "Utf16"
                    xmlDeclaration = xmlEncodingFormat.eUtf16
                Case "Preserve"
                    xmlDeclaration = xmlEncodingFormat.ePreserve
            End Select
        End Get
        Set(ByVal Value As xmlEncodingFormat)
            Select Case Value
                Case xmlEncodingFormat.eNone
                    mvarXMLDeclaration = "None"
                Case xmlEncodingFormat.eUtf8
                    mvarXMLDeclaration = "Utf8"
                Case xmlEncodingFormat.eUtf16
                    mvarXMLDeclaration = "Utf16"
                Case xmlEncodingFormat.ePreserve
                    mvarXMLDeclaration = "Preserve"
            End Select
        End Set
    End Property

    ''' <summary>
    ''' InitDOM runs first so the document exists; the root element is created later, on the first
    ''' property access or GenerateXML call.
    ''' </summary>
    Public Sub New()
        InitDOM()
        mvarNamespacePrefix = "Job"
        mvarNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
		mvarClsNamespace = "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"
        mvarClsSchemaName = "Job"

        ' This replaces the shared list for all instances, not just this one.
        mLstxJobJob = New List(Of System.Collections.Generic.KeyValuePair(Of String, Object))
        mvarOutputXML = "Complex XML Global"
        mvarXMLDeclaration = "Preserve"
		
		'Register namespaces
        mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@xmlns:Job", "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Job/01/"))
        mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@xmlns:Attributes", "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/Attributes/01/"))
        mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@xmlns:AudioFiles", "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFiles/02/"))
        mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@xmlns:AudioFile", "http://www.solratra.org/Schema/Medical/Surgery/OperativeNote/Test01/BuildingBlocks/AudioFile/02/"))
    End Sub

    ''' <summary>
    ''' Returns the schema exception object itself; the other overload treats a Message of "Success"
    ''' as a pass.
    ''' </summary>
    Public Overloads Function Validate(ByVal strSchemaLocation As String, Optional ByVal RaiseError As Boolean = False) As System.Xml.Schema.XmlSchemaException
        Validate = ValidateAgainstSchema(Me.GetXmlDOM(), strSchemaLocation, mvarClsNamespace, "xJob002VBn40a.xJobJob.Validate()", RaiseError)
    End Function
    ''' <summary>
    ''' SchemaException is assigned only on failure, so after a pass the caller's variable keeps
    ''' whatever it held before.
    ''' </summary>
    Public Overloads Function Validate(ByVal strSchemaLocation As String, ByRef SchemaException As XmlSchemaException) As Boolean
        Dim oException As XmlSchemaException
        oException = ValidateAgainstSchema(Me.GetXmlDOM(), strSchemaLocation, mvarClsNamespace, "xJob002VBn40a.xJobJob.Validate()", False)
        If oException.Message = "Success" Then
            Return True
        Else
            SchemaException = oException
            Return False
        End If
    End Function
    ''' <summary>
    ''' Validates a file at XmlPath rather than this object's document. A Method outside DOM and SAX
    ''' passes an empty method string, and SchemaException is assigned in every case.
    ''' </summary>
    Public Overloads Function ValidateQuick(ByVal XmlPath As String, ByVal ShemaLocation As String, ByVal Method As ValidateQuickMethod, ByRef SchemaException As XmlSchemaException) As Boolean
        Dim strMethod As String = ""
        Select Case Method
            Case ValidateQuickMethod.DOM
                strMethod = "DOM"
            Case ValidateQuickMethod.SAX
                strMethod = "SAX"
        End Select
        SchemaException = ValidateQuickForMethod(XmlPath, ShemaLocation, strMethod)
        If SchemaException.Message = "Success" Then

            Return True
        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' A non-empty strErrorMessage becomes a thrown exception whatever RaiseError says; otherwise
    ''' the call returns True.
    ''' </summary>
    Public Function InsertInDatabase(ByVal strID As String, ByRef ObjConn As System.Data.OleDb.OleDbConnection, Optional ByVal RaiseError As Boolean = False) As Boolean
        Dim ObjAddDatabase As New modAddDatabase
        ObjAddDatabase.AddDataInMSAcessNewDesign(strID, Me, ObjConn)
        If ObjAddDatabase.strErrorMessage.Length > 0 Then
            Throw (New System.Exception(ObjAddDatabase.strErrorMessage))
        End If
        Return True
    End Function
    ''' <summary>
    ''' A non-empty strErrorMessage is turned into an exception so that it takes the same path as a
    ''' thrown one: rethrown when RaiseError is True, otherwise False.
    ''' </summary>
    Public Function RetriveFromDatabase(ByVal strID As String, ByRef ObjConn As System.Data.OleDb.OleDbConnection, Optional ByVal RaiseError As Boolean = False) As Boolean
        Try
            Dim objModGetDatabase As New modGetDatabase
            objModGetDatabase.RetriveDataInMSAcessNewDesign(strID, Me, ObjConn)
            If objModGetDatabase.strErrorMessage.Length > 0 Then Throw New System.Exception(objModGetDatabase.strErrorMessage)
            Return True
        Catch ex As Exception
            If RaiseError Then
                Throw ex
            Else
                Return False
            End If
        End Try
    End Function
    ''' <summary>
    ''' Runs the delete inside a transaction begun on ObjConn, which must already be open. Any
    ''' failure rolls back before rethrowing or returning False. If BeginTransaction itself throws,
    ''' objTransaction stays Nothing and no rollback is attempted.
    ''' </summary>
    Public Function DeleteFromDatabase(ByVal strID As String, ByRef ObjConn As System.Data.OleDb.OleDbConnection, Optional ByVal RaiseError As Boolean = False) As Boolean
        Dim objTransaction As System.Data.OleDb.OleDbTransaction = Nothing
        Try
            Dim objModGetDatabase As New modGetDatabase
            objTransaction = ObjConn.BeginTransaction()
            objModGetDatabase.DeleteDataInMSAcessNewDesign(strID, ObjConn, objTransaction)
            objTransaction.Commit()
            Return True
        Catch ex As Exception
            If objTransaction IsNot Nothing Then objTransaction.Rollback()
            If RaiseError Then
                Throw ex
            Else
                Return False
            End If
        End Try
    End Function
    ''' <summary>
    ''' Only exceptions thrown by UpdateRecordInMSAcessNewDesign lead to False or a rethrow;
    ''' strErrorMessage is not inspected here.
    ''' </summary>
    Public Function UpdateDatabase(ByVal strID As String, ByRef ObjConn As System.Data.OleDb.OleDbConnection, ByVal strUpdatedby As String, Optional ByVal RaiseError As Boolean = False) As Boolean
        Try
            Dim objModInsertDatabase As New modAddDatabase
            objModInsertDatabase.UpdateRecordInMSAcessNewDesign(strID, Me, ObjConn, strUpdatedby)
            Return True
        Catch ex As Exception
            If RaiseError Then
                Throw ex
            Else
                Return False
            End If
        End Try
    End Function
    ''' <summary>
    ''' Works in two phases: parse and normalize the input in a scratch document, then copy its
    ''' markup into the private document and reload the children. An empty string returns False
    ''' after the children have already been cleared. A Nothing string throws, because the length
    ''' check sits outside the Try.
    ''' </summary>
    Public Function LoadXML(ByVal bstrXML As String, Optional ByVal RaiseError As Boolean = False) As Boolean

        Dim RetDOM As System.Xml.XmlDocument

        Call DistroyContainerObjects()
        RetDOM = New System.Xml.XmlDocument
        LoadXML = False

        If bstrXML.Length = 0 Then
            Exit Function
        End If

        Try

            With RetDOM
                .loadXml(bstrXML)
                ' These steps run in a fixed order: encoding handling, then GetEncryptedDOM, then
                ' format detection. InputXMLType therefore sees the document as GetEncryptedDOM
                ' returned it.
                PreserveEncoding(RetDOM)
                RetDOM = GetEncryptedDOM(RetDOM)
                Me.mvarOutputXML = InputXMLType(RetDOM)
                ' "Complex XML Local" input is kept as it is, and hybrid input is converted as
                ' described below. Every other detected type, including "Simple XML", is passed
                ' through MakeComplexXMLLocal under its own name, and mvarOutputXML keeps that
                ' name.
                Select Case Me.mvarOutputXML
                    Case "Complex XML Local"
                    Case "Hybrid XML"
                        RetDOM = MakeComplexXMLLocal(RetDOM, "Simple XML")
                        'the DOM is being modified and now its in complex xml global
                        'so there is a need to change the value of mvarOutputXML so that
                        'consistent XML is produced as per mvarOutputXML
                        Me.mvarOutputXML = "Complex XML Global"
                    Case Else
                        RetDOM = MakeComplexXMLLocal(RetDOM, Me.mvarOutputXML)
                End Select
            End With

        Catch ex As Exception
            If RaiseError Then
                Throw ex
            Else
                Return False
            End If
        End Try

        Try
            With Me.mvarXMLDOM
                ' Loading markup replaces the whole private document, so mvarXMLElement points to
                ' a detached element until LoadNodes resets it.
                .loadXml(RetDOM.InnerXml)
                If .InnerXml.Length <> 0 Then
                    Call Me.LoadNodes()
                    LoadXML = True
                End If
            End With
        Catch ex As Exception
            If RaiseError Then
                Throw ex
            Else
                Return False
            End If
        End Try

    End Function
    ''' <summary>
    ''' Behaves like LoadXML, but xmlSource is untyped; with Option Strict Off, the XmlDocument.Load
    ''' overload is chosen at run time from the object's actual type, such as a path string, stream
    ''' or reader. If the source parses with no content, normalization is skipped.
    ''' </summary>
    Public Function Load(ByRef xmlSource As Object, Optional ByVal RaiseError As Boolean = False) As Boolean
        Call DistroyContainerObjects()
        Dim RetDOM As XmlDocument
        RetDOM = New XmlDocument
        Try
            With RetDOM
                .Load(xmlSource)
                If .InnerXml.Length > 0 Then
                    PreserveEncoding(RetDOM)
                    RetDOM = GetEncryptedDOM(RetDOM)
                    mvarOutputXML = InputXMLType(RetDOM)
                    Select Case mvarOutputXML
                        Case "Complex XML Local"
                        Case "Hybrid XML"
                            RetDOM = MakeComplexXMLLocal(RetDOM, "Simple XML")
                            'the DOM is being modified and now its in complex xml global
                            'so there is a need to change the value of mvarOutputXML so that
                            'consistent XML is produced as per mvarOutputXML
                            mvarOutputXML = "Complex XML Global"
                        Case Else
                            RetDOM = MakeComplexXMLLocal(RetDOM, mvarOutputXML)
                    End Select
                End If
            End With
        Catch ex As Exception
            If RaiseError Then
                Throw ex
            Else
                Return False
            End If
        End Try


        Try
            With mvarXMLDOM
                .LoadXml(RetDOM.InnerXml)
                If .InnerXml.Length > 0 Then
                    LoadNodes()
                    Return True
                End If
            End With
            ' Reached when the private document ends up empty; the child objects have already been
            ' cleared.
            Return False
        Catch ex As Exception
            If RaiseError Then
                Throw ex
            Else
                Return False
            End If
        End Try

    End Function
    Public Function TransForm(ByVal InputXSLDOM As XmlDocument) As String
        ' Transforms the full output document from GetXmlDOM, not the bare element.
        TransForm = TransformToString(GetXmlDOM(), InputXSLDOM)
    End Function
    ''' <summary>
    ''' Returns Nothing when the stylesheet file does not exist or loads with no content. A
    ''' stylesheet that is not well-formed throws from XmlDocument.Load.
    ''' </summary>
    Public Function TransForm(ByVal strXSLPath As String) As String
        Dim XSLDOM As XmlDocument
        XSLDOM = New XmlDocument
        If System.IO.File.Exists(strXSLPath) = True Then
            XSLDOM.Load(strXSLPath)
            If XSLDOM.InnerXml.Length <> 0 Then
                Return TransformToString(GetXmlDOM(), XSLDOM)
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    Private Sub InitDOM()
        mvarXMLDOM = New System.Xml.XmlDocument
    End Sub

    ''' <summary>
    ''' Rebuilds the root's child elements from scratch on every call. It first removes all element
    ''' children; attributes on the root stay. It then adds one element for each non-Nothing child,
    ''' in the fixed order Number, DictatorName, DictatorID, MedicalRecordNumber, ServiceDate,
    ''' Priority, AudioFiles, and copies that child's attributes and child nodes into it.
    ''' </summary>
    Private Sub GenerateXML()
        Dim ocElements As Xml.XmlNodeList
        Dim ocElement As Xml.XmlNode
        Dim ocNode As Xml.XmlNode    'declaration is here
        Dim oNewNode As Xml.XmlNode  'declaration is here
        Dim ocxAttrib As Xml.XmlAttribute


        InitElement()

        ocElements = mvarXMLElement.SelectNodes("./*")

        ' ToList takes a snapshot first, because removing nodes while walking a live XmlNodeList
        ' would skip every other node.
        For Each ocElement In ocElements.Cast(Of System.Xml.XmlNode).ToList
            'hmm this seems too cute.  Better to reuse the
            'existing node instead of appending a new node each
            'time
            mvarXMLElement.RemoveChild(ocElement)
        Next
        ocElements = Nothing
        If Not mvareNumber Is Nothing Then
            ' The "Job:" prefix is fixed in the name, while the namespace comes from the child's
            ' own ClsNamespace.
            oNewNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Job:Number", mvareNumber.ClsNamespace))
            ' setNamedItem replaces an attribute of the same name, so repeated names collapse to
            ' the last value. ImportNode is needed because the attribute belongs to the child's
            ' document.
            For Each ocxAttrib In mvareNumber.xmlNode.Attributes
                Call oNewNode.Attributes.setNamedItem(Me.mvarXMLDOM.ImportNode(ocxAttrib, True))
            Next
            For Each ocNode In mvareNumber.xmlNode.ChildNodes

                ' Each child node is deep-cloned and imported into this document, so later changes
                ' to the child object do not reach this copy until the next regeneration.
                Call oNewNode.AppendChild(Me.mvarXMLDOM.ImportNode(ocNode.CloneNode(True), True))
            Next
            oNewNode = Nothing
        End If
        If Not mvareDictatorName Is Nothing Then
            oNewNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Job:DictatorName", mvareDictatorName.ClsNamespace))
            For Each ocxAttrib In mvareDictatorName.xmlNode.Attributes
                Call oNewNode.Attributes.setNamedItem(Me.mvarXMLDOM.ImportNode(ocxAttrib, True))
            Next
            For Each ocNode In mvareDictatorName.xmlNode.ChildNodes

                Call oNewNode.AppendChild(Me.mvarXMLDOM.ImportNode(ocNode.CloneNode(True), True))
            Next
            oNewNode = Nothing
        End If
        If Not mvareDictatorID Is Nothing Then
            oNewNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Job:DictatorID", mvareDictatorID.ClsNamespace))
            For Each ocxAttrib In mvareDictatorID.xmlNode.Attributes
                Call oNewNode.Attributes.setNamedItem(Me.mvarXMLDOM.ImportNode(ocxAttrib, True))
            Next
            For Each ocNode In mvareDictatorID.xmlNode.ChildNodes

                Call oNewNode.AppendChild(Me.mvarXMLDOM.ImportNode(ocNode.CloneNode(True), True))
            Next
            oNewNode = Nothing
        End If
        If Not mvareMedicalRecordNumber Is Nothing Then
            oNewNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Job:MedicalRecordNumber", mvareMedicalRecordNumber.ClsNamespace))
            For Each ocxAttrib In mvareMedicalRecordNumber.xmlNode.Attributes
                Call oNewNode.Attributes.setNamedItem(Me.mvarXMLDOM.ImportNode(ocxAttrib, True))
            Next
            For Each ocNode In mvareMedicalRecordNumber.xmlNode.ChildNodes

                Call oNewNode.AppendChild(Me.mvarXMLDOM.ImportNode(ocNode.CloneNode(True), True))
            Next
            oNewNode = Nothing
        End If
        If Not mvareServiceDate Is Nothing Then
            oNewNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Job:ServiceDate", mvareServiceDate.ClsNamespace))
            For Each ocxAttrib In mvareServiceDate.xmlNode.Attributes
                Call oNewNode.Attributes.setNamedItem(Me.mvarXMLDOM.ImportNode(ocxAttrib, True))
            Next
            For Each ocNode In mvareServiceDate.xmlNode.ChildNodes

                Call oNewNode.AppendChild(Me.mvarXMLDOM.ImportNode(ocNode.CloneNode(True), True))
            Next
            oNewNode = Nothing
        End If
        If Not mvarePriority Is Nothing Then
            oNewNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Job:Priority", mvarePriority.ClsNamespace))
            For Each ocxAttrib In mvarePriority.xmlNode.Attributes
                Call oNewNode.Attributes.setNamedItem(Me.mvarXMLDOM.ImportNode(ocxAttrib, True))
            Next
            For Each ocNode In mvarePriority.xmlNode.ChildNodes

                Call oNewNode.AppendChild(Me.mvarXMLDOM.ImportNode(ocNode.CloneNode(True), True))
            Next
            oNewNode = Nothing
        End If
        If Not mvareAudioFiles Is Nothing Then
            oNewNode = Me.mvarXMLElement.AppendChild(Me.mvarXMLDOM.CreateNode(System.Xml.XmlNodeType.Element, "Job:AudioFiles", mvareAudioFiles.ClsNamespace))
            For Each ocxAttrib In mvareAudioFiles.xmlNode.Attributes
                Call oNewNode.Attributes.setNamedItem(Me.mvarXMLDOM.ImportNode(ocxAttrib, True))
            Next
            For Each ocNode In mvareAudioFiles.xmlNode.ChildNodes

                Call oNewNode.AppendChild(Me.mvarXMLDOM.ImportNode(ocNode.CloneNode(True), True))
            Next
            oNewNode = Nothing
        End If
        ocNode = Nothing
        ocxAttrib = Nothing
    End Sub

    ''' <summary>
    ''' Points the root at the loaded document element, then looks up each of the seven direct
    ''' children by prefixed name through NSManager, which must resolve the "Job" prefix. Only the
    ''' first match per name is used. It needs a document element; without one, the first lookup
    ''' throws.
    ''' </summary>
    Private Sub LoadNodes()
        Dim ocXMLNode As Xml.XmlNode

        mvarXMLElement = mvarXMLDOM.documentElement

        ocXMLNode = mvarXMLElement.SelectSingleNode("Job:Number", NSManager)
        If ocXMLNode Is Nothing Then
            'do nothing
        Else
            ' An existing child object is reused and reloaded. A child whose element is absent
            ' keeps its previous contents, which is why Load, LoadXML and LoadXMLNode clear all
            ' children first.
            If mvareNumber Is Nothing Then mvareNumber = New xJobNumber
            mvareNumber.LoadXMLNode(ocXMLNode)
            ocXMLNode = Nothing
        End If
        ocXMLNode = mvarXMLElement.SelectSingleNode("Job:DictatorName", NSManager)
        If ocXMLNode Is Nothing Then
            'do nothing
        Else
            If mvareDictatorName Is Nothing Then mvareDictatorName = New xJobDictatorName
            mvareDictatorName.LoadXMLNode(ocXMLNode)
            ocXMLNode = Nothing
        End If
        ocXMLNode = mvarXMLElement.SelectSingleNode("Job:DictatorID", NSManager)
        If ocXMLNode Is Nothing Then
            'do nothing
        Else
            If mvareDictatorID Is Nothing Then mvareDictatorID = New xJobDictatorID
            mvareDictatorID.LoadXMLNode(ocXMLNode)
            ocXMLNode = Nothing
        End If
        ocXMLNode = mvarXMLElement.SelectSingleNode("Job:MedicalRecordNumber", NSManager)
        If ocXMLNode Is Nothing Then
            'do nothing
        Else
            If mvareMedicalRecordNumber Is Nothing Then mvareMedicalRecordNumber = New xJobMedicalRecordNumber
            mvareMedicalRecordNumber.LoadXMLNode(ocXMLNode)
            ocXMLNode = Nothing
        End If
        ocXMLNode = mvarXMLElement.SelectSingleNode("Job:ServiceDate", NSManager)
        If ocXMLNode Is Nothing Then
            'do nothing
        Else
            If mvareServiceDate Is Nothing Then mvareServiceDate = New xJobServiceDate
            mvareServiceDate.LoadXMLNode(ocXMLNode)
            ocXMLNode = Nothing
        End If
        ocXMLNode = mvarXMLElement.SelectSingleNode("Job:Priority", NSManager)
        If ocXMLNode Is Nothing Then
            'do nothing
        Else
            If mvarePriority Is Nothing Then mvarePriority = New xJobPriority
            mvarePriority.LoadXMLNode(ocXMLNode)
            ocXMLNode = Nothing
        End If
        ocXMLNode = mvarXMLElement.SelectSingleNode("Job:AudioFiles", NSManager)
        If ocXMLNode Is Nothing Then
            'do nothing
        Else
            If mvareAudioFiles Is Nothing Then mvareAudioFiles = New xJobAudioFiles
            mvareAudioFiles.LoadXMLNode(ocXMLNode)
            ocXMLNode = Nothing
        End If
        ocXMLNode = Nothing
    End Sub

    ''' <summary>
    ''' Builds the target path with CreateRepositoryFilePath and returns it. For "JSON" and "JSONNS"
    ''' the suffix and the ".json" extension override the arguments and Save is called. Every other
    ''' format writes the output document through Save2Repository with the given suffix and
    ''' extension.
    ''' </summary>
    Public Function SaveToRepository(ByVal strRepositoryPath As String, Optional ByVal fileName As String = "Job", Optional ByVal fileSuffix As String = "XML", Optional ByVal fileExtensionWithDot As String = ".xml") As String
        Dim strXMLRepositoryPath As String
        If mvarOutputXML = "JSON" Then
            fileSuffix = "JSON"
            fileExtensionWithDot = ".json"
            strXMLRepositoryPath = CreateRepositoryFilePath(strRepositoryPath, fileName, fileSuffix, fileExtensionWithDot)
            Call Save(strXMLRepositoryPath)
        ElseIf mvarOutputXML = "JSONNS" Then
            fileSuffix = "JSONNS"
            fileExtensionWithDot = ".json"
            strXMLRepositoryPath = CreateRepositoryFilePath(strRepositoryPath, fileName, fileSuffix, fileExtensionWithDot)
            Call Save(strXMLRepositoryPath)
        Else
            strXMLRepositoryPath = CreateRepositoryFilePath(strRepositoryPath, fileName, fileSuffix, fileExtensionWithDot)
            Save2Repository(strXMLRepositoryPath, Me.GetXmlDOM, "xJob002VBn40a.SaveToRepository")
        End If
        Return strXMLRepositoryPath

    End Function
    ''' <summary>
    ''' Sends the full output document from GetXmlDOM; the login and password default to empty
    ''' strings.
    ''' </summary>
    Public Function Send(ByVal strUrl As String, Optional ByVal strLogin As String = "", Optional ByVal strPassword As String = "") As String
        Return SendXMLToURL("xJob002VBn40a.xJobJob.Send()", Me.GetXmlDOM, strUrl, strLogin, strPassword)
    End Function
    Public Property aID() As Object
        Get
            InitElement()
            aID = mvarXMLElement.getAttribute("ID")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            ' With Option Strict Off, the Object value is converted to a string at run time when
            ' passed to SetAttribute.
            mvarXMLElement.setAttribute("ID", Value)
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@ID", Value))
        End Set
    End Property

    Public Property aClass() As Object
        Get
            InitElement()
            aClass = mvarXMLElement.getAttribute("Class")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("Class", Value)
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@Class", Value))
        End Set
    End Property

    Public Property aAlias() As Object
        Get
            InitElement()
            aAlias = mvarXMLElement.getAttribute("Alias")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("Alias", Value)
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@Alias", Value))
        End Set
    End Property

    Public Property aKey() As Object
        Get
            InitElement()
            aKey = mvarXMLElement.getAttribute("Key")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("Key", Value)
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@Key", Value))
        End Set
    End Property

    ''' <summary>
    ''' Accepts "Title", "Lower", "Upper" or "Mixed". Any other value, such as "Sideways", raises
    ''' error vbObjectError + 4 only when SimpleTypeValidations has been set to True. Otherwise the
    ''' value is still written to the attribute and the list.
    ''' </summary>
    Public Property aKeyCase() As Object
        Get
            InitElement()
            aKeyCase = mvarXMLElement.getAttribute("KeyCase")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            Select Case Value
                Case "Title"
                Case "Lower"
                Case "Upper"
                Case "Mixed"

                Case Else
                    If mvarSTValidations = True Then
                        Err.Raise(vbObjectError + 4, ".xJobJob.aKeyCase", "Invalid enumeration value '" + Value + "'" + " for element " + mvarXMLElement.localName)
                    End If
            End Select

            mvarXMLElement.setAttribute("KeyCase", Value)
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@KeyCase", Value))
        End Set
    End Property

    Public Property aType() As Object
        Get
            InitElement()
            aType = mvarXMLElement.getAttribute("Type")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("Type", Value)
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@Type", Value))
        End Set
    End Property

    Public Property aSubtype() As Object
        Get
            InitElement()
            aSubtype = mvarXMLElement.getAttribute("Subtype")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("Subtype", Value)
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@Subtype", Value))
        End Set
    End Property

    Public Property ahref() As Object
        Get
            InitElement()
            ahref = mvarXMLElement.getAttribute("href")
        End Get
        Set(ByVal Value As Object)
            InitElement()
            mvarXMLElement.setAttribute("href", Value)
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@href", Value))
        End Set
    End Property

    ''' <summary>
    ''' The element receives Value exactly as passed. The empty-value default and the
    ''' backslash-to-slash conversion that follow change only the entry appended to the list.
    ''' </summary>
    Public Property aSchemaInstance() As String
        Get
            InitElement()
            aSchemaInstance = mvarXMLElement.getAttribute("xmlns:xsi")
        End Get
        Set(ByVal Value As String)
            InitElement()
            mvarXMLElement.setAttribute("xmlns:xsi", Value)
            If Value Is Nothing Or Value = "" Then
                Value = "http://www.w3.org/2001/XMLSchema-instance"
            End If
            If Value.Contains("\") Then
                Value = Value.Replace("\", "/")
            End If
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@xmlns:xsi", Value))
        End Set
    End Property

    ''' <summary>
    ''' Reads xsi:schemaLocation by namespace. When the trimmed value contains a space, it returns
    ''' the text from the last space onward, leading space included: "ns a.xsd" gives " a.xsd".
    ''' Otherwise it falls back to a lookup by the qualified name "xsi:schemaLocation".
    ''' </summary>
    Public Property aSchemaLocation() As String
        Get
            InitElement()
            Dim xsiSchemaLocation As String
            xsiSchemaLocation = mvarXMLElement.getAttribute("schemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
            If xsiSchemaLocation.Length > 0 And xsiSchemaLocation.Trim.Contains(" ") Then
                Dim strReturnschemaLocation As String
                strReturnschemaLocation = xsiSchemaLocation.Trim.Substring(xsiSchemaLocation.Trim.LastIndexOf(" "))
                aSchemaLocation = strReturnschemaLocation
            Else
                aSchemaLocation = mvarXMLElement.getAttribute("xsi:schemaLocation")
            End If
        End Get
        Set(ByVal Value As String)
            'NOTE: The XML Schema specifies that you can validate XML with no namespace
            'or multiple namespaces - you can provide hints on where to find multiple
            'schemas - the entries can be in pairs - namespace schemaLocation
            'so where should we allow multiple entries or single entries?  I dont think
            'of schemaLocation as a class property, but more of a document property
            'its not a prerequisite to use the xsi namespace to provide a way to
            'to reference the schema used to validate the contents from the class

            '    example:  xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance"
            '            <object xsi:schemaLocation                    ="namespace schema-file-location"/>
            '            <object xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance"
            '                    xsi:schemaLocation                    ="namespace schema-file-location"/>

            'Example using SolraTra path:
            '      <x:object xmlns:xsi ="http://www.w3.org/2001/XMLSchema-instance"
            '                xmlns:x   ="http://www.solratra.org/Schema/Legal/Forms/Agree/001/"
            '                xsi:schemaLocation="http://www.solratra.org/Schema/Legal/Forms/Agree/001/ agree.xsd"/>

            'How about the sublcasses - you might not be interested in that level
            'of object - this object could optimally represent a subclass or "document dictionary" of root elements, each having a class instance?
            '  the subclasses are "objects" too -
            'not the parent "object"
            InitElement()

            Dim xsiSchemaLocation As String
            'If we are not removing the schemaLocation attrib
            'then append it to any existing prefix
            If Not Value Is Nothing And Value <> "" Then
                'Good Lord! This cute code line is too cute.  Just trying to provide
                'a shortcut to set the correct ns here

                'Even when you append schemas, if there are duplicates, the validator
                'only recognizes the first one anyway!
                Value = Value.Trim.Replace(" ", "%20")
                mvarXMLElement.setAttribute("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")
                mvarXMLElement.setAttribute("schemaLocation", "http://www.w3.org/2001/XMLSchema-instance", mvarNamespace & " " & Value)
            Else
                xsiSchemaLocation = mvarXMLElement.getAttribute("schemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
                If xsiSchemaLocation.Length > 0 Then
                    mvarXMLElement.removeAttribute("xmlns:xsi")
                    mvarXMLElement.removeAttribute("schemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
                End If
            End If
            ' The list entry gets the encoded value with backslashes turned into slashes, while
            ' the attribute was written before that conversion.
            If Value IsNot Nothing AndAlso Value.Contains("\") Then
                Value = Value.Replace("\", "/")
            End If
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@xsi:schemaLocation", Value))

        End Set
    End Property

    ''' <summary>
    ''' The getter reads the element's xmlns:Job attribute, but the setter writes only a list entry,
    ''' defaulting to mvarNamespace when Value is empty.
    ''' </summary>
    Public Property aXMLNamespace() As String
        Get
            InitElement()
            aXMLNamespace = mvarXMLElement.GetAttribute("xmlns:Job")
        End Get
        Set(ByVal Value As String)
            InitElement()
            If Value Is Nothing Or Value = "" Then
                Value = mvarNamespace
            End If
            If Value.Contains("\") Then
                Value = Value.Replace("\", "/")
            End If
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("@xmlns:Job", Value))
        End Set
    End Property

    ''' <summary>
    ''' The getter creates the child on first read, so merely reading eNumber makes a Job:Number
    ''' element appear in the next generated output. Each read also appends a pair that holds the
    ''' child class's shared list.
    ''' </summary>
    Public Property eNumber() As xJobNumber
        Get
            InitElement()
            If mvareNumber Is Nothing Then
                mvareNumber = New xJobNumber
            End If
            eNumber = mvareNumber
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("Job:Number", xJobNumber.mLstxJobNumber))
        End Get
        Set(ByVal Value As xJobNumber)
            ' Assigning Nothing removes the element from the next GenerateXML output; the assigned
            ' object is used directly rather than copied.
            InitElement()

            mvareNumber = Value
        End Set

    End Property

    Public Property eDictatorName() As xJobDictatorName
        Get
            InitElement()
            If mvareDictatorName Is Nothing Then
                mvareDictatorName = New xJobDictatorName
            End If
            eDictatorName = mvareDictatorName
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("Job:DictatorName", xJobDictatorName.mLstxJobDictatorName))
        End Get
        Set(ByVal Value As xJobDictatorName)
            InitElement()

            mvareDictatorName = Value
        End Set

    End Property

    Public Property eDictatorID() As xJobDictatorID
        Get
            InitElement()
            If mvareDictatorID Is Nothing Then
                mvareDictatorID = New xJobDictatorID
            End If
            eDictatorID = mvareDictatorID
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("Job:DictatorID", xJobDictatorID.mLstxJobDictatorID))
        End Get
        Set(ByVal Value As xJobDictatorID)
            InitElement()

            mvareDictatorID = Value
        End Set

    End Property

    Public Property eMedicalRecordNumber() As xJobMedicalRecordNumber
        Get
            InitElement()
            If mvareMedicalRecordNumber Is Nothing Then
                mvareMedicalRecordNumber = New xJobMedicalRecordNumber
            End If
            eMedicalRecordNumber = mvareMedicalRecordNumber
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("Job:MedicalRecordNumber", xJobMedicalRecordNumber.mLstxJobMedicalRecordNumber))
        End Get
        Set(ByVal Value As xJobMedicalRecordNumber)
            InitElement()

            mvareMedicalRecordNumber = Value
        End Set

    End Property

    Public Property eServiceDate() As xJobServiceDate
        Get
            InitElement()
            If mvareServiceDate Is Nothing Then
                mvareServiceDate = New xJobServiceDate
            End If
            eServiceDate = mvareServiceDate
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("Job:ServiceDate", xJobServiceDate.mLstxJobServiceDate))
        End Get
        Set(ByVal Value As xJobServiceDate)
            InitElement()

            mvareServiceDate = Value
        End Set

    End Property

    Public Property ePriority() As xJobPriority
        Get
            InitElement()
            If mvarePriority Is Nothing Then
                mvarePriority = New xJobPriority
            End If
            ePriority = mvarePriority
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("Job:Priority", xJobPriority.mLstxJobPriority))
        End Get
        Set(ByVal Value As xJobPriority)
            InitElement()

            mvarePriority = Value
        End Set

    End Property

    ''' <summary>
    ''' Follows the same pattern as eNumber: reading creates the child and appends a list entry, and
    ''' assigning Nothing drops the AudioFiles element from the output.
    ''' </summary>
    Public Property eAudioFiles() As xJobAudioFiles
        Get
            InitElement()
            If mvareAudioFiles Is Nothing Then
                mvareAudioFiles = New xJobAudioFiles
            End If
            eAudioFiles = mvareAudioFiles
            mLstxJobJob.Add(New System.Collections.Generic.KeyValuePair(Of String, Object)("Job:AudioFiles", xJobAudioFiles.mLstxJobAudioFiles))
        End Get
        Set(ByVal Value As xJobAudioFiles)
            InitElement()

            mvareAudioFiles = Value
        End Set

    End Property

    ''' <summary>
    ''' The getter covers only the three complex/simple names; a stored format such as "Hybrid XML"
    ''' or "JSON" returns the enum's default value.
    ''' </summary>
    Public Property OutputXML() As xmlOutputFormat
        Get
            'We will always store the output as xml (Complex/simple xml)
            'complex xml could be any of the three - global/local/hybrid
            Select Case mvarOutputXML
                Case "Complex XML Global"
                    OutputXML = xmlOutputFormat.ComplexXMLGlobal
                Case "Complex XML Local"
                    OutputXML = xmlOutputFormat.ComplexXMLLocal
                Case "Simple XML"
                    OutputXML = xmlOutputFormat.SimpleXML
            End Select

        End Get
        Set(ByVal Value As xmlOutputFormat)
            Select Case Value
                Case xmlOutputFormat.ComplexXMLGlobal
                    mvarOutputXML = "Complex XML Global"
                Case xmlOutputFormat.ComplexXMLLocal
                    mvarOutputXML = "Complex XML Local"
                Case xmlOutputFormat.SimpleXML
                    mvarOutputXML = "Simple XML"
            End Select

        End Set
    End Property
    ''' <summary>
    ''' Sets the flag that aKeyCase checks before raising on an unknown value; it has no getter.
    ''' </summary>
    Public WriteOnly Property SimpleTypeValidations() As Boolean
        Set(value As Boolean)
            mvarSTValidations = value
        End Set
    End Property

End Class
