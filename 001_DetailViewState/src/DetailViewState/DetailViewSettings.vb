' Saves the Boolean flags in SharedState.BitFlags to a text file in a folder under the user's
' application-data folder, packed sixteen to an Integer between a header line and a footer line,
' and reads them back. Two empty marker files coordinate access: one exists while the settings
' file is being written and the other while it is being read, and both writers and readers create
' them, poll for them and delete them. InitializeStorage must run first, because it turns the bare
' file names into full paths, creates a missing file, clears stale markers and loads the flags.
' HasSettingsChanged reports a new write time only when neither marker file exists.
' SaveWindowPosition keeps a cascading window offset in a separate file and puts the resulting
' coordinates into SharedState.
Imports System.IO

Namespace DetailViewState
Public Class DetailViewSettings

    Public Enum PositionMode
        Normal = 0
        Minimized = 1
        Maximized = 2
    End Enum


    ''' <summary>
    ''' These bare names are combined with the data folder to build the full paths below.
    ''' </summary>
    Public SettingsFileName As String = "詳細表示保存設定.dat"	'ユーザのデータ
    Public ChangingFileName As String = "詳細表示変更中.txt"  'このソフトが使用中である印
    Public LoadingFileName As String = "詳細表示読み込み中.txt"   '　他のソフトが使用中である印


    ''' <summary>
    ''' Until InitializeStorage replaces them, these hold bare names, so any file call made earlier
    ''' resolves against the current directory.
    ''' </summary>
    Public SettingsFilePath As String = "詳細表示保存設定.dat"	'ユーザのデータ
    Public ChangingFilePath As String = "詳細表示変更中.txt"  'このソフトが使用中である印
    Public LoadingFilePath As String = "詳細表示読み込み中.txt"   '　他のソフトが使用中である印

    Public PositionFileName As String = "詳細情報位置.txt"

    'ファイルのフォーマットは文字列ヘッダー　データ　文字列ヘッダー

    Dim recordCount As Integer = 0
    ''' <summary>
    ''' ValidateSettingsFile and VerifySettingsFile compare the first line to this text exactly, so
    ''' changing it makes every existing file fail those checks; LoadSettings reads the line without
    ''' comparing it.
    ''' </summary>
    Dim headerText As String = "＊＊＊＊　　詳細 保存 設定 Ver.0.912（いじった場合の動作は保証されません）　　＊＊＊＊"
    Dim footerText As String = "＊＊＊＊　　ＥＮＤ　　＊＊＊＊"
    Dim fileStatus As Integer      '0 : ok  1, 異常が記録されたファイル　　2,ロックされているファイル
    Dim userFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) 'ユーザーフォルダ

    ''' <summary>
    ''' Starts as the application-data folder and is replaced by its Galrero\DragDrop subfolder in
    ''' InitializeStorage and SaveWindowPosition.
    ''' </summary>
    Dim dataFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Dim workValue1 As Integer
    Dim workValue2 As Integer
    Dim workValue3 As Integer
    Dim workValue4 As Integer
    Dim workText As String
    Dim workFlag As Boolean
    ''' <summary>
    ''' Holds 65 entries (0 to 64), and all of them are written to the file; PackBitFlags fills
    ''' entries 0 to 63 with sixteen flags each.
    ''' </summary>
    Dim bitWords(64) As Integer     'この中に記録する　ジャスト32bitLong


    ''' <summary>
    ''' The order matters: paths must exist before any file call, a missing file is created from the
    ''' current in-memory flags, and the marker waits run before the load so it does not start while
    ''' a stale marker is present.
    ''' </summary>
    Public Sub InitializeStorage()

        dataFolder = userFolder & "\Galrero\DragDrop"
        If Directory.Exists(dataFolder) = False Then Directory.CreateDirectory(dataFolder)

        SettingsFilePath = dataFolder & "\" & SettingsFileName
        ChangingFilePath = dataFolder & "\" & ChangingFileName
        LoadingFilePath = dataFolder & "\" & LoadingFileName

        If System.IO.File.Exists(SettingsFilePath) = False Then
            WriteSettingsFile()
        End If


        Dim loadingWait As Integer
        Dim changingWait As Integer

        ' Polls every 500 ms; after 40 polls (about 20 seconds) the marker is treated as left
        ' behind and deleted.
        loadingWait = 0
        Do
            If (System.IO.File.Exists(LoadingFilePath)) Then
                System.Threading.Thread.Sleep(500)
                loadingWait = loadingWait + 1
                If loadingWait >= 40 Then
                    If System.IO.File.Exists(LoadingFilePath) = True Then
                        File.Delete(LoadingFilePath)
                    End If
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop


        changingWait = 0
        Do
            If (System.IO.File.Exists(ChangingFilePath)) Then
                System.Threading.Thread.Sleep(500)
                changingWait = changingWait + 1
                If changingWait >= 40 Then
                    If System.IO.File.Exists(ChangingFilePath) = True Then File.Delete(ChangingFilePath)
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop

        LoadSettings()

    End Sub

    ''' <summary>
    ''' Writes the current flags, creating the changing marker first so that readers and
    ''' HasSettingsChanged hold off until the file is complete.
    ''' </summary>
    Public Sub WriteSettingsFile()
        Dim dataFileNo As Integer
        Dim index As Integer
        Dim markerFileNo As Integer

        Call PackBitFlags()

        ' Retries every 100 ms with no limit, but only on IOException; any other exception leaves
        ' the loop.
        While (1)
            markerFileNo = FreeFile()                             '変更中断池
            Try
                FileOpen(markerFileNo, ChangingFilePath, OpenMode.Output,
                        OpenAccess.Default, OpenShare.Default)
                Exit While
            Catch ex As IOException
                System.Threading.Thread.Sleep(100)
            End Try
        End While
        ' The marker is closed at once and stays empty; only its existence is checked.
        FileClose(markerFileNo)


        While (1)
            dataFileNo = FreeFile()
            Try
                FileOpen(dataFileNo, SettingsFilePath, OpenMode.Output,
                        OpenAccess.Default, OpenShare.Default)
                Exit While
            Catch ex2 As IOException
                System.Threading.Thread.Sleep(100)
            End Try
        End While

        ' The layout is the header, 65 word lines, the footer, recordCount and a trailing 0, which
        ' is the layout ValidateSettingsFile counts.
        PrintLine(dataFileNo, headerText)

        For index = 0 To bitWords.Length - 1
            PrintLine(dataFileNo, bitWords(index))
        Next


        PrintLine(dataFileNo, footerText)
        PrintLine(dataFileNo, recordCount)
        PrintLine(dataFileNo, 0)    'I/O

        FileClose(dataFileNo)


        ' The marker is removed 60 ms after the data file is closed.
        Threading.Thread.Sleep(60)
        File.Delete(ChangingFilePath)

    End Sub

    ''' <summary>
    ''' Shows a message box for each mismatch but carries on, overwriting bitWords with the value
    ''' read from the file.
    ''' </summary>
    Private Sub VerifySettingsFile()

        Dim fileNo As Integer
        Dim index As Integer
        Dim lineText As String
        Dim value As Integer

        fileNo = FreeFile()
        FileOpen(fileNo, SettingsFilePath, OpenMode.Input,
                    OpenAccess.Default, OpenShare.Default)

        Input(fileNo, lineText)
        If lineText <> headerText Then MsgBox("ERROR First Message")

        For index = 0 To bitWords.Length - 1

            Input(fileNo, value)
            If value <> bitWords(index) Then MsgBox("ERROR")
            bitWords(index) = value

        Next


        Input(fileNo, lineText)
        If lineText <> footerText Then MsgBox("ERROR End Message")


        Input(fileNo, value)

        FileClose(fileNo)

    End Sub

    Public Sub LoadSettings()

        Dim fileNo As Integer       '　正しいデータの存在を確かめる
        Dim index As Integer
        Dim lineText As String
        Dim waitCount As Integer
        Dim value As Integer


        lineText = "0"
        waitCount = 0
        ' Leaves at once if the changing marker exists or the loading marker is absent; otherwise
        ' it waits 500 ms per pass for up to 400 passes (200 seconds).
        Do

            If (System.IO.File.Exists(ChangingFilePath)) Then             'ファイルが書き込み中は何もしない
                Exit Do
            ElseIf (System.IO.File.Exists(LoadingFilePath)) = False Then
                Exit Do
            End If

            System.Threading.Thread.Sleep(500)

            waitCount = waitCount + 1
            If waitCount >= 400 Then                      'こんなに時間使ってたら、ファイルが欠けてると判断
                Exit Do
            End If

        Loop


        ' Creates the loading marker, which makes InitializeStorage and HasSettingsChanged wait
        ' while this read runs.
        fileNo = FreeFile()

        While (1)
            Try
                FileOpen(fileNo, LoadingFilePath, OpenMode.Output,
                            OpenAccess.Default, OpenShare.Default)
                Exit While
            Catch ex As IOException

                System.Threading.Thread.Sleep(100)
            End Try
        End While
        FileClose(fileNo)

        fileNo = FreeFile()
        While (1)
            Try
                FileOpen(fileNo, SettingsFilePath, OpenMode.Input,
                                OpenAccess.Default, OpenShare.Default)
                Exit While
            Catch ex2 As IOException
                System.Threading.Thread.Sleep(100)
            End Try
        End While

        ' Reads only the header and the word lines; the footer and the lines after it are not
        ' read. On any failure the file is closed, the marker is removed and the exception is
        ' rethrown before UnpackBitFlags runs, so SharedState.BitFlags is left unchanged.
        Try
            Input(fileNo, lineText)

            For index = 0 To bitWords.Length - 1
                Input(fileNo, value)
                bitWords(index) = value
            Next
        Catch ex3 As Exception
            FileClose(fileNo)
            System.IO.File.Delete(LoadingFilePath)
            Throw
        End Try

        FileClose(fileNo)


        Call UnpackBitFlags()


        System.IO.File.Delete(LoadingFilePath)

    End Sub

    '＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊

    Private Sub ValidateSettingsFile()

        Dim lineText As String
        Dim storedCount As Integer
        Dim countedLines As Integer
        Dim fileNo As Integer

        ' Repeats until the file passes, rewriting it after each failure.
        While 1

            fileNo = FreeFile()
            FileOpen(fileNo, SettingsFilePath, OpenMode.Input,
                    OpenAccess.Default, OpenShare.Default)

            Input(fileNo, lineText)

            If lineText <> headerText Then
                fileStatus = 1
            Else
                countedLines = 0
                ' The count includes the footer line itself, so a file written by
                ' WriteSettingsFile gives 65 + 1 = 66.
                Do Until lineText = footerText
                    Input(fileNo, lineText)
                    countedLines = countedLines + 1
                Loop

                Input(fileNo, lineText)   'I/O
                storedCount = Val(lineText)
                ' The line after the footer must be between 0 and 199 and equal to the counted
                ' lines; otherwise the status becomes 2.
                If storedCount < 0 Or storedCount >= 200 Then
                    fileStatus = 2
                ElseIf storedCount <> countedLines Then
                    fileStatus = 2
                Else
                    fileStatus = 0
                End If

            End If

            FileClose(fileNo)

            If fileStatus = 0 Then
                recordCount = countedLines
                Exit While
            End If


            ' Repairs the file by clearing every flag and writing a new file that stores the
            ' counted lines; the next pass counts 66 lines against a stored 66 and exits.
            ClearBitFlags()
            recordCount = countedLines
            WriteSettingsFile()

        End While

    End Sub


    Private Sub ClearBitFlags()

        Dim index As Integer

        For index = 0 To SharedState.BitFlags.Length - 1
            SharedState.BitFlags(index) = 0
        Next index

    End Sub

    ''' <summary>
    ''' Flag index = word × 16 + bit. For example, flags 48 and 50 set in word 3 (bits 0 and 2) give
    ''' 1 + 4 = 5.
    ''' </summary>
    Private Sub PackBitFlags()

        Dim word As Integer
        Dim bit As Integer
        Dim flagIndex As Integer
        Dim packed As Integer

        For word = 0 To 63

            packed = 0
            For bit = 0 To 15

                flagIndex = word * 16 + bit

                If SharedState.BitFlags(flagIndex) = True Then
                    ' 2 ^ bit is a Double; the sum is converted back to Integer, and sixteen bits
                    ' cap it at 65535.
                    packed = packed + 2 ^ bit
                End If
            Next bit

            bitWords(word) = packed

        Next word
    End Sub


    ''' <summary>
    ''' Sets every flag from 0 to 1023 to True or False, so the saved words fully replace the
    ''' in-memory flags.
    ''' </summary>
    Private Sub UnpackBitFlags()

        Dim word As Integer
        Dim packed As Integer
        Dim bit As Integer
        Dim flagIndex As Integer

        For word = 0 To 63

            packed = bitWords(word)

            For bit = 0 To 15

                flagIndex = word * 16 + bit

                If (packed And (2 ^ bit)) = 0 Then
                    SharedState.BitFlags(flagIndex) = False
                Else
                    SharedState.BitFlags(flagIndex) = True
                End If

            Next bit

        Next word

    End Sub

    ''' <summary>
    ''' Returns False while the file is missing or either marker exists. Otherwise it compares
    ''' lastTime with the file's write time, stores the new time and returns True when they differ.
    ''' </summary>
    Public Function HasSettingsChanged(ByRef lastTime As Object) As Boolean

        If System.IO.File.Exists(SettingsFilePath) = False Then Return False
        If System.IO.File.Exists(ChangingFilePath) = True Then Return False
        If System.IO.File.Exists(LoadingFilePath) = True Then Return False

        Dim t As DateTime

        t = System.IO.File.GetLastWriteTime(SettingsFilePath)

        If lastTime = t Then
            Return False
        Else
            lastTime = t
            Return True
        End If

    End Function

    ''' <summary>
    ''' Each call moves the saved offset one step and stores the new window position in SharedState.
    ''' </summary>
    Public Sub SaveWindowPosition()

        Dim fileNo As Integer
        Dim offsetX As Integer
        Dim offsetY As Integer
        Dim baseLeft As Integer
        Dim baseTop As Integer

        dataFolder = userFolder & "\Galrero\DragDrop"
        If Directory.Exists(dataFolder) = False Then Directory.CreateDirectory(dataFolder)

        ' GetFileName keeps only the name part, so repeated calls do not build a nested path.
        PositionFileName = dataFolder & "\" & Path.GetFileName(PositionFileName)


        Dim retryCount As Integer

        ' The base point centres WaitForm.StripeBox on the working area, moved 100 px up and
        ' left.
        With My.Computer.Screen.WorkingArea
            ' For example, a working area 1920 wide and a StripeBox 400 wide give (1920 − 400) / 2
            ' − 100 = 660.
            baseLeft = ((.Width - WaitForm.StripeBox.Width) / 2) - 100
            baseTop = ((.Height - WaitForm.StripeBox.Height) / 2) - 100
        End With


        If System.IO.File.Exists(PositionFileName) = True Then

            retryCount = 0

            While (1)
                Try
                    fileNo = FreeFile()
                    FileOpen(fileNo, PositionFileName, OpenMode.Input,
                            OpenAccess.Default, OpenShare.Default)
                    Input(fileNo, offsetX)
                    Input(fileNo, offsetY)
                    FileClose(fileNo)
                    Exit While
                Catch ex As Exception

                    Try
                        FileClose(fileNo)
                    Catch ex2 As Exception
                    End Try


                    System.Threading.Thread.Sleep(200)
                    retryCount = retryCount + 1
                    ' After 8 failed reads (about 1.6 seconds) the offsets read so far are used,
                    ' and the method returns without advancing or saving them.
                    If retryCount >= 8 Then
                        SharedState.WindowLeft = baseLeft + offsetX + offsetY
                        SharedState.WindowTop = baseTop + offsetY
                        Exit Sub
                    End If

                End Try
            End While


        Else
            offsetX = 0 : offsetY = 0
        End If


        Const stepSize As Integer = 16

        offsetY = offsetY + stepSize
        ' In a single-line If, everything after Then is conditional, so offsetX moves only when
        ' offsetY wraps. For example, a saved 0,64 becomes Y = 80, which wraps to Y = 0 and X =
        ' 16.
        If offsetY >= stepSize * 5 Then offsetY = 0 : offsetX = offsetX + stepSize : If offsetX >= stepSize * 5 Then offsetX = 0


        retryCount = 0
        While (1)
            Try

                fileNo = FreeFile()
                FileOpen(fileNo, PositionFileName, OpenMode.Output,
                        OpenAccess.Default, OpenShare.Default)
                PrintLine(fileNo, offsetX & "," & offsetY)
                FileClose(fileNo)
                Exit While
            Catch ex3 As Exception
                Try
                    FileClose(fileNo)
                Catch ex4 As Exception
                End Try

                System.Threading.Thread.Sleep(100)
                retryCount = retryCount + 1
                ' After 8 failed writes the offset is not saved, but the position is still set.
                If retryCount >= 8 Then Exit While

            End Try
        End While


        ' For example, X = 16 and Y = 32 give left = base + 48 and top = base + 32, so each step
        ' moves the window 16 px down and right.
        SharedState.WindowLeft = baseLeft + offsetX + offsetY
        SharedState.WindowTop = baseTop + offsetY

    End Sub

End Class
End Namespace
