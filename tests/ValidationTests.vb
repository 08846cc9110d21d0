''' <summary>
''' Jobs 6 and 7: validating the job against its schema, and a saved file quickly by DOM or SAX.
''' </summary>
Public Class ValidationTests
    <Fact>
    Public Sub ValidateAcceptsAFullJob()
        Dim objJob As xJobJob = NewFullJob()
        ' Validate is used in three forms: one returns an exception whose Message is "Success",
        ' one returns a Boolean and leaves the ByRef exception Nothing on success, and one throws.
        Assert.Equal("Success", objJob.Validate(JobSchema).Message)
        Dim objException As XmlSchemaException = Nothing
        Assert.True(objJob.Validate(JobSchema, objException))
        Assert.Null(objException)
    End Sub

    <Fact>
    Public Sub ValidateReportsAValueOutsideTheSchema()
        Dim objJob As xJobJob = NewFullJob()
        ' Priority 5 lies outside what the schema allows. Every form quotes the offending value,
        ' and the throwing form also names xJobJob.Validate() in its message.
        objJob.ePriority.vEnumeration = "5"
        Assert.Contains("'5'", objJob.Validate(JobSchema).Message)
        Dim objException As XmlSchemaException = Nothing
        Assert.False(objJob.Validate(JobSchema, objException))
        Assert.Contains("'5'", objException.Message)
        Dim objThrown As XmlSchemaException = Assert.Throws(Of XmlSchemaException)(Function() objJob.Validate(JobSchema, True))
        Assert.Contains("xJobJob.Validate()", objThrown.Message)
    End Sub

    <Fact>
    Public Sub ValidateRejectsAJobOutsideTheSchemaNamespace()
        Dim objJob As xJobJob = NewFullJob()
        ' In the SimpleXML shape the job does not validate. A schema path that does not exist also
        ' fails instead of reporting Success.
        objJob.OutputXML = xmlOutputFormat.SimpleXML
        Assert.NotEqual("Success", objJob.Validate(JobSchema).Message)
        Assert.NotEqual("Success", NewFullJob().Validate(Path.Combine(SchemaFolder, "Missing.xsd")).Message)
    End Sub

    <Fact>
    Public Sub ValidateQuickChecksASavedFileByDOMAndBySAX()
        Dim strValid As String = Path.GetTempFileName()
        Dim strInvalid As String = Path.GetTempFileName()
        NewFullJob().Save(strValid)
        Dim objInvalidJob As xJobJob = NewFullJob()
        ' A size of 0 fails the schema's check, and the resulting message quotes '0'.
        objInvalidJob.eAudioFiles.eAudioFileCol(1).eSize.vPositiveInteger = 0
        objInvalidJob.Save(strInvalid)
        Dim strUnqualified As String = Path.GetTempFileName()
        ' These elements have no namespace prefix or declaration; the test expects the file to be
        ' rejected by both methods.
        File.WriteAllText(strUnqualified, "<Job ID=""J9""><Number>55</Number><DictatorName>Dr. S</DictatorName><Priority>1</Priority><AudioFiles><AudioFile><File>y.wav</File></AudioFile></AudioFiles></Job>")
        Dim objJob As New xJobJob
        Dim objException As XmlSchemaException = Nothing

        For Each enumMethod As ValidateQuickMethod In {ValidateQuickMethod.DOM, ValidateQuickMethod.SAX}
            ' DOM and SAX are held to the same outcomes. On a pass the ByRef exception carries
            ' "Success", so it is never Nothing after a valid file.
            Assert.True(objJob.ValidateQuick(strValid, JobSchema, enumMethod, objException))
            Assert.Equal("Success", objException.Message)
            Assert.False(objJob.ValidateQuick(strInvalid, JobSchema, enumMethod, objException))
            Assert.Contains("'0'", objException.Message)
            Assert.False(objJob.ValidateQuick(strUnqualified, JobSchema, enumMethod, objException))
            Assert.False(objJob.ValidateQuick(strValid, Path.Combine(SchemaFolder, "Missing.xsd"), enumMethod, objException))
        Next
        ' The line number of the error on the invalid file is checked only through the SAX path.
        objJob.ValidateQuick(strInvalid, JobSchema, ValidateQuickMethod.SAX, objException)
        Assert.True(objException.LineNumber > 0)
        ' A method value outside the enumeration returns False, with "Unknown validation method"
        ' in the exception message.
        Assert.False(objJob.ValidateQuick(strValid, JobSchema, CType(9, ValidateQuickMethod), objException))
        Assert.Contains("Unknown validation method", objException.Message)
    End Sub
End Class
