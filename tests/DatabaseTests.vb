''' <summary>
''' Jobs 10 to 13: storing, reading back, updating and deleting a job in the database.
''' </summary>
Public Class DatabaseTests
    <Fact>
    Public Sub InsertThenRetrieveGivesBackTheSameJob()
        Dim objConn As System.Data.OleDb.OleDbConnection = NewDatabase()
        Dim objJob As xJobJob = NewFullJob()
        objJob.SimpleTypeValidations = True
        Try
            Assert.True(objJob.InsertInDatabase("Job 1", objConn))
            Dim objBack As New xJobJob
            Assert.True(objBack.RetriveFromDatabase("Job 1", objConn))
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
        objJob.InsertInDatabase("Job1", objConn)
        Assert.Contains("already exists", Assert.ThrowsAny(Of Exception)(Function() objJob.InsertInDatabase("Job1", objConn)).Message)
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
        Assert.True(objJob.UpdateDatabase("Job1", objConn, "tester"))

        Dim objBack As New xJobJob
        Assert.True(objBack.RetriveFromDatabase("Job1", objConn))
        Assert.Equal("Dr. Grace Hopper", objBack.eDictatorName.vString)
        Assert.Equal("Secondary", objBack.eAudioFiles.eAudioFileCol(1).aClass)
        Assert.Equal(objJob.GetXmlDOM.OuterXml, objBack.GetXmlDOM.OuterXml)

        Assert.False(objJob.UpdateDatabase("Unknown", objConn, "tester"))
        Assert.Contains("'Unknown' not exists", Assert.ThrowsAny(Of Exception)(Function() objJob.UpdateDatabase("Unknown", objConn, "tester", True)).Message)
        objConn.Close()
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheJob()
        Dim objConn As System.Data.OleDb.OleDbConnection = NewDatabase()
        NewFullJob().InsertInDatabase("Job1", objConn)
        Assert.True(New xJobJob().DeleteFromDatabase("Job1", objConn))
        Assert.False(New xJobJob().RetriveFromDatabase("Job1", objConn))
        Assert.Contains("No entry found for 'Job1'", Assert.ThrowsAny(Of Exception)(Function() New xJobJob().RetriveFromDatabase("Job1", objConn, True)).Message)
        objConn.Close()
    End Sub
End Class
