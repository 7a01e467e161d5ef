' Holds the fixed data the schedule-building methods read: bundled file names, the option tables
' BasicItems and ExtendedItems, message texts, the defaultSchedule rows and the two enums whose
' numbers those rows carry. The tables are read by position, so their order and group sizes are
' relied on by LoadFilesAndBuildSchedule, RefreshSchedule, RunScheduleLoop and
' ApplyLocalizedLabels. Field initializers in this file run in declaration order, so fields used
' inside another initializer must stay above it. SelectedKind and the three time fields record the
' last entry parsed by AddScheduleEntry.
Partial Public Class ScheduleEngine

#Region "ファイル名"
    ''' <summary>
    ''' Names of files expected in StartupPath\使用Files; PreloadBundledMedia and RunScheduleLoop join
    ''' them to that folder.
    ''' </summary>
    Private FileMidiChord As String = "演奏ドミソド1.mid"
    Private FileMidiRhythm As String = "演奏リズム2.mid"
    Private FileMidiFast As String = "演奏速3.mid"
    Private FileWavSiren As String = "音ピーポー.wav"
    Private FileWavEffect As String = "効果音.wav"
    Private FilePngStainedGlass As String = "ステンドグラス5.png"
    Private FileGifFace As String = "へのへの顔.gif"
    Private FileMidiNinth As String = "第9Mini.mid"
    Private FileGifAnimation As String = "GIFアニメサンプル.gif"
    Private FileBatText As String = "テキスト表示.bat"
    Private FileVbsNotepad As String = "メモ帳開く.vbs"
    Private FileJsSample As String = "JS表示サンプル.js"
    ''' <summary>
    ''' Double-quote character, used to wrap quoted text inside option strings.
    ''' </summary>
    Private Quote As String = Chr(34)
#End Region

#Region "起動時のOPTION"

    ''' <summary>
    ''' Four values per rule: an ordinal that is not read, IsActive, Name and Comment.
    ''' LoadFilesAndBuildSchedule takes the rule count as Length / 4 and refers to rows by position
    ''' (2 select, 3 time signal, 4 to 7 corner displays, 8 clock, 9 timer, 13 the URL it schedules,
    ''' 14 the startup message), so inserting a row shifts those meanings.
    ''' </summary>
    Public BasicItems() As Object = {
        0, True, "", "",
        1, False, "", "",
        2, True, "/select,", "親フォルダ開く",
        3, False, " /時報", "時報表示",
        4, False, " /右上/透明度=65/フチぼかし/j7/型低=40/型0/大きさ=35/文字=" & Quote & "@赤半透明" & Quote, "右上表示",
        5, False, " /右下/透明度=65/フチぼかし/j7/型低=40/型1/大きさ=35/文字=" & Quote & "@青半透明" & Quote, "右下表示",
        6, False, " /左上/透明度=65/フチぼかし/j7/型低=40/型2/大きさ=35/文字=" & Quote & "@緑半透明" & Quote, "左上表示",
        7, False, " /左下/透明度=65/フチぼかし/j7/型低=40/型3/大きさ=35/文字=" & Quote & "@橙半透明" & Quote, "左下表示",
        8, False, " /clock23:00:00", "23時タイマ",
        9, False, " /timer00:05:00", "5分タイマ",
        10, False, "https://www.microsoft.com/ja-jp/", "",
        11, False, "https://www.msn.com/ja-jp/", "",
        12, False, "https://www.google.co.jp/", "",
        13, False, "https://www.biglobe.ne.jp/", "",
        14, False, " /J5/H50/T/HUTI/F/MSG" & Quote & "起動時刻管理@\nマ@sネ@sー@sジ@sャ@\n*<起動開始>*" & Quote, "起動開始表示"
    }

    ''' <summary>
    ''' Same layout as BasicItems, but the second value is a TriggerKind read by
    ''' ApplyLocalizedLabels as a number: rows of kind 2 (Daily) get the " /専V" prefix, kind 3
    ''' (Clock) the simple-timer prefix, and other kinds are left alone.
    ''' </summary>
    Public ExtendedItems() As Object = {
        0, TriggerKind.Disabled, "", "",
        1, TriggerKind.Disabled, "", "",
        2, TriggerKind.Hourly, "/select,", "親フォルダ開く",
        3, TriggerKind.Daily, " /時報", "時報表示",
        4, TriggerKind.Daily, " /右上/透明度=65/フチぼかし/j7/型低=40/型0/大きさ=35/文字=" & Quote & "@赤半透明" & Quote, "右上表示",
        5, TriggerKind.Daily, " /右下/透明度=65/フチぼかし/j7/型低=40/型1/大きさ=35/文字=" & Quote & "@青半透明" & Quote, "右下表示",
        6, TriggerKind.Daily, " /左上/透明度=65/フチぼかし/j7/型低=40/型2/大きさ=35/文字=" & Quote & "@緑半透明" & Quote, "左上表示",
        7, TriggerKind.Daily, " /左下/透明度=65/フチぼかし/j7/型低=40/型3/大きさ=35/文字=" & Quote & "@橙半透明" & Quote, "左下表示",
        8, TriggerKind.Clock, " /clock23:00:00", "23時タイマ",
        9, TriggerKind.Clock, " /timer00:05:00", "5分タイマ",
        10, TriggerKind.Url, "https://www.microsoft.com/ja-jp/", "",
        11, TriggerKind.Url, "https://www.msn.com/ja-jp/", "",
        12, TriggerKind.Url, "https://www.google.co.jp/", "",
        13, TriggerKind.Url, "https://www.biglobe.ne.jp/", "",
        14, TriggerKind.Daily, " /J5/H50/T/HUTI/F/MSG" & Quote & "起動時刻管理@\nマ@sネ@sー@sジ@sャ@\n*<起動開始>*" & Quote, "起動開始表示",
        15, TriggerKind.Daily, " /15秒時計",
        16, TriggerKind.Program, " /15秒時計"
    }
#End Region

    ''' <summary>
    ''' Name of the folder one level above Desktop, inserted into the greeting of MessageTexts(5);
    ''' for A\B\Desktop it is B. These three fields must stay above MessageTexts because
    ''' initializers run in order.
    ''' </summary>
    Private desktopFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
    Private desktopParent As Object = System.IO.Path.GetDirectoryName(desktopFolder)
    Private userFolderName As Object = System.IO.Path.GetFileName(CStr(desktopParent))

    ''' <summary>
    ''' Viewer options registered by RefreshSchedule, item i pairing with its timeTexts(i) and
    ''' labels(i), and renamed in the second pass of ApplyLocalizedLabels. The final empty string is
    ''' skipped by RefreshSchedule; adding an item requires a matching time text and label there.
    ''' </summary>
    Public MessageTexts() As String = {
        " /表示時間=15/透明度=50/透過/円ぼかし/大きさ=70/フェードインアウト/時計標準",
        " /15秒時計",
        " /専V/J15/H65/T/B/S=70/F/FORM6/CLOCK",
        " /J7/T/B/F/MH70/MSG" & Quote & "@3お帰りなさいませ@\n@\n@s@s@sご@s主@s人@s様" & Quote,
        " /K80/J7/T/B/F/MH70/MSG" & Quote & "@s@s@sお待ちしておりました@\n@\n今日も私めがお伴致します" & Quote,
        " /J7/T/B/F/MH70/MSG" & Quote & "@2Hello@s" & userFolderName & Quote,
        "/J15/H65/T/HUTI/F/MH80/MSG" & Quote & "@2@s@sHappy@\nBirth@sDay" & Quote,
        "/J15/H65/T/HUTI/F/MH80/MSG" & Quote & "@3お誕生日@\nおめでとう" & Quote,
        "/J15/H75/T/HUTI/S=70/F/MH85/MSG" & Quote & "@3@s@s明けまして@\n@s@sおめでとう@\n今年もよろしく" & Quote,
        "/J25/H65/T/F/MB/MI/MF" & Quote & "ＭＳ@sゴシック" & Quote & "/MH80/MSG" & Quote & "@2あけおめ@\nことよろ" & Quote,
        "/J25/H65/T/F/MI/MF" & Quote & "MS@sUI@sGothic" & Quote & "/MH80/MSG" & Quote & "@2Merry@\nX'mas" & Quote,
        " /透明度=35/透過/フチぼかし/大きさ=90/フェードインアウト",
        " /表示時間=9/透明度=50/透過/フチぼかし/大きさ=60/フェードインアウト/文字透明度=90/文字=" & Quote & "@藍おはようございますユーザー様@\n昨日はよくお休みでしたね@\n今日もお伴いたします" & Quote,
        " /表示時間=5/透明度=50/透過/円切抜/大きさ=60/フェードインアウト/文字透明度=90/文字=" & Quote & "@赤Ready@sGo@s!" & Quote,
        " /表示時間=5/透明度=50/透過/フチぼかし/大きさ=60/フェードインアウト/文字透明度=90/文字=" & Quote & "@青あなた様のお帰りを@\nお待ちしておりました" & Quote,
        " /表示時間=5/透明度=50/透過/フチぼかし/大きさ=60/フェードインアウト/文字透明度=90/文字=" & Quote & "@赤押忍！@s待たせたな" & Quote,
        ""
    }

    ''' <summary>
    ''' SavedNames slot last used by RunScheduleLoop for file kind 5; reset to 0 at the start of
    ''' each run.
    ''' </summary>
    Private savedNameIndex As Integer = 0
    ''' <summary>
    ''' Named flags used as values in defaultSchedule below, so they must be declared before it.
    ''' Each defaultSchedule row has nine values: default flag, time text, TriggerKind choosing the
    ''' program, ActionKind choosing the file, start option, end option, start label, end label and
    ''' pinned flag. AddScheduleEntry reads the time text at fixed character positions, so the kind
    ''' word, hh:mm:ss and any month/day must keep their columns.
    ''' </summary>
    Private defaultNo As Boolean = False
    Private defaultYes As Boolean = True
    Private pinnedYes As Boolean = True
    Private pinnedNo As Boolean = False

    '既定のスケジュール (9項目で1件)
    Private defaultSchedule() As Object = {
        defaultYes, "毎時　　00:00:40 前", TriggerKind.Music, ActionKind.MusicOne, "", "/開始xx:59:55/演奏秒5", "", "短時音楽始5秒", pinnedYes,
        defaultNo, "毎時　　00:00:55 前", TriggerKind.Music, ActionKind.MusicOne, "", "/演奏秒05", "", "短時音楽5秒のみ", pinnedYes,
        defaultNo, "毎時　　00:05:00 前", TriggerKind.Music, ActionKind.MusicTwo, "", "/終了まで", "", "短時音楽1曲演奏のみ", pinnedYes,
        defaultNo, "毎時　　00:05:00 前", TriggerKind.Music, ActionKind.MusicTwo, "", "/終了xx:xx:00/途中から終了まで", "", "音楽_始途中～終迄", pinnedYes,
        defaultYes, "日　　　23:59:00", TriggerKind.Daily, ActionKind.Spare, "", "/J15/H100/T/B/S=75/F/MSG" & Quote & "@2就寝時間" & Quote & "/CLOCK", "", "就寝時間近", pinnedNo,
        defaultYes, "月－金　20:59:00", TriggerKind.Daily, ActionKind.Spare, "", "/J15/H100/T/B/S=75/F/MSG" & Quote & "@2ニュース時" & Quote & "/CLOCK", "", "ニュース時間", pinnedNo,
        defaultYes, "指定日　21:46:00　09/11", TriggerKind.Daily, ActionKind.Spare, "", "/J15/H50/T/HUTI/S=75/F/SEP/MH80/MSG" & Quote & "@4黙祷" & Quote, "", "911黙祷", pinnedNo,
        defaultYes, "月　　　23:30:00", TriggerKind.Unknown, ActionKind.Video, "", "/透明度90/秒10", "", "短時動画一般1", pinnedNo,
        defaultYes, "火　　　23:30:00", TriggerKind.Unknown, ActionKind.Video, "", "/大きさ50/透明度50/秒10", "", "短時動画サンプル", pinnedNo,
        defaultYes, "水　　　23:30:00", TriggerKind.Unknown, ActionKind.Video, "", "/大きさ25/x15/y15/透明度90/秒10", "", "短時動画左上", pinnedNo,
        defaultYes, "木　　　23:30:00", TriggerKind.Unknown, ActionKind.Video, "", "/大きさ25/x85/y15/透明度80/秒10/MUTE", "", "短時動画右上", pinnedNo,
        defaultYes, "金　　　23:30:00", TriggerKind.Unknown, ActionKind.Video, "", "/透明度60/秒10", "", "短時動画一般2", pinnedNo,
        defaultYes, "金　　　21:00:00", TriggerKind.Music, ActionKind.MusicTwo, "", "/演奏秒15", "", "短時音楽15秒のみ", pinnedYes,
        defaultYes, "日　　　21:00:00", TriggerKind.Music, ActionKind.MusicTwo, "", "/演奏秒60", "", "短時音楽1分のみ", pinnedYes,
        defaultYes, "日　　　00:52:00", TriggerKind.Timer, ActionKind.Spare, "", "/時間03:00/大", "", "短時タイマー3分", pinnedNo,
        defaultNo, "日　　　00:50:00", TriggerKind.Timer, ActionKind.Sample, "", "/時間05:00/大", "", "短時タイマー5分", pinnedNo,
        defaultYes, "日　　　01:00:00", TriggerKind.Music, ActionKind.TimerMinutes, "", "/演奏秒20", "", "短時音楽20秒のみ", pinnedYes,
        defaultYes, "月－金　23:50:00", TriggerKind.Timer, ActionKind.Shortcut, "", "/時間04:00/中", "", "短時タイマー4分", pinnedNo,
        defaultNo, "日　　　00:00:00", TriggerKind.Disabled, ActionKind.Viewer, "", "", "", "", pinnedNo,
        defaultNo, "日　　　00:00:00", TriggerKind.Disabled, ActionKind.ClockDisplay, "", "", "", "", pinnedNo,
        defaultNo, "日　　　00:00:00", TriggerKind.Disabled, ActionKind.Sound, "", "", "", "", pinnedNo,
        defaultNo, "未操作　00:30:00", TriggerKind.Idle, ActionKind.Unassigned, "", "", "", "", pinnedNo,
        defaultNo, "毎日　　01:30:00", TriggerKind.Idle, ActionKind.Unassigned, "", "", "", "", pinnedNo,
        defaultYes, "月　　　00:20:00", TriggerKind.Daily, ActionKind.Unassigned, "", "/落書き作成", "", "落書き作成", pinnedNo,
        defaultYes, "月　　　00:30:00", TriggerKind.Daily, ActionKind.Unassigned, "", "/落書き表示", "", "落書き表示", pinnedNo,
        defaultYes, "起動後　00:10:00", TriggerKind.Daily, ActionKind.FadeDisplay, "", "/透け紙", "", "透け紙表示", pinnedNo,
        defaultYes, "毎時　　00:00:07前", TriggerKind.Daily, ActionKind.SepiaDisplay, "", "/表示時間=15/透明度=50/透過/フチぼかし/大きさ=70/時計標準/F", "", "専V フチぼかし時計", pinnedNo,
        defaultYes, "休止後　00:02:00", TriggerKind.Daily, ActionKind.SepiaDisplay, "", "/表示時間=15/透明度=50/透過/フチぼかし/大きさ=70/セピア/F", "", "専V セピアぼかし", pinnedNo,
        defaultYes, "起動後　00:01:30", TriggerKind.Daily, ActionKind.SepiaDisplay, "", "/表示時間=15/透明度=50/透過/フチぼかし/大きさ=70/F", "", "専V フチぼかし", pinnedNo,
        defaultYes, "休止後　00:00:30", TriggerKind.Music, ActionKind.BlurDisplay, "", "/専用短時音楽/開始位置%50/終了位置%75", "", "短時音楽50%", pinnedYes,
        defaultNo, "起動後　00:01:00", TriggerKind.Music, ActionKind.BlurDisplay, "", "/専用短時音楽/開始位置%0/終了位置%25", "", "短時音楽～25%", pinnedYes,
        defaultYes, "起動後　00:07:00", TriggerKind.Music, ActionKind.BlurDisplay, "", "/専用短時音楽/開始位置%0/終了位置%25", "", "短時音楽～25%", pinnedYes,
        defaultYes, "起動後　00:07:00", TriggerKind.Daily, ActionKind.GifAnimation, "", "/J9/H80/T/S=70/F/MSG" & Quote & "@2-@s@sＧＩＦ@s@s動画@s+@s文字@s-@\n@s@\n@s@\n@s" & Quote, "", "GIFサンプル", pinnedNo,
        ""
    }

    ''' <summary>
    ''' Kind and time parsed by the latest AddScheduleEntry call, set even when that entry was a
    ''' duplicate.
    ''' </summary>
    Public SelectedKind As Integer
    Public SelectedHour As Integer
    Public SelectedMinute As Integer
    Public SelectedSecond As Integer

    ''' <summary>
    ''' Only the numeric values matter: RunScheduleLoop picks the program by them (Music = 6 the
    ''' short-music program, Idle = 9 the hibernate program) and ApplyLocalizedLabels the prefix, so
    ''' reordering members changes which program a row uses.
    ''' </summary>
    Public Enum TriggerKind
        Disabled
        Hourly
        Daily
        Clock
        Url
        Program
        Music
        Unknown
        Timer
        Idle
    End Enum

    ''' <summary>
    ''' Likewise read by number in RunScheduleLoop to choose the file: Video = 5 uses the SavedNames
    ''' rotation, Viewer, Sound and ClockDisplay (8, 9, 10) name script files run without a program,
    ''' and Unassigned = 0 means no file.
    ''' </summary>
    Public Enum ActionKind
        Unassigned
        MusicOne
        MusicTwo
        TimerMinutes
        Spare
        Video
        Sample
        Shortcut
        Viewer
        Sound
        ClockDisplay
        FadeDisplay
        SepiaDisplay
        BlurDisplay
        GifAnimation
    End Enum
End Class
