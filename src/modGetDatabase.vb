' Reads one job and its audio-file records from an OLE DB database into a caller-supplied xJobJob
' object graph, and deletes a filing's rows across the same tables. RetriveDataInMSAcessNewDesign
' first checks that the FilingID has a Job row. It then copies that row's columns onto the job
' object and calls fJob_AudioFiles, which walks two link tables and adds one xAudioFilesAudioFile
' per AudioFile row. Each element gets its shared attributes from Attribute_Global through
' SetGlogalAttributes, keyed by a g_..._ID column of its row. All queries use positional ?
' parameters, and class-level fields carry the current IDs and datasets between these methods, so
' every load overwrites them.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Friend Class modGetDatabase


    Private strLargerFilingIDErrorMessage As String = "FilingID is > 100 Characters. Please provide a Alphanumaric string (<=100 characters)"
    Private strEmptyFilingIDErrorMessage As String = "FilingID is empty. Please provide a Alphanumaric string (<=100 characters)"
    ''' <summary>
    ''' CheckIDValue throws this text when the value does not fit its pattern.
    ''' </summary>
    Private strWrongFilingIDErrorMessage As String = "Please provide a Alphanumaric string (<=100 characters)"

    ''' <summary>
    ''' Only fJob_AudioFiles writes here. Errors elsewhere are either thrown to the caller (load
    ''' validation, delete) or dropped (SetGlogalAttributes, GetDatabaseString), so an empty value
    ''' does not by itself mean the whole load worked.
    ''' </summary>
    Public strErrorMessage As String = ""
    ''' <summary>
    ''' CheckFilingIDValue.
    ''' <param name="mvarFilingID">mvarFilingID.</param>
    ''' <returns></returns>
    ''' </summary>
    Private Function CheckIDValue(ByVal mvarFilingID As String) As Boolean

        ' The pattern needs at least one character and allows only ASCII letters, digits,
        ' underscore, space and dot across the whole string, so "" or "A-1" fails while "Job 1.a"
        ' passes.
        Dim objRegExp As Regex = New Regex("^[a-zA-Z0-9_ .]+$")
        Dim objMatch As Match = objRegExp.Match(mvarFilingID)
        ' The function never returns False: a mismatch throws with the generic message, so a
        ' normal return is the success signal.
        If objMatch.Success = False Then
            Throw New Exception(Me.strWrongFilingIDErrorMessage)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Remove Special charater from the string.
    ''' <param name="str">str.</param>
    ''' <returns></returns>
    ''' </summary>
    Private Function GetDatabaseString(ByVal str As String) As String
        Try
            ' Trim runs first, so leading and trailing spaces are dropped even when no quote is
            ' found and the early return is taken.
            str = Trim(str)
            If InStr(1, str, "'") = 0 Then
                Return str
            End If
            ' Builds the result one character at a time, doubling each single quote so the text
            ' can sit inside a quoted SQL literal. For example, "it's" becomes "it''s" and "''"
            ' becomes "''''". Mid is 1-based, so i starts at 1 and the loop ends once i passes the
            ' length.
            Dim strLen As Integer = Len(str)
            Dim strOutput As String = ""
            Dim i As Integer = 1
            Do
                Dim c As Char = Mid(str, i, 1)
                i += 1
                strOutput = strOutput & c
                If i <= strLen + 1 And c = "'" Then
                    strOutput = strOutput & c
                End If
            Loop Until i > strLen
            str = strOutput
            Return strOutput
        Catch e As Exception
            ' Any failure returns "" rather than the input, so a caller cannot tell an error from
            ' an empty text.
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' SetGlogalAttributes.
    ''' <param name="Obj">Obj.</param>
    ''' <param name="ObjConn">ObjConn.</param>
    ''' <param name="mvarParentID">mvarParentID.</param>
    ''' </summary>
    Public Sub SetGlogalAttributes(ByRef Obj As Object, ByVal ObjConn As OleDbConnection, _
                                   ByVal mvarParentID As String)
        ' Every error, such as a missing column or a member the target does not have, is caught
        ' and dropped below. Assignments made before the failure stay, and the caller is not told.
        Try
            Dim DSRetriveContent As DataSet = New DataSet()
            ' Only the first matching Attribute_Global row is used; when none match, the object is
            ' left as it was.
            Dim strRetriveContent As String = "Select * From Attribute_Global where GlobalAttId =?"
            Dim cmdRetriveContent As New OleDbCommand(strRetriveContent, ObjConn)
            ' A Nothing ID is sent as an empty string, so the single placeholder always gets a
            ' value.
            cmdRetriveContent.Parameters.AddWithValue("?", If(mvarParentID, ""))
            Dim adpRetriveContent As OleDbDataAdapter = New OleDbDataAdapter(cmdRetriveContent)
            adpRetriveContent.Fill(DSRetriveContent)
            If (DSRetriveContent.Tables(0).Rows.Count > 0) Then
                ' Each column is copied only when not DBNull, so a null column keeps whatever the
                ' target already holds. Obj is Object, so aID, aClass and the rest are resolved by
                ' late binding at run time.
                If Not IsDBNull(DSRetriveContent.Tables(0).Rows(0)("c_ID")) Then
                    Obj.aID = DSRetriveContent.Tables(0).Rows(0)("c_ID").ToString()
                End If
                If Not IsDBNull(DSRetriveContent.Tables(0).Rows(0)("c_Class")) Then
                    Obj.aClass = DSRetriveContent.Tables(0).Rows(0)("c_Class").ToString()
                End If
                If Not IsDBNull(DSRetriveContent.Tables(0).Rows(0)("c_Alias")) Then
                    Obj.aAlias = DSRetriveContent.Tables(0).Rows(0)("c_Alias").ToString()
                End If
                If Not IsDBNull(DSRetriveContent.Tables(0).Rows(0)("c_Key")) Then
                    Obj.aKey = DSRetriveContent.Tables(0).Rows(0)("c_Key").ToString()
                End If
                If Not IsDBNull(DSRetriveContent.Tables(0).Rows(0)("c_KeyCase")) Then
                    Obj.aKeyCase = DSRetriveContent.Tables(0).Rows(0)("c_KeyCase").ToString()
                End If
                If Not IsDBNull(DSRetriveContent.Tables(0).Rows(0)("c_Type")) Then
                    Obj.aType = DSRetriveContent.Tables(0).Rows(0)("c_Type").ToString()
                End If
                If Not IsDBNull(DSRetriveContent.Tables(0).Rows(0)("c_Subtype")) Then
                    Obj.aSubtype = DSRetriveContent.Tables(0).Rows(0)("c_Subtype").ToString()
                End If
                If Not IsDBNull(DSRetriveContent.Tables(0).Rows(0)("c_href")) Then
                    Obj.ahref = DSRetriveContent.Tables(0).Rows(0)("c_href").ToString()
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Get the value of the data row if not empty.
    ''' <param name="ObjColRow">ColRow.</param>
    ''' <param name="strcolumnname">strcolumnname.</param>
    ''' <returns></returns>
    ''' </summary>
    Private Function GetDataRowvalue(ByVal ObjColRow As DataRow, ByVal strcolumnname As String) As String
        ' Returns Nothing, never "", for a missing row, a DBNull cell or an empty text, which is
        ' why callers test Is Nothing before assigning. A column name the row's table lacks throws
        ' from the DataRow indexer.
        Dim tmpval As String = Nothing
        If Not ObjColRow Is Nothing Then
            If Not IsDBNull(ObjColRow(strcolumnname)) Then
                tmpval = ObjColRow(strcolumnname).ToString()
                If tmpval.Length = 0 Then
                    tmpval = Nothing
                End If
            End If
        End If
        Return tmpval
    End Function

    ''' <summary>
    ''' Get the value of the column in the first row of the dataset.
    ''' <param name="DSRetriveContent">DSRetriveContent.</param>
    ''' <param name="strcolumnname">strcolumnname.</param>
    ''' <returns></returns>
    ''' </summary>
    Private Function GetDatasetvalue(ByVal DSRetriveContent As DataSet, ByVal strcolumnname As String) As String
        ' Unlike GetDataRowvalue, this returns "" for no rows or for an empty or DBNull cell, and
        ' it reads only the first table's first row.
        Dim tmpval As String = ""
        If DSRetriveContent.Tables(0).Rows.Count > 0 Then
            If Not DSRetriveContent.Tables(0).Rows(0)(strcolumnname).ToString() = "" Then
                tmpval = DSRetriveContent.Tables(0).Rows(0)(strcolumnname).ToString()
            End If

        End If
        Return tmpval
    End Function

    ''' <summary>
    ''' Gives all the records of the table.
    ''' <param name="strQuery">strQuery.</param>
    ''' <param name="ObjConn">ObjConn.</param>
    ''' <param name="arrValues">Values of the query parameters.</param>
    ''' <returns></returns>
    ''' </summary>
    Private Function ExecuteQuery(ByVal strQuery As String, ByVal ObjConn As OleDbConnection, _
                                  ByVal ParamArray arrValues() As String) As DataSet
        Dim SqlAdapter As OleDbDataAdapter

        Dim DSRetriveContent As DataSet = New DataSet()
        Dim cmdRetriveContent As New OleDbCommand()
        cmdRetriveContent = New OleDbCommand(strQuery, ObjConn)
        ' OLE DB ignores placeholder names and binds by position, so values must be passed in the
        ' order their ? marks appear; a Nothing value is sent as "".
        For Each strValue As String In arrValues
            cmdRetriveContent.Parameters.AddWithValue("?", If(strValue, ""))
        Next
        SqlAdapter = New OleDbDataAdapter(cmdRetriveContent)
        ' Fill opens a closed connection and closes it again afterwards, but leaves an open one
        ' open; the result is in Tables(0).
        SqlAdapter.Fill(DSRetriveContent)
        Return DSRetriveContent
    End Function

    ''' <summary>
    ''' fJob_AudioFiles.
    ''' <param name="mvarFilingID">FilingID.</param>
    ''' <param name="JobID">JobID.</param>
    ''' <param name="varxJobJob">varJobJob.</param>
    ''' <param name="ObjConn">ObjConn.</param>
    ''' </summary>

    Dim DSJob As DataSet
    ''' <summary>
    ''' Inside fJob_AudioFiles the parameter of the same name hides this field. Only
    ''' RetriveDataInMSAcessNewDesign sets the field, and the audio-file queries use the value
    ''' passed in.
    ''' </summary>
    Dim JobID As String = ""
    Dim DSAudioFilesRow As DataRow
    Dim objJob_AudioFiles As xJobAudioFiles
    Dim DSJob_AudioFiles As DataSet
    Dim DSAudioFiles As DataSet
    Dim AudioFilesID As String = ""


    Dim strGAttAudioFilesID As String = ""
    Dim DSAudioFileRow As DataRow


    Dim DSAudioFiles_AudioFile As DataSet
    Dim DSAudioFile As DataSet
    Dim AudioFileID As String = ""

    Dim strGAttAudioFileID As String = ""
    Dim strGAttJobID As String = ""


    Private Sub fJob_AudioFiles(ByVal mvarFilingID As String, _
                                ByVal JobID As String, _
 ByVal varxJobJob As xJobJob, _
ByRef ObjConn As OleDbConnection)

        Try
            Dim strQuery As String = ""

            ' The walk goes Job_AudioFiles (job to AudioFiles keys), then AudioFiles, then
            ' AudioFiles_AudioFile (AudioFiles to AudioFile keys), then AudioFile. Every query
            ' also filters on the job, so rows of other jobs with the same keys are not picked up.
            strQuery = "Select * from Job_AudioFiles where [Job]=? Order By [AudioFiles]"

            DSJob_AudioFiles = ExecuteQuery(strQuery, ObjConn, JobID)

            ' One pass per AudioFiles key linked to the job, in AudioFiles order. A job with no
            ' link rows adds no audio files and leaves eAudioFiles untouched.
            For Each DSJob_AudioFilesRow As DataRow In DSJob_AudioFiles.Tables(0).Rows
                AudioFilesID = GetDataRowvalue(DSJob_AudioFilesRow, "AudioFiles")


                strQuery = "Select * from [AudioFiles] where [Job]=? and [AudioFiles]=? Order By [AudioFiles]"
                DSAudioFiles = ExecuteQuery(strQuery, ObjConn, JobID, AudioFilesID)
                ' Every AudioFiles row points at the same eAudioFiles object, so its global
                ' attributes end up as those of the last AudioFiles row, while its audio-file
                ' collection grows across all of them.
                objJob_AudioFiles = varxJobJob.eAudioFiles
                For Each DSAudioFilesRow In DSAudioFiles.Tables(0).Rows

                    ' The key is re-read from the matched row and then drives the
                    ' AudioFiles_AudioFile query.
                    AudioFilesID = GetDataRowvalue(DSAudioFilesRow, "AudioFiles")

                    strGAttAudioFilesID = GetDataRowvalue(DSAudioFilesRow, "g_AudioFiles_ID")
                    SetGlogalAttributes(objJob_AudioFiles, ObjConn, strGAttAudioFilesID)


                    'CCreating Object of AudioFiles
                    strQuery = "Select * from AudioFiles_AudioFile where [Job]=? and [AudioFiles]=? Order By [AudioFile]"
                    DSAudioFiles_AudioFile = ExecuteQuery(strQuery, ObjConn, JobID, AudioFilesID)
                    For Each DSAudioFiles_AudioFileRow As DataRow In DSAudioFiles_AudioFile.Tables(0).Rows
                        AudioFileID = GetDataRowvalue(DSAudioFiles_AudioFileRow, "AudioFile")

                        strQuery = "Select * from [AudioFile] where [Job]=? and [AudioFile]=? Order By [AudioFile]"
                        DSAudioFile = ExecuteQuery(strQuery, ObjConn, JobID, AudioFileID)
                        For Each DSAudioFileRow In DSAudioFile.Tables(0).Rows
                            Dim ObjAudioFile As xAudioFilesAudioFile
                            ' The new entry is added to the collection before any of its fields
                            ' are filled, so an error later in this block leaves a partly filled
                            ' entry there.
                            ObjAudioFile = objJob_AudioFiles.eAudioFileCol.AddObject(New xAudioFilesAudioFile, "")
                            AudioFileID = GetDataRowvalue(DSAudioFileRow, "AudioFile")

                            ' This variable is reused for each child element's g_..._ID, so each
                            ' SetGlogalAttributes call must come right after its own read.
                            strGAttAudioFileID = GetDataRowvalue(DSAudioFileRow, "g_AudioFile_ID")
                            SetGlogalAttributes(ObjAudioFile, ObjConn, strGAttAudioFileID)


                            'CCreating Object of File
                            strGAttAudioFileID = GetDataRowvalue(DSAudioFileRow, "g_File_ID")
                            SetGlogalAttributes(ObjAudioFile.eFile, ObjConn, strGAttAudioFileID)

                            ' An empty or null cell leaves the child's current value. The lookup
                            ' runs once for the test and once for the value.
                            If Not GetDataRowvalue(DSAudioFileRow, "c_File") Is Nothing Then
                                ObjAudioFile.eFile.vString = GetDataRowvalue(DSAudioFileRow, "c_File")
                            End If
                            'CCreating object of Duration


                            strGAttAudioFileID = GetDataRowvalue(DSAudioFileRow, "g_Duration_ID")
                            SetGlogalAttributes(ObjAudioFile.eDuration, ObjConn, strGAttAudioFileID)
                            If Not GetDataRowvalue(DSAudioFileRow, "a_DurationUnit") Is Nothing Then
                                ObjAudioFile.eDuration.aUnit = GetDataRowvalue(DSAudioFileRow, "a_DurationUnit")
                            End If

                            If Not GetDataRowvalue(DSAudioFileRow, "c_Duration") Is Nothing Then
                                ' CLng rounds a fractional text to the nearest even integer, so
                                ' "2.5" becomes 2. A non-numeric text throws, which ends the whole
                                ' walk through the Catch below and leaves the remaining rows
                                ' unloaded.
                                ObjAudioFile.eDuration.vPositiveInteger = CLng(GetDataRowvalue(DSAudioFileRow, "c_Duration"))
                            End If
                            'CCreating object of Size
                            strGAttAudioFileID = GetDataRowvalue(DSAudioFileRow, "g_Size_ID")
                            SetGlogalAttributes(ObjAudioFile.eSize, ObjConn, strGAttAudioFileID)
                            If Not GetDataRowvalue(DSAudioFileRow, "a_SizeUnit") Is Nothing Then
                                ObjAudioFile.eSize.aUnit = GetDataRowvalue(DSAudioFileRow, "a_SizeUnit")
                            End If

                            If Not GetDataRowvalue(DSAudioFileRow, "c_Size") Is Nothing Then
                                ' The same conversion as the duration: "3.5" gives 4, and a text
                                ' that is not a number stops the load.
                                ObjAudioFile.eSize.vPositiveInteger = CLng(GetDataRowvalue(DSAudioFileRow, "c_Size"))
                            End If
                            'CCreating object of DictationTime

                            strGAttAudioFileID = GetDataRowvalue(DSAudioFileRow, "g_DictationTime_ID")
                            SetGlogalAttributes(ObjAudioFile.eDictationTime, ObjConn, strGAttAudioFileID)
                            If Not GetDataRowvalue(DSAudioFileRow, "c_DictationTime") Is Nothing Then
                                ' Time and date texts are stored as read, with no parsing in this
                                ' method.
                                ObjAudioFile.eDictationTime.vTime = GetDataRowvalue(DSAudioFileRow, "c_DictationTime")
                            End If
                            'CCreating object of DictationDate. 
                            strGAttAudioFileID = GetDataRowvalue(DSAudioFileRow, "g_DictationDate_ID")
                            SetGlogalAttributes(ObjAudioFile.eDictationDate, ObjConn, strGAttAudioFileID)
                            If Not GetDataRowvalue(DSAudioFileRow, "c_DictationDate") Is Nothing Then
                                ObjAudioFile.eDictationDate.vDate = GetDataRowvalue(DSAudioFileRow, "c_DictationDate")
                            End If
                            'CCreating object of Path

                            strGAttAudioFileID = GetDataRowvalue(DSAudioFileRow, "g_Path_ID")
                            SetGlogalAttributes(ObjAudioFile.ePath, ObjConn, strGAttAudioFileID)

                            If Not GetDataRowvalue(DSAudioFileRow, "c_Path") Is Nothing Then
                                ObjAudioFile.ePath.vString = GetDataRowvalue(DSAudioFileRow, "c_Path")
                            End If
                            'CCreating object of ID
                            strGAttAudioFileID = GetDataRowvalue(DSAudioFileRow, "g_ID_ID")
                            SetGlogalAttributes(ObjAudioFile.eID, ObjConn, strGAttAudioFileID)

                            If Not GetDataRowvalue(DSAudioFileRow, "c_ID") Is Nothing Then
                                ObjAudioFile.eID.vString = GetDataRowvalue(DSAudioFileRow, "c_ID")
                            End If
                            'CCreating object of DocumentID 
                            strGAttAudioFileID = GetDataRowvalue(DSAudioFileRow, "g_DocumentID_ID")
                            SetGlogalAttributes(ObjAudioFile.eDocumentID, ObjConn, strGAttAudioFileID)
                            If Not GetDataRowvalue(DSAudioFileRow, "c_DocumentID") Is Nothing Then
                                ObjAudioFile.eDocumentID.vString = GetDataRowvalue(DSAudioFileRow, "c_DocumentID")
                            End If
                        Next

                    Next


                Next

            Next

        Catch objException As Exception
            ' The message and stack trace are appended. The error is not rethrown, so the caller
            ' must check strErrorMessage. The field is never cleared here and keeps growing across
            ' calls.
            strErrorMessage = strErrorMessage & System.Environment.NewLine & objException.Message & System.Environment.NewLine & objException.StackTrace
        End Try

    End Sub

    ''' <summary>
    ''' Retrive Data according to the objects in Xml.
    ''' <param name="mvarFilingID">FilingID.</param>
    ''' <param name="varxJobJob">varObjJobJob.</param>
    ''' <param name="ObjConn">ObjConn.</param>
    ''' </summary>
    Public Sub RetriveDataInMSAcessNewDesign(ByVal mvarFilingID As String, ByRef varxJobJob As xJobJob, _
                                               ByRef ObjConn As OleDbConnection)

        Dim strQuery As String = ""
        Dim cmdRetriveContent As New OleDbCommand()
        Dim adpRetriveContent As OleDbDataAdapter
        Dim DSJobEntries As DataSet = New DataSet()

        'Checking whether record for given FilingID exists in the table or not

        If Not mvarFilingID Is Nothing Then
            ' A Nothing FilingID, an empty one, and one with no Job row all throw before anything
            ' is written to varxJobJob. None of these exceptions is caught in this method.
            If (mvarFilingID.Length > 0) Then
                strQuery = "Select * from [Job] where [Job]=?"
                cmdRetriveContent = New OleDbCommand(strQuery, ObjConn)
                cmdRetriveContent.Parameters.AddWithValue("?", mvarFilingID)
                adpRetriveContent = New OleDbDataAdapter(cmdRetriveContent)
                adpRetriveContent.Fill(DSJobEntries)
                If DSJobEntries.Tables(0).Rows.Count = 0 Then
                    Throw New Exception("No entry found for '" & mvarFilingID & "'")
                End If
            Else
                Throw New Exception("Please provide FilingID.")
            End If
        Else
            Throw New Exception("Please provide FilingID.")
        End If

        strQuery = "Select * from [Job] where [Job]=?"

        ' Job is read again into the class field DSJob, and the loop runs once per matching row.
        ' With several rows, the scalar fields end with the last row's values, and the audio files
        ' are added again for each row.
        DSJob = ExecuteQuery(strQuery, ObjConn, mvarFilingID)
        ' Typing this as Object makes the ePriority, eServiceDate and other members late-bound, so
        ' a misspelled member fails only at run time.
        Dim ObjJobJob As Object = varxJobJob
        For Each DSJobRow As DataRow In DSJob.Tables(0).Rows
            Dim tmpschemalocationvalue As String = ""
            tmpschemalocationvalue = GetDataRowvalue(DSJobRow, "p_SchemaLocation")
            ' GetDataRowvalue already maps "" to Nothing, so the schema location is kept only when
            ' the column has text.
            If (Not tmpschemalocationvalue Is Nothing) And tmpschemalocationvalue <> "" Then
                varxJobJob.aSchemaLocation = tmpschemalocationvalue
            End If
            ' JobID here is the class field, which is then handed to fJob_AudioFiles.
            JobID = GetDataRowvalue(DSJobRow, "Job")


            strGAttJobID = GetDataRowvalue(DSJobRow, "g_Job_ID")
            ' The job's own global attributes are set before the audio files and the child
            ' elements, and each child is keyed by its own g_..._ID column.
            SetGlogalAttributes(ObjJobJob, ObjConn, strGAttJobID)

            ' A failure in the audio-file walk is only recorded in strErrorMessage, so the job
            ' fields below are still filled.
            fJob_AudioFiles(mvarFilingID, JobID, varxJobJob, ObjConn)

            strGAttJobID = GetDataRowvalue(DSJobRow, "g_Priority_ID")
            SetGlogalAttributes(ObjJobJob.ePriority, ObjConn, strGAttJobID)
            'Get the value of the data row if not empty. 
            If Not (GetDataRowvalue(DSJobRow, "c_Priority")) Is Nothing Then
                ' These assignments go through late binding, so any conversion to a member's type
                ' happens at run time. A failed conversion here propagates to the caller because
                ' this method has no Try.
                ObjJobJob.ePriority.vEnumeration = GetDataRowvalue(DSJobRow, "c_Priority")
            End If
            strGAttJobID = GetDataRowvalue(DSJobRow, "g_ServiceDate_ID")
            SetGlogalAttributes(ObjJobJob.eServiceDate, ObjConn, strGAttJobID)
            'Get the value of the data row if not empty. 
            If Not (GetDataRowvalue(DSJobRow, "c_ServiceDate")) Is Nothing Then
                ObjJobJob.eServiceDate.vDateTime = GetDataRowvalue(DSJobRow, "c_ServiceDate")
            End If
            strGAttJobID = GetDataRowvalue(DSJobRow, "g_MedicalRecordNumber_ID")
            SetGlogalAttributes(ObjJobJob.eMedicalRecordNumber, ObjConn, strGAttJobID)
            'Get the value of the data row if not empty. 
            If Not (GetDataRowvalue(DSJobRow, "a_Suffix")) Is Nothing Then
                ' The four name parts and the patient ID each come from their own a_ column; one
                ' that is empty keeps the object's current value.
                ObjJobJob.eMedicalRecordNumber.aSuffix = GetDataRowvalue(DSJobRow, "a_Suffix")
            End If
            'Get the value of the data row if not empty. 
            If Not (GetDataRowvalue(DSJobRow, "a_Last")) Is Nothing Then
                ObjJobJob.eMedicalRecordNumber.aLast = GetDataRowvalue(DSJobRow, "a_Last")
            End If
            'Get the value of the data row if not empty. 
            If Not (GetDataRowvalue(DSJobRow, "a_Middle")) Is Nothing Then
                ObjJobJob.eMedicalRecordNumber.aMiddle = GetDataRowvalue(DSJobRow, "a_Middle")
            End If
            'Get the value of the data row if not empty. 
            If Not (GetDataRowvalue(DSJobRow, "a_First")) Is Nothing Then
                ObjJobJob.eMedicalRecordNumber.aFirst = GetDataRowvalue(DSJobRow, "a_First")
            End If
            'Get the value of the data row if not empty. 
            If Not (GetDataRowvalue(DSJobRow, "a_PatientID")) Is Nothing Then
                ObjJobJob.eMedicalRecordNumber.aPatientID = GetDataRowvalue(DSJobRow, "a_PatientID")
            End If
            'Get the value of the data row if not empty. 
            If Not (GetDataRowvalue(DSJobRow, "c_MedicalRecordNumber")) Is Nothing Then
                ObjJobJob.eMedicalRecordNumber.vString = GetDataRowvalue(DSJobRow, "c_MedicalRecordNumber")
            End If
            strGAttJobID = GetDataRowvalue(DSJobRow, "g_DictatorID_ID")
            SetGlogalAttributes(ObjJobJob.eDictatorID, ObjConn, strGAttJobID)
            'Get the value of the data row if not empty. 
            If Not (GetDataRowvalue(DSJobRow, "c_DictatorID")) Is Nothing Then
                ObjJobJob.eDictatorID.vString = GetDataRowvalue(DSJobRow, "c_DictatorID")
            End If
            strGAttJobID = GetDataRowvalue(DSJobRow, "g_DictatorName_ID")
            SetGlogalAttributes(ObjJobJob.eDictatorName, ObjConn, strGAttJobID)
            'Get the value of the data row if not empty. 
            If Not (GetDataRowvalue(DSJobRow, "c_DictatorName")) Is Nothing Then
                ObjJobJob.eDictatorName.vString = GetDataRowvalue(DSJobRow, "c_DictatorName")
            End If
            strGAttJobID = GetDataRowvalue(DSJobRow, "g_Number_ID")
            SetGlogalAttributes(ObjJobJob.eNumber, ObjConn, strGAttJobID)
            'Get the value of the data row if not empty. 
            If Not (GetDataRowvalue(DSJobRow, "c_Number")) Is Nothing Then
                ObjJobJob.eNumber.vPositiveInteger = GetDataRowvalue(DSJobRow, "c_Number")
            End If
        Next


    End Sub


    ''' <summary>
    ''' Delete data from table if filingid already exists.
    ''' <param name="mvarFilingID">FilingID.</param>
    ''' <param name="ObjConn">ObjConn.</param>
    ''' </summary>
    Public Sub DeleteDataInMSAcessNewDesign(ByVal mvarFilingID As String, _
            ByRef ObjConn As OleDbConnection, Optional ByVal objTransaction As OleDbTransaction = Nothing)
        ' Splitting on the trailing comma gives an empty sixth entry, which the length test skips.
        ' The first five tables are all cleared by their Job column.
        Dim strQuery As String = "Job,AudioFiles,AudioFile,AudioFiles_AudioFile,Job_AudioFiles,Attribute_Global,"
        Dim strArrTableNames As String() = strQuery.Split(","c)
        strQuery = ""
        For Each sTableName As String In strArrTableNames
            If sTableName.Length > 0 Then
                Dim strValue As String
                If sTableName = "Attribute_Global" Then
                    strQuery = "Delete * from [" & sTableName & "] where  GlobalAttId like ?" & _
                               " and not exists (select * from [Job] where GlobalAttId in (g_Job_ID,g_Number_ID,g_DictatorName_ID,g_DictatorID_ID,g_MedicalRecordNumber_ID,g_ServiceDate_ID,g_Priority_ID))" & _
                               " and not exists (select * from [AudioFiles] where GlobalAttId = g_AudioFiles_ID)" & _
                               " and not exists (select * from [AudioFile] where GlobalAttId in (g_AudioFile_ID,g_DocumentID_ID,g_ID_ID,g_Path_ID,g_DictationDate_ID,g_DictationTime_ID,g_Size_ID,g_Duration_ID,g_File_ID))"
                    ' This table comes last, so this FilingID's own rows elsewhere are gone and a
                    ' GlobalAttId still named there belongs to another filing and stays. For
                    ' example, "J1" also matches "J10…", and an underscore in the FilingID matches
                    ' any one character, but the rows that "J10" names are kept. A Nothing or ""
                    ' FilingID gives "%", which matches every row that no filing names.
                    strValue = mvarFilingID & "%"
                Else
                    ' Table names come only from the fixed list above, so the FilingID never
                    ' enters the SQL text; it goes in as the ? value.
                    strQuery = "Delete * from [" & sTableName & "] where  Job =?"
                    strValue = If(mvarFilingID, "")
                End If
                Dim cmdDeletecontent As New OleDbCommand(strQuery, ObjConn)
                ' When objTransaction is Nothing, each delete stands alone, so a failure leaves
                ' earlier tables already cleared for this FilingID. OLE DB also refuses to run a
                ' command without its transaction while the connection has one pending.
                cmdDeletecontent.Transaction = objTransaction
                cmdDeletecontent.Parameters.AddWithValue("?", strValue)
                ' A failed delete is passed on, and the caller's transaction brings back the rows
                ' already deleted.
                Try
                    cmdDeletecontent.ExecuteNonQuery()
                Catch objException As Exception
                    Throw
                End Try
            End If
        Next


    End Sub
    ' Function for giving IDs to the objects. 
    Public Function CreateID(ByVal strValue As String, ByVal iCount As Integer) As String

        ' Appends the count as at least three digits. For example, CreateID("AF", 7) gives
        ' "AF007", 1234 gives "AF1234" since PadLeft never cuts, and -5 gives "AF0-5".
        CreateID = strValue & iCount.ToString.PadLeft(3, "0"c)
    End Function
End Class
