Imports System.IO
Imports Xunit

''' <summary>
''' xUnit builds a new instance for each test, so each test gets its own queue folder, which Dispose
''' removes.
''' </summary>
Public Class DispatchToolsTests
    Implements IDisposable

    ''' <summary>
    ''' A random name under the temp folder keeps the notes of separate runs apart.
    ''' </summary>
    Private ReadOnly queue As DirectoryInfo = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))

    ''' <summary>
    ''' A note of the form the main window writes for a new lot job.
    ''' </summary>
    Private Sub WriteNote(folder As String, jobId As String, jobName As String)
        ' With folder "" this gives the queue root itself, so WriteNote("", …) writes a pending
        ' note; an existing folder is reused.
        Dim dir As DirectoryInfo = Directory.CreateDirectory(Path.Combine(queue.FullName, folder))
        Dim note As New XDocument(New XDeclaration("1.0", Nothing, Nothing),
            <GarbeRenDispatchNote IsRevit="true" Source="GarbeRen" JobId=<%= jobId %> JobName=<%= jobName %> JobNumber="J-7" JobType="Lot"
                ExportFBX="false" ExportIFC="false" ExportXray="true" NotifyEmailAddress="a@b.com" CreatedBy="alice">
                <FileLocations><Job>C:\Jobs\lot.rvt</Job></FileLocations>
            </GarbeRenDispatchNote>)
        ' The name matches garberen.dispatch.note.*.xml, the pattern GetNotes searches for.
        note.Save(Path.Combine(dir.FullName, "garberen.dispatch.note." & jobId & ".xml"))
    End Sub

    <Fact>
    Public Sub EachFolderGoesToItsListWithTheNoteAttributes()
        WriteNote("", "1", "Pending lot")
        WriteNote("InProcess", "2", "Running lot")
        WriteNote("Complete", "3", "Done lot")
        WriteNote("Failed", "4", "Broken lot")
        ' The name misses that pattern, so Assert.Single on the pending list also proves this file
        ' is skipped.
        File.WriteAllText(Path.Combine(queue.FullName, "readme.xml"), "<x/>")

        Dim pending = DispatchTools.GetPendingJobs(queue)
        Assert.Equal("Pending lot", Assert.Single(pending).JobName)
        Assert.Equal("garberen.dispatch.note.1.xml", pending(0).DispatchNoteFile.Name)
        Assert.Equal("J-7", pending(0).JobNumber)
        Assert.Equal("Lot", pending(0).JobType)
        Assert.Equal("alice", pending(0).CreatedBy)
        Assert.Equal("Running lot", Assert.Single(DispatchTools.GetInProcessJobs(queue)).JobName)
        Assert.Equal("Done lot", Assert.Single(DispatchTools.GetCompleteJobs(queue)).JobName)
        Assert.Equal("Broken lot", Assert.Single(DispatchTools.GetFailedJobs(queue)).JobName)
    End Sub

    <Fact>
    Public Sub MissingSubfolderGivesAnEmptyList()
        WriteNote("", "1", "Pending lot")
        ' The Failed subfolder is never created here, so this checks that a missing folder gives
        ' an empty list instead of an error.
        Assert.Empty(DispatchTools.GetFailedJobs(queue))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' True deletes the subfolders and their notes along with the root.
        queue.Delete(True)
    End Sub
End Class
