' Lays out MainForm2 for the current ScaleFactor in one pass. First it sizes the client area to
' 964 x 569 times ScaleFactor, unless CheckBox2 and a factor of exactly 1, or _panelsHidden, rule
' that out. Next it measures a line of text at the scaled probe size and stores _trayFontRatio,
' which sets the tray menu font. It then passes each named control and menu item to
' ApplyControlSettings as string left, top, width and height, a font name, a font size and a style
' code, with "-" in the positions a call does not give, and places a further array of controls on
' a computed grid. Centring, EnforceMinimumSize and RecalculateMetrics follow, and the pass ends
' by recording _comboFontSize and _lastScale while IsScaling guards the whole pass.
Partial Public Class MainForm2
    Inherits Form

    ''' <summary>
    ''' Runs in a fixed order: client size, recorded size, optional centring, font probe,
    ''' per-control settings, grid placement, then the finishing calls. The probe has to come before
    ''' the TrayMenu call, which reads _trayFontRatio, so moving that call above the measurement
    ''' would pass a stale ratio.
    ''' </summary>
    Private Sub ApplyScaledLayout()
        ' IsScaling works as a re-entry guard. It is set here and cleared only as the last step,
        ' so a call that arrives while the pass runs, for example from code reacting to the size
        ' changes made below, returns at once and does no partial layout.
        If IsScaling Then Exit Sub
        IsScaling = True

        ' When CheckBox2 is checked and ScaleFactor is exactly 1, the empty branch leaves the
        ' client size as it is. Otherwise the form is resized unless _panelsHidden is True.
        ' ScaleFactor = 1 is an exact comparison, so a factor such as 1.0000001 still goes on to
        ' the resize test.
        If CheckBox2.Checked And ScaleFactor = 1 Then
        ElseIf _panelsHidden = False Then

            ' The base client size 964 x 569 is scaled and rounded by CInt, which sends halves to
            ' the even integer. At ScaleFactor 1.5 this is 1446 x 853.5, giving 1446 x 854. At
            ' 1.25 it is 1205 x 711.25, giving 1205 x 711.
            Me.ClientSize = New Size(CInt(964 * ScaleFactor), CInt(569 * ScaleFactor))

        End If
        ' Blocks the thread running the layout for 50 milliseconds before the client size is read
        ' back. Nothing else runs on that thread while it waits.
        Threading.Thread.Sleep(50)
        ' The size stored here is the one after the resize step and before any control is placed
        ' or the form is centred. It therefore holds the scaled 964 x 569 when the resize ran, and
        ' the earlier size when it was skipped.
        _lastClientWidth = Me.ClientSize.Width
        _lastClientHeight = Me.ClientSize.Height
        ' Centres the form when any of CheckBox4, CheckBox3, CheckBox2 or FifthCheckBox2 is
        ' checked. Or evaluates every operand. The same test is made again after the font probe,
        ' and a third centring at the end of the pass runs with no condition.
        If CheckBox4.Checked Or CheckBox3.Checked Or CheckBox2.Checked Or FifthCheckBox2.Checked Or FifthCheckBox2.Checked Then
            CenterOnScreen2()
        End If
        ' A 10 x 10 bitmap gives a Graphics to measure with, without drawing on the form. The
        ' font, the Graphics and the bitmap are disposed as soon as the height is read, in reverse
        ' order of creation.
        Dim btt As New Bitmap(10, 10)
        Dim gr As Graphics = Graphics.FromImage(btt)

        ' The probe uses the same 20-point base as the tray menu font, scaled by both _fontScale
        ' and ScaleFactor. With _fontScale 1 and ScaleFactor 1.5 the probe is 30 points. The face
        ' is the default control font's, so the measured height depends on that font.
        Dim probeFont As New Font(Control.DefaultFont.Name, CSng(20 * _fontScale * ScaleFactor))
        ' MeasureString returns the size, in pixels of this Graphics, of the single character at
        ' the probe font. Only Height is used.
        Dim textSize As SizeF = gr.MeasureString("x", probeFont)
        probeFont.Dispose()
        gr.Dispose()
        btt.Dispose()
        ' The ratio compares AppState.WorkAreaHeight with the height of one line of text at the scaled
        ' size. The tray menu font below is 20 times this ratio. For example, a WorkAreaHeight of 60
        ' against a 30-pixel line gives 2, so the tray font is 40.
        _trayFontRatio = AppState.WorkAreaHeight / textSize.Height
        ' The clamp keeps the size passed for the tray menu font at 20 points or more. A 30-pixel
        ' line against a WorkAreaHeight of 24 gives 0.8, which is raised to 1.
        If _trayFontRatio <= 1 Then _trayFontRatio = 1

        ' _fontLabel is given a font and style only. Its four position and size arguments are all
        ' "-".
        ApplyControlSettings(_fontLabel, "-", "-", "-", "-", "MS UI Gothic", 9, "R")

        ' The second centring check, made after the probe, tests the same four check boxes as the
        ' first.
        If CheckBox4.Checked Or CheckBox3.Checked Or CheckBox2.Checked Or FifthCheckBox2.Checked Then
            CenterOnScreen2()
        End If
        ' _sizeLabel receives the base client dimensions 964 and 569, the same numbers that are
        ' scaled into ClientSize above. Changing the base size means changing both places.
        ApplyControlSettings(_sizeLabel, "-", "-", "964", "569", "-", "-", "-")

        ApplyControlSettings(_sizeLabel, "-", "-", "964", "569", "-", "-", "-")

        ' The ReserveLabel calls place four labels at left 864 or 896 and top 656 or 704, with
        ' ReserveLabel4 further down. In the same units as the 964 x 569 client size, 656 lies
        ' below 569, so at the base size these labels start under the client area's lower edge.
        ApplyControlSettings(ReserveLabel1, "896", "656", "264", "112", "MS UI Gothic", 20.25, "R")
        ApplyControlSettings(ReserveLabel2, "864", "656", "296", "112", "MS UI Gothic", 20.25, "R")
        ApplyControlSettings(ReserveLabel3, "864", "704", "296", "112", "MS UI Gothic", 20.25, "R")
        ' The three group panels share top 240 and height 120 and leave 16-pixel gaps. 8 + 264 =
        ' 272, with the next panel at 288. 288 + 312 = 600, with the next at 616. 616 + 336 = 952.
        ' PictureBoxRec at 376 starts 16 below them (240 + 120 = 360) and spans 8 to 952, the same
        ' outer edges.
        ApplyControlSettings(EntryListPicture, "8", "240", "264", "120", "-", "-", "-")

        ' Each context menu is given a width one more than its item width, and its separators a
        ' width three less. Here that is 245, 244 and 241, the same pattern as 379/378/375,
        ' 269/268/265, 257/256/253 and the tray's 207/206/203. Items are 22 high and separators 6,
        ' so changing a menu width means changing its items and separators with it.
        ApplyControlSettings(EntryContextMenu, "-", "-", "245", "396", "メイリオ", 14, "R")
        ApplyControlSettings(MenuItem162, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem18, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem242, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(EighthMenuItem, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(Separator5, "-", "-", "241", "6", "-", "-", "-")
        ApplyControlSettings(PopupItem01, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem16, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem02, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem03, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem04, "-", "-", "244", "22", "-", "-", "-")
        ' A run of items with a width other than the menu's item width, such as these eight at
        ' 206, shares one width. The later runs at 186, 258, 190, 208, 194, 216, 184 and 145
        ' follow the same rule, so a new item added to a run should take that run's width.
        ApplyControlSettings(MenuItem27, "-", "-", "206", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem30, "-", "-", "206", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem28, "-", "-", "206", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem29, "-", "-", "206", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem58, "-", "-", "206", "22", "-", "-", "-")
        ApplyControlSettings(FourthMenuItem, "-", "-", "206", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem26, "-", "-", "206", "22", "-", "-", "-")
        ApplyControlSettings(FifthMenuItem, "-", "-", "206", "22", "-", "-", "-")

        ApplyControlSettings(ThirdMenuItem, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem25, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem24, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(Separator52, "-", "-", "241", "6", "-", "-", "-")
        ApplyControlSettings(MenuItem47, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(FileMenuItem, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem11, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(Separator2, "-", "-", "241", "6", "-", "-", "-")
        ApplyControlSettings(MenuItem03, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem04, "-", "-", "244", "22", "-", "-", "-")
        ApplyControlSettings(ListPanel, "288", "240", "312", "120", "-", "-", "-")

        ' ItemContextMenu passes "-" as its style code where EntryContextMenu passes "R".
        ' RecContextMenu and OptionContextMenu also pass "-".
        ApplyControlSettings(ItemContextMenu, "-", "-", "379", "440", "メイリオ", 13, "-")

        ' Items in ItemContextMenu are 378 wide and its separators 375. The 186 and 258 runs are
        ' narrower groups within it, following the run rule above.
        ApplyControlSettings(MenuItem172, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem19, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem232, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(Separator6, "-", "-", "375", "6", "-", "-", "-")
        ApplyControlSettings(PopupItem05, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem06, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(AboutMenuItem, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem17, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem07, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem08, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem09, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem31, "-", "-", "186", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem32, "-", "-", "186", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem33, "-", "-", "186", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem59, "-", "-", "186", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem34, "-", "-", "186", "22", "-", "-", "-")
        ApplyControlSettings(Separator62, "-", "-", "375", "6", "-", "-", "-")
        ApplyControlSettings(MenuItem9, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem102, "-", "-", "258", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem112, "-", "-", "258", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem122, "-", "-", "258", "22", "-", "-", "-")
        ApplyControlSettings(OpenMenuItem, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(PrintMenuItem, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(SeventhMenuItem, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(SettingsMenuItem, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem12, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(Separator3, "-", "-", "375", "6", "-", "-", "-")
        ApplyControlSettings(MenuItem05, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem06, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(SixthMenuItem, "-", "-", "378", "22", "-", "-", "-")
        ApplyControlSettings(ReserveLabel4, "896", "704", "296", "112", "MS UI Gothic", 20.25, "R")

        ApplyControlSettings(PictureBoxRec, "8", "376", "944", "152", "-", "-", "-")

        ' RecContextMenu is the tallest context menu set here, at 540 high. It carries the most
        ' width runs (190, 208, 194, 216, 184 and 145) among its 268-wide items.
        ApplyControlSettings(RecContextMenu, "-", "-", "269", "540", "メイリオ", 12, "-")
        ApplyControlSettings(MenuItem21, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(Separator7, "-", "-", "265", "6", "-", "-", "-")
        ApplyControlSettings(ModeZeroMenuItem, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(ModeOneMenuItem, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(ModeTwoMenuItem, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(ModeThreeMenuItem, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem23, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(PopupSeparator1, "-", "-", "265", "6", "-", "-", "-")
        ApplyControlSettings(PopupItem14, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem15, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(ExeMinimizeMenuItem, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem16, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(fag, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem17, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(PopupSeparator2, "-", "-", "265", "6", "-", "-", "-")
        ApplyControlSettings(ExeDetailMenuItem, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem35, "-", "-", "190", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem36, "-", "-", "190", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem37, "-", "-", "190", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem46, "-", "-", "190", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem38, "-", "-", "190", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem61, "-", "-", "190", "22", "-", "-", "-")
        ApplyControlSettings(Separator22, "-", "-", "187", "6", "-", "-", "-")
        ApplyControlSettings(ShowFileMenuItem, "-", "-", "190", "22", "-", "-", "-")
        ApplyControlSettings(LaunchFileMenuItem, "-", "-", "190", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem48, "-", "-", "190", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem56, "-", "-", "208", "22", "-", "-", "-")
        ApplyControlSettings(CheckAllByTitleMenuItem, "-", "-", "208", "22", "-", "-", "-")
        ApplyControlSettings(UncheckAllByTitleMenuItem, "-", "-", "208", "22", "-", "-", "-")
        ApplyControlSettings(DeleteByTitleMenuItem, "-", "-", "208", "22", "-", "-", "-")
        ApplyControlSettings(FileDetailMenuItem, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem40, "-", "-", "194", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem41, "-", "-", "194", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem42, "-", "-", "194", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem62, "-", "-", "194", "22", "-", "-", "-")
        ApplyControlSettings(Separator32, "-", "-", "191", "6", "-", "-", "-")
        ApplyControlSettings(OpenLocationMenuItem, "-", "-", "194", "22", "-", "-", "-")
        ApplyControlSettings(LaunchPathMenuItem, "-", "-", "194", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem52, "-", "-", "194", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem57, "-", "-", "208", "22", "-", "-", "-")
        ApplyControlSettings(CheckAllByPathMenuItem, "-", "-", "208", "22", "-", "-", "-")
        ApplyControlSettings(UncheckAllByPathMenuItem, "-", "-", "208", "22", "-", "-", "-")
        ApplyControlSettings(DeleteByPathMenuItem, "-", "-", "208", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem63, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem64, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem192, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem65, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem212, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(CheckAllByIconMenuItem, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(UncheckAllByIconMenuItem, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(DeleteByIconMenuItem, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(Separator12, "-", "-", "213", "6", "-", "-", "-")
        ApplyControlSettings(MenuItem1, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem202, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem2, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem222, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(CheckAllByCategoryMenuItem, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(UncheckAllByCategoryMenuItem, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(DeleteByCategoryMenuItem, "-", "-", "216", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem20, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(MenuSeparator, "-", "-", "265", "6", "-", "-", "-")
        ApplyControlSettings(ExitMenuItem, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(RecentMenuItem, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(ToggleToolbarMenuItem, "-", "-", "184", "22", "-", "-", "-")
        ApplyControlSettings(ToggleStatusBarMenuItem, "-", "-", "184", "22", "-", "-", "-")
        ApplyControlSettings(WindowMenuItem, "-", "-", "184", "22", "-", "-", "-")
        ApplyControlSettings(ZoomInMenuItem, "-", "-", "145", "22", "-", "-", "-")
        ApplyControlSettings(ZoomOutMenuItem, "-", "-", "145", "22", "-", "-", "-")
        ApplyControlSettings(ResetZoomMenuItem, "-", "-", "145", "22", "-", "-", "-")
        ApplyControlSettings(FullScreenMenuItem, "-", "-", "145", "22", "-", "-", "-")
        ApplyControlSettings(RemoveUnusableMenuItem, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(Separator1, "-", "-", "265", "6", "-", "-", "-")
        ApplyControlSettings(MenuItem09, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem10, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(FirstMenuItem, "-", "-", "268", "22", "-", "-", "-")
        ApplyControlSettings(SecondMenuItem, "-", "-", "268", "22", "-", "-", "-")

        ' The three side buttons stack in SidePanel's 144 x 216 area at tops 16, 80 and 144. They
        ' are 64 apart, so each 56-high button leaves an 8-pixel gap. Left 16 plus width 112 is
        ' 128, leaving 16 to the right edge, and 144 + 56 = 200 leaves 16 at the bottom.
        ' SideButton3 is set further down.
        ApplyControlSettings(SideButton1, "16", "144", "112", "56", "MS UI Gothic", 13, "-")
        ApplyControlSettings(SideButton2, "16", "16", "112", "56", "MS UI Gothic", 15, "-")
        ApplyControlSettings(TimelinePanel, "616", "240", "336", "120", "-", "-", "-")

        ApplyControlSettings(OptionContextMenu, "-", "-", "257", "308", "メイリオ", 14, "-")

        ApplyControlSettings(MenuItem182, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem132, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem20, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(Separator8, "-", "-", "253", "6", "-", "-", "-")
        ApplyControlSettings(PopupItem21, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem22, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem252, "-", "-", "390", "22", "-", "-", "-")
        ' PopupTextBox, 330 wide, sits among a run of 390-wide items inside OptionContextMenu,
        ' whose own items are 256 and separators 253.
        ApplyControlSettings(PopupTextBox, "-", "-", "330", "25", "メイリオ", 15, "-")
        ApplyControlSettings(PopupItem23, "-", "-", "390", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem24, "-", "-", "390", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem25, "-", "-", "390", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem26, "-", "-", "390", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem27, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(PopupItem28, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem60, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(Separator42, "-", "-", "253", "6", "-", "-", "-")
        ApplyControlSettings(MenuItem142, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem262, "-", "-", "260", "22", "-", "-", "-")
        ' SearchTextBox is the only control in the pass given the style code "I". Every other call
        ' passes "R" or "-".
        ApplyControlSettings(SearchTextBox, "-", "-", "200", "25", "メイリオ", 15, "I")
        ApplyControlSettings(MenuItem152, "-", "-", "260", "22", "-", "-", "-")
        ApplyControlSettings(EditMenuItem, "-", "-", "260", "22", "-", "-", "-")
        ApplyControlSettings(ViewMenuItem, "-", "-", "260", "22", "-", "-", "-")
        ApplyControlSettings(SaveMenuItem, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem13, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(Separator4, "-", "-", "253", "6", "-", "-", "-")
        ApplyControlSettings(MenuItem07, "-", "-", "256", "22", "-", "-", "-")
        ApplyControlSettings(MenuItem08, "-", "-", "256", "22", "-", "-", "-")
        ' Ordered by left edge, Button12, ExtraButton6, ExtraButton2, ExtraButton1, ExtraButton7,
        ' ExtraButton3, ExtraButton5 and ExtraButton4 form one row at top 656 with 8-pixel gaps.
        ' For example, 248 + 48 = 296 with the next at 304, and 360 + 80 = 440 with the next at
        ' 448. The row ends at 792 + 72 = 864, where ReserveLabel2 and ReserveLabel3 begin, so
        ' widening one button means shifting those to its right.
        ApplyControlSettings(ExtraButton1, "448", "656", "88", "40", "-", "-", "-")
        ApplyControlSettings(SideButton3, "16", "80", "112", "56", "MS UI Gothic", 13, "-")
        ApplyControlSettings(ExtraButton2, "360", "656", "80", "40", "-", "-", "-")
        ApplyControlSettings(ExtraButton3, "632", "656", "72", "40", "-", "-", "-")
        ApplyControlSettings(ExtraButton4, "792", "656", "72", "40", "-", "-", "-")
        ApplyControlSettings(ExtraButton5, "712", "656", "72", "40", "-", "-", "-")
        ApplyControlSettings(ExtraButton6, "304", "656", "48", "48", "-", "-", "-")
        ApplyControlSettings(ExtraButton7, "544", "656", "80", "40", "-", "-", "-")
        ApplyControlSettings(Label3, "320", "16", "73", "19", "-", "-", "-")
        ' Button22 and ThirdLabel2 get the same 24 x 24 rectangle at 936, 536, so whichever is
        ' higher in the z-order covers the other.
        ApplyControlSettings(Button22, "936", "536", "24", "24", "MS UI Gothic", 10, "R")
        ApplyControlSettings(ThirdLabel2, "936", "536", "24", "24", "MS UI Gothic", 10, "R")
        ApplyControlSettings(CheckBox, "888", "536", "72", "26", "MS UI Gothic", 12, "R")
        ApplyControlSettings(Button12, "248", "656", "48", "32", "-", "-", "-")
        ApplyControlSettings(SidePanel, "0", "0", "144", "216", "-", "-", "-")
        ' The tray menu font is 20 points times the ratio from the probe, so a ratio of 1.5 passes
        ' 30. Unlike the other menus' items, its items are 34 high, though the width pattern
        ' 207/206/203 still holds.
        ApplyControlSettings(TrayMenu, "-", "-", "207", "214", "メイリオ", 20 * _trayFontRatio, "-")
        ApplyControlSettings(MenuItem14, "-", "-", "206", "34", "-", "-", "-")
        ApplyControlSettings(MenuItem15, "-", "-", "206", "34", "-", "-", "-")
        ApplyControlSettings(Separator9, "-", "-", "203", "6", "-", "-", "-")
        ApplyControlSettings(MenuItem01, "-", "-", "206", "34", "-", "-", "-")
        ApplyControlSettings(UndoMenuItem, "-", "-", "206", "34", "-", "-", "-")
        ApplyControlSettings(RedoMenuItem, "-", "-", "206", "34", "-", "-", "-")
        ApplyControlSettings(MenuItem02, "-", "-", "206", "34", "-", "-", "-")
        ' Label1 spans 8 to 880 across and 528 to 568 down, ending one unit above the base client
        ' height of 569.
        ApplyControlSettings(Label1, "8", "528", "872", "40", "MS UI Gothic", 10, "R")
        ApplyControlSettings(Label2, "72", "632", "592", "240", "MS UI Gothic", 100, "R")

        ' ThirdActionButton, SecondActionButton and FirstActionButton share left 680 and width 96
        ' at tops 8, 64 and 120, 56 apart. FifteenthButton, TwelfthButton and FourteenthButton use
        ' the same three tops at left 664, 104 wide.
        ApplyControlSettings(ThirdActionButton, "680", "8", "96", "48", "MS UI Gothic", 15, "-")
        ApplyControlSettings(SecondActionButton, "680", "64", "96", "48", "MS UI Gothic", 15, "-")
        ApplyControlSettings(FifteenthButton, "664", "8", "104", "48", "MS UI Gothic", 12, "-")
        ApplyControlSettings(FourteenthButton, "664", "120", "104", "48", "MS UI Gothic", 10, "-")
        ApplyControlSettings(ThirteenthButton, "344", "120", "160", "48", "MS UI Gothic", 10, "-")
        ApplyControlSettings(TwelfthButton, "664", "64", "104", "48", "MS UI Gothic", 10, "-")
        ApplyControlSettings(EleventhButton, "520", "120", "128", "48", "MS UI Gothic", 11, "-")

        ApplyControlSettings(NinthCheckBox, "24", "16", "218", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(ThirdGroupBox, "560", "16", "208", "152", "MS UI Gothic", 19, "R")
        ApplyControlSettings(FirstComboBox, "16", "112", "168", "31", "MS UI Gothic", 15, "R")
        ApplyControlSettings(AutoSaveCheckBox, "16", "112", "143", "30", "-", "-", "-")
        ApplyControlSettings(TwelfthRadioButton, "104", "72", "101", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(ThirteenthRadioButton, "104", "32", "79", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(FourteenthRadioButton, "16", "72", "84", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(FifteenthRadioButton, "16", "32", "79", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(ThirdComboBox, "16", "112", "121", "33", "-", "-", "-")
        ApplyControlSettings(FirstRadioButton2, "136", "112", "65", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(EighthCheckBox, "24", "56", "228", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(SecondGroupBox, "272", "16", "272", "152", "MS UI Gothic", 19, "R")
        ApplyControlSettings(SeventhRadioButton, "96", "72", "111", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(EighthRadioButton, "16", "112", "84", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(NinthRadioButton, "184", "32", "84", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(TenthRadioButton, "184", "112", "84", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(EleventhRadioButton, "16", "32", "84", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(SeventhCheckBox, "24", "96", "153", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(HorizontalScrollBar, "144", "136", "112", "24", "-", "-", "-")
        ' A top of "-8" puts FirstGroupBox's upper edge 8 units above the top of its container. At
        ' 184 tall, it ends at 176.
        ApplyControlSettings(FirstGroupBox, "616", "-8", "160", "184", "MS UI Gothic", 20, "R")

        ApplyControlSettings(FirstRadioButton, "16", "152", "111", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(SecondRadioButton, "16", "192", "31", "16", "MS UI Gothic", 9, "R")
        ApplyControlSettings(ThirdRadioButton, "16", "24", "111", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(FourthRadioButton, "16", "120", "138", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(FifthRadioButton, "16", "56", "103", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(SixthRadioButton, "16", "88", "133", "31", "MS UI Gothic", 20, "R")


        ApplyControlSettings(SixthCheckBox, "24", "32", "182", "26", "MS UI Gothic", 16, "R")

        ' NinthButton, EighthButton and FourthButton2 all start at 488, 16. NinthButton is 24 high
        ' and the other two are 48, so the later two cover the same area.
        ApplyControlSettings(NinthButton, "488", "16", "104", "24", "MS UI Gothic", 15, "-")
        ApplyControlSettings(FifthLabel, "136", "96", "232", "32", "MS UI Gothic", 16, "R")
        ApplyControlSettings(FifthCheckBox, "24", "136", "161", "26", "MS UI Gothic", 16, "R")
        ApplyControlSettings(FourthCheckBox2, "184", "136", "161", "26", "MS UI Gothic", 16, "R")
        ApplyControlSettings(ThirdCheckBox, "352", "104", "111", "26", "MS UI Gothic", 16, "R")
        ApplyControlSettings(EighthButton, "488", "16", "104", "48", "MS UI Gothic", 12, "-")
        ApplyControlSettings(FourthButton2, "488", "16", "104", "48", "MS UI Gothic", 10, "-")
        ApplyControlSettings(ThirdLabel, "40", "64", "128", "32", "MS UI Gothic", 16, "R")
        ApplyControlSettings(FirstCheckBox, "352", "72", "126", "25", "MS UI Gothic", 15.75, "-")
        ApplyControlSettings(SixthCheckBox2, "352", "32", "114", "25", "MS UI Gothic", 13, "-")
        ApplyControlSettings(SeventhButton, "656", "0", "120", "38", "MS UI Gothic", 12, "-")

        ' SixthButton and FifthButton at left 8 are 80 wide and end at 88, 8 before the text boxes
        ' at 96. Those text boxes are 632 wide and end at 728, 8 before ThirdButton and
        ' FourthButton at 736, on the same tops of 136 and 88.
        ApplyControlSettings(SixthButton, "8", "136", "80", "40", "MS UI Gothic", 12, "-")
        ApplyControlSettings(FourthTextBox, "96", "136", "632", "40", "MS UI Gothic", 20.25, "R")
        ApplyControlSettings(FifthButton, "8", "88", "80", "40", "MS UI Gothic", 12, "-")
        ApplyControlSettings(ThirdTextBox, "96", "88", "632", "40", "MS UI Gothic", 20, "R")
        ApplyControlSettings(SecondTextBox, "144", "48", "240", "29", "MS UI Gothic", 16, "R")
        ApplyControlSettings(FirstTextBox, "536", "48", "240", "29", "MS UI Gothic", 16, "R")
        ApplyControlSettings(HoverCheckBox, "16", "8", "280", "28", "MS UI Gothic", 18, "R")
        ApplyControlSettings(ComboBox4, "16", "48", "136", "41", "MS UI Gothic", 24, "R")
        ApplyControlSettings(Button13, "168", "48", "128", "42", "MS UI Gothic", 11, "R")
        ApplyControlSettings(CheckBox6, "664", "8", "118", "23", "-", "-", "-")
        ApplyControlSettings(CheckBox5, "592", "112", "190", "30", "MS UI Gothic", 19, "R")
        ' CheckBox4, CheckBox3 and CheckBox2, three of the boxes tested for centring above, sit in
        ' one row at top 144, starting at 592 and 64 apart, each 57 wide.
        ApplyControlSettings(CheckBox2, "720", "144", "57", "30", "MS UI Gothic", 19, "R")
        ApplyControlSettings(CheckBox3, "656", "144", "57", "30", "MS UI Gothic", 19, "R")
        ApplyControlSettings(CheckBox4, "592", "144", "57", "30", "MS UI Gothic", 19, "R")
        ApplyControlSettings(Label32, "40", "8", "24", "24", "MS UI Gothic", 9, "R")
        ApplyControlSettings(CheckBox7, "312", "56", "139", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(ComboBox1, "160", "128", "152", "41", "MS UI Gothic", 25, "R")
        ApplyControlSettings(DateTimePicker1, "0", "88", "312", "33", "MS UI Gothic", 19, "R")
        ApplyControlSettings(FirstButton, "8", "48", "104", "32", "MS UI Gothic", 10, "R")
        ApplyControlSettings(SecondButton, "400", "48", "104", "32", "MS UI Gothic", 10, "R")
        ApplyControlSettings(TenthButton, "176", "96", "80", "32", "MS UI Gothic", 11, "R")
        ApplyControlSettings(SelectionComboBox, "104", "8", "432", "27", "MS UI Gothic", 14, "R")
        ApplyControlSettings(NameTextBox, "104", "144", "432", "26", "MS UI Gothic", 14, "R")
        ' These action buttons and CancelButton form a grid with columns at 104, 256 and 408 (152
        ' apart) and rows at 40 and 80. They are 136 wide, except the 408 column, which is 128
        ' wide.
        ApplyControlSettings(FourthActionButton, "256", "40", "136", "32", "MS UI Gothic", 15, "R")
        ApplyControlSettings(FifthActionButton, "256", "80", "136", "32", "MS UI Gothic", 13, "R")
        ApplyControlSettings(SixthActionButton, "104", "40", "136", "32", "MS UI Gothic", 15, "R")
        ApplyControlSettings(SeventhActionButton, "104", "80", "136", "32", "MS UI Gothic", 15, "R")
        ApplyControlSettings(EighthActionButton, "408", "40", "128", "32", "MS UI Gothic", 15, "R")
        ApplyControlSettings(ShowDetailsCheckBox, "488", "72", "95", "26", "MS UI Gothic", 16, "R")
        ApplyControlSettings(EnableOptionCheckBox, "488", "104", "95", "26", "MS UI Gothic", 16, "R")
        ApplyControlSettings(FirstActionButton, "680", "120", "96", "48", "MS UI Gothic", 11, "R")
        ApplyControlSettings(InputTextBox, "8", "8", "664", "160", "ＭＳ 明朝", 17.25, "R")
        ApplyControlSettings(BrowseButton, "368", "16", "104", "48", "MS UI Gothic", 12, "-")
        ApplyControlSettings(Label14, "104", "136", "38", "12", "MS UI Gothic", 9, "R")
        ApplyControlSettings(FirstNumericUpDown, "160", "64", "64", "34", "MS UI Gothic", 20, "R")
        ApplyControlSettings(SecondNumericUpDown, "72", "96", "64", "34", "MS UI Gothic", 20, "R")
        ApplyControlSettings(CancelButton, "408", "80", "128", "32", "MS UI Gothic", 15, "R")
        ApplyControlSettings(VerboseCheckBox, "352", "136", "188", "23", "-", "-", "-")
        ApplyControlSettings(ReadOnlyCheckBox, "208", "32", "134", "26", "MS UI Gothic", 16, "R")
        ApplyControlSettings(ConfirmCheckBox, "368", "124", "85", "31", "MS UI Gothic", 20, "R")
        ApplyControlSettings(ThirdButton, "736", "136", "40", "40", "MS UI Gothic", 11, "R")
        ApplyControlSettings(FourthButton, "736", "88", "40", "40", "MS UI Gothic", 11, "R")
        ApplyControlSettings(FirstButton2, "528", "0", "120", "38", "MS UI Gothic", 12, "-")
        ApplyControlSettings(SecondCheckBox2, "456", "8", "104", "23", "-", "-", "-")
        ApplyControlSettings(FirstCheckBox2, "560", "8", "85", "23", "-", "-", "-")
        ApplyControlSettings(ThirdCheckBox2, "360", "8", "95", "23", "-", "-", "-")
        ApplyControlSettings(SecondButton2, "400", "0", "120", "40", "MS UI Gothic", 12, "-")
        ApplyControlSettings(SecondComboBox, "384", "144", "184", "35", "MS UI Gothic", 20, "R")
        ApplyControlSettings(ThirdButton2, "318", "0", "64", "40", "MS UI Gothic", 11, "R")
        ApplyControlSettings(FourthComboBox, "28", "533", "752", "27", "MS UI Gothic", 15, "R")
        ApplyControlSettings(Label4, "0", "576", "32", "24", "-", "-", "-")
        ApplyControlSettings(Panel, "0", "0", "984", "576", "-", "-", "-")
        ApplyControlSettings(OptionsPanel, "808", "8", "144", "216", "-", "-", "-")
        ' PathLabel and Label12 start at top 224, which is the bottom of MainTabControl (8 + 216)
        ' and 16 above the group panels at 240.
        ApplyControlSettings(PathLabel, "8", "224", "40", "32", "-", "-", "-")
        ApplyControlSettings(Label12, "608", "224", "72", "16", "-", "-", "-")
        ' MainTabControl runs from 8 to 800, leaving an 8-pixel gap before OptionsPanel at 808.
        ' OptionsPanel's right edge, 808 + 144 = 952, lines up with TimelinePanel and
        ' PictureBoxRec.
        ApplyControlSettings(MainTabControl, "8", "8", "792", "216", "MS UI Gothic", 14, "R")
        ' The tab page rectangle 4, 29, 784, 183 matches MainTabControl's 792 x 216: 4 + 784 + 4 =
        ' 792 across, and 29 + 183 = 212, 4 short of 216. Every tab page call in the pass uses
        ' these four numbers, so resizing the tab control means changing all of them.
        ApplyControlSettings(MainTabPage, "4", "29", "784", "183", "-", "-", "-")
        ApplyControlSettings(ThirdLinkLabel, "560", "80", "112", "32", "-", "-", "-")
        ApplyControlSettings(SecondLinkLabel, "464", "80", "112", "32", "-", "-", "-")
        ApplyControlSettings(FirstLinkLabel, "376", "80", "104", "32", "-", "-", "-")
        ' The detail boxes step down by 24 from 32 to 104 at left 72. At 704 wide they end at 776,
        ' inside the 784-wide page. The value labels further down use the same rows at 72, icons
        ' and status labels sit at 40, and captions at 8.
        ApplyControlSettings(FourthDetailTextBox, "72", "104", "704", "32", "MS UI Gothic", 9, "R")
        ApplyControlSettings(ThirdDetailTextBox, "72", "80", "704", "32", "MS UI Gothic", 9, "R")
        ApplyControlSettings(SecondDetailTextBox, "72", "56", "704", "32", "MS UI Gothic", 9, "R")
        ApplyControlSettings(FirstDetailTextBox, "72", "32", "704", "32", "MS UI Gothic", 9, "R")
        ApplyControlSettings(TwentyFifthStatusLabel, "40", "104", "23", "24", "MS UI Gothic", 12, "-")
        ApplyControlSettings(TwentySixthStatusLabel, "40", "80", "23", "24", "MS UI Gothic", 12, "-")
        ApplyControlSettings(CheckBox1, "288", "144", "83", "30", "MS UI Gothic", 19, "R")
        ApplyControlSettings(Label22, "136", "0", "195", "53", "MS UI Gothic", 39.75, "R")

        ' PictureBox2 and PictureBox1 fill the 40 column at rows 32 and 56. TwentySixthStatusLabel
        ' and TwentyFifthStatusLabel continue that column at 80 and 104.
        ApplyControlSettings(PictureBox1, "40", "56", "24", "24", "-", "-", "-")
        ApplyControlSettings(PictureBox2, "40", "32", "24", "24", "-", "-", "-")
        ApplyControlSettings(Label42, "8", "160", "77", "12", "MS UI Gothic", 9, "R")
        ApplyControlSettings(Label52, "8", "136", "77", "12", "MS UI Gothic", 9, "R")
        ' The captions at left 8 take rows 8, 32, 56, 80 and 104, in the order Label6, Label10,
        ' Label9, Label82, Label7.
        ApplyControlSettings(Label6, "8", "8", "29", "12", "MS UI Gothic", 9, "R")
        ApplyControlSettings(Label7, "8", "104", "35", "12", "MS UI Gothic", 9, "R")
        ApplyControlSettings(Label82, "8", "80", "35", "12", "MS UI Gothic", 9, "R")
        ApplyControlSettings(Label9, "8", "56", "24", "12", "MS UI Gothic", 9, "R")
        ApplyControlSettings(Label10, "8", "32", "26", "12", "MS UI Gothic", 9, "R")
        ' These 704-wide labels at left 72 share rows 32 to 104 with the detail text boxes.
        ' Label13 takes row 8 at left 80.
        ApplyControlSettings(TwentySeventhStatusLabel, "72", "104", "704", "24", "MS UI Gothic", 9, "R")
        ApplyControlSettings(TwentyEighthStatusLabel, "72", "80", "704", "24", "MS UI Gothic", 9, "R")
        ApplyControlSettings(Label11, "72", "32", "704", "24", "MS UI Gothic", 9, "R")
        ApplyControlSettings(Label122, "72", "56", "704", "24", "MS UI Gothic", 9, "R")
        ApplyControlSettings(Label13, "80", "8", "704", "24", "MS UI Gothic", 9, "R")
        ApplyControlSettings(Label15, "104", "160", "29", "12", "MS UI Gothic", 9, "R")
        ApplyControlSettings(TabPage1, "4", "29", "784", "183", "-", "-", "-")
        ApplyControlSettings(TwentyFourthStatusLabel, "336", "88", "94", "16", "MS UI Gothic", 12, "R")

        ' Panel12 starts at 456 and is 328 wide, ending at 784, the tab page width.
        ApplyControlSettings(Panel12, "456", "0", "328", "176", "-", "-", "-")
        ApplyControlSettings(ComboBox2, "160", "40", "152", "41", "MS UI Gothic", 25, "R")
        ApplyControlSettings(Label17, "0", "128", "168", "40", "MS UI Gothic", 20, "R")
        ApplyControlSettings(ComboBox3, "0", "40", "152", "41", "MS UI Gothic", 25, "R")
        ApplyControlSettings(Label18, "0", "8", "101", "27", "MS UI Gothic", 20, "R")
        ' The three spin boxes sit 120 apart at 16, 136 and 256, each 72 wide. Label21, Label20
        ' and Label16 start at 88, 208 and 328, at each box's right edge (16 + 72 = 88).
        ApplyControlSettings(NumericUpDown1, "136", "120", "72", "45", "MS UI Gothic", 28, "R")
        ApplyControlSettings(Label16, "328", "129", "29", "20", "MS UI Gothic", 15, "R")
        ApplyControlSettings(Label19, "16", "16", "77", "20", "MS UI Gothic", 15, "R")
        ApplyControlSettings(NumericUpDown2, "16", "120", "72", "45", "MS UI Gothic", 28, "R")
        ApplyControlSettings(NumericUpDown3, "256", "120", "72", "45", "MS UI Gothic", 28, "R")
        ApplyControlSettings(Label20, "208", "129", "29", "20", "MS UI Gothic", 15, "R")
        ApplyControlSettings(Label21, "88", "128", "29", "20", "MS UI Gothic", 15, "R")
        ApplyControlSettings(Label222, "0", "104", "368", "73", "-", "-", "-")
        ApplyControlSettings(TwentyThirdStatusLabel, "4", "35", "164", "69", "-", "-", "-")

        ' TabPage2 and ThirdTabPage are the two tab pages given a font. The other tab page calls
        ' pass "-".
        ApplyControlSettings(TabPage2, "4", "29", "784", "183", "MS UI Gothic", 12, "R")
        ApplyControlSettings(FirstLabel, "504", "48", "39", "32", "MS UI Gothic", 20, "R")
        ApplyControlSettings(SecondLabel, "112", "48", "44", "32", "MS UI Gothic", 20, "R")
        ApplyControlSettings(SecondTabPage, "4", "29", "784", "183", "-", "-", "-")
        ApplyControlSettings(EighthLabel, "16", "136", "136", "24", "MS UI Gothic", 16, "R")
        ApplyControlSettings(SixteenthRadioButton, "280", "88", "65", "23", "-", "-", "-")
        ApplyControlSettings(SeventeenthRadioButton, "280", "120", "65", "23", "-", "-", "-")
        ApplyControlSettings(ThirdTabPage, "4", "29", "784", "183", "ＭＳ 明朝", 9, "R")
        ' The ThirdTabPage labels form a grid with rows at 24, 64, 104 and 144, 40 apart. The
        ' columns at 8 and 336 hold 215-wide labels, and those at 240 and 568 hold 79-wide ones. 8
        ' + 215 = 223 leaves 17 before 240, and 336 + 215 = 551 leaves 17 before 568. The 336 and
        ' 568 columns use rows 24 and 64 only.
        ApplyControlSettings(NinthLabel, "8", "104", "215", "18", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(TenthLabel, "336", "64", "215", "18", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(EleventhLabel, "8", "144", "215", "18", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(TwelfthLabel, "336", "24", "215", "18", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(ThirteenthLabel, "8", "64", "215", "18", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(FourteenthLabel, "8", "24", "215", "18", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(FifteenthLabel, "568", "64", "79", "20", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(SixteenthLabel, "240", "144", "79", "20", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(SeventeenthLabel, "568", "24", "79", "20", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(EighteenthLabel, "240", "104", "79", "20", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(NineteenthLabel, "240", "64", "79", "20", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(HeaderLabel, "240", "24", "79", "20", "ＭＳ 明朝", 13, "R")
        ApplyControlSettings(ThirdTabPage2, "4", "29", "784", "183", "-", "-", "-")
        ApplyControlSettings(TwentySecondStatusLabel, "552", "8", "142", "22", "MS UI Gothic", 16, "R")
        ApplyControlSettings(TwentyFirstStatusLabel, "8", "8", "96", "24", "MS UI Gothic", 15, "R")
        ApplyControlSettings(NineteenthStatusLabel, "8", "144", "96", "24", "MS UI Gothic", 15, "R")
        ApplyControlSettings(TwentiethStatusLabel, "104", "120", "252", "20", "MS UI Gothic", 15, "R")
        ApplyControlSettings(SeventeenthStatusLabel, "696", "40", "77", "120", "MS UI Gothic", 18, "R")
        ApplyControlSettings(EighteenthStatusLabel, "552", "40", "138", "96", "MS UI Gothic", 18, "R")
        ApplyControlSettings(FirstTabPage, "4", "29", "784", "183", "-", "-", "-")
        ApplyControlSettings(SecondCheckBox, "24", "64", "176", "31", "MS UI Gothic", 16, "R")
        ApplyControlSettings(FourthLabel, "16", "96", "72", "32", "MS UI Gothic", 16, "R")
        ApplyControlSettings(SixthLabel, "224", "64", "144", "32", "MS UI Gothic", 16, "R")
        ApplyControlSettings(SeventhLabel, "8", "8", "600", "168", "-", "-", "-")
        ApplyControlSettings(FirstTabPage2, "4", "29", "784", "183", "-", "-", "-")
        ApplyControlSettings(HelpHintLabel, "8", "8", "664", "160", "MS UI Gothic", 30, "R")
        ApplyControlSettings(SecondTabPage2, "4", "29", "784", "183", "-", "-", "-")
        ' The status labels of this group sit in columns at 24, 136, 392 and 504, with font 14.
        ' FifteenthStatusLabel is the one exception and takes 15.
        ApplyControlSettings(SecondStatusLabel, "136", "104", "169", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(ThirdStatusLabel, "24", "104", "69", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(FourthLabel2, "504", "80", "113", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(FourthStatusLabel, "504", "104", "113", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(FifthStatusLabel, "504", "128", "103", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(FirstStatusLabel, "504", "152", "136", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(SixthStatusLabel, "24", "64", "85", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(SeventhStatusLabel, "136", "64", "162", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(EighthStatusLabel, "136", "144", "170", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(NinthStatusLabel, "392", "16", "84", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(TenthStatusLabel, "24", "24", "72", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(EleventhStatusLabel, "504", "48", "190", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(TwelfthStatusLabel, "24", "144", "82", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(ThirteenthStatusLabel, "392", "80", "89", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(FourteenthStatusLabel, "392", "48", "89", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(FifteenthStatusLabel, "504", "16", "104", "20", "MS UI Gothic", 15, "R")
        ApplyControlSettings(SixteenthStatusLabel, "136", "24", "240", "20", "MS UI Gothic", 14, "R")
        ApplyControlSettings(Label5, "864", "576", "100", "23", "-", "-", "-")

        ' ScrollTrackBar, SecondLabel2 and StatusPictureBox share left 584 and width 120.
        ' FifthCheckBox2 starts at 704, the right edge of that column (584 + 120).
        ApplyControlSettings(FourthCheckBox, "8", "536", "132", "26", "MS UI Gothic", 12, "R")
        ApplyControlSettings(ScrollTrackBar, "584", "136", "120", "40", "-", "-", "-")
        ApplyControlSettings(SecondLabel2, "584", "168", "120", "12", "MS UI Gothic", 9, "R")
        ApplyControlSettings(StatusPictureBox, "584", "134", "120", "46", "-", "-", "-")
        ApplyControlSettings(FifthCheckBox2, "704", "134", "94", "46", "MS UI Gothic", 12, "R")

        ' The registration buttons above the spin boxes of the time page, and the list and tool buttons
        ' in a grid below the display page's own controls, which the page scrolls to (places inferred; README).
        ApplyControlSettings(AddButton, "336", "8", "112", "36", "MS UI Gothic", 12, "R")
        ApplyControlSettings(UpdateButton, "200", "8", "112", "36", "MS UI Gothic", 12, "R")
        ' These sixteen buttons form a 4 x 4 grid. Lefts 368, 472, 576 and 680 step by 104 (96
        ' wide plus 8), and tops 192, 236, 280 and 324 step by 44 (36 high plus 8). The right
        ' column ends at 776 and the bottom row at 360.
        ApplyControlSettings(BrowseExeButton, "368", "192", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(BrowseFileButton, "472", "192", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(BrowseFolderButton, "576", "192", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(DropExeButton, "680", "192", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(DropFileButton, "368", "236", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(DuplicateCheckButton, "472", "236", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(RefreshButton, "576", "236", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(ReportButton, "680", "236", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(ExeReportButton, "368", "280", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(FileReportButton, "472", "280", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(LabelReportButton, "576", "280", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(ResetButton, "680", "280", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(ResetKeepBackupsButton, "368", "324", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(HelpButton, "472", "324", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(HibernateButton, "576", "324", "96", "36", "MS UI Gothic", 9, "R")
        ApplyControlSettings(RegisterButton, "680", "324", "96", "36", "MS UI Gothic", 9, "R")
        ' The controls that a handler or a caller names and no line above places: rows of eight
        ' below the details page's own controls, which the page scrolls to (places inferred; README).
        Dim handledControls As Control() = {LaunchButton, RunItemButton, FirstSourceButton, FirstTargetButton, PrimaryClearButton, SecondaryClearButton, RenameCurrentButton, RenameOtherButton, _
            CopyFirstButton, CopySecondButton, CopyFocusedButton, ExecuteLink, SettingsButton, OpenFolderButton, AddScreenSaverButton, MigrateToEdgeButton, _
            ImportSettingsButton, DeleteBackupsButton, RemoveMinorButton, PropertyTrayButton, MenuButton, OtherButton1, OtherButton2, AutoCheckBox, _
            PrimaryEntryLabel, SecondaryEntryLabel, RefreshLabel1, RefreshLabel2, HoverLabel, _
            ApplyNameButton, BasePanel, ChangeExeButton, ChangeFileButton, CountsPanel, DeleteUnusedButton, DetailLabel, Interval500RadioButton, _
            Interval1000RadioButton, Interval2000RadioButton, Interval4000RadioButton, OptionComboBox1, OptionComboBox2, OptionComboBox3, OptionComboBox4, OptionComboBox5, _
            RemoveUnusedExeButton, RemoveUnusedFilesButton, RemoveUnusedOptionsButton, ActionButton1, ActionButton2, btfast, Button継続, Button機能停止, _
            Button軽微作業, C起動ボタン, C終了, ComboBoxMode, ContentPanel, DetailPanel, DetailPicture, DisplayBox1, _
            DisplayBox2, DisplayBox3, DisplayBox4, DisplayPanel, EntryList, EntryPanel, EntryPictureBox, ewp, _
            ewq, ewr, ewt, ewu, ewv, eww, exz, eye, _
            fib, FocusTargetControl, FramedPanel1, FramedPanel2, FramedPanel3, HeaderPanel, IEも開く, ItemDisplay, _
            ItemPanel1, ItemPanel2, ItemPanel3, ItemPanel4, ListDisplay1, ListDisplay2, ListDisplay3, ListDisplay4, _
            ListEditButton, ListFooterPicture, ListHeaderPicture, ListScrollButton, MainPanel, MidnightCheckBox, MoveModeCheck, NextButton, _
            OptionsView, OptionTextBox, pic_all, pic_disable, pic_up, PictureBamen定位置, QuestionButton, RulePanel, _
            RunButton, RunSelectedButton, ScheduleListView, SideMenuPanel, SourcePanel, TargetPanel, ToolPanel, UpperPanel, _
            ViewerPanel, クリックして記録書き込み, ログ_起動記録, 予約を設定, 実行, 起動時に選択再IEも開く}
        ' Column is i Mod 8 and row is i \ 8, with integer division. Left is 8 + column × 96 and
        ' top is 880 + row × 44, and the 88 x 36 size leaves 8-pixel gaps. For i = 13 that is
        ' column 5, row 1, so left 488, top 924. The array holds 123 controls, so the last one, i
        ' = 122, lands at column 2, row 15: left 200, top 1540. Every entry, panels included, gets
        ' the same size, font and style code. Because the place comes from the index alone,
        ' inserting a name shifts every later control by one cell.
        For i As Integer = 0 To handledControls.Length - 1
            ApplyControlSettings(handledControls(i), CStr(8 + (i Mod 8) * 96), CStr(880 + (i \ 8) * 44), "88", "36", "MS UI Gothic", 9, "R")
            ' Called in index order, so later entries end up above earlier ones within the same
            ' parent. The cells themselves do not overlap, since 88 < 96 and 36 < 44.
            handledControls(i).BringToFront() ' above the page's Panel, which spans it
        Next

        ' These three calls run after every control has its settings, in this order. The centring
        ' here has no check-box condition, unlike the two earlier ones.
        CenterOnScreen2()
        EnforceMinimumSize()
        RecalculateMetrics()
        ' Read after SecondComboBox's font was set above. CInt rounds to the nearest integer with
        ' halves going to even, so 22.5 becomes 22 and 23.5 becomes 24.
        _comboFontSize = CInt(SecondComboBox.Font.Size)

        ' Selection is by value, so it takes effect only if the combo box holds an item equal to
        ' this text. Any handler raised by the change runs while IsScaling is still True.
        SecondComboBox.SelectedItem = "全部均等"
        ' Width is the outer width, so _borderWidth is taken off before dividing by the base
        ' width, and the / operator yields a Double. For example, a Width of 1462, _borderWidth of
        ' 16 and _baseWidth of 964 give 1446 / 964 = 1.5.
        _lastScale = (Me.Width - _borderWidth) / _baseWidth
        ' Cleared last, after the selection change and the metrics calls, so every step of the
        ' pass runs under the guard. From here on, a new call can run the layout again.
        IsScaling = False

    End Sub

End Class
