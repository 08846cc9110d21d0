''' <summary>
''' Jobs 10 to 13: storing, reading back, updating and deleting a job in the database.
''' </summary>
Public Class DatabaseTests
    <Fact>
    Public Sub InsertThenRetrieveGivesBackTheSameJob()
        ' Each test gets its own database file, so the filing IDs it inserts cannot collide with
        ' those of other tests.
        Dim objConn As System.Data.OleDb.OleDbConnection = NewDatabase()
        Dim objJob As xJobJob = NewFullJob()
        ' The validation switch is shared by every job, so it is turned off again in the Finally.
        objJob.SimpleTypeValidations = True
        Try
            Assert.True(objJob.InsertInDatabase("Job 1", objConn))
            Dim objBack As New xJobJob
            Assert.True(objBack.RetriveFromDatabase("Job 1", objConn))
            ' Comparing the whole XML shows that every element, every attribute and their order
            ' survive the round trip; NewFullJob sets attributes in the order a read sets them, so
            ' the strings can match exactly.
            Assert.Equal(objJob.GetXmlDOM.OuterXml, objBack.GetXmlDOM.OuterXml)
        Finally
            objJob.SimpleTypeValidations = False
            objConn.Close()
        End Try
    End Sub

    <Fact>
    Public Sub InsertRejectsATakenOrMalformedFilingID()
        Dim objConn As System.Data.OleDb.OleDbConnection = NewDatabase()
        Dim objJob As xJobJob = NewFullJob()
        ' The first insert takes Job1, so the next call fails because the ID is taken, not because
        ' of its form.
        objJob.InsertInDatabase("Job1", objConn)
        Assert.Contains("already exists", Assert.ThrowsAny(Of Exception)(Function() objJob.InsertInDatabase("Job1", objConn)).Message)
        ' The checks below are empty, then 101 characters (one past the limit of 100), then a
        ' slash; a space passes, as "Job 1" shows in the other test.
        Assert.StartsWith("FilingID is empty", Assert.ThrowsAny(Of Exception)(Function() objJob.InsertInDatabase("", objConn)).Message)
        Assert.StartsWith("FilingID is > 100", Assert.ThrowsAny(Of Exception)(Function() objJob.InsertInDatabase(New String("a"c, 101), objConn)).Message)
        Assert.Equal("Please provide a Alphanumaric string (<=100 characters)", Assert.ThrowsAny(Of Exception)(Function() objJob.InsertInDatabase("bad/id", objConn)).Message)
        objConn.Close()
    End Sub

    <Fact>
    Public Sub UpdateReplacesValuesAndAttributes()
        Dim objConn As System.Data.OleDb.OleDbConnection = NewDatabase()
        Dim objJob As xJobJob = NewFullJob()
        objJob.InsertInDatabase("Job1", objConn)
        objJob.eDictatorName.vString = "Dr. Grace Hopper"
        objJob.eAudioFiles.eAudioFileCol(1).aClass = "Secondary"
        ' The created stamp is overwritten by hand so that the check below can tell whether the
        ' update touches it.
        Call New System.Data.OleDb.OleDbCommand("Update [Job] set Created='2026-12-01',CreatedBy='author' where [Job]='Job1'", objConn).ExecuteNonQuery()
        Assert.True(objJob.UpdateDatabase("Job1", objConn, "tester"))
        ' The update keeps the stamp of who created the job.
        Assert.Equal(1, New System.Data.OleDb.OleDbCommand("Update [Job] set Created=Created where [Job]='Job1' and Created='2026-12-01' and CreatedBy='author'", objConn).ExecuteNonQuery())

        Dim objBack As New xJobJob
        Assert.True(objBack.RetriveFromDatabase("Job1", objConn))
        Assert.Equal("Dr. Grace Hopper", objBack.eDictatorName.vString)
        Assert.Equal("Secondary", objBack.eAudioFiles.eAudioFileCol(1).aClass)
        Assert.Equal(objJob.GetXmlDOM.OuterXml, objBack.GetXmlDOM.OuterXml)

        ' An unknown ID gives False by default and throws only when the fourth argument is True.
        Assert.False(objJob.UpdateDatabase("Unknown", objConn, "tester"))
        Assert.Contains("'Unknown' not exists", Assert.ThrowsAny(Of Exception)(Function() objJob.UpdateDatabase("Unknown", objConn, "tester", True)).Message)
        objConn.Close()
    End Sub

    <Fact>
    Public Sub InsertAndUpdateReportAnAudioFileTheDatabaseRefuses()
        Dim objConn As System.Data.OleDb.OleDbConnection = NewDatabase()
        Dim objJob As xJobJob = NewFullJob()
        objJob.InsertInDatabase("Job1", objConn)
        ' The trigger makes the database refuse a single file name, so a failure partway through
        ' the audio files can be tested.
        Call New System.Data.OleDb.OleDbCommand("Create Trigger RefuseFile Before Insert On [AudioFile] When NEW.c_File = 'bad.wav' Begin Select Raise(Abort, 'audio file refused'); End", objConn).ExecuteNonQuery()
        objJob.eAudioFiles.eAudioFileCol(2).eFile.vString = "bad.wav"
        ' Update reports the refusal as False, and the stored second file is still note2.wav.
        Assert.False(objJob.UpdateDatabase("Job1", objConn, "tester"))
        Dim objBack As New xJobJob
        Assert.True(objBack.RetriveFromDatabase("Job1", objConn))
        Assert.Equal("note2.wav", objBack.eAudioFiles.eAudioFileCol(2).eFile.vString)
        ' Insert does not return False on the same refusal: it throws, and the database's message
        ' is part of the exception's text.
        Assert.Contains("audio file refused", Assert.ThrowsAny(Of Exception)(Function() objJob.InsertInDatabase("Job2", objConn)).Message)
        objConn.Close()
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheJob()
        Dim objConn As System.Data.OleDb.OleDbConnection = NewDatabase()
        NewFullJob().InsertInDatabase("Job1", objConn)
        ' A table that refuses the delete leaves the whole job in place.
        Call New System.Data.OleDb.OleDbCommand("Create Trigger KeepFile Before Delete On [AudioFile] Begin Select Raise(Abort, 'locked'); End", objConn).ExecuteNonQuery()
        ' Delete reports the refusal as False rather than throwing.
        Assert.False(New xJobJob().DeleteFromDatabase("Job1", objConn))
        Assert.True(New xJobJob().RetriveFromDatabase("Job1", objConn))
        Call New System.Data.OleDb.OleDbCommand("Drop Trigger KeepFile", objConn).ExecuteNonQuery()
        ' Job10 is stored before Job1 is deleted, so a match on the Job1 prefix would show up
        ' below.
        NewFullJob().InsertInDatabase("Job10", objConn)
        Assert.True(New xJobJob().DeleteFromDatabase("Job1", objConn))
        ' A filing whose ID starts with the deleted one keeps its attributes.
        Dim objOther As New xJobJob
        Assert.True(objOther.RetriveFromDatabase("Job10", objConn))
        ' The comparison is against a fresh NewFullJob, so any attribute or file lost along with
        ' Job1 would differ.
        Assert.Equal(NewFullJob().GetXmlDOM.OuterXml, objOther.GetXmlDOM.OuterXml)
        Assert.False(New xJobJob().RetriveFromDatabase("Job1", objConn))
        ' With the third argument True, the missing entry throws, and the message names the ID.
        Assert.Contains("No entry found for 'Job1'", Assert.ThrowsAny(Of Exception)(Function() New xJobJob().RetriveFromDatabase("Job1", objConn, True)).Message)
        objConn.Close()
    End Sub
End Class
