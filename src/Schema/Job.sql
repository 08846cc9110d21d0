CREATE TABLE [Job] (
    [Job] TEXT(255),
    [p_SchemaLocation] TEXT(255),
    [c_Number] TEXT(255),
    [g_Number_ID] TEXT(255),
    [c_DictatorName] TEXT(255),
    [g_DictatorName_ID] TEXT(255),
    [c_DictatorID] TEXT(255),
    [g_DictatorID_ID] TEXT(255),
    [c_MedicalRecordNumber] TEXT(255),
    [a_PatientID] TEXT(255),
    [a_First] TEXT(255),
    [a_Middle] TEXT(255),
    [a_Last] TEXT(255),
    [a_Suffix] TEXT(255),
    [g_MedicalRecordNumber_ID] TEXT(255),
    [c_ServiceDate] TEXT(255),
    [g_ServiceDate_ID] TEXT(255),
    [c_Priority] TEXT(255),
    [g_Priority_ID] TEXT(255),
    [g_Job_ID] TEXT(255),
    [Created] TEXT(255),
    [CreatedBy] TEXT(255),
    [Updated] TEXT(255),
    [UpdatedBy] TEXT(255)
);
CREATE TABLE [AudioFiles] (
    [Job] TEXT(255),
    [AudioFiles] TEXT(255),
    [g_AudioFiles_ID] TEXT(255),
    [Created] TEXT(255),
    [CreatedBy] TEXT(255),
    [Updated] TEXT(255),
    [UpdatedBy] TEXT(255)
);
CREATE TABLE [AudioFile] (
    [Job] TEXT(255),
    [AudioFile] TEXT(255),
    [c_DocumentID] TEXT(255),
    [g_DocumentID_ID] TEXT(255),
    [c_ID] TEXT(255),
    [g_ID_ID] TEXT(255),
    [c_Path] TEXT(255),
    [g_Path_ID] TEXT(255),
    [c_DictationDate] TEXT(255),
    [g_DictationDate_ID] TEXT(255),
    [c_DictationTime] TEXT(255),
    [g_DictationTime_ID] TEXT(255),
    [c_Size] TEXT(255),
    [a_SizeUnit] TEXT(255),
    [g_Size_ID] TEXT(255),
    [c_Duration] TEXT(255),
    [a_DurationUnit] TEXT(255),
    [g_Duration_ID] TEXT(255),
    [c_File] TEXT(255),
    [g_File_ID] TEXT(255),
    [g_AudioFile_ID] TEXT(255),
    [Created] TEXT(255),
    [CreatedBy] TEXT(255),
    [Updated] TEXT(255),
    [UpdatedBy] TEXT(255)
);
CREATE TABLE [AudioFiles_AudioFile] (
    [Job] TEXT(255),
    [AudioFiles] TEXT(255),
    [AudioFile] TEXT(255),
    [Created] TEXT(255),
    [CreatedBy] TEXT(255),
    [Updated] TEXT(255),
    [UpdatedBy] TEXT(255)
);
CREATE TABLE [Job_AudioFiles] (
    [Job] TEXT(255),
    [AudioFiles] TEXT(255),
    [Created] TEXT(255),
    [CreatedBy] TEXT(255),
    [Updated] TEXT(255),
    [UpdatedBy] TEXT(255)
);
CREATE TABLE [Attribute_Global] (
    [GlobalAttId] TEXT(255),
    [c_ID] TEXT(255),
    [c_Class] TEXT(255),
    [c_Alias] TEXT(255),
    [c_Key] TEXT(255),
    [c_KeyCase] TEXT(255),
    [c_Type] TEXT(255),
    [c_Subtype] TEXT(255),
    [c_href] TEXT(255)
);
