''' <summary>
''' What the tests share: a job with every part, the shipped schema and a new database made from Job.sql.
''' </summary>
Module JobFixtures
    ''' <summary>
    ''' The Schema folder is looked up beside the test binaries, so Job.xsd and Job.sql must be
    ''' there after the build.
    ''' </summary>
    Public ReadOnly SchemaFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema")
    Public ReadOnly JobSchema As String = Path.Combine(SchemaFolder, "Job.xsd")

    Public Function NewNSM() As XmlNamespaceManager
        ' The manager is taken from a job, so the tests' XPath prefixes are the ones the classes
        ' use.
        Return New xJobJob().GetNSM
    End Function

    ''' <summary>
    ''' Every part, some attributes (set in the order a database read sets them) and two audio files.
    ''' </summary>
    Public Function NewFullJob() As xJobJob
        Dim objJob As New xJobJob
        objJob.aClass = "Dictation"
        objJob.eNumber.vPositiveInteger = 12345
        objJob.eDictatorName.vString = "Dr. Ada Lovelace"
        objJob.eDictatorID.vString = "D-42"
        ' Within MedicalRecordNumber the attributes come before the value and Last comes before
        ' First, the order a database read uses, so this job's XML and a read-back compare equal
        ' as strings.
        objJob.eMedicalRecordNumber.aKeyCase = "Upper"
        objJob.eMedicalRecordNumber.aLast = "Doe"
        objJob.eMedicalRecordNumber.aFirst = "John"
        objJob.eMedicalRecordNumber.aPatientID = "P-77"
        objJob.eMedicalRecordNumber.vString = "MRN-0001"
        objJob.eServiceDate.vDateTime = "2026-12-01T10:30:00"
        objJob.ePriority.vEnumeration = "1"
        ' Files 1 and 2 get sizes 2048 and 4096 and durations 60 and 120, each unit set before its
        ' number; both get the same date and time.
        For iFile As Integer = 1 To 2
            Dim objFile As New xAudioFilesAudioFile
            objFile.aID = "AF" & iFile
            objFile.aClass = "Primary"
            objFile.aType = "wav"
            objFile.eDocumentID.vString = "DOC-" & iFile
            objFile.eID.vString = "ID-" & iFile
            objFile.ePath.vString = "/audio/" & iFile
            objFile.eDictationDate.vDate = "2026-12-01"
            objFile.eDictationTime.vTime = "10:15:00"
            objFile.eSize.aUnit = "KB"
            objFile.eSize.vPositiveInteger = 2048 * iFile
            objFile.eDuration.aUnit = "s"
            objFile.eDuration.vPositiveInteger = 60 * iFile
            objFile.eFile.vString = "note" & iFile & ".wav"
            objJob.eAudioFiles.eAudioFileCol.AddObject(objFile)
        Next
        Return objJob
    End Function

    Public Function NewDatabase() As System.Data.OleDb.OleDbConnection
        ' A random name in the temp folder gives each call an empty database of its own.
        Dim strDatabase As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".db")
        Dim objConn As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strDatabase)
        objConn.Open()
        ' Job.sql runs as in the example program: the pieces between semicolons run one by one,
        ' and blank pieces are skipped.
        For Each strStatement As String In File.ReadAllText(Path.Combine(SchemaFolder, "Job.sql")).Split(";"c)
            If strStatement.Trim.Length > 0 Then Call New System.Data.OleDb.OleDbCommand(strStatement, objConn).ExecuteNonQuery()
        Next
        ' The connection is returned open, and the tests close it themselves.
        Return objConn
    End Function
End Module
