Imports System.IO
Imports GarbeRen.Common.Models

''' <summary>
''' Reads the dispatch notes of the queue folder. New notes wait in its root; the GarbeRen Server
''' moves them into the InProcess, Complete and Failed subfolders.
''' </summary>
Public Module DispatchTools

    Public Function GetPendingJobs(queueFolder As DirectoryInfo) As List(Of DispatchNote)
        Return GetNotes(queueFolder)
    End Function

    Public Function GetInProcessJobs(queueFolder As DirectoryInfo) As List(Of DispatchNote)
        Return GetNotes(New DirectoryInfo(Path.Combine(queueFolder.FullName, "InProcess")))
    End Function

    Public Function GetCompleteJobs(queueFolder As DirectoryInfo) As List(Of DispatchNote)
        Return GetNotes(New DirectoryInfo(Path.Combine(queueFolder.FullName, "Complete")))
    End Function

    Public Function GetFailedJobs(queueFolder As DirectoryInfo) As List(Of DispatchNote)
        Return GetNotes(New DirectoryInfo(Path.Combine(queueFolder.FullName, "Failed")))
    End Function

    ''' <summary>
    ''' The notes directly in the folder. A folder that is not there yet holds none.
    ''' </summary>
    Private Function GetNotes(folder As DirectoryInfo) As List(Of DispatchNote)
        Dim notes As New List(Of DispatchNote)
        If Not folder.Exists Then Return notes
        For Each noteFile As FileInfo In folder.GetFiles("garberen.dispatch.note.*.xml")
            notes.Add(New DispatchNote(noteFile))
        Next
        Return notes
    End Function

End Module
