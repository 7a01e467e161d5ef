' Builds the application's two shortcut menus from the files in seven numbered folders beneath
' AppState.ErrorText, and provides helpers that resolve a shortcut and split a command line. Each
' shortcut goes through ResolveShortcut. A target that is an .exe goes to AppState.MenuItems, and
' any other file or folder goes to AppState.AlternateMenuItems. Both lists use Title, the full
' target path, to skip duplicates, stop growing at a size limit, and leave slot 0 out of sorting.
' LoadShortcutMenus fills both lists with icons in one pass and then raises the loaded flags,
' while CollectExecutables and CollectDocuments fill only names and paths before calling their own
' bubble sorts.
Partial Public Class MainForm2
    Inherits Form

    ''' <summary>
    ''' Set to True only at the end of LoadShortcutMenus, after all seven folders have been scanned.
    ''' </summary>
    Private _isMenuLoaded As Boolean

    ''' <summary>
    ''' Resolves every file in folders 短切Menu1 to 短切Menu7 and sorts each existing target by its
    ''' extension. .exe files become program entries with an icon and a tinted hover image. Other
    ''' files and folders become entries in the alternate list. A missing menu folder is skipped
    ''' without error, and so is a target that no longer exists.
    ''' </summary>
    Private Sub LoadShortcutMenus()
        Dim blankBitmap As New Bitmap(1, 1)
        Dim menuNo As Integer
        For menuNo = 1 To 7
            ' The folder path is kept in AppState.SavedStatusText rather than in a local, so it is
            ' overwritten for each menu number. After the loop it holds the last path tried,
            ' ending in 短切Menu7.
            AppState.SavedStatusText = AppState.ErrorText & "\短切Menu" & menuNo
            If IO.Directory.Exists(AppState.SavedStatusText) Then

                ' GetFiles returns every file, not only shortcuts; ResolveShortcut gives the other
                ' files an empty target, so they fail the existence test below.
                Dim files() As String = IO.Directory.GetFiles(AppState.SavedStatusText)
                Dim fileIndex As Integer
                For fileIndex = 0 To files.Length - 1
                    Dim shortcutFile As String = files(fileIndex)
                    Dim targetPath As String = ""
                    Dim iconPath As String = ""
                    Dim targetExists As Boolean
                    ResolveShortcut(shortcutFile, targetPath, iconPath, targetExists)
                    ' Targets that no longer exist, and URL targets that are not paths, drop out
                    ' here.
                    If IO.File.Exists(targetPath) = True Or IO.Directory.Exists(targetPath) Then
                        Dim extension As String
                        extension = IO.Path.GetExtension(targetPath)
                        If extension.ToLower = ".exe" Then
                            ' The limit is tested before an entry is appended. With PollIntervalMs
                            ' = 3, appends happen while Length is 1 to 4, so the list can reach 5
                            ' slots.
                            If AppState.MenuItems.Length - 1 <= AppState.PollIntervalMs Then
                                Dim found As Boolean
                                found = False
                                Dim itemIndex As Integer
                                For itemIndex = 0 To AppState.MenuItems.Length - 1
                                    Dim itemPath As String
                                    itemPath = AppState.MenuItems(itemIndex).Title
                                    ' The comparison ignores case, so C:\App\Tool.EXE matches
                                    ' c:\app\tool.exe. Adding the same space to both sides does
                                    ' not change whether they are equal.
                                    If (itemPath & " ").ToLower = (targetPath & " ").ToLower Then
                                        found = True
                                        ' Moving the index past the upper bound ends the For loop
                                        ' after the first match.
                                        itemIndex = AppState.MenuItems.Length
                                    End If
                                Next

                                Dim selfPath As String
                                selfPath = Application.ExecutablePath
                                ' Only file names are compared, so a program with the same file
                                ' name as this application is left out whatever folder it is in.
                                If IO.Path.GetFileName(selfPath).ToLower = IO.Path.GetFileName(targetPath).ToLower Then
                                    found = True
                                End If

                                If found = False Then
                                    If IO.Path.GetExtension(targetPath).ToLower = ".exe" Then


                                        Dim lastIndex As Integer
                                        lastIndex = AppState.MenuItems.Length - 1
                                        ' An empty Path in slot 0 marks a list that has not
                                        ' started yet. That slot gets placeholder text and the
                                        ' default normal and pressed icons instead of the target's
                                        ' icon.
                                        If AppState.MenuItems(0).Path = "" Then
                                            AppState.MenuItems(0).Path = "なし"
                                            AppState.MenuItems(0).Title = "なし"
                                            AppState.MenuItems(0).Caption = "なし"
                                            AppState.MenuItems(0).NormalBitmap = CType(AppState.NormalIcon.Clone, Bitmap)
                                            AppState.MenuItems(0).HoverBitmap = CType(AppState.PressedIcon.Clone, Bitmap)
                                        ElseIf IO.File.Exists(targetPath) = True Then
                                            ' ReDim Preserve keeps the existing entries and adds
                                            ' one slot. The new slot gets the program's icon and a
                                            ' hover copy tinted through CreateTintedBitmap, and it
                                            ' starts selected and hidden.
                                            ReDim Preserve AppState.MenuItems(lastIndex + 1)
                                            lastIndex = lastIndex + 1
                                            AppState.MenuItems(lastIndex).NormalBitmap = CType(GetPathIcon(targetPath).Clone, Bitmap)
                                            AppState.MenuItems(lastIndex).IsSelected = True
                                            AppState.MenuItems(lastIndex).IsVisible = False
                                            AppState.MenuItems(lastIndex).Caption = ".exe"
                                            AppState.MenuItems(lastIndex).HoverBitmap = CreateTintedBitmap(AppState.MenuItems(lastIndex).NormalBitmap, "exe", 100)
                                        End If

                                        ' lastIndex still points at the final slot. In a one-slot
                                        ' list that is slot 0, so the first program's Title and
                                        ' Path land there while its Caption keeps the placeholder
                                        ' text.
                                        AppState.MenuItems(lastIndex).Title = targetPath
                                        ' Path holds the display name; for example,
                                        ' C:\Tools\app.exe gives app.
                                        AppState.MenuItems(lastIndex).Path = IO.Path.GetFileNameWithoutExtension(targetPath)

                                    End If
                                End If
                            End If
                        Else

                            ' Uses the same test-before-append limit as the program list, with
                            ' SaveIntervalMs as the bound.
                            If AppState.AlternateMenuItems.Length - 1 <= AppState.SaveIntervalMs Then
                                If IO.File.Exists(targetPath) = True Then
                                    Dim found As Boolean
                                    found = False
                                    Dim itemIndex As Integer
                                    For itemIndex = 0 To AppState.AlternateMenuItems.Length - 1
                                        Dim itemPath As String
                                        itemPath = AppState.AlternateMenuItems(itemIndex).Title
                                        ' This duplicate test compares Title exactly, so two paths
                                        ' that differ only in case count as different entries.
                                        If itemPath = targetPath Then
                                            found = True
                                            itemIndex = AppState.AlternateMenuItems.Length
                                        End If
                                    Next
                                    If found = False Then
                                        If IO.Path.GetExtension(targetPath).ToLower <> ".exe" Then
                                            If AppState.AlternateMenuItems(0).Path = "" Then
                                                AppState.AlternateMenuItems(0).Path = "なし"
                                                AppState.AlternateMenuItems(0).Title = "なし"
                                                AppState.AlternateMenuItems(0).Caption = "なし"
                                                AppState.AlternateMenuItems(0).NormalBitmap = CType(AppState.NormalIcon.Clone, Bitmap)
                                                AppState.AlternateMenuItems(0).HoverBitmap = CType(AppState.PressedIcon.Clone, Bitmap)
                                            Else
                                                ' Grows the array by one; for a file entry only the
                                                ' normal icon, taken from GetPathIcon, is set here.
                                                ReDim Preserve AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1 + 1)
                                                AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).NormalBitmap = CType(GetPathIcon(targetPath).Clone, Bitmap)
                                            End If

                                            AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).Title = targetPath
                                            AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).Path = IO.Path.GetFileNameWithoutExtension(targetPath)
                                            ' Caption keeps the extension with its dot, such as
                                            ' .txt, and SortDocuments uses it as its first sort
                                            ' key.
                                            AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).Caption = IO.Path.GetExtension(targetPath)

                                        End If
                                    End If

                                ElseIf IO.Directory.Exists(targetPath) Then
                                    ' Folder targets are not filtered by extension, so any
                                    ' existing folder is accepted.
                                    Dim found As Boolean
                                    found = False
                                    Dim itemIndex As Integer
                                    For itemIndex = 0 To AppState.AlternateMenuItems.Length - 1
                                        Dim itemPath As String
                                        itemPath = AppState.AlternateMenuItems(itemIndex).Title
                                        If itemPath = targetPath Then
                                            found = True
                                            itemIndex = AppState.AlternateMenuItems.Length
                                        End If
                                    Next

                                    If found = False Then
                                        If AppState.AlternateMenuItems(0).Path = "" Then
                                            AppState.AlternateMenuItems(0).Path = "なし"
                                            AppState.AlternateMenuItems(0).Title = "なし"
                                            AppState.AlternateMenuItems(0).Caption = "なし"
                                            AppState.AlternateMenuItems(0).NormalBitmap = CType(AppState.NormalIcon.Clone, Bitmap)
                                            AppState.AlternateMenuItems(0).HoverBitmap = CType(AppState.PressedIcon.Clone, Bitmap)
                                        Else
                                            ReDim Preserve AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1 + 1)
                                            ' Folders share the folder image from Media.Assets,
                                            ' and their hover image is tinted with "file" instead
                                            ' of "exe".
                                            AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).NormalBitmap = CType(Media.Assets.FolderImage.Clone, Bitmap)
                                            AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).HoverBitmap = CreateTintedBitmap(AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).NormalBitmap, "file", 100)
                                        End If
                                        AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).Title = targetPath
                                        AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).Path = IO.Path.GetFileNameWithoutExtension(targetPath)
                                        ' An empty Caption together with IsFolder marks a folder
                                        ' entry. Under SortDocuments an empty caption sorts ahead
                                        ' of every extension.
                                        AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).Caption = ""
                                        AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).IsVisible = True
                                        AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).IsFolder = True
                                    End If

                                End If
                            End If
                        End If
                    End If
                Next

            End If

        Next

        ' The flags are raised only after both lists are complete, and before the StartPlayback
        ' and StopPlayback pair runs.
        _isMenuLoaded = True
        _isInitialized = True
        StartPlayback()
        StopPlayback()


    End Sub
    ''' <summary>
    ''' Rebuilds only the program list from the same folders and with the same limit as
    ''' LoadShortcutMenus. It creates no icons, does not leave out this application's own file, and
    ''' tests duplicates by exact Title. It sorts the list once all folders have been read.
    ''' </summary>
    Private Sub CollectExecutables()
        Dim blankBitmap As New Bitmap(1, 1)
        Dim menuNo As Integer
        For menuNo = 1 To 7
            AppState.SavedStatusText = AppState.ErrorText & "\短切Menu" & menuNo
            If IO.Directory.Exists(AppState.SavedStatusText) Then

                Dim files() As String = IO.Directory.GetFiles(AppState.SavedStatusText)
                Dim fileIndex As Integer
                For fileIndex = 0 To files.Length - 1
                    Dim shortcutFile As String = files(fileIndex)
                    Dim targetPath As String = ""
                    Dim iconPath As String = ""
                    Dim targetExists As Boolean
                    ResolveShortcut(shortcutFile, targetPath, iconPath, targetExists)

                    If AppState.MenuItems.Length - 1 <= AppState.PollIntervalMs Then
                        ' Only files are accepted, so a folder is never added even if its name
                        ' ends in .exe.
                        If IO.File.Exists(targetPath) = True Then
                            Dim found As Boolean
                            found = False
                            Dim itemIndex As Integer
                            For itemIndex = 0 To AppState.MenuItems.Length - 1
                                Dim itemPath As String
                                itemPath = AppState.MenuItems(itemIndex).Title
                                If itemPath = targetPath Then
                                    found = True
                                    itemIndex = AppState.MenuItems.Length
                                End If
                            Next

                            If found = False Then
                                If IO.Path.GetExtension(targetPath).ToLower = ".exe" Then
                                    ' As in LoadShortcutMenus, an empty slot 0 first gets
                                    ' placeholder text. In a one-slot list, the Title and Path
                                    ' lines below then write the first program into slot 0.
                                    If AppState.MenuItems(0).Path = "" Then
                                        AppState.MenuItems(0).Path = "なし"
                                        AppState.MenuItems(0).Title = "なし"
                                        AppState.MenuItems(0).Caption = "なし"
                                    Else
                                        ReDim Preserve AppState.MenuItems(AppState.MenuItems.Length - 1 + 1)
                                    End If

                                    AppState.MenuItems(AppState.MenuItems.Length - 1).Title = targetPath
                                    AppState.MenuItems(AppState.MenuItems.Length - 1).Path = IO.Path.GetFileNameWithoutExtension(targetPath)
                                End If
                            End If
                        End If
                    End If
                Next

            End If

        Next
        ' Sorting runs once, after all seven folders are read, so newly added entries are ordered
        ' together with the existing ones.
        SortExecutables()
    End Sub
    ''' <summary>
    ''' Bubble-sorts MenuItems from index 1 upward, so slot 0 is never compared or moved. The key is
    ''' the lower-cased Path, with ties broken by the lower-cased full Title. For example, slots 1
    ''' to 3 holding b, a (C:\y\a.exe) and a (C:\x\a.exe) end as a (C:\x), a (C:\y), b.
    ''' </summary>
    Private Sub SortExecutables()
        Dim pass As Integer
        Dim index As Integer

        ' Length-1 passes are enough to finish the order. A list of one or two slots makes no
        ' comparisons at all.
        For pass = 1 To AppState.MenuItems.Length - 1
            ' The upper bound of Length-2 keeps index+1 inside the array.
            For index = 1 To AppState.MenuItems.Length - 1 - 1
                Dim itemTitle As String = AppState.MenuItems(index).Title
                Dim itemName As String = AppState.MenuItems(index).Path

                Dim nextItemTitle As String = AppState.MenuItems(index + 1).Title
                Dim nextItemName As String = AppState.MenuItems(index + 1).Path

                ' Lower-casing both names makes the order ignore case.
                If itemName.ToLower > nextItemName.ToLower Then
                    Dim temp As AppState.MenuItem
                    temp = AppState.MenuItems(index + 1)
                    AppState.MenuItems(index + 1) = AppState.MenuItems(index)
                    AppState.MenuItems(index) = temp

                ElseIf itemName.ToLower = nextItemName.ToLower Then

                    If itemTitle.ToLower > nextItemTitle.ToLower Then
                        Dim temp As AppState.MenuItem
                        temp = AppState.MenuItems(index + 1)
                        AppState.MenuItems(index + 1) = AppState.MenuItems(index)
                        AppState.MenuItems(index) = temp

                    End If

                End If

            Next index

        Next pass

    End Sub
    ''' <summary>
    ''' Rebuilds the alternate list from file targets only; folders are not added here, and no icons
    ''' are made. It sorts by extension once all folders have been read.
    ''' </summary>
    Private Sub CollectDocuments()
        Dim menuNo As Integer
        For menuNo = 1 To 7
            AppState.SavedStatusText = AppState.ErrorText & "\短切Menu" & menuNo
            If IO.Directory.Exists(AppState.SavedStatusText) Then
                Dim files() As String = IO.Directory.GetFiles(AppState.SavedStatusText)
                Dim fileIndex As Integer
                For fileIndex = 0 To files.Length - 1

                    ' This limit is stricter than in LoadShortcutMenus and is checked before each
                    ' shortcut is read. With SaveIntervalMs = 3, appends stop once the list has 3
                    ' slots.
                    If AppState.AlternateMenuItems.Length < AppState.SaveIntervalMs Then


                        Dim shortcutFile As String = files(fileIndex)
                        Dim targetPath As String = ""
                        Dim iconPath As String = ""
                        Dim targetExists As Boolean
                        ResolveShortcut(shortcutFile, targetPath, iconPath, targetExists)

                        If IO.File.Exists(targetPath) Then
                            Dim found As Boolean
                            found = False
                            Dim itemIndex As Integer
                            For itemIndex = 0 To AppState.AlternateMenuItems.Length - 1
                                Dim itemPath As String
                                itemPath = AppState.AlternateMenuItems(itemIndex).Title
                                If itemPath = targetPath Then
                                    found = True
                                    itemIndex = AppState.AlternateMenuItems.Length
                                End If
                            Next

                            If found = False Then
                                ' .exe targets are left for the program list.
                                If IO.Path.GetExtension(targetPath).ToLower <> ".exe" Then
                                    If AppState.AlternateMenuItems(0).Path = "" Then
                                        AppState.AlternateMenuItems(0).Path = "なし"
                                        AppState.AlternateMenuItems(0).Title = "なし"
                                        AppState.AlternateMenuItems(0).Caption = "なし"
                                    Else
                                        ReDim Preserve AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1 + 1)
                                    End If

                                    AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).Title = targetPath
                                    AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).Path = IO.Path.GetFileNameWithoutExtension(targetPath)
                                    AppState.AlternateMenuItems(AppState.AlternateMenuItems.Length - 1).Caption = IO.Path.GetExtension(targetPath)
                                End If
                            End If
                        End If
                    End If

                Next

            End If

        Next
        SortDocuments()
    End Sub
    ''' <summary>
    ''' Bubble-sorts AlternateMenuItems from slot 1 upward. Entries are grouped by the lower-cased
    ''' Caption (the extension), then ordered by display name and finally by full path. For example,
    ''' a.txt, b.doc, a.doc becomes a.doc, b.doc, a.txt.
    ''' </summary>
    Private Sub SortDocuments()

        Dim pass As Integer
        For pass = 1 To AppState.AlternateMenuItems.Length - 1
            Dim index As Integer
            For index = 1 To AppState.AlternateMenuItems.Length - 1 - 1
                Dim itemTitle As String = AppState.AlternateMenuItems(index).Title
                Dim itemName As String = AppState.AlternateMenuItems(index).Path
                Dim itemCaption As String = AppState.AlternateMenuItems(index).Caption
                Dim nextItemTitle As String = AppState.AlternateMenuItems(index + 1).Title
                Dim nextItemName As String = AppState.AlternateMenuItems(index + 1).Path
                Dim nextItemCaption As String = AppState.AlternateMenuItems(index + 1).Caption
                ' Folder entries from LoadShortcutMenus have an empty Caption and so move ahead of
                ' all files.
                If itemCaption.ToLower > nextItemCaption.ToLower Then
                    Dim temp As AppState.MenuItem
                    temp = AppState.AlternateMenuItems(index + 1)
                    AppState.AlternateMenuItems(index + 1) = AppState.AlternateMenuItems(index)
                    AppState.AlternateMenuItems(index) = temp

                ElseIf itemCaption.ToLower = nextItemCaption.ToLower Then
                    If itemName.ToLower > nextItemName.ToLower Then
                        Dim temp As AppState.MenuItem
                        temp = AppState.AlternateMenuItems(index + 1)
                        AppState.AlternateMenuItems(index + 1) = AppState.AlternateMenuItems(index)
                        AppState.AlternateMenuItems(index) = temp

                    ElseIf itemName.ToLower = nextItemName.ToLower Then

                        If itemTitle.ToLower > nextItemTitle.ToLower Then
                            Dim temp As AppState.MenuItem
                            temp = AppState.AlternateMenuItems(index + 1)
                            AppState.AlternateMenuItems(index + 1) = AppState.AlternateMenuItems(index)
                            AppState.AlternateMenuItems(index) = temp

                        End If

                    End If

                End If
            Next index

        Next pass

    End Sub

    ''' <summary>
    ''' Reads an existing shortcut through WScript.Shell. Save is never called, so the file is left
    ''' unchanged. Every file in a menu folder passes through here; CreateShortcut only accepts
    ''' names ending in .lnk or .url, so any other name gives an empty target.
    ''' </summary>
    Public Sub ResolveShortcut(ByVal shortcutFile As String, ByRef targetPath As String, ByRef iconPath As String, ByRef targetExists As Boolean)

        Dim sourcePath As String
        Dim linkPath As String
        Dim iconLength As Integer
        Dim wshShell As Object
        ' Lower-casing lets names ending in .LNK or .Url pass the filter.
        Dim shortcutExt As String = IO.Path.GetExtension(shortcutFile).ToLower
        If shortcutExt <> ".lnk" And shortcutExt <> ".url" Then
            ' iconPath is not assigned on this early exit, so the caller's value stays as it was.
            targetPath = ""
            targetExists = False
            Exit Sub
        End If
        ' The COM object is late-bound, so the member names below are resolved at run time without
        ' regard to case.
        wshShell = CreateObject("WScript.Shell")

        Dim shortcut As Object
        Dim target As Object

        sourcePath = shortcutFile
        linkPath = sourcePath
        shortcut = wshShell.createshortcut(linkPath)
        ' For a .url shortcut, TargetPath is the URL text, which normally fails both existence
        ' tests below.
        target = shortcut.targetpath
        targetPath = target
        ' The URL shortcut object has no Arguments property, so ShortcutArguments is cleared
        ' instead of read. It is rewritten on every call that gets this far, so it reflects only
        ' the latest shortcut.
        If shortcutExt = ".url" Then
            ShortcutArguments = ""
        Else
            ShortcutArguments = shortcut.arguments
        End If

        ' targetExists becomes True for an existing file or an existing folder.
        targetExists = False
        If IO.File.Exists(targetPath) Then
            targetExists = True
        ElseIf IO.Directory.Exists(targetPath) Then
            targetExists = True
        End If
        Dim iconLocation As String



        ' For .url files, iconPath is cleared and the sub returns without reading IconLocation.
        If shortcutExt = ".url" Then
            iconPath = ""
            Exit Sub
        End If
        iconPath = shortcut.Iconlocation.ToString
        iconLocation = shortcut.Iconlocation.ToString

        ' IconLocation has the form path,index. The loop scans from the right for the last comma
        ' and keeps what comes before it; for example, C:\Windows\notepad.exe,0 gives
        ' C:\Windows\notepad.exe. Setting position to 1 ends the loop, and without any comma the
        ' whole string is kept.
        iconLength = Len(iconLocation)
        Dim position As Integer
        For position = Len(iconLocation) To 1 Step -1
            If Mid(iconLocation, position, 1) = "," Then
                iconLength = position - 1
                position = 1
            End If
        Next

        iconLocation = Mid(iconLocation, 1, iconLength)
        iconPath = iconLocation

    End Sub

    ''' <summary>
    ''' Splits a command line into drive-letter paths and a switch part, and leaves all outputs
    ''' untouched when the input is empty. A path starts after a space or quote that is followed by
    ''' a letter and :\. It runs to the next path start or to the first slash, whichever comes
    ''' first, minus trailing spaces and quotes, so unquoted paths that contain spaces stay whole.
    ''' If the text left over contains a slash, it becomes the switch part.
    ''' </summary>
    Public Sub SplitCommandLine(ByVal commandLine As String, ByRef exePath As String, ByRef arguments() As String _
    , ByRef optionText As String, ByVal extension As String)
        Dim lastPos As Integer
        Dim firstPos As Integer
        Dim remaining As String
        Dim pathStarts() As Integer
        Dim startTime As Date
        Dim paths() As String
        Dim pathCount As Integer
        Dim ch As String
        Dim pathEnds() As Integer
        Dim endTime As Date
        Dim optionPart As String
        Dim workText As String
        Dim quote As String
        quote = Chr(34)
        If commandLine = "" Then
            Exit Sub
        End If
        startTime = Now
        ReDim pathStarts(0)
        pathCount = 0
        ' The padding gives a path at the very start a space before it, and a space after the last
        ' path. Positions are 1-based because Mid is used throughout.
        commandLine = " " & commandLine & " "
        remaining = commandLine
        workText = ""
        Dim i As Integer
        For i = 1 To Len(commandLine)
            Dim foundPath As Boolean
            Dim nextChar As String
            Dim nextCharCopy As String
            ch = Mid(commandLine, i, 1)
            foundPath = False
            ' For the padded text "C:\Tools\app.exe" /s D:\data\in.txt, with a space at each end,
            ' the quote at position 2 and the space at position 23 qualify, giving path starts 3
            ' and 24.
            If ch = " " Or ch = quote Then
                nextChar = Mid(commandLine, i + 1, 1).ToLower
                nextCharCopy = Mid(commandLine, i + 1, 1).ToLower
                If "a" <= nextChar And nextChar <= "z" Then
                    nextChar = Mid(commandLine, i + 2, 2)
                    If nextChar = ":\" Then
                        If ch = quote Then
                            Dim prevChar As String
                            ' A quote directly after a letter, as in abc"C:\x, is not treated as
                            ' the start of a path.
                            prevChar = Mid(commandLine, i - 1, 1).ToLower
                            If "a" <= prevChar And prevChar <= "z" Then
                                Continue For
                            End If
                        End If
                        foundPath = True
                        pathCount = pathCount + 1
                        ReDim Preserve pathStarts(pathCount)
                        ' pathStarts(0) is never used, so the entries line up with path numbers 1
                        ' to pathCount.
                        pathStarts(pathCount) = i + 1
                    End If

                End If
            End If
        Next

        ReDim pathEnds(pathCount)
        For i = 1 To pathCount
            Dim startPos As Integer
            Dim endPos As Integer
            startPos = pathStarts(i)
            If i = pathCount Then
                ' The last path may run to the end of the padded text; every other path stops
                ' where the next one begins.
                endPos = Len(commandLine)
            Else
                endPos = pathStarts(i + 1)
            End If
            Dim j As Integer
            For j = startPos To endPos
                ch = Mid(commandLine, j, 1)
                ' A slash cuts the path short. In the example, the /s at position 21 limits path 1
                ' to position 20, and setting j to 10000 ends the scan.
                If ch = "/" Then
                    endPos = j - 1
                    j = 10000
                End If
            Next

            Dim k As Integer
            ' Walking back from endPos-1 skips trailing quotes and spaces. In the example, path 1
            ' ends at 18 (the final e of app.exe) and path 2 ends at 37.
            For k = endPos - 1 To startPos Step -1
                ch = Mid(commandLine, k, 1)
                If ch = " " Or ch = quote Then
                Else
                    pathEnds(i) = k
                    k = 0
                End If
            Next
        Next

        ReDim paths(pathCount)
        For i = 1 To pathCount

            Dim isQuoted As Boolean
            Dim pathText As String
            Dim startPos As Integer
            Dim endPos As Integer
            isQuoted = False
            pathText = ""
            startPos = pathStarts(i)
            endPos = pathEnds(i)
            If startPos <> 2 Then
                ch = Mid(commandLine, startPos - 1, 1)
                If ch = quote Then
                    isQuoted = True
                End If
            End If

            Dim k As Integer
            For k = startPos To endPos
                ch = Mid(commandLine, k, 1)

                paths(i) = paths(i) & ch
                ' Each copied character is blanked in remaining, so only text outside the paths is
                ' left for the switch search.
                Mid(remaining, k, 1) = " "
            Next
            ' The enclosing quotes are blanked as well. In the example, remaining ends up as
            ' spaces plus /s at positions 21 and 22.
            ch = Mid(remaining, startPos - 1, 1)
            If ch = quote Then
                Mid(remaining, startPos - 1, 1) = " "
            End If
            ch = Mid(remaining, pathEnds(i) + 1, 1)
            If ch = quote Then
                Mid(remaining, pathEnds(i) + 1, 1) = " "
            End If
        Next

        optionPart = ""

        Dim hasSwitch As Boolean = False
        ' If there is no slash, optionPart stays empty and any leftover words that are not paths
        ' are dropped.
        For i = 1 To Len(remaining)
            ch = Mid(remaining, i, 1)
            If ch = "/" Then
                hasSwitch = True
                i = 10000
            End If
        Next
        If hasSwitch = True Then
            ' firstPos and lastPos mark the first and last characters that are not spaces; only
            ' spaces are trimmed, not tabs.
            For i = 1 To Len(remaining)
                ch = Mid(remaining, i, 1)
                If ch = " " Then
                Else
                    firstPos = i
                    i = 1000000
                End If
            Next
            For i = Len(remaining) To 1 Step -1
                ch = Mid(remaining, i, 1)
                If ch = " " Then
                Else
                    lastPos = i
                    i = 0
                End If
            Next i
            optionPart = Mid(remaining, firstPos, lastPos - firstPos + 1)

        End If

        ' For a non-.exe extension, the switch text always goes to optionText. For .exe, it
        ' becomes exePath when there are no paths or when it starts before the first path;
        ' otherwise it goes to optionText. In the example, 21 is not less than 3, so optionText
        ' becomes /s.
        If optionPart <> "" Then
            If extension.ToLower <> ".exe" Then
                optionText = optionPart

            Else
                If pathCount = 0 Then
                    exePath = optionPart
                Else
                    If firstPos < pathStarts(1) Then
                        exePath = optionPart

                    Else
                        optionText = optionPart
                    End If

                End If
            End If

        End If

        If pathCount = 0 Then
            ' With no paths, only element 0 is written, so the caller must pass an array with at
            ' least one element.
            arguments(0) = ""
        Else
            ' ReDim without Preserve replaces the caller's array. Element 0 is left Nothing, and
            ' elements 1 to pathCount hold the paths, such as C:\Tools\app.exe and D:\data\in.txt.
            ReDim arguments(0 + pathCount)

            For i = 1 To paths.Length - 1
                arguments(i) = paths(i)
            Next
        End If

        endTime = Now

        Dim resultText As String
        resultText = ""

    End Sub

    ''' <summary>
    ''' Checks that the settings folder held in AppState.StartTimeLogFolder still exists. If it is
    ''' gone, the sub records the time, shows a message and ends the program.
    ''' </summary>
    Public Sub VerifySettingsDirectory()
        If Not IO.Directory.Exists(AppState.StartTimeLogFolder) Then
            LastErrorTime = Now
            AppState.IsFocused = True
            ' The message says the saved settings were erased and the program will be forced to
            ' close. The End statement that follows stops the process at once, without raising
            ' form closing events or calling Dispose.
            AppState.ShowInfoMessage("保存設定が不正消去されているので強制終了します")
            End
        End If
    End Sub
End Class
