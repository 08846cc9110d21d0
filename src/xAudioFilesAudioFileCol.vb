' Keeps xAudioFilesAudioFile items in a Visual Basic Collection, reachable by position or key and
' enumerable with For Each. AddObjectNode loads a new item from an XML node and passes it to
' AddObject, which stores it and appends an entry to the shared xJobAudioFiles.mLstxJobAudioFiles
' list, so that list must already exist.
Imports System.Xml

Public Class xAudioFilesAudioFileCol
    Implements System.Collections.IEnumerable
    Private mCol As New Collection
    ''' <summary>
    ''' vntIndexKey is either a 1-based position or the key given to AddObject; an unknown key or
    ''' out-of-range position makes the Collection raise.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As xAudioFilesAudioFile
        Get
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property
    Public ReadOnly Property Count() As Long
        Get
            Count = mCol.Count
        End Get
    End Property
    Public Sub Remove(ByVal vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
    Public Shared mLstxAudioFilesAudioFileCol As Generic.List(Of KeyValuePair(Of String, Object))
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator
    End Function
    ''' <summary>
    ''' The list is shared, so each new collection replaces the list seen by all instances.
    ''' </summary>
    Public Sub New()
        mLstxAudioFilesAudioFileCol = New Generic.List(Of KeyValuePair(Of String, Object))
    End Sub
    Public Function AddObjectNode(ByVal varxAudioFilesAudioFileNode As xmlNode, Optional ByVal sKey As String = "") As xAudioFilesAudioFile
        Dim objNewMember As xAudioFilesAudioFile
        objNewMember = New xAudioFilesAudioFile

        objNewMember.LoadXMLNode(varxAudioFilesAudioFileNode)
        AddObjectNode = AddObject(objNewMember, sKey)
        objNewMember = Nothing
    End Function
    Public Function AddObject(ByVal varxAudioFilesAudioFile As xAudioFilesAudioFile, Optional ByVal sKey As String = "") As xAudioFilesAudioFile
        ' An empty key stores the item unkeyed and records it under "AudioFiles:AudioFile"; a key
        ' already in use makes Collection.Add raise before anything is recorded.
        If sKey.Length = 0 Then
            mCol.Add(varxAudioFilesAudioFile)
            xJobAudioFiles.mLstxJobAudioFiles.Add(New KeyValuePair(Of String, Object)("AudioFiles:AudioFile", xAudioFilesAudioFile.mLstxAudioFilesAudioFile))
        Else
            mCol.Add(varxAudioFilesAudioFile, sKey)
            xJobAudioFiles.mLstxJobAudioFiles.Add(New KeyValuePair(Of String, Object)(sKey, xAudioFilesAudioFile.mLstxAudioFilesAudioFile))
        End If
        AddObject = varxAudioFilesAudioFile
    End Function
End Class
