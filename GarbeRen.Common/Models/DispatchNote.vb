Imports System.IO

Namespace Models
''' <summary>
''' One dispatch note, read from its file in the queue folder: the attributes the job lists show.
''' </summary>
Public Class DispatchNote
    Public Property DispatchNoteFile As FileInfo
    Public Property JobName As String
    Public Property JobNumber As String
    Public Property JobType As String
    Public Property CreatedBy As String

    Public Sub New(noteFile As FileInfo)
        DispatchNoteFile = noteFile
        Dim root As XElement = XDocument.Load(noteFile.FullName).Root
        JobName = root.@JobName
        JobNumber = root.@JobNumber
        JobType = root.@JobType
        CreatedBy = root.@CreatedBy
    End Sub
End Class
End Namespace
