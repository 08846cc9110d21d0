''' <summary>
''' Builds a job, prints its XML and its validation, stores it in the database named on the command
''' line and prints the job read back from there.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        ' The first argument names the database file; without one, jobs.db is used, relative to
        ' the working directory.
        Dim strDatabase As String = If(args.Length > 0, args(0), "jobs.db")
        ' Job.xsd and Job.sql are both read from a Schema folder beside the executable.
        Dim strSchemaFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema")

        Dim objJob As New xJobJob
        objJob.eNumber.vPositiveInteger = 1001
        objJob.eDictatorName.vString = "Dr. Ada Lovelace"
        objJob.eDictatorID.vString = "D-42"
        objJob.eMedicalRecordNumber.vString = "MRN-0001"
        objJob.eMedicalRecordNumber.aFirst = "John"
        objJob.eMedicalRecordNumber.aLast = "Doe"
        objJob.eServiceDate.vDateTime = "2026-12-01T10:30:00"
        objJob.ePriority.vEnumeration = "1"
        ' File 1 gets DOC-1, time 10:11:00 and size 2048; file 2 gets DOC-2, time 10:12:00 and
        ' size 2048 * 2 = 4096, both in KB.
        For iFile As Integer = 1 To 2
            Dim objFile As New xAudioFilesAudioFile
            objFile.eDocumentID.vString = "DOC-" & iFile
            objFile.eDictationDate.vDate = "2026-12-01"
            objFile.eDictationTime.vTime = "10:1" & iFile & ":00"
            objFile.eSize.vPositiveInteger = 2048 * iFile
            objFile.eSize.aUnit = "KB"
            objFile.eFile.vString = "note" & iFile & ".wav"
            objJob.eAudioFiles.eAudioFileCol.AddObject(objFile)
        Next
        Console.WriteLine(objJob.GetXmlDOM.OuterXml)
        Console.WriteLine("Validation: " & objJob.Validate(Path.Combine(strSchemaFolder, "Job.xsd")).Message)

        ' A new file lets Job.sql create its tables anew, and a second run cannot fail on a filing
        ' ID that already exists.
        If File.Exists(strDatabase) Then File.Delete(strDatabase)
        Dim objConn As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strDatabase)
        objConn.Open()
        ' Statements are split at every semicolon, so none may hold one inside it; blank pieces,
        ' such as one after a final semicolon, are skipped.
        For Each strStatement As String In File.ReadAllText(Path.Combine(strSchemaFolder, "Job.sql")).Split(";"c)
            If strStatement.Trim.Length > 0 Then Call New System.Data.OleDb.OleDbCommand(strStatement, objConn).ExecuteNonQuery()
        Next
        objJob.InsertInDatabase("Job 1001", objConn)
        Dim objBack As New xJobJob
        ' True makes a missing filing throw instead of returning False.
        objBack.RetriveFromDatabase("Job 1001", objConn, True)
        Console.WriteLine("Read back: " & objBack.GetXmlDOM.OuterXml)
        objConn.Close()
    End Sub
End Module
