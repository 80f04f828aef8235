' The tests share the registry, the CUPS queues of stubs/setup.sh and My.Settings: none runs in
' parallel.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test drives Form1 as a user does, from no stored printer settings in either hive.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' The printer key, opened in either hive; Stored and Store add the printer name as a subkey,
    ''' so each printer keeps its own values.
    ''' </summary>
    Private Const PrinterKey As String = "Software\Selravio\pdf\printer"

    Public Sub New()
        ' xUnit builds a new instance for every test, so this runs before each one. The False
        ' argument lets a missing tree pass without an exception, which makes each test start from
        ' no stored settings.
        Registry.CurrentUser.DeleteSubKeyTree(PrinterKey, False)
        Registry.LocalMachine.DeleteSubKeyTree(PrinterKey, False)
    End Sub

    ''' <summary>Shows a new Form1, then chooses the scope (0 user, 1 machine) and the printer.</summary>
    Private Shared Function Open(ByVal printer As String, Optional ByVal scope As Integer = 0) As Form1
        ' The caller owns the returned form and must dispose it. The lists are filled once the
        ' form is shown, and only then can an index be chosen from them.
        Dim form As New Form1
        form.Show()
        Dim confType As ComboBox = form.Controls("ComboBox1")
        Dim printers As ComboBox = form.Controls("ComboBox2")
        ' The scope is chosen before the printer. IndexOf gives -1 for a name that is not listed,
        ' and -1 clears the selection instead of throwing.
        confType.SelectedIndex = scope
        printers.SelectedIndex = printers.Items.IndexOf(printer)
        Return form
    End Function

    Private Shared Function Stored(ByVal hive As RegistryKey, ByVal printer As String, ByVal name As String) As String
        ' The null-conditional steps give Nothing where the key or the value is missing, which
        ' lets tests assert Null. ToString makes a DWord 1 and a string "1" compare the same as
        ' "1".
        Return hive.OpenSubKey(PrinterKey & "\" & printer)?.GetValue(name)?.ToString()
    End Function

    Private Shared Sub Store(ByVal hive As RegistryKey, ByVal printer As String, ByVal name As String, ByVal value As Object)
        ' SetValue stores an Integer as a DWord and a String as a string value. The tests use both
        ' kinds to check how the form reads each one.
        hive.CreateSubKey(PrinterKey & "\" & printer).SetValue(name, value)
    End Sub

    <Fact>
    Public Sub StartShowsTheWindowAndListsTheQueues()
        Using form As New Form1
            form.Show()
            Dim printers As ComboBox = form.Controls("ComboBox2")
            Assert.Equal("Selravio Autoprint Printer Config", form.Text)
            Assert.NotNull(form.Icon)
            ' The names are sorted before comparing, because the order of the queues from the
            ' stubs is not fixed.
            Assert.Equal({"DeskJet", "Dymo", "Epson", "LaserJet"}, printers.Items.Cast(Of String).OrderBy(Function(name) name))
            Assert.True(printers.SelectedIndex >= 0)
        End Using
    End Sub

    <Fact>
    Public Sub NextStartReselectsTheLastPrinterElseTheDefault()
        ' Closing this form is what records LaserJet as the last printer for the next start.
        Open("LaserJet").Dispose()
        Using form As New Form1
            form.Show()
            Assert.Equal("LaserJet", form.Controls("ComboBox2").Text)
        End Using

        ' The settings are reached through reflection, by the Default property. Clearing
        ' LastPrinter and saving makes the next start fall back to the default printer, which is
        ' DeskJet in the stubs.
        Dim settings As System.Configuration.ApplicationSettingsBase = GetType(Form1).Assembly.GetType("AutoPrintConfig.My.MySettings").GetProperty("Default").GetValue(Nothing)
        settings("LastPrinter") = ""
        settings.Save()
        Using form As New Form1
            form.Show()
            Assert.Equal("DeskJet", form.Controls("ComboBox2").Text)
        End Using
    End Sub

    <Fact>
    Public Sub MachineScopeWritesHklmAndIsKeptForTheNextStart()
        ' Scope index 1 is the machine scope, so this colour change must land in LocalMachine.
        Using form = Open("LaserJet", 1)
            Dim colour As ComboBox = form.Controls("Color")
            colour.SelectedIndex = 1
        End Using
        ' The value must be stored in the machine hive only, not in the user hive.
        Assert.Equal("1", Stored(Registry.LocalMachine, "LaserJet", "Color"))
        Assert.NotEqual("1", Stored(Registry.CurrentUser, "LaserJet", "Color"))

        ' A fresh form reopens in machine scope, so the scope choice outlives the form.
        Using form As New Form1
            form.Show()
            Assert.Equal(1, CType(form.Controls("ComboBox1"), ComboBox).SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub LoadingAPrinterShowsStoredValuesAndRepairsInvalidOnes()
        ' Color 1 and Duplex 3 are shown as stored. Orientation 7 is not accepted: the form shows
        ' Portrait and writes back 1. PrintQuality is absent, and loading writes 2 for it.
        Store(Registry.CurrentUser, "LaserJet", "Color", 1)
        Store(Registry.CurrentUser, "LaserJet", "Duplex", 3)
        Store(Registry.CurrentUser, "LaserJet", "Orientation", 7)
        Using form = Open("LaserJet")
            Assert.Equal("Monochrome", form.Controls("Color").Text)
            Assert.Equal("Horizontal Duplex", form.Controls("Duplex").Text)
            Assert.Equal("Portrait", form.Controls("Orientation").Text)
        End Using
        Assert.Equal("1", Stored(Registry.CurrentUser, "LaserJet", "Orientation"))
        Assert.Equal("2", Stored(Registry.CurrentUser, "LaserJet", "PrintQuality"))
    End Sub

    <Fact>
    Public Sub TraysAreListedAndTheChosenOneStored()
        Using form = Open("LaserJet")
            Dim trays As ComboBox = form.Controls("trays")
            ' The stubbed LaserJet has seven trays, each listed as number, comma, two spaces,
            ' name.
            Assert.Equal(7, trays.Items.Count)
            trays.SelectedIndex = trays.Items.IndexOf("4,  Manual Feed")
        End Using
        ' Choosing a tray stores both its number and its name.
        Assert.Equal("4", Stored(Registry.CurrentUser, "LaserJet", "Bin"))
        Assert.Equal("Manual Feed", Stored(Registry.CurrentUser, "LaserJet", "BinName"))

        ' A printer without trays has its Bin removed.
        Store(Registry.CurrentUser, "Epson", "Bin", 4)
        ' The Epson stub has no trays, so the list is empty and the stored Bin of 4 is deleted.
        Using form = Open("Epson")
            Assert.Equal(0, CType(form.Controls("trays"), ComboBox).Items.Count)
        End Using
        Assert.Null(Stored(Registry.CurrentUser, "Epson", "Bin"))
    End Sub

    <Fact>
    Public Sub PaperSizesAreListedAndTheStoredOneReselected()
        Using form = Open("LaserJet")
            Dim papers As ComboBox = form.Controls("Papers")
            ' Papers are listed as "kind, name"; with nothing stored, US Letter is selected.
            Assert.Equal("1, US Letter", papers.Text)
            papers.SelectedIndex = papers.Items.IndexOf("5, US Legal")
        End Using
        Assert.Equal("5", Stored(Registry.CurrentUser, "LaserJet", "PaperSize"))
        Assert.Equal("US Legal", Stored(Registry.CurrentUser, "LaserJet", "PaperName"))

        Using form = Open("LaserJet")
            Assert.Equal("5, US Legal", form.Controls("Papers").Text)
        End Using
    End Sub

    <Fact>
    Public Sub PrintOptionsAreWrittenWithTheirMappings()
        ' Some options store the chosen index plus one and others store it as is. For example,
        ' Duplex index 2 becomes 3, quality 3 becomes 4 and Orientation 1 becomes 2, while Color 1
        ' and PageScaling 2 stay as they are.
        Using form = Open("LaserJet")
            CType(form.Controls("Color"), ComboBox).SelectedIndex = 1
            CType(form.Controls("Duplex"), ComboBox).SelectedIndex = 2
            CType(form.Controls("quality"), ComboBox).SelectedIndex = 3
            CType(form.Controls("Orientation"), ComboBox).SelectedIndex = 1
            CType(form.Controls("PageScaling"), ComboBox).SelectedIndex = 2
            Dim autoRotate As CheckBox = form.Controls("AutoRotateCenter")
            autoRotate.Checked = True
            ' The checkbox writes its value straight away, while the form is still open;
            ' unchecking it then writes 0.
            Assert.Equal("1", Stored(Registry.CurrentUser, "LaserJet", "AutoRotateCenter"))
            autoRotate.Checked = False
        End Using
        Assert.Equal("1", Stored(Registry.CurrentUser, "LaserJet", "Color"))
        Assert.Equal("3", Stored(Registry.CurrentUser, "LaserJet", "Duplex"))
        Assert.Equal("4", Stored(Registry.CurrentUser, "LaserJet", "PrintQuality"))
        Assert.Equal("2", Stored(Registry.CurrentUser, "LaserJet", "Orientation"))
        Assert.Equal("2", Stored(Registry.CurrentUser, "LaserJet", "PageScaling"))
        Assert.Equal("0", Stored(Registry.CurrentUser, "LaserJet", "AutoRotateCenter"))
    End Sub

    <Fact>
    Public Sub NoSizingForcesScalingAndRotationOffAndMachineOneWins()
        Using form = Open("LaserJet")
            CType(form.Controls("PageScaling"), ComboBox).SelectedIndex = 1
            CType(form.Controls("AutoRotateCenter"), CheckBox).Checked = True
            ' Checking NoSizing resets PageScaling to index 0 and unchecks AutoRotateCenter, and
            ' all three values are written.
            CType(form.Controls("NoSizing"), CheckBox).Checked = True
            Assert.Equal(0, CType(form.Controls("PageScaling"), ComboBox).SelectedIndex)
            Assert.False(CType(form.Controls("AutoRotateCenter"), CheckBox).Checked)
        End Using
        Assert.Equal("1", Stored(Registry.CurrentUser, "LaserJet", "NoSizing"))
        Assert.Equal("0", Stored(Registry.CurrentUser, "LaserJet", "PageScaling"))
        Assert.Equal("0", Stored(Registry.CurrentUser, "LaserJet", "AutoRotateCenter"))

        ' The user hive has a DWord 0 and the machine hive a string "1". The box shows checked, so
        ' the machine value wins.
        Store(Registry.CurrentUser, "DeskJet", "NoSizing", 0)
        Store(Registry.LocalMachine, "DeskJet", "NoSizing", "1")
        Using form = Open("DeskJet")
            Assert.True(CType(form.Controls("NoSizing"), CheckBox).Checked)
        End Using
    End Sub

    <Fact>
    Public Sub SortInTraysFollowsTheMachineOneAndClearsBothHives()
        ' The value is set in the machine hive only and shows as checked. Unchecking it writes 0
        ' to both hives.
        Store(Registry.LocalMachine, "LaserJet", "SortInTrays", "1")
        Using form = Open("LaserJet")
            Dim sortInTrays As CheckBox = form.Controls("SortInTrays")
            Assert.True(sortInTrays.Checked)
            sortInTrays.Checked = False
        End Using
        Assert.Equal("0", Stored(Registry.CurrentUser, "LaserJet", "SortInTrays"))
        Assert.Equal("0", Stored(Registry.LocalMachine, "LaserJet", "SortInTrays"))
    End Sub

    <Fact>
    Public Sub TextsFollowTheInterfaceLanguage()
        ' CurrentUICulture is the culture Translate reads. It is saved here and restored in
        ' Finally so the tests that follow keep their own language.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
        Try
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("de-DE")
            Using form As New Form1
                form.Show()
                Assert.Equal("Selravio Autoprint Druckerkonfiguration", form.Text)
                Assert.Equal("Installierter Drucker:", form.Controls("Label1").Text)
                Assert.Equal("Benutzerkonfiguration", CType(form.Controls("ComboBox1"), ComboBox).Items(0))
            End Using
            ' French is expected to stay in English, since Translate returns the text unchanged
            ' when it finds no table or no line.
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("fr-FR")
            Using form As New Form1
                form.Show()
                Assert.Equal("Installed Printer:", form.Controls("Label1").Text)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentUICulture = culture
        End Try
    End Sub

End Class
