' Tests the main window that Main012ListTests sets up, through members that other forms call: the
' report window's layout, the settings picker's list of saved folders, and a double click on the
' next label choosing the record due next. Each test gets the window from the shared Lists
' instance and reaches controls through Ctl's reflection. Work is a unique temporary folder, and
' Dispose deletes it after the list tests' own clean-up.
Imports System.Linq
Imports System.Reflection

''' <summary>
''' 起動時刻管理02.exe (012): the jobs that run through MainForm2's members that the other forms call
''' (MainForm2.MissingMembers.vb and the methods they were joined to), on the main window as Main012ListTests
''' sets it up.
''' </summary>
Public Class Main012FormMembersTests
    Implements IDisposable
    Private Shared ReadOnly Main As Assembly = MainProgram()
    Private ReadOnly Lists As New Main012ListTests()
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "main012m-" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        Lists.Dispose()
        If Directory.Exists(Work) Then Directory.Delete(Work, True)
    End Sub

    ''' <summary>
    ''' Reads a property by name, public or not, including inherited ones.
    ''' </summary>
    Private Shared Function Ctl(f As Object, name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(f)
    End Function

    <Fact>
    Public Sub AReportWindowLaysOutItsPartsAtTheirRegisteredPlaces()
        Dim f As Object = Invoke(Lists, "MainWindow")
        SetField(f, "_isReadOnly", False)
        Invoke(f, "ShowReportWindow", "title", "text")
        ' The last ExplanationForm opened is the one that ShowReportWindow has just shown.
        Dim shown As Form = Application.OpenForms.Cast(Of Form).Last(Function(o) o.GetType().Name = "ExplanationForm")
        ' The expected y is 8 times the window's ScaleFactor, rounded by CInt: at 1.25 it is 10,
        ' so the chooser should sit at (0, 10).
        Try
            ' The designer puts the note chooser at (0, 40); ExplanationForm registers it at (0, 8).
            Assert.Equal(New Point(0, CInt(8 * CSng(f.ScaleFactor))), CType(Ctl(shown, "ItemSelector"), Control).Location)
        Finally
            shown.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TheSettingsPickerOffersTheSavedSettings()
        Dim f As Object = Invoke(Lists, "MainWindow")
        For Each name As String In {"2026_01_01", "2026_02_02"}
            Directory.CreateDirectory(Path.Combine(Work, "保存設定", name))
        Next
        ' Both paths point into Work, so the picker can only list the two folders made above.
        SetField(f, "BasePath", Path.Combine(Work, "保存設定"))
        SetField(f, "LegacyBasePath", Path.Combine(Work, "legacy"))
        Dim picker As Form = CType(Activator.CreateInstance(Main.GetType("App.NameSelectionForm")), Form)
        Try
            picker.Show()
            Dim offered As ComboBox = CType(Ctl(picker, "FolderComboBox"), ComboBox)
            ' The items are sorted before comparing, so the picker's own order does not matter.
            Assert.Equal({"2026_01_01", "2026_02_02"}, offered.Items.Cast(Of String)().OrderBy(Function(n) n).ToArray())
            Assert.False(CType(Ctl(picker, "SelectButton"), Button).Enabled)
        Finally
            picker.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DoubleClickingTheNextLabelSelectsTheRecordDueNext()
        Dim f As Object = Invoke(Lists, "MainWindow")
        Dim records As Array = CType(S("SelectedEntries"), Array)
        ' Both rows start as copies of record 0, and then only row 1 is changed to be enabled and
        ' due an hour from now.
        Dim two As Array = Array.CreateInstance(records.GetType().GetElementType(), 2)
        two.SetValue(records.GetValue(0), 0) : two.SetValue(records.GetValue(0), 1)
        SetS("SelectedEntries", two)
        Dim due As Date = Now.AddHours(1)
        For Each field As Object() In {New Object() {"AlphaLevel", CByte(2)}, New Object() {"CreatedAt", due}, New Object() {"IsEnabled", True}}
            Invoke(Lists, "SetRecord", 1, field(0), field(1))
        Next
        SetS("LastStopTime", due)
        SetS("EndTime", due.AddYears(1))
        Dim bounds As Array = Array.CreateInstance(CType(S("WindowBoundsList"), Array).GetType().GetElementType(), 2)
        For i As Integer = 0 To 1
            ' GetValue boxes a copy of the struct, so the field is set on that box and the box is
            ' stored back; row i gets HeightValue i.
            Dim box As ValueType = CType(bounds.GetValue(i), ValueType)
            box.GetType().GetField("HeightValue").SetValue(box, i)
            bounds.SetValue(box, i)
        Next
        SetS("WindowBoundsList", bounds)
        Invoke(Ctl(f, "RefreshLabel1"), "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(1, CInt(S("SelectedRow")))
    End Sub
End Class
