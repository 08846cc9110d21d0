''' <summary>
''' Stores a parsed Job document in relational tables through OleDb and keeps audit columns on those
''' rows. AddData validates the filing ID and refuses an ID that already has a Job row. It then
''' inserts the Job row and walks the AudioFiles element and each AudioFile into their own tables
''' and link tables. Along the way, AddGlogalAttributes writes an element's attributes to
''' Attribute_Global and returns the ID that the owning row stores. Counters held in fields number
''' the generated IDs, and failures in the attribute and AudioFiles steps are collected in
''' strErrorMessage rather than propagated. An update reads the old creation audit, deletes and
''' re-inserts under one transaction held in mvarTransaction, restores that audit, and then stamps
''' the Updated columns.
''' </summary>
Friend Class modAddDatabase
    ''' <summary>
    ''' AddData and CheckIDValue throw these three messages, so the text reaches callers as the
    ''' exception message.
    ''' </summary>
    Private strLargerFilingIDErrorMessage As String = "FilingID is > 100 Characters. Please provide a Alphanumaric string (<=100 characters)"
    Private strEmptyFilingIDErrorMessage As String = "FilingID is empty. Please provide a Alphanumaric string (<=100 characters)"
    Private strWrongFilingIDErrorMessage As String = "Please provide a Alphanumaric string (<=100 characters)"
    ''10 May 2016
    Public strErrorMessage As String = ""
    ''27 Apr 2016
    Private strCreatedByFieldIsEmpty As String = "Please provide a created user name."
    ''' <summary>
    ''' UpdateRecordInMSAcessNewDesign throws this text when the updating user name is empty, before
    ''' anything is read or changed.
    ''' </summary>
    Private strUpdatedByFieldIsEmpty As String = "Please provide a updated user name."
    ''' <summary>
    ''' The delete and both audit loops split this list on commas. The trailing comma produces an
    ''' empty last entry, which each loop skips through its length check.
    ''' </summary>
    Private strTableNames As String = "Job,AudioFiles,AudioFile,AudioFiles_AudioFile,Job_AudioFiles,Attribute_Global,Job,AudioFiles,AudioFile,AudioFiles_AudioFile,Job_AudioFiles,Attribute_Global,"
    Private iJobCounter As Integer = 0
    ''' <summary>
    ''' Holds the current AudioFiles element from the moment its attribute row is written until its
    ''' AudioFile children have been inserted.
    ''' </summary>
    Private objJob_AudioFiles As xJobAudioFiles   ''           AudioFiles
    Private strGAttAudioFilesID As String = ""
    ''' <summary>
    ''' This counter and iAudioFileCounter are not reset by AddData, so numbering continues across
    ''' calls on one instance. For example, a second filing's AudioFiles row gets AudioFiles002.
    ''' </summary>
    Private iAudioFilesCounter As Integer = 0
    Private strGAttAudioFileID As String = ""
    Private iAudioFileCounter As Integer = 0
    ''' <summary>
    ''' AddData resets this counter for each filing, and it grows by one per Attribute_Global
    ''' insert. That keeps GlobalAttId distinct when several elements of the same name share a
    ''' parent ID.
    ''' </summary>
    Private iAttCounter As Integer = 0
    ''' <summary>
    ''' The update's transaction, which every command of the delete and re-insert carries; Nothing
    ''' outside an update.
    ''' </summary>
    Private mvarTransaction As System.Data.OleDb.OleDbTransaction
    ''' <summary>
    ''' Accepts one or more letters, digits, underscores, spaces or periods. It either returns True
    ''' or throws; it never returns False. For example, "Job 1.a" passes and "Job-1" throws.
    ''' </summary>
    Private Function CheckIDValue(ByVal mvarFilingID As String) As Boolean
        Dim objRegExp As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("^[a-zA-Z0-9_ .]+$")
        Dim objMatch As System.Text.RegularExpressions.Match = objRegExp.Match(mvarFilingID)
        If Not objMatch.Success Then
            Throw New Exception(strWrongFilingIDErrorMessage)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Turns a value into a quoted SQL literal with its single quotes doubled, so " O'Brien "
    ''' becomes 'O''Brien' after trimming. Nothing gives the unquoted word NULL, and any exception
    ''' gives "".
    ''' </summary>
    Private Function GetDatabaseString(ByVal objValue As Object) As String
        Try
            If Not objValue Is Nothing Then
                Dim strValue As String = objValue.ToString
                strValue = Trim(strValue)
                ' A value with no apostrophe needs no escaping and is wrapped in quotes directly.
                If InStr(1, strValue, "'") = 0 Then
                    GetDatabaseString = "'" & strValue & "'"
                    Exit Function
                End If
                Dim iStrLen As Integer
                Dim iCounter As Integer
                Dim strBuild As String = ""
                Dim c As Char
                iStrLen = Len(strValue)
                iCounter = 1
                ' Walks the 1-based characters of the value, copying each one and appending a
                ' second copy right after every apostrophe.
                Do While (iCounter <= iStrLen)
                    c = Mid(strValue, iCounter, 1)
                    iCounter = iCounter + 1
                    strBuild = strBuild & c
                    If (iCounter <= (iStrLen + 1) And c = "'") Then
                        strBuild = strBuild & c
                    End If
                Loop
                strValue = strBuild
                GetDatabaseString = "'" & strBuild & "'"
            Else
                GetDatabaseString = "NULL"
            End If
        Catch ex As Exception
            GetDatabaseString = ""
        End Try
    End Function
    ''' <summary>
    ''' Nothing becomes DBNull so the column is stored as NULL. Any other value becomes trimmed
    ''' text, so " 5 " is stored as "5" and an empty string stays empty rather than NULL.
    ''' </summary>
    Private Function GetDatabaseValue(ByVal objValue As Object) As Object
        If objValue Is Nothing Then
            Return System.DBNull.Value
        End If
        Return Trim(objValue.ToString)
    End Function
    ''' <summary>
    ''' Obj is late bound and must expose xmlNode and the a* members used below; otherwise the
    ''' exception is caught, its message is appended to strErrorMessage and "" is returned. Returns
    ''' the new GlobalAttId, or "" when no attribute was present or the insert failed.
    ''' </summary>
    Public Function AddGlogalAttributes(ByVal Obj As Object, ByVal ObjConn As System.Data.OleDb.OleDbConnection, ByVal mvarParentID As String) As String
        Try
            ' The ID joins the parent ID, the element's local name and the running counter. For
            ' example, parent "F1", element Number and counter 0 give "F1Number0".
            Dim mvarID As String = mvarParentID & Obj.xmlNode.LocalName.ToString & iAttCounter.ToString
            Dim strAppend As String = "Insert into Attribute_Global (GlobalAttId, "
            Dim strColumnsList As String = ""
            ' The column list and the placeholder list grow in step. GlobalAttId always takes the
            ' first placeholder, which is already present here.
            Dim strValueList As String = " ) values(?,"
            Dim blnValueFound As Boolean = False
            Dim myCmd As New System.Data.OleDb.OleDbCommand
            ' OleDb binds "?" placeholders by position, so parameters must be added in the same
            ' order as the columns appended below.
            myCmd.Parameters.AddWithValue("@GlobalAttId", mvarID)
            ''For c_ID
            If Not Obj.aID Is Nothing Then
                If (Obj.aID.ToString).Length > 0 Then
                    strValueList = strValueList & "?,"
                    myCmd.Parameters.AddWithValue("@c_ID", GetDatabaseValue(Obj.aID.ToString))
                    strColumnsList = strColumnsList & "c_ID,"
                    blnValueFound = True
                End If
            End If
            ''For c_Class
            If Not Obj.aClass Is Nothing Then
                If (Obj.aClass.ToString).Length > 0 Then
                    strValueList = strValueList & "?,"
                    myCmd.Parameters.AddWithValue("@c_Class", GetDatabaseValue(Obj.aClass.ToString))
                    strColumnsList = strColumnsList & "c_Class,"
                    blnValueFound = True
                End If
            End If
            ''For c_Alias
            If Not Obj.aAlias Is Nothing Then
                If (Obj.aAlias.ToString).Length > 0 Then
                    strValueList = strValueList & "?,"
                    myCmd.Parameters.AddWithValue("@c_Alias", GetDatabaseValue(Obj.aAlias.ToString))
                    strColumnsList = strColumnsList & "c_Alias,"
                    blnValueFound = True
                End If
            End If
            ''For c_Key
            If Not Obj.aKey Is Nothing Then
                If (Obj.aKey.ToString).Length > 0 Then
                    strValueList = strValueList & "?,"
                    myCmd.Parameters.AddWithValue("@c_Key", GetDatabaseValue(Obj.aKey.ToString))
                    strColumnsList = strColumnsList & "c_Key,"
                    blnValueFound = True
                End If
            End If
            ''For c_KeyCase
            If Not Obj.aKeyCase Is Nothing Then
                If (Obj.aKeyCase.ToString).Length > 0 Then
                    strValueList = strValueList & "?,"
                    myCmd.Parameters.AddWithValue("@c_KeyCase", GetDatabaseValue(Obj.aKeyCase.ToString))
                    strColumnsList = strColumnsList & "c_KeyCase,"
                    blnValueFound = True
                End If
            End If
            ''For c_Type
            If Not Obj.aType Is Nothing Then
                If (Obj.aType.ToString).Length > 0 Then
                    strValueList = strValueList & "?,"
                    myCmd.Parameters.AddWithValue("@c_Type", GetDatabaseValue(Obj.aType.ToString))
                    strColumnsList = strColumnsList & "c_Type,"
                    blnValueFound = True
                End If
            End If
            ''For c_Subtype
            If Not Obj.aSubtype Is Nothing Then
                If (Obj.aSubtype.ToString).Length > 0 Then
                    strValueList = strValueList & "?,"
                    myCmd.Parameters.AddWithValue("@c_Subtype", GetDatabaseValue(Obj.aSubtype.ToString))
                    strColumnsList = strColumnsList & "c_Subtype,"
                    blnValueFound = True
                End If
            End If
            ''For c_href
            If Not Obj.ahref Is Nothing Then
                If (Obj.ahref.ToString).Length > 0 Then
                    strValueList = strValueList & "?,"
                    myCmd.Parameters.AddWithValue("@c_href", GetDatabaseValue(Obj.ahref.ToString))
                    strColumnsList = strColumnsList & "c_href,"
                    blnValueFound = True
                End If
            End If
            If blnValueFound Then
                ' The trailing comma is cut from both lists. If only aID and aType are set, the
                ' text becomes "Insert into Attribute_Global (GlobalAttId, c_ID,c_Type )
                ' values(?,?,?)".
                strAppend = strAppend & strColumnsList.Substring(0, strColumnsList.Length - 1) & strValueList.Substring(0, strValueList.Length - 1) & ")"
                myCmd.CommandText = strAppend
                myCmd.Connection = ObjConn
                myCmd.Transaction = mvarTransaction
                myCmd.ExecuteNonQuery()
                ' The counter advances only after a successful insert, so the next element with
                ' the same name and parent receives a new suffix.
                iAttCounter = iAttCounter + 1
            Else
                ' With no attribute values, no row is written, and the owning row's g_ column
                ' receives "".
                mvarID = ""
            End If
            AddGlogalAttributes = mvarID
        Catch ex As Exception
            strErrorMessage = strErrorMessage & System.Environment.NewLine & ex.Message
            AddGlogalAttributes = ""
        End Try
    End Function
    ''' <summary>
    ''' Writes the AudioFiles row and its Job link, then one AudioFile row plus one link row for
    ''' each AudioFile child. Every row is keyed by the Job ID, and each row carries the
    ''' Attribute_Global IDs of its elements.
    ''' </summary>
    Private Sub fJob_AudioFiles(ByVal mvarFilingID As String, _
                          ByVal JobID As String, _
                          ByVal varxJobJob As xJobJob, _
                          ByRef ObjConn As System.Data.OleDb.OleDbConnection)
        Try
            Dim AudioFilesID As String
            Dim strSQLInsert As String = ""
            Dim myCmd As New System.Data.OleDb.OleDbCommand
            objJob_AudioFiles = varxJobJob.eAudioFiles
            ' This runs before the content check below, so its attribute insert happens whether or
            ' not any AudioFiles rows follow.
            strGAttAudioFilesID = AddGlogalAttributes(objJob_AudioFiles, ObjConn, mvarFilingID)
            ' An element with no inner XML and no attributes, such as <AudioFiles/>, writes
            ' nothing below this point.
            If objJob_AudioFiles.xmlNode.InnerXml.Length > 0 Or objJob_AudioFiles.xmlNode.HasAttributes Then
                AudioFilesID = ""
                iAudioFilesCounter = iAudioFilesCounter + 1
                ' With the counter at 1, the ID is AudioFiles001.
                AudioFilesID = CreateID("AudioFiles", iAudioFilesCounter)
                ''1) Create record in Table name [AudioFiles]
                strSQLInsert = "Insert into [AudioFiles]([Job],[AudioFiles],g_AudioFiles_ID)" & _
                               "values (?,?,?)"
                myCmd = New System.Data.OleDb.OleDbCommand(strSQLInsert, ObjConn)
                ' During an update the connection has a pending transaction, and OleDb rejects a
                ' command that is not enlisted in it. Each command therefore carries
                ' mvarTransaction.
                myCmd.Transaction = mvarTransaction
                myCmd.Parameters.AddWithValue("@Job", JobID)
                myCmd.Parameters.AddWithValue("@AudioFiles", AudioFilesID)
                myCmd.Parameters.AddWithValue("@g_AudioFiles_ID", strGAttAudioFilesID)
                myCmd.ExecuteNonQuery()
                ''2) Create record in table as [Job_AudioFiles]
                strSQLInsert = "insert into [Job_AudioFiles]([Job],[AudioFiles]) values(?,?)"
                myCmd = New System.Data.OleDb.OleDbCommand(strSQLInsert, ObjConn)
                myCmd.Transaction = mvarTransaction
                myCmd.Parameters.AddWithValue("@Job", JobID)
                myCmd.Parameters.AddWithValue("@AudioFiles", AudioFilesID)
                myCmd.ExecuteNonQuery()
                For Each eAudioFilesAudioFile As xAudioFilesAudioFile In objJob_AudioFiles.eAudioFileCol
                    ' This result goes into g_AudioFile_ID of the row built below. The field is
                    ' overwritten for each child.
                    strGAttAudioFileID = AddGlogalAttributes(eAudioFilesAudioFile, ObjConn, mvarFilingID)
                    ' Children with no content and no attributes get no AudioFile or link row, and
                    ' the counter does not advance for them.
                    If eAudioFilesAudioFile.xmlNode.InnerXml.Length > 0 Or eAudioFilesAudioFile.xmlNode.HasAttributes Then
                        Dim AudioFileID As String = ""
                        iAudioFileCounter = iAudioFileCounter + 1
                        AudioFileID = CreateID("AudioFile", iAudioFileCounter)
                        ''3) Create record in Table name [AudioFile]
                        strSQLInsert = "Insert into [AudioFile]" & _
                                                "([Job],[AudioFile],c_DocumentID,g_DocumentID_ID,c_ID,g_ID_ID,c_Path,g_Path_ID,c_DictationDate,g_DictationDate_ID,c_DictationTime,g_DictationTime_ID,c_Size,a_SizeUnit,g_Size_ID,c_Duration,a_DurationUnit,g_Duration_ID,c_File,g_File_ID,g_AudioFile_ID)" & _
                                                "values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                        myCmd = New System.Data.OleDb.OleDbCommand(strSQLInsert, ObjConn)
                        myCmd.Transaction = mvarTransaction
                        myCmd.Parameters.AddWithValue("@Job", JobID)
                        myCmd.Parameters.AddWithValue("@AudioFile", AudioFileID)
                        ' Each AddGlogalAttributes argument performs its own insert while the
                        ' parameter list is being built. The child Attribute_Global rows therefore
                        ' exist before this AudioFile row is executed. The parameter order follows
                        ' the column list.
                        myCmd.Parameters.AddWithValue("@c_DocumentID", GetDatabaseValue(eAudioFilesAudioFile.eDocumentID.vString))
                        myCmd.Parameters.AddWithValue("@g_DocumentID_ID", AddGlogalAttributes(eAudioFilesAudioFile.eDocumentID, ObjConn, mvarFilingID))
                        myCmd.Parameters.AddWithValue("@c_ID", GetDatabaseValue(eAudioFilesAudioFile.eID.vString))
                        myCmd.Parameters.AddWithValue("@g_ID_ID", AddGlogalAttributes(eAudioFilesAudioFile.eID, ObjConn, mvarFilingID))
                        myCmd.Parameters.AddWithValue("@c_Path", GetDatabaseValue(eAudioFilesAudioFile.ePath.vString))
                        myCmd.Parameters.AddWithValue("@g_Path_ID", AddGlogalAttributes(eAudioFilesAudioFile.ePath, ObjConn, mvarFilingID))
                        myCmd.Parameters.AddWithValue("@c_DictationDate", GetDatabaseValue(eAudioFilesAudioFile.eDictationDate.vDate))
                        myCmd.Parameters.AddWithValue("@g_DictationDate_ID", AddGlogalAttributes(eAudioFilesAudioFile.eDictationDate, ObjConn, mvarFilingID))
                        myCmd.Parameters.AddWithValue("@c_DictationTime", GetDatabaseValue(eAudioFilesAudioFile.eDictationTime.vTime))
                        myCmd.Parameters.AddWithValue("@g_DictationTime_ID", AddGlogalAttributes(eAudioFilesAudioFile.eDictationTime, ObjConn, mvarFilingID))
                        myCmd.Parameters.AddWithValue("@c_Size", GetDatabaseValue(eAudioFilesAudioFile.eSize.vPositiveInteger))
                        myCmd.Parameters.AddWithValue("@a_SizeUnit", GetDatabaseValue(eAudioFilesAudioFile.eSize.aUnit))
                        myCmd.Parameters.AddWithValue("@g_Size_ID", AddGlogalAttributes(eAudioFilesAudioFile.eSize, ObjConn, mvarFilingID))
                        myCmd.Parameters.AddWithValue("@c_Duration", GetDatabaseValue(eAudioFilesAudioFile.eDuration.vPositiveInteger))
                        myCmd.Parameters.AddWithValue("@a_DurationUnit", GetDatabaseValue(eAudioFilesAudioFile.eDuration.aUnit))
                        myCmd.Parameters.AddWithValue("@g_Duration_ID", AddGlogalAttributes(eAudioFilesAudioFile.eDuration, ObjConn, mvarFilingID))
                        myCmd.Parameters.AddWithValue("@c_File", GetDatabaseValue(eAudioFilesAudioFile.eFile.vString))
                        myCmd.Parameters.AddWithValue("@g_File_ID", AddGlogalAttributes(eAudioFilesAudioFile.eFile, ObjConn, mvarFilingID))
                        myCmd.Parameters.AddWithValue("@g_AudioFile_ID", strGAttAudioFileID)
                        myCmd.ExecuteNonQuery()
                        ''4) Create record in Table Name as AudioFiles_AudioFile
                        strSQLInsert = "insert into [AudioFiles_AudioFile]([Job],[AudioFiles],[AudioFile]) values(?,?,?)"
                        myCmd = New System.Data.OleDb.OleDbCommand(strSQLInsert, ObjConn)
                        myCmd.Transaction = mvarTransaction
                        myCmd.Parameters.AddWithValue("@Job", JobID)
                        myCmd.Parameters.AddWithValue("@AudioFiles", AudioFilesID)
                        myCmd.Parameters.AddWithValue("@AudioFile", AudioFileID)
                        myCmd.ExecuteNonQuery()
                    End If
                Next
            End If
        Catch ex As Exception
            ' The exception is not rethrown; its message and stack trace are appended. Callers
            ' must inspect strErrorMessage to notice a partial AudioFiles insert, and rows
            ' inserted before the failure are not removed here.
            strErrorMessage = strErrorMessage & System.Environment.NewLine & ex.Message & System.Environment.NewLine & ex.StackTrace
        End Try
    End Sub
    ''' <summary>
    ''' Inserts one filing. It validates the ID and refuses a duplicate, inserts the Job row with
    ''' its element values and attribute IDs, and then hands the AudioFiles subtree to
    ''' fJob_AudioFiles. ID problems and the duplicate check throw. Later attribute and AudioFiles
    ''' failures are only recorded in strErrorMessage.
    ''' </summary>
    Private Sub AddData(ByVal mvarFilingID As String, _
                            ByRef varxJobJob As xJobJob, _
                            ByRef ObjConn As System.Data.OleDb.OleDbConnection)
        Dim strSQL As String = ""
        Dim strSQLInsert As String = ""
        Dim myCmd As New System.Data.OleDb.OleDbCommand
        Dim myDA As System.Data.OleDb.OleDbDataAdapter
        Dim strJobID As String = ""
        ' These resets start the attribute numbering and the remembered attribute IDs fresh for
        ' each filing.
        strGAttAudioFilesID = ""
        strGAttAudioFileID = ""
        iAttCounter = 0
        ' The Job element's own attribute row, whose ID is stored in g_Job_ID.
        Dim strGAttJobID As String = AddGlogalAttributes(varxJobJob, ObjConn, mvarFilingID)
        Dim mvarDs As New DataSet
        ' Nothing and empty text both throw the empty-ID message. More than 100 characters throws
        ' the length message, and other characters are rejected inside CheckIDValue.
        If Not mvarFilingID Is Nothing Then
            If mvarFilingID.Length > 0 Then
                If mvarFilingID.Length <= 100 Then
                    If CheckIDValue(mvarFilingID) Then
                        strSQL = "Select * from [Job] where [Job]=?"
                        myCmd = New System.Data.OleDb.OleDbCommand(strSQL, ObjConn)
                        myCmd.Transaction = mvarTransaction
                        myCmd.Parameters.AddWithValue("@Job", mvarFilingID)
                        myDA = New System.Data.OleDb.OleDbDataAdapter(myCmd)
                        myDA.Fill(mvarDs)
                    End If
                Else
                    Throw New Exception(strLargerFilingIDErrorMessage)
                End If
            Else
                Throw New Exception(strEmptyFilingIDErrorMessage)
            End If
        Else
            Throw New Exception(strEmptyFilingIDErrorMessage)
        End If
        ' Any existing Job row with this ID stops the insert, which is why an update must delete
        ' first.
        If mvarDs.Tables(0).Rows.Count > 0 Then
            Throw New Exception("Instance '" & mvarFilingID & "' already exists. Please provide another Instance")
        End If
        strJobID = ""
        iJobCounter = iJobCounter + 1
        ' The Job key is the filing ID itself, not a generated ID.
        strJobID = mvarFilingID
        strSQLInsert = "Insert into [Job]([Job],p_SchemaLocation,c_Number,g_Number_ID,c_DictatorName,g_DictatorName_ID,c_DictatorID,g_DictatorID_ID,c_MedicalRecordNumber,a_PatientID,a_First,a_Middle,a_Last,a_Suffix,g_MedicalRecordNumber_ID,c_ServiceDate,g_ServiceDate_ID,c_Priority,g_Priority_ID,g_Job_ID)" & _
                        "values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        myCmd = New System.Data.OleDb.OleDbCommand(strSQLInsert, ObjConn)
        myCmd.Transaction = mvarTransaction
        myCmd.Parameters.AddWithValue("@Job", strJobID)
        ' Concatenating with "" turns Nothing into an empty string, so this column gets "" rather
        ' than NULL.
        myCmd.Parameters.AddWithValue("@p_SchemaLocation", "" & varxJobJob.aSchemaLocation)
        ' These parameters must stay in the same order as the column list above, because OleDb
        ' matches them by position.
        myCmd.Parameters.AddWithValue("@c_Number", GetDatabaseValue(varxJobJob.eNumber.vPositiveInteger))
        myCmd.Parameters.AddWithValue("@g_Number_ID", AddGlogalAttributes(varxJobJob.eNumber, ObjConn, mvarFilingID))
        myCmd.Parameters.AddWithValue("@c_DictatorName", GetDatabaseValue(varxJobJob.eDictatorName.vString))
        myCmd.Parameters.AddWithValue("@g_DictatorName_ID", AddGlogalAttributes(varxJobJob.eDictatorName, ObjConn, mvarFilingID))
        myCmd.Parameters.AddWithValue("@c_DictatorID", GetDatabaseValue(varxJobJob.eDictatorID.vString))
        myCmd.Parameters.AddWithValue("@g_DictatorID_ID", AddGlogalAttributes(varxJobJob.eDictatorID, ObjConn, mvarFilingID))
        myCmd.Parameters.AddWithValue("@c_MedicalRecordNumber", GetDatabaseValue(varxJobJob.eMedicalRecordNumber.vString))
        myCmd.Parameters.AddWithValue("@a_PatientID", GetDatabaseValue(varxJobJob.eMedicalRecordNumber.aPatientID))
        myCmd.Parameters.AddWithValue("@a_First", GetDatabaseValue(varxJobJob.eMedicalRecordNumber.aFirst))
        myCmd.Parameters.AddWithValue("@a_Middle", GetDatabaseValue(varxJobJob.eMedicalRecordNumber.aMiddle))
        myCmd.Parameters.AddWithValue("@a_Last", GetDatabaseValue(varxJobJob.eMedicalRecordNumber.aLast))
        myCmd.Parameters.AddWithValue("@a_Suffix", GetDatabaseValue(varxJobJob.eMedicalRecordNumber.aSuffix))
        myCmd.Parameters.AddWithValue("@g_MedicalRecordNumber_ID", AddGlogalAttributes(varxJobJob.eMedicalRecordNumber, ObjConn, mvarFilingID))
        myCmd.Parameters.AddWithValue("@c_ServiceDate", GetDatabaseValue(varxJobJob.eServiceDate.vDateTime))
        myCmd.Parameters.AddWithValue("@g_ServiceDate_ID", AddGlogalAttributes(varxJobJob.eServiceDate, ObjConn, mvarFilingID))
        myCmd.Parameters.AddWithValue("@c_Priority", GetDatabaseValue(varxJobJob.ePriority.vEnumeration))
        myCmd.Parameters.AddWithValue("@g_Priority_ID", AddGlogalAttributes(varxJobJob.ePriority, ObjConn, mvarFilingID))
        myCmd.Parameters.AddWithValue("@g_Job_ID", strGAttJobID)
        myCmd.ExecuteNonQuery() '' create a instance of type Job.

        ''AudioFiles
        fJob_AudioFiles(mvarFilingID, strJobID, varxJobJob, ObjConn) '' varxJobJob is passed for use in in this routine.
    End Sub
    ''' <summary>
    ''' Public entry point for inserting a filing. It adds no behaviour beyond AddData.
    ''' </summary>
    Public Sub AddDataInMSAcessNewDesign(ByVal mvarFilingID As String, _
                            ByRef varxJobJob As xJobJob, _
                            ByRef ObjConn As System.Data.OleDb.OleDbConnection)
        AddData(mvarFilingID, varxJobJob, ObjConn)


    End Sub
    ''' <summary>
    ''' Removes the rows whose Job equals the filing ID from each listed table. A failure on one
    ''' table is ignored, so the remaining tables are still processed.
    ''' </summary>
    Public Sub DeleteDataInMSAcessNewDesign(ByVal mvarFilingID As String, _
                            ByRef ObjConn As System.Data.OleDb.OleDbConnection)
        ''11 may 2016
        Dim strArrTableNames As String() = strTableNames.Split(",")
        For Each sTableName As String In strArrTableNames

            If sTableName.Length > 0 Then
                Dim strSql As String = "Delete * from [" & sTableName & "] where  Job =?"
                Dim myCmd As New System.Data.OleDb.OleDbCommand(strSql, ObjConn)
                myCmd.Parameters.AddWithValue("@Job", mvarFilingID)
                Try
                    myCmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub
    Public Sub InsertCreatedAndCreatedByRecordInMSAcessNewDesign(ByVal mvarFilingID As String, _
                            ByRef ObjConn As System.Data.OleDb.OleDbConnection, _
                            ByVal strCreatedby As String)
        Dim dtDateTime As DateTime = System.DateTime.Now
        ' An empty value throws before any table is touched.
        If strCreatedby.Length = 0 Then
            Throw New Exception(strCreatedByFieldIsEmpty)
        End If
        Dim strCreatedDateTime As String
        Dim strArrCreatedUserDateTime As String()
        '' Format1:
        '' 1) Created_by="DateTime,User name"
        '' Example: Created_by="Mon Apr 18 16:59:17 EDT 2016,User name"
        '' Format2:
        '' 2) Created_by="User name"
        If strCreatedby.Contains(",") Then
            strArrCreatedUserDateTime = strCreatedby.Split(",")
            strCreatedby = strArrCreatedUserDateTime(1)
            strCreatedDateTime = strArrCreatedUserDateTime(0)
        Else
            ' With no date part, the current local time is stored, formatted by the current
            ' culture.
            strCreatedDateTime = dtDateTime.ToString
        End If

        Dim strArrTableNames As String() = strTableNames.Split(",")
        For Each sTableName As String In strArrTableNames
            If sTableName.Trim.Length > 0 Then
                Dim strSQL As String = "UPDATE [" & sTableName & "]  SET "
                ' The name can be empty after the split. For example, "," gives an empty name, and
                ' then both columns are written as empty text with no placeholders.
                If strCreatedby.Length > 0 Then
                    strSQL = strSQL & " Created=?"
                Else
                    strSQL = strSQL & " Created=''"
                End If
                If strCreatedby.Length > 0 Then
                    strSQL = strSQL & ",CreatedBy=?"
                Else
                    strSQL = strSQL & ",CreatedBy=''"
                End If
                strSQL = strSQL & " WHERE  [Job] =?"
                Dim myCmd As New System.Data.OleDb.OleDbCommand(strSQL, ObjConn)
                myCmd.Transaction = mvarTransaction
                ' Placeholders are added only when the SQL contains them, which keeps the
                ' positional count equal to the number of "?" marks.
                If strCreatedby.Length > 0 Then
                    myCmd.Parameters.AddWithValue("@Created", strCreatedDateTime)
                    myCmd.Parameters.AddWithValue("@CreatedBy", strCreatedby)
                End If
                myCmd.Parameters.AddWithValue("@Job", mvarFilingID)
                Try
                    ' Errors are swallowed table by table. A table with no matching Job rows
                    ' simply updates nothing.
                    myCmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces a stored filing with varxJobJob. It keeps the original creation audit, then records
    ''' who updated it and when. If the filing does not exist, or if any step inside the transaction
    ''' fails, it throws and nothing is changed.
    ''' </summary>
    Public Sub UpdateRecordInMSAcessNewDesign(ByVal mvarFilingID As String, _
                            ByRef varxJobJob As xJobJob, _
                            ByRef ObjConn As System.Data.OleDb.OleDbConnection, _
                            ByVal strUpdatedby As String)
        Dim strSQL As String = ""
        Dim myCmd As New System.Data.OleDb.OleDbCommand
        Dim myDA As System.Data.OleDb.OleDbDataAdapter
        Dim mvarDs As New DataSet
        Dim strPreviouslyCreatedBy As String = ""
        Dim strPreviouslyCreated As String = ""
        If strUpdatedby.Length = 0 Then
            Throw New Exception(strUpdatedByFieldIsEmpty)
        End If
        ' The old audit values are read before the transaction starts, because the delete below
        ' removes these rows.
        strSQL = "Select CreatedBy,Created from [Job] where [Job]=?"
        myCmd = New System.Data.OleDb.OleDbCommand(strSQL, ObjConn)
        myCmd.Parameters.AddWithValue("@Job", mvarFilingID)
        myDA = New System.Data.OleDb.OleDbDataAdapter(myCmd)
        myDA.Fill(mvarDs)
        If mvarDs.Tables(0).Rows.Count = 0 Then
            Throw New Exception("Instance '" & mvarFilingID & "' not exists. Please provide another Instance")
        End If
        If Not IsDBNull(mvarDs.Tables(0).Rows(0).Item("CreatedBy")) Then
            strPreviouslyCreatedBy = mvarDs.Tables(0).Rows(0).Item("CreatedBy").ToString
        End If
        If Not IsDBNull(mvarDs.Tables(0).Rows(0).Item("Created")) Then
            strPreviouslyCreated = mvarDs.Tables(0).Rows(0).Item("Created").ToString
        End If
        ' The values are joined as "Created,CreatedBy" so that
        ' InsertCreatedAndCreatedByRecordInMSAcessNewDesign splits them back into place. If both
        ' old values are empty, the string is ",", and both columns are written as empty text.
        Dim strNewCreated As String = strPreviouslyCreated & "," & strPreviouslyCreatedBy
        ' The delete must come first because AddData throws when a Job row with this filing ID
        ' already exists. If the delete or AddData fails, the transaction is rolled back and the
        ' old rows stay.
        mvarTransaction = ObjConn.BeginTransaction()
        Try
            ' The transaction is passed on, so the delete joins the same unit as the re-insert.
            Call New modGetDatabase().DeleteDataInMSAcessNewDesign(mvarFilingID, ObjConn, mvarTransaction)
            AddDataInMSAcessNewDesign(mvarFilingID, varxJobJob, ObjConn)
            ' The attribute and AudioFiles steps only record their failures, so a non-empty
            ' message is raised here to force the rollback. Text left by an earlier call on the
            ' same instance also triggers it.
            If strErrorMessage.Length > 0 Then Throw New Exception(strErrorMessage)
            InsertCreatedAndCreatedByRecordInMSAcessNewDesign(mvarFilingID, ObjConn, strNewCreated)
            mvarTransaction.Commit()
        Catch ex As Exception
            mvarTransaction.Rollback()
            Throw
        Finally
            ' Clearing the field keeps later insert calls on this instance out of the finished
            ' transaction.
            mvarTransaction = Nothing
        End Try
        ' This step is reached only after a commit, because a failure rethrows above. It runs
        ' outside the transaction, and its per-table errors are ignored.
        Dim dtDateTime As DateTime = System.DateTime.Now
        Dim strArrTableNames As String() = strTableNames.Split(",")
        For Each sTableName As String In strArrTableNames
            If sTableName.Trim.Length > 0 Then
                strSQL = "UPDATE [" & sTableName & "]  SET "
                If strUpdatedby.Length > 0 Then
                    strSQL = strSQL & "Updated=?,UpdatedBy=?"
                Else
                    strSQL = strSQL & "Updated='',UpdatedBy=''"
                End If
                strSQL = strSQL & " WHERE  [Job] =?"
                Dim myCmdUpdate As New System.Data.OleDb.OleDbCommand(strSQL, ObjConn)
                ' The parameters follow the placeholder order: Updated, then UpdatedBy, then Job.
                If strUpdatedby.Length > 0 Then
                    myCmdUpdate.Parameters.AddWithValue("@Updated", dtDateTime.ToString)
                    myCmdUpdate.Parameters.AddWithValue("@UpdatedBy", strUpdatedby)
                End If
                myCmdUpdate.Parameters.AddWithValue("@Job", mvarFilingID)
                Try
                    myCmdUpdate.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' Appends the count padded to at least three digits. ("AudioFile", 7) gives AudioFile007,
    ''' while 1234 is kept whole as AudioFile1234.
    ''' </summary>
    Public Function CreateID(ByVal strValue As String, ByVal iCount As Integer) As String
        CreateID = strValue & iCount.ToString.PadLeft(3, "0")
    End Function
End Class
