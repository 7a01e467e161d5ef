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
    ''' <summary>
    ''' One list setup per test class instance, released in Dispose.
    ''' </summary>
    Private ReadOnly Lists As New Main012ListTests()

    Public Sub Dispose() Implements IDisposable.Dispose
        Lists.Dispose()
    End Sub

    Private Function Ctl(f As Object, name As String) As Object
        Return Invoke(Lists, "Ctl", f, name)
    End Function

    ''' <summary>Raises a control's event as Windows Forms does, through its protected On... method.</summary>
    Private Shared Sub Raise(control As Object, name As String, e As EventArgs)
        ' GetMethod matches only an overload whose parameter is exactly the runtime type of e. For
        ' example, DragEventArgs finds OnDragEnter(DragEventArgs) and EventArgs.Empty finds
        ' OnMouseLeave(EventArgs). If no method matches, GetMethod returns Nothing and the Invoke
        ' call throws.
        control.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(control, {e})
    End Sub

    <Fact>
    Public Sub DragsOnTheExeAndFileListsAreTaken()
        Dim f As Object = Invoke(Lists, "MainWindow")
        For Each list As String In {"EntryListPicture", "ListPanel"}
            ' A fresh args object for each list, holding one dropped path with its effect at None,
            ' so a Copy result can only come from that list's own DragEnter handler.
            Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, {"/tmp/a.exe"}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            ' AllowDrop is checked first because a list that refuses drops never receives
            ' DragEnter in a real drag.
            Assert.True(Ctl(f, list).AllowDrop, list)
            Raise(Ctl(f, list), "OnDragEnter", e)
            Assert.Equal(DragDropEffects.Copy, e.Effect)
        Next
    End Sub

    <Fact>
    Public Sub ListMouseEventsReachTheirHandlers()
        Dim f As Object = Invoke(Lists, "MainWindow")
        ' All four window flags are cleared before any of the leave handlers run.
        f.IsDialogShown = False : f.IsItemLoading = False : f.IsMenuShown = False : f.IsPopupShown = False
        SetS("IsTopmostPending", True)
        ' Each leave event is paired with one flag: the EXE list clears IsTopmostPending, the file
        ' list clears IsBold, and the option list clears IsPenDown.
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
    Public Sub FileOptionAndRecordListsArePaintedToTheirSize()
        Dim f As Object = Invoke(Lists, "MainWindow")
        SetS("AutoSaveEnabled", False)
        f.Hidden = False : f.IsActive = True : f.ScaleFactor = 1
        ' Replaces WindowBoundsList with a one-element array of the same element type, so exactly
        ' one record exists to paint.
        SetS("WindowBoundsList", Array.CreateInstance(CType(S("WindowBoundsList"), Array).GetType().GetElementType(), 1))
        ' Gives that single record 1×1 images so the record list has images to draw.
        Invoke(Lists, "SetRecord", 0, "IconImage", New Bitmap(1, 1)) : Invoke(Lists, "SetRecord", 0, "ThumbnailImage", New Bitmap(1, 1))
        For Each list As String In {"ListPanel", "TimelinePanel", "PictureBoxRec"}
            ' Each list is sized to match the bitmap, so its handler lays out for 400×300.
            Ctl(f, list).Size = New Size(400, 300)
            Using image As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(image)
                ' Magenta acts as a marker: any pixel that is no longer magenta was drawn by the
                ' handler.
                g.Clear(Color.Magenta)
                Raise(Ctl(f, list), "OnPaint", New PaintEventArgs(g, New Rectangle(0, 0, 400, 300)))
                ' Something is drawn near the far corner, which a list measured on another control never reaches.
                Assert.True(Enumerable.Range(300, 100).Any(Function(x) Enumerable.Range(200, 100).Any(Function(y) image.GetPixel(x, y).ToArgb() <> Color.Magenta.ToArgb())), list)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TheFourListsTakeTheirPlacesInTheWindow()
        Dim f As Object = Invoke(Lists, "MainWindow")
        f.ScaleFactor = 1
        SetS("AutoSaveEnabled", True)
        ' ZoomLevel is saved and put back around the layout call so later tests see the value they
        ' started with.
        Dim zoom As Object = S("ZoomLevel")
        f.GetType().GetMethod("ApplyLayout", BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(Integer)}, Nothing).Invoke(f, {1})
        SetS("ZoomLevel", zoom)
        ' At scale 1, the three lists sit in a row at y 240 with height 120 and a 16-pixel gap:
        ' 8+264+16 gives 288, and 288+312+16 gives 616. The record list sits below at 240+120+16 =
        ' 376 and spans 8 to 952, the right edge of the third list.
        Dim places As New Dictionary(Of String, Rectangle) From {{"EntryListPicture", New Rectangle(8, 240, 264, 120)}, {"ListPanel", New Rectangle(288, 240, 312, 120)}, {"TimelinePanel", New Rectangle(616, 240, 336, 120)}, {"PictureBoxRec", New Rectangle(8, 376, 944, 152)}}
        For Each place In places
            Assert.Equal(place.Value, CType(Ctl(f, place.Key).Bounds, Rectangle))
            Assert.Same(f, Ctl(f, place.Key).Parent)
        Next
    End Sub

    <Fact>
    Public Sub ListMenusOpenWithTheirCaptionsAndRemoveItems()
        Dim f As Object = Invoke(Lists, "MainWindow")
        For Each pair As String() In {New String() {"EntryContextMenu", "RemoveEntryMenuItem"}, New String() {"ItemContextMenu", "RemoveFromListMenuItem"}}
            Dim menu As ContextMenuStrip = Ctl(f, pair(0))
            Assert.Same(menu, Ctl(f, pair(1)).Owner)
            ' Blanking the caption first proves that the Opening handler wrote the caption that is
            ' checked next.
            Ctl(f, pair(1)).Text = ""
            Raise(menu, "OnOpening", New CancelEventArgs())
            Assert.EndsWith("を一覧から削除", CStr(Ctl(f, pair(1)).Text))
        Next
        Assert.Same(Ctl(f, "OptionContextMenu"), Ctl(f, "RemoveOptionMenuItem").Owner)
        Ctl(f, "OptionTextBox").Text = "x"
        Raise(Ctl(f, "OptionContextMenu"), "OnOpening", New CancelEventArgs())
        ' Opening the option menu must replace the text in the option box.
        Assert.NotEqual("x", CStr(Ctl(f, "OptionTextBox").Text))
    End Sub

    <Fact>
    Public Sub ExitDialogFramesItsButtonsAndCountsAMoveOverIt()
        Dim f As Object = Invoke(Lists, "MainWindow")
        f.ScaleFactor = 1
        Dim dialog As Form = Activator.CreateInstance(StateType.Assembly.GetType("App.ExitConfirmForm"))
        ' The dialog's idle timer is stopped so it cannot fire while the test paints and moves the
        ' mouse.
        dialog.GetType().GetProperty("IdleTimer", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(dialog).Enabled = False
        ' IsPlaying is saved because the mouse move sets it, and the test restores it afterwards.
        Dim saved As Object = S("IsPlaying")
        Using image As New Bitmap(304, 107), g As Graphics = Graphics.FromImage(image)
            Raise(dialog, "OnPaint", New PaintEventArgs(g, New Rectangle(0, 0, 304, 107)))
            ' The pixel at (14,60) lies on the green frame drawn around the dialog's buttons.
            Assert.Equal(Color.Green.ToArgb(), image.GetPixel(14, 60).ToArgb())
        End Using
        ' A move at (5,5) with no button pressed counts as a move over the dialog and sets
        ' IsPlaying.
        Raise(dialog, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
        Assert.True(S("IsPlaying"))
        SetS("IsPlaying", saved)
        dialog.Dispose()
    End Sub

    <Fact>
    Public Sub ExeAndFileMenusOpenTheItemsFolder()
        Dim f As Object = Invoke(Lists, "MainWindow")
        Dim bin As String = Path.Combine(Path.GetTempPath(), "main012-bin-" & Guid.NewGuid().ToString("N"))
        Dim opened As String = Path.Combine(bin, "opened")
        Directory.CreateDirectory(bin)
        File.WriteAllText(Path.Combine(bin, "Explorer.exe"), "#!/bin/sh" & vbLf & "echo ""$*"" >> '" & opened & "'" & vbLf)
        ' The script needs its execute bit so it can be run from PATH.
        Process.Start("chmod", "+x '" & Path.Combine(bin, "Explorer.exe") & "'").WaitForExit()
        Dim savedPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The bin folder is put first on PATH, with ":" as the separator, so it is found before
        ' any other program of that name.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & savedPath)
        Try
            ' Selects row 1 in both the EXE list and the file list, whose titles are the paths
            ' expected below.
            SetS("ClickCount", 1) : SetS("DragStartX", 1)
            Dim exe As String = CType(S("MenuItems"), Array).GetValue(1).Title
            Dim doc As String = CType(S("AlternateMenuItems"), Array).GetValue(1).Title
            ' Each entry holds the menu, its open-folder item, its details item and the path the
            ' folder opener must receive.
            For Each pair As String() In {New String() {"EntryContextMenu", "PopupItem03", "PopupItem04", exe}, New String() {"ItemContextMenu", "PopupItem08", "PopupItem09", doc}}
                Raise(Ctl(f, pair(0)), "OnOpening", New CancelEventArgs())
                Assert.Same(Ctl(f, pair(0)), Ctl(f, pair(1)).Owner)
                Assert.EndsWith("フォルダを開く", CStr(Ctl(f, pair(1)).Text))
                Assert.EndsWith("の詳細情報", CStr(Ctl(f, pair(2)).Text))
                Ctl(f, pair(1)).PerformClick()
                ' The opener runs as a separate process, so the opened file is polled for up to 5
                ' seconds until it holds the path.
                Dim deadline As Date = Now.AddSeconds(5)
                Do Until File.Exists(opened) AndAlso File.ReadAllText(opened).Contains(pair(3)) OrElse Now > deadline
                    Threading.Thread.Sleep(50)
                Loop
                ' The opener receives "/Select," followed by the item's path.
                Assert.Contains("/Select," & pair(3), File.ReadAllText(opened))
            Next
        Finally
            Environment.SetEnvironmentVariable("PATH", savedPath)
            Directory.Delete(bin, True)
        End Try
    End Sub
    <Fact>
    Public Sub TimeSpinnersWrapAgainAfterAMinuteChangeWithNoRecords()
        Dim f As Object = Invoke(Lists, "MainWindow")
        SetS("AutoSaveEnabled", False)
        For Each spinner As String In {"NumericUpDown1", "NumericUpDown3"} ' minutes, then seconds
            ' With no records, each spinner wraps from 60 back to 0.
            Ctl(f, spinner).Value = 60
            Assert.Equal(0D, CDec(Ctl(f, spinner).Value))
        Next
    End Sub
    <Fact>
    Public Sub ExeListPaintedWithItsSelectedRowAndRunColumn()
        Dim f As Object = Invoke(Lists, "MainWindow")
        SetS("AutoSaveEnabled", False) : SetS("ScaleFactor", 0.0F)
        f.Hidden = False : f.ScaleFactor = 1 : Ctl(f, "EntryListPicture").Size = New Size(300, 200)
        Using image As New Bitmap(300, 200), g As Graphics = Graphics.FromImage(image)
            g.Clear(Color.Magenta)
            Raise(Ctl(f, "EntryListPicture"), "OnPaint", New PaintEventArgs(g, New Rectangle(0, 0, 300, 200)))
            Assert.Equal(Color.Blue.ToArgb(), image.GetPixel(295, 2).ToArgb()) ' the one EXE, selected (ClickCount 0)
        End Using
        ' The hit region starts 30 pixels in, scaled by _dpiScale. For example, a scale of 1.5
        ' gives 45.
        Assert.Equal(CInt(30 * CSng(f._dpiScale)), CInt(GetField(f, "_hitRegionStart")))
        ' The hit region is exactly as wide as one EXE row is high.
        Assert.Equal(S("ExeRowHeight"), GetField(f, "_hitRegionWidth"))
    End Sub
End Class
