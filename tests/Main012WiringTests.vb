Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection

''' <summary>
''' 起動時刻管理02.exe (012): the EXE, file and option lists' events reach their handlers through the
''' controls of the main window as the program creates it (set up as Main012ListTests sets it up).
''' Each event is raised by the control itself (its protected On... method), not by calling the handler.
''' </summary>
Public Class Main012WiringTests
    Implements IDisposable
    Private ReadOnly Lists As New Main012ListTests()
    Private ReadOnly State As Type = Assembly.LoadFrom(Path.Combine(MainFolder, "起動時刻管理02.exe")).GetType("App.AppState")

    Public Sub Dispose() Implements IDisposable.Dispose
        Lists.Dispose()
    End Sub

    Private Function S(name As String) As Object
        Return State.GetField(name).GetValue(Nothing)
    End Function

    Private Sub SetS(name As String, value As Object)
        State.GetField(name).SetValue(Nothing, value)
    End Sub

    Private Function Ctl(f As Object, name As String) As Object
        Return Invoke(Lists, "Ctl", f, name)
    End Function

    ''' <summary>Raises a control's event as Windows Forms does, through its protected On... method.</summary>
    Private Shared Sub Raise(control As Object, name As String, e As EventArgs)
        control.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(control, {e})
    End Sub

    <Fact>
    Public Sub DragsOnTheExeAndFileListsAreTaken()
        Dim f As Object = Invoke(Lists, "MainWindow")
        For Each list As String In {"EntryListPicture", "ListPanel"}
            Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, {"/tmp/a.exe"}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            Assert.True(Ctl(f, list).AllowDrop, list)
            Raise(Ctl(f, list), "OnDragEnter", e)
            Assert.Equal(DragDropEffects.Copy, e.Effect)
        Next
    End Sub

    <Fact>
    Public Sub ListMouseEventsReachTheirHandlers()
        Dim f As Object = Invoke(Lists, "MainWindow")
        f.IsDialogShown = False : f.IsItemLoading = False : f.IsMenuShown = False : f.IsPopupShown = False
        SetS("IsTopmostPending", True)
        Raise(Ctl(f, "EntryListPicture"), "OnMouseLeave", EventArgs.Empty)
        Assert.False(S("IsTopmostPending"))
        SetS("IsBold", True)
        Raise(Ctl(f, "ListPanel"), "OnMouseLeave", EventArgs.Empty)
        Assert.False(S("IsBold"))
        f.IsRendering = False : SetS("IsPenDown", True)
        Raise(Ctl(f, "TimelinePanel"), "OnMouseLeave", EventArgs.Empty)
        Assert.False(S("IsPenDown"))
    End Sub

    <Fact>
    Public Sub FileAndOptionListsArePainted()
        Dim f As Object = Invoke(Lists, "MainWindow")
        SetS("AutoSaveEnabled", False)
        f.Hidden = False
        For Each list As String In {"ListPanel", "TimelinePanel"}
            Using image As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(image)
                g.Clear(Color.Magenta)
                Raise(Ctl(f, list), "OnPaint", New PaintEventArgs(g, New Rectangle(0, 0, 400, 300)))
                Assert.NotEqual(Color.Magenta.ToArgb(), image.GetPixel(1, 1).ToArgb())
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ListMenusOpenWithTheirCaptionsAndRemoveItems()
        Dim f As Object = Invoke(Lists, "MainWindow")
        For Each pair As String() In {New String() {"EntryContextMenu", "RemoveEntryMenuItem"}, New String() {"ItemContextMenu", "RemoveFromListMenuItem"}}
            Dim menu As ContextMenuStrip = Ctl(f, pair(0))
            Assert.Same(menu, Ctl(f, pair(1)).Owner)
            Ctl(f, pair(1)).Text = ""
            Raise(menu, "OnOpening", New CancelEventArgs())
            Assert.EndsWith("を一覧から削除", CStr(Ctl(f, pair(1)).Text))
        Next
        Assert.Same(Ctl(f, "OptionContextMenu"), Ctl(f, "RemoveOptionMenuItem").Owner)
        Ctl(f, "OptionTextBox").Text = "x"
        Raise(Ctl(f, "OptionContextMenu"), "OnOpening", New CancelEventArgs())
        Assert.NotEqual("x", CStr(Ctl(f, "OptionTextBox").Text))
    End Sub
End Class
