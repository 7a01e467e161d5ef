Imports System.ComponentModel
Imports System.IO

''' <summary>
''' The user-profile search behind the missing-files screen (MainForm2). It talks with MainForm2
''' through LinkTracker: StartupFolder is the root to index, NoneLabel the name to find, IsEnabled
''' asks for a folder, IsChanged asks to stop; IsTracking, TrackingLabel and PendingPath report
''' progress, IsWaiting the end, LinkQueue and LinkCount the hits.
''' </summary>
Public Class SearchWorkerForm
    Inherits Form

    Friend WithEvents InitialSearchWorker As New BackgroundWorker
    Friend WithEvents FileSearchWorker As New BackgroundWorker

    ''' <summary>Indexes every folder and file under StartupFolder into TrackedTargets and TrackedFiles.</summary>
    Private Sub InitialSearchWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles InitialSearchWorker.DoWork
        LinkTracker.IsWaiting = False
        LinkTracker.IsTracking = True
        LinkTracker.TrackingLabel = "初期検索中"
        Dim folders As New List(Of LinkTracker.TrackedTarget)
        Dim files As New List(Of LinkTracker.TrackedFile)
        Dim pending As New Stack(Of String)
        pending.Push(LinkTracker.StartupFolder)
        Do While pending.Count > 0 And LinkTracker.IsChanged = False
            Dim folder As String = pending.Pop()
            LinkTracker.PendingPath = folder
            folders.Add(New LinkTracker.TrackedTarget With {.Path = folder})
            Try
                For Each child As String In Directory.GetDirectories(folder)
                    pending.Push(child)
                Next
                For Each found As String In Directory.GetFiles(folder)
                    files.Add(New LinkTracker.TrackedFile With {.Title = Path.GetFileName(found), .Location = found})
                Next
            Catch ex As Exception
                ' A folder that cannot be read is left out of the index.
            End Try
        Loop
        LinkTracker.TrackedTargets = folders.ToArray()
        LinkTracker.TrackedFiles = files.ToArray()
        LinkTracker.IsInitialized = True
        LinkTracker.IsTracking = False
        LinkTracker.IsWaiting = True
    End Sub

    ''' <summary>Finds the indexed files, or folders for a folder row, named NoneLabel.</summary>
    Private Sub FileSearchWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles FileSearchWorker.DoWork
        LinkTracker.IsWaiting = False
        LinkTracker.IsTracking = True
        LinkTracker.TrackingLabel = "検索中"
        Dim hits As New List(Of String)
        Dim name As String = Path.GetFileName(LinkTracker.NoneLabel).ToLower()
        If LinkTracker.IsEnabled Then
            For Each folder As LinkTracker.TrackedTarget In LinkTracker.TrackedTargets
                If LinkTracker.IsChanged Then Exit For
                If folder.Path <> "" AndAlso Path.GetFileName(folder.Path).ToLower() = name Then hits.Add(folder.Path)
            Next
        Else
            For Each found As LinkTracker.TrackedFile In LinkTracker.TrackedFiles
                If LinkTracker.IsChanged Then Exit For
                LinkTracker.PendingPath = found.Location
                If found.Title <> "" AndAlso found.Title.ToLower() = name Then hits.Add(found.Location)
            Next
        End If
        LinkTracker.LinkQueue = hits.ToArray()
        LinkTracker.LinkCount = hits.Count
        LinkTracker.IsTracking = False
        LinkTracker.IsWaiting = True
    End Sub
End Class
