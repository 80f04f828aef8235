''' <summary>
''' Lets the user pick an installed printer and edit that printer's output options, which are stored
''' as values in a registry subkey named after the printer, under either the current-user or the
''' local-machine hive. ComboBox1 picks the hive (index 0 is current user), and ComboBox2.Text names
''' the printer; every read and write uses both. Choosing a printer or a hive runs UpdateAll, which
''' calls FillTrays, FillPapers and FillRest in that order. These methods read the stored values,
''' replace invalid ones with defaults, and set the controls. Each control's change handler maps its
''' index back to a stored code and writes it, turning its control's Enabled off while it works so
''' that nested events are ignored. Every method runs under On Error Resume Next, so a missing key
''' or a failed write is skipped and leaves the earlier value or the default in place.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Holds the raw tray list from PlainHelper.PrinterBins for the printer being loaded; FillTrays
    ''' resets it on each refresh.
    ''' </summary>
    Dim Bins As String = ""
    ''' <summary>
    ''' Used by AddPrinters as the printer to preselect when no last printer has been saved in the
    ''' settings.
    ''' </summary>
    Dim DefaultPrinterName As String = PlainHelper.GetDefaultPrinterName()
    Dim PrinterNames As String = PlainHelper.GetPrinterNames()

    ''' <summary>
    ''' Translates the captions and fills the fixed option lists. It then selects the saved hive
    ''' before adding printers, so the first full refresh reads the right hive.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Dim ConfType As Integer = 0
        Label1.Text = PlainHelper.Translate(Label1.Text)
        Label2.Text = PlainHelper.Translate(Label2.Text)
        Label3.Text = PlainHelper.Translate(Label3.Text)
        Label4.Text = PlainHelper.Translate(Label4.Text)
        Label5.Text = PlainHelper.Translate(Label5.Text)
        Label6.Text = PlainHelper.Translate(Label6.Text)
        Label7.Text = PlainHelper.Translate(Label7.Text)
        Label8.Text = PlainHelper.Translate(Label8.Text)
        AutoRotateCenter.Text = PlainHelper.Translate(AutoRotateCenter.Text)
        Me.Text = PlainHelper.Translate(Me.Text)
        ComboBox1.Items.Clear()
        Color.Items.Clear()
        trays.Items.Clear()
        Duplex.Items.Clear()
        quality.Items.Clear()
        Orientation.Items.Clear()
        Orientation.Text = ""
        quality.Text = ""
        Duplex.Text = ""
        trays.Text = ""
        Color.Text = ""
        ComboBox1.Text = ""

        ComboBox1.Items.Add(PlainHelper.Translate("User Configuration"))
        ComboBox1.Items.Add(PlainHelper.Translate("Machine Configuration"))

        Color.Items.Add(PlainHelper.Translate("Color"))
        Color.Items.Add(PlainHelper.Translate("Monochrome"))

        Duplex.Items.Add(PlainHelper.Translate("Simplex"))
        Duplex.Items.Add(PlainHelper.Translate("Vertical Duplex"))
        Duplex.Items.Add(PlainHelper.Translate("Horizontal Duplex"))

        quality.Items.Add(PlainHelper.Translate("High"))
        quality.Items.Add(PlainHelper.Translate("Medium"))
        quality.Items.Add(PlainHelper.Translate("Low"))
        quality.Items.Add(PlainHelper.Translate("Draft"))

        Orientation.Items.Add(PlainHelper.Translate("Portrait"))
        Orientation.Items.Add(PlainHelper.Translate("Landscape"))

        PageScaling.Items.Add(PlainHelper.Translate("None"))
        PageScaling.Items.Add(PlainHelper.Translate("Fit to Paper"))
        PageScaling.Items.Add(PlainHelper.Translate("Shrink large pages"))

        My.Settings.Reload()
        ' Setting ComboBox1.SelectedIndex raises ComboBox1_SelectedIndexChanged. That handler
        ' saves ConfType and runs UpdateAll; at this point no printer is listed yet, so the
        ' refresh finds nothing to load.
        ConfType = My.Settings.ConfType()
        ComboBox1.SelectedIndex = ConfType
        AddPrinters()
    End Sub

    ''' <summary>
    ''' Lists the installed printers and preselects the last one used. Selecting it raises
    ''' ComboBox2_SelectedIndexChanged, which loads all the settings for that printer.
    ''' </summary>
    Private Sub AddPrinters()
        On Error Resume Next
        Dim printername As String = ""
        Dim LastPrinter As String = ""
        Dim SelectPrinter As Integer = -1
        Dim i As Integer = 0
        ComboBox2.Items.Clear()
        ComboBox2.Text = ""
        My.Settings.Reload()
        LastPrinter = My.Settings.LastPrinter
        ' A saved LastPrinter takes priority; the system default printer is the fallback. If
        ' neither matches an installed printer, nothing is selected and no refresh runs.
        If LastPrinter = "" Then LastPrinter = DefaultPrinterName

        For Each printername In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            ' One printer name is always left out of the list. The test ignores case and needs the
            ' whole name to match.
            If LCase(printername) <> "selravio pdf printer" Then
                ' Fax queues are left out by substring: "Office Fax" contains " fax" and is
                ' skipped, while "Faxmaster" and a printer named just "Fax" contain neither " fax"
                ' nor "fax " and stay listed.
                If InStr(LCase(printername), " fax") = 0 And InStr(LCase(printername), "fax ") = 0 Then
                    ComboBox2.Items.Add(printername)
                    If LastPrinter <> "" Then
                        If LCase(LastPrinter) = LCase(printername) Then SelectPrinter = i
                    End If
                    ' i counts only the printers added, so it stays equal to the item's index in
                    ' ComboBox2 and SelectPrinter can be used as a SelectedIndex directly.
                    i = i + 1
                End If
            End If
        Next
        If SelectPrinter > -1 Then ComboBox2.SelectedIndex = SelectPrinter
        ComboBox2.Select()
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Reloads every control for the selected printer from the chosen hive. It then records the
    ''' printer as LastPrinter in the user settings.
    ''' </summary>
    Private Sub UpdateAll()
        On Error Resume Next

        ' Makes the combo text equal the selected item, because the later steps use ComboBox2.Text
        ' as the registry subkey name. With no selection, Items(-1) fails and the step is skipped.
        If ComboBox2.Text <> ComboBox2.Items(ComboBox2.SelectedIndex) Then
            ComboBox2.Text = ComboBox2.Items(ComboBox2.SelectedIndex)
        End If

        ' FillTrays runs first because it creates the printer's subkey. The writes in FillPapers
        ' and FillRest open that key and would fail silently without it.
        FillTrays()
        If ComboBox2.Text <> "" Then FillPapers(ComboBox2.Text)
        If ComboBox2.Text <> "" Then FillRest(ComboBox2.Text)
        ' LastPrinter is saved on every refresh with a printer selected, so the next start
        ' reselects this printer.
        If ComboBox2.Text <> "" Then My.Settings.LastPrinter = ComboBox2.Text
        My.Settings.Save()
        Err.Clear()
    End Sub
    ''' <summary>
    ''' ComboBox2 is disabled during the refresh, so a SelectedIndexChanged raised by the text
    ''' change inside UpdateAll fails the Enabled test and does not start a second refresh.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next
        If ComboBox2.Enabled Then
            ComboBox2.Enabled = False
            UpdateAll()
            ComboBox2.Enabled = True
        End If
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Loads colour, duplex, quality, orientation, page scaling and auto-rotate for the printer.
    ''' Any stored value outside its allowed codes is rewritten with a default before the controls
    ''' are set.
    ''' </summary>
    Private Sub FillRest(ByVal Printername As String)
        On Error Resume Next
        Dim autoRotate As String
        Dim Colours As String = ""
        Dim Duplexes As String = ""
        Dim Orientations As String = ""
        Dim PrintQuality As String = ""
        Dim scaling As String = ""
        Colours = ""
        scaling = ""
        autoRotate = ""

        ' GetValue returns an Object that is converted to a string, so a stored DWORD 2 compares
        ' equal to "2". If the key or value is missing, the call fails or returns Nothing, and the
        ' variable ends up treated as invalid.
        If ComboBox1.SelectedIndex = 0 Then
            Colours = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("Color")
            Duplexes = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("Duplex")
            PrintQuality = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("PrintQuality")
            Orientations = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("Orientation")
            scaling = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("PageScaling")
            autoRotate = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("AutoRotateCenter")
        Else
            Colours = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("Color")
            Duplexes = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("Duplex")
            PrintQuality = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("PrintQuality")
            Orientations = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("Orientation")
            scaling = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("PageScaling")
            autoRotate = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, False).GetValue("AutoRotateCenter")
        End If
        ' Each block below checks its value against the allowed codes. An invalid or missing value
        ' gets a default: AutoRotateCenter 0, PrintQuality 2, Duplex 1, PageScaling 0, Color 2,
        ' Orientation 1. The default is also written back to the same hive, so the next read finds
        ' a valid code.
        If autoRotate <> "1" And autoRotate <> "0" Then
            autoRotate = "0"
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("AutoRotateCenter", 0)
            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("AutoRotateCenter", 0)
            End If
        End If
        If PrintQuality <> "1" And PrintQuality <> "2" And PrintQuality <> "3" And PrintQuality <> "4" Then
            PrintQuality = "2"
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("PrintQuality", 2)
            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("PrintQuality", 2)
            End If
        End If
        If Duplexes <> "1" And Duplexes <> "2" And Duplexes <> "3" Then
            Duplexes = "1"
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("Duplex", 1)
            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("Duplex", 1)
            End If
        End If
        If scaling <> "0" And scaling <> "1" And scaling <> "2" Then
            scaling = "0"
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("PageScaling", 0)
            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("PageScaling", 0)
            End If
        End If
        ' Color code 2 is shown as the first list entry, "Color", and code 1 as "Monochrome". This
        ' order is the reverse of the numeric codes.
        If Colours <> "1" And Colours <> "2" Then
            Colours = "2"
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("Color", 2)
            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("Color", 2)
            End If
        End If

        If Orientations <> "1" And Orientations <> "2" Then
            Orientations = "1"
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("Orientation", 1)
            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("Orientation", 1)
            End If
        End If

        ' Setting SelectedIndex raises the control's change handler. That handler writes the
        ' mapped code back, which equals the value just read, so the round trip leaves the
        ' registry unchanged.
        If Colours = "2" Then Color.SelectedIndex = 0
        If Colours = "1" Then Color.SelectedIndex = 1


        If Orientations = "2" Then Orientation.SelectedIndex = 1
        If Orientations = "1" Then Orientation.SelectedIndex = 0

        If autoRotate = "0" Then
            AutoRotateCenter.Checked = False
        Else
            AutoRotateCenter.Checked = True
        End If

        ' Duplex codes 1 to 3 map to list indexes 0 to 2. Quality codes 1 to 4 map the same way to
        ' indexes 0 to 3, while PageScaling codes 0 to 2 are used as indexes unchanged.
        Select Case Duplexes
            Case "1"
                Duplex.SelectedIndex = 0
            Case "2"
                Duplex.SelectedIndex = 1
            Case "3"
                Duplex.SelectedIndex = 2
            Case Else
                Duplex.SelectedIndex = 0
        End Select

        Select Case PrintQuality
            Case "1"
                quality.SelectedIndex = 0
            Case "2"
                quality.SelectedIndex = 1
            Case "3"
                quality.SelectedIndex = 2
            Case "4"
                quality.SelectedIndex = 3
            Case Else
                Duplex.SelectedIndex = 1
        End Select
        Select Case scaling
            Case "0"
                PageScaling.SelectedIndex = 0
            Case "1"
                PageScaling.SelectedIndex = 1
            Case "2"
                PageScaling.SelectedIndex = 2
            Case Else
                PageScaling.SelectedIndex = 0
        End Select
        Err.Clear()

    End Sub


    ''' <summary>
    ''' Writes the PageScaling list index directly as the stored code. This is done only once a
    ''' printer is chosen, and the Enabled flag guards against nested calls.
    ''' </summary>
    Private Sub PageScaling_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PageScaling.SelectedIndexChanged
        On Error Resume Next

        If PageScaling.Enabled And Trim(ComboBox2.Text) <> "" Then
            PageScaling.Enabled = False
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("PageScaling", PageScaling.SelectedIndex)

            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("PageScaling", PageScaling.SelectedIndex)

            End If
            PageScaling.Enabled = True
        End If
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Maps the list index to the stored code: Portrait (0) becomes 1 and Landscape (1) becomes 2.
    ''' The code is written to the printer's key in the chosen hive.
    ''' </summary>
    Private Sub Orientation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Orientation.SelectedIndexChanged
        On Error Resume Next
        Dim value As Integer = 0

        If Orientation.Enabled And Trim(ComboBox2.Text) <> "" Then
            Orientation.Enabled = False
            Select Case Orientation.SelectedIndex
                Case 0
                    value = 1
                Case 1
                    value = 2
                Case Else
                    value = 1
            End Select
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Orientation", value)

            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Orientation", value)

            End If
            Orientation.Enabled = True
        End If
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Stores the quality index plus one, so High becomes 1 and Draft becomes 4. An index outside 0
    ''' to 3 stores 2.
    ''' </summary>
    Private Sub quality_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles quality.SelectedIndexChanged

        On Error Resume Next
        Dim value As Integer = 0
        If quality.Enabled And Trim(ComboBox2.Text) <> "" Then
            quality.Enabled = False
            Select Case quality.SelectedIndex
                Case 0
                    value = 1
                Case 1
                    value = 2
                Case 2
                    value = 3
                Case 3
                    value = 4
                Case Else
                    value = 2
            End Select
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("PrintQuality", value)

            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("PrintQuality", value)

            End If
            quality.Enabled = True
        End If
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Stores the duplex index plus one: Simplex 1, Vertical 2, Horizontal 3. Any other index
    ''' stores 1.
    ''' </summary>
    Private Sub Duplex_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Duplex.SelectedIndexChanged

        On Error Resume Next
        Dim Value As Integer = 0
        If Duplex.Enabled And Trim(ComboBox2.Text) <> "" Then
            Duplex.Enabled = False
            Select Case Duplex.SelectedIndex
                Case 0
                    Value = 1
                Case 1
                    Value = 2
                Case 2
                    Value = 3
                Case Else
                    Value = 1
            End Select
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Duplex", Value)


            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Duplex", Value)
            End If
            Duplex.Enabled = True
        End If
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Uses the reversed colour coding: index 0 ("Color") stores 2 and every other index stores 1.
    ''' This matches how FillRest reads the value back.
    ''' </summary>
    Private Sub Color_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Color.SelectedIndexChanged

        On Error Resume Next
        Dim Value As Integer = 0
        If Color.Enabled And Trim(ComboBox2.Text) <> "" Then
            Color.Enabled = False
            If Color.SelectedIndex = 0 Then
                Value = 2
            Else
                Value = 1
            End If
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Color", Value)

            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Color", Value)

            End If
            Color.Enabled = True
        End If
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Lists the printer's paper sizes as "RawKind, Name" and selects the stored PaperSize, or A4
    ''' (RawKind 9) when none is stored. The chosen number and name are written back as PaperSize
    ''' and PaperName.
    ''' </summary>
    Private Sub FillPapers(ByVal Printername As String)
        On Error Resume Next
        Dim objPaperSize As System.Drawing.Printing.PaperSize

        Dim PSCnt As Integer
        Dim iA4 As Integer = -1
        Dim CurrPaper As Integer = 0
        Dim SelectedPaper As Integer = -1
        Dim paperName As String = ""
        Dim paperNumber As String = ""
        Dim PaperSizes As System.Drawing.Printing.PrinterSettings.PaperSizeCollection

        PaperSizes = PlainHelper.PaperSizes(ComboBox2.Text)

        PSCnt = 0

        Papers.Items.Clear()
        Papers.Text = ""
        Err.Clear()

        If Printername <> "" And PaperSizes.Count > 0 Then
            If Err.Number = 0 Then
                If ComboBox1.SelectedIndex = 0 Then
                    ' The stored RawKind is read with a fallback of 9 when the value is absent. A
                    ' missing key makes the call fail, which leaves CurrPaper at 0.
                    CurrPaper = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, False).GetValue("PaperSize", 9)
                Else
                    CurrPaper = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, False).GetValue("PaperSize", 9)
                End If

                For Each objPaperSize In PaperSizes
                    ' Only sizes with RawKind below 69 are listed. PSCnt therefore counts listed
                    ' entries, not every entry in the collection, so it can be used as a list
                    ' index.
                    If objPaperSize.RawKind < 69 Then
                        Papers.Items.Add(objPaperSize.RawKind & ", " & objPaperSize.PaperName.ToString)
                        If CurrPaper = objPaperSize.RawKind Then
                            SelectedPaper = PSCnt
                        End If
                        If objPaperSize.RawKind = 9 Then
                            iA4 = PSCnt
                        End If
                        PSCnt = PSCnt + 1
                    End If
                Next
                ' The order of choice is the stored size, then the RawKind 9 entry, then the first
                ' entry. In the last case, "A4"/"9" serve only as flags that send control to the
                ' Else branch, which clears them, so FillPapers writes nothing itself.
                If SelectedPaper < 0 And iA4 > -1 Then SelectedPaper = iA4
                If SelectedPaper < 0 Then SelectedPaper = 0 : paperName = "A4" : paperNumber = "9"

                ' Setting SelectedIndex raises Papers_SelectedIndexChanged, which also parses and
                ' stores the selected entry. If no size passed the filter, index 0 does not exist,
                ' and the failure is skipped.
                Papers.SelectedIndex = SelectedPaper

                ' Splits "9, A4" at the first comma: the number is "9". The name is the text after
                ' the number's length, ", A4", which becomes "A4" once the leading comma is
                ' trimmed. A name that contains commas keeps them.
                If Trim(paperName) = "" And paperNumber = "" Then
                    paperName = Papers.Text
                    paperNumber = Split(Papers.Text, ",")(0)
                    paperName = Trim(Microsoft.VisualBasic.Right(Papers.Text, Len(Papers.Text) - Len(paperNumber)))
                    paperNumber = Trim(paperNumber)
                    paperName = Trim(paperName)
                    If Microsoft.VisualBasic.Left(paperName, 1) = "," Then
                        paperName = Trim(Microsoft.VisualBasic.Right(paperName, Len(paperName) - 1))
                    End If
                    If Microsoft.VisualBasic.Right(paperName, 1) = "," Then
                        paperName = Trim(Microsoft.VisualBasic.Left(paperName, Len(paperName) - 1))
                    End If
                Else
                    paperName = "" : paperNumber = ""
                End If
                If Trim(paperName) <> "" And paperNumber <> "" Then
                    If ComboBox1.SelectedIndex = 0 Then
                        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("PaperSize", CInt(paperNumber))
                        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("PaperName", paperName)
                    Else
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("PaperSize", CInt(paperNumber))
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & Printername, True).SetValue("PaperName", paperName)
                    End If
                End If
            End If
        End If
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Stores the chosen paper as PaperSize (the integer before the first comma) and PaperName (the
    ''' rest). It uses the same parsing as FillPapers and runs both for user picks and when
    ''' FillPapers selects an entry.
    ''' </summary>
    Private Sub Papers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Papers.SelectedIndexChanged
        On Error Resume Next
        Dim strPaper As String
        Dim paperName As String = ""
        Dim paperNumber As String = ""

        ' The item is read before the Enabled test. When there is no selection the read fails,
        ' strPaper stays Nothing, and the code falls back to Papers.Text.
        strPaper = Papers.Items(Papers.SelectedIndex)
        If Papers.Enabled Then
            Papers.Enabled = False
            If ComboBox2.Text <> ComboBox2.Items(ComboBox2.SelectedIndex) Then
                ComboBox2.Text = ComboBox2.Items(ComboBox2.SelectedIndex)
            End If

            If strPaper = "" Then strPaper = Papers.Text

            paperName = strPaper
            paperNumber = Split(strPaper, ",")(0)
            paperName = Trim(Microsoft.VisualBasic.Right(strPaper, Len(strPaper) - Len(paperNumber)))
            paperNumber = Trim(paperNumber)
            paperName = Trim(paperName)
            If Microsoft.VisualBasic.Left(paperName, 1) = "," Then
                paperName = Trim(Microsoft.VisualBasic.Right(paperName, Len(paperName) - 1))
            End If
            If Microsoft.VisualBasic.Right(paperName, 1) = "," Then
                paperName = Trim(Microsoft.VisualBasic.Left(paperName, Len(paperName) - 1))
            End If
            If Trim(paperName) <> "" And paperNumber <> "" Then
                If ComboBox1.SelectedIndex = 0 Then
                    Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("PaperSize", CInt(paperNumber))
                    Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("PaperName", paperName)
                Else
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("PaperSize", CInt(paperNumber))
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("PaperName", paperName)
                End If
            End If
            Papers.Enabled = True
        End If
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Refreshes the no-sizing and sort-in-trays boxes, makes sure the printer's subkey exists,
    ''' then lists the printer's bins and selects the stored Bin. It stores the selected bin's
    ''' number and name as Bin and BinName.
    ''' </summary>
    Private Sub FillTrays()
        On Error Resume Next
        Dim ar() As String = Nothing
        Dim currtray As Integer = 0
        Dim ncurr As Integer = 0
        Dim Trayname As String = ""
        Dim value As String = ""
        Dim Num As Integer = 0
        Dim SelectedTray As Integer = 0
        Dim nosizingValue As String = ""
        Dim sortValue As String = ""


        Bins = ""
        trays.Items.Clear()
        trays.Text = ""
        If ComboBox2.Text <> ComboBox2.Items(ComboBox2.SelectedIndex) Then
            ComboBox2.Text = ComboBox2.Items(ComboBox2.SelectedIndex)
        End If
        If Trim(ComboBox2.Text) <> "" Then
            If Trim(ComboBox2.Text) <> "" Then
                ' A "1" in either hive turns the option on. Local machine is read first, and
                ' current user only if local machine is not "1", so the box is checked when either
                ' hive has "1".
                sortValue = PlainHelper.RegistryRW_STR("HKLM\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\SortInTrays", True)
                If sortValue <> "1" Then
                    sortValue = PlainHelper.RegistryRW_STR("HKCU\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\SortInTrays", True)
                End If
                If sortValue = "1" Then
                    SortInTrays.Checked = True
                Else
                    SortInTrays.Checked = False
                End If

                nosizingValue = PlainHelper.RegistryRW_STR("HKLM\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\NoSizing", True)
                If nosizingValue <> "1" Then
                    nosizingValue = PlainHelper.RegistryRW_STR("HKCU\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\NoSizing", True)
                End If
                ' With no sizing on, auto-rotate and page scaling are forced off in the chosen
                ' hive and in the controls. Unchecking AutoRotateCenter also runs its handler,
                ' which writes 0 again.
                If nosizingValue = "1" Then
                    NoSizing.Checked = True
                    AutoRotateCenter.Checked = False
                    If ComboBox1.SelectedIndex = 0 Then
                        PlainHelper.RegistryRW_STR("HKCU\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\AutoRotateCenter", True) = 0
                        PlainHelper.RegistryRW_STR("HKCU\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\PageScaling", True) = 0
                    Else
                        PlainHelper.RegistryRW_STR("HKLM\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\AutoRotateCenter", True) = 0
                        PlainHelper.RegistryRW_STR("HKLM\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\PageScaling", True) = 0
                    End If
                    PageScaling.SelectedIndex = 0
                Else
                    NoSizing.Checked = False
                End If

            End If
            ' Creates the "printer" key and the printer's own subkey in the chosen hive. This
            ' works only if the parent key already exists and can be opened for writing.
            If ComboBox1.SelectedIndex = 0 Then

                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf", True).CreateSubKey("printer")
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer", True).CreateSubKey(ComboBox2.Text)
            Else

                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf", True).CreateSubKey("printer")
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer", True).CreateSubKey(ComboBox2.Text)

            End If
            ' The bin list is expected as lines separated by vbCrLf, each starting with a bin
            ' number before the first comma. A list without vbCrLf is treated as a single bin.
            Bins = Trim(PlainHelper.PrinterBins(ComboBox2.Text))
            If Bins <> "" Then
                If InStr(Bins, vbCrLf) > 0 Then
                    ar = Split(Bins, vbCrLf)
                Else
                    ReDim ar(0)
                    ar(0) = Bins
                End If


                ' With only one bin, it is stored as Bin and BinName before the stored Bin is read
                ' back. The selection below therefore matches that bin.
                If ar.Length = 1 Then
                    currtray = Trim(Split(ar(0), ",")(0))
                    Trayname = Trim(Microsoft.VisualBasic.Right(ar(0), Len(ar(0)) - Len((Split(ar(0), ",")(0)))))

                    If Microsoft.VisualBasic.Left(Trayname, 1) = "," Then
                        Trayname = Trim(Microsoft.VisualBasic.Right(Trayname, Len(Trayname) - 1))
                    End If
                    If Microsoft.VisualBasic.Right(Trayname, 1) = "," Then
                        Trayname = Trim(Microsoft.VisualBasic.Left(Trayname, Len(Trayname) - 1))
                    End If
                    Trayname = Replace(Trayname, Chr(34), "")

                    If Trayname <> "" Then
                        If ComboBox1.SelectedIndex = 0 Then
                            Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Bin", currtray)
                            Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("BinName", Trayname)
                        Else
                            Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Bin", currtray)
                            Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("BinName", Trayname)
                        End If
                    End If

                End If
                ' Reads the stored bin number, falling back to 15 when the value is missing. This
                ' number is matched against each line's leading number to choose the selection.
                If ComboBox1.SelectedIndex = 0 Then
                    ncurr = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, False).GetValue("Bin", 15)
                Else
                    ncurr = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, False).GetValue("Bin", 15)
                End If


                Num = 0
                SelectedTray = 0
                ' Lines are added until the first blank one; Split leaves an empty last element
                ' when the text ends with vbCrLf, and this stops the loop there.
                For Each value In ar
                    Err.Clear()

                    If Trim(value) <> "" Then
                        If Err.Number = 0 Then

                            currtray = Trim(Split(value, ",")(0))
                            ' Quotes are replaced by spaces and the line is trimmed. For a line
                            ' such as 7, "Tray 1" the shown item is 7,  Tray 1, and the bin number
                            ' is 7.
                            trays.Items.Add(Trim(Replace(value, Chr(34), " ")))
                            If ncurr = currtray Then
                                SelectedTray = Num
                            End If
                            Num = Num + 1

                        Else
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next
                ' Falls back to the first tray when no line's number matches the stored Bin.
                ' Setting the index raises trays_SelectedIndexChanged, which stores the same Bin
                ' and BinName as the block below.
                trays.SelectedIndex = SelectedTray

                ' Takes the bin number before the first comma, then everything after it, with a
                ' leading or trailing comma and any quotes removed, as the name. For "7,  Tray 1"
                ' this gives 7 and "Tray 1".
                currtray = Trim(Split(trays.Items(trays.SelectedIndex), ",")(0))
                Trayname = Trim(Microsoft.VisualBasic.Right(trays.Items(trays.SelectedIndex), Len(trays.Items(trays.SelectedIndex)) - Len((Split(trays.Items(trays.SelectedIndex), ",")(0)))))

                If Microsoft.VisualBasic.Left(Trayname, 1) = "," Then
                    Trayname = Trim(Microsoft.VisualBasic.Right(Trayname, Len(Trayname) - 1))
                End If
                If Microsoft.VisualBasic.Right(Trayname, 1) = "," Then
                    Trayname = Trim(Microsoft.VisualBasic.Left(Trayname, Len(Trayname) - 1))
                End If
                Trayname = Replace(Trayname, Chr(34), "")

                If Trayname <> "" Then
                    If ComboBox1.SelectedIndex = 0 Then
                        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Bin", currtray)
                        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("BinName", Trayname)

                    Else
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Bin", currtray)
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("BinName", Trayname)
                    End If
                End If


            Else
                ' With no bins reported, the list is emptied and Bin is deleted in both hives,
                ' whichever hive is selected.
                trays.Items.Clear()
                trays.Text = ""
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).DeleteValue("Bin")
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).DeleteValue("Bin")
            End If
        End If
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Stores the selected tray's number and name using the same parsing as FillTrays. Nothing is
    ''' written when the name comes out empty.
    ''' </summary>
    Private Sub trays_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trays.SelectedIndexChanged
        On Error Resume Next
        Dim currtray As Integer = 0
        Dim Trayname As String = ""
        If trays.Enabled And Trim(ComboBox2.Text) <> "" Then
            trays.Enabled = False
            currtray = Trim(Split(trays.Items(trays.SelectedIndex), ",")(0))
            Trayname = Trim(Microsoft.VisualBasic.Right(trays.Items(trays.SelectedIndex), Len(trays.Items(trays.SelectedIndex)) - Len((Split(trays.Items(trays.SelectedIndex), ",")(0)))))

            If Microsoft.VisualBasic.Left(Trayname, 1) = "," Then
                Trayname = Trim(Microsoft.VisualBasic.Right(Trayname, Len(Trayname) - 1))
            End If
            If Microsoft.VisualBasic.Right(Trayname, 1) = "," Then
                Trayname = Trim(Microsoft.VisualBasic.Left(Trayname, Len(Trayname) - 1))
            End If
            Trayname = Replace(Trayname, Chr(34), "")

            If Trayname <> "" Then
                If ComboBox1.SelectedIndex = 0 Then
                    Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Bin", currtray)
                    Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("BinName", Trayname)

                Else
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("Bin", currtray)
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("BinName", Trayname)
                End If
            End If
            trays.Enabled = True
        End If
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Writes 1 for checked and 0 for unchecked to AutoRotateCenter in the chosen hive.
    ''' </summary>
    Private Sub AutoRotateCenter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoRotateCenter.CheckedChanged
        On Error Resume Next

        Dim AutoR As Integer = 0
        Err.Clear()

        If AutoRotateCenter.Enabled And Trim(ComboBox2.Text) <> "" Then
            AutoRotateCenter.Enabled = False
            If AutoRotateCenter.Checked Then
                AutoR = 1
            Else
                AutoR = 0
            End If
            If ComboBox1.SelectedIndex = 0 Then

                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("AutoRotateCenter", AutoR)
            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("AutoRotateCenter", AutoR)
            End If
            AutoRotateCenter.Enabled = True
        End If
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Saves the hive choice in the user settings so that the next start reopens it. It then
    ''' reloads every control from the newly chosen hive.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        On Error Resume Next
        My.Settings.ConfType = ComboBox1.SelectedIndex
        My.Settings.Save()
        UpdateAll()
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Stores the no-sizing flag in the chosen hive. When the flag is set, it also zeroes
    ''' AutoRotateCenter and PageScaling and resets both controls.
    ''' </summary>
    Private Sub NoSizing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoSizing.CheckedChanged
        On Error Resume Next
        Dim nosizingValue As Integer = 0
        Err.Clear()

        If NoSizing.Enabled And Trim(ComboBox2.Text) <> "" Then
            NoSizing.Enabled = False
            If NoSizing.Checked Then
                nosizingValue = 1
            Else
                nosizingValue = 0
            End If
            ' When the flag is cleared, 0 is written to both hives, because FillTrays shows the
            ' box as checked if either hive holds "1". Setting it writes 1 only to the chosen
            ' hive.
            If ComboBox1.SelectedIndex = 0 And Trim(ComboBox2.Text) <> "" Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("NoSizing", nosizingValue)
                If nosizingValue = 1 Then
                    PlainHelper.RegistryRW_STR("HKCU\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\AutoRotateCenter", True) = 0
                    PlainHelper.RegistryRW_STR("HKCU\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\PageScaling", True) = 0
                Else
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("NoSizing", nosizingValue)
                End If
            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("NoSizing", nosizingValue)
                If nosizingValue = 1 Then
                    PlainHelper.RegistryRW_STR("HKLM\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\AutoRotateCenter", True) = 0
                    PlainHelper.RegistryRW_STR("HKLM\Software\Selravio\pdf\printer\" & Trim(ComboBox2.Text) & "\PageScaling", True) = 0
                Else
                    Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("NoSizing", nosizingValue)
                End If
            End If

            ' These control changes raise the PageScaling and AutoRotateCenter handlers, which
            ' also write 0 to the chosen hive.
            If nosizingValue = 1 Then
                PageScaling.SelectedIndex = 0
                AutoRotateCenter.Checked = False
            End If
            NoSizing.Enabled = True
        End If
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Stores the sort-in-trays flag in the chosen hive. Clearing it writes 0 to both hives,
    ''' because FillTrays treats a "1" in either hive as on.
    ''' </summary>
    Private Sub SortInTrays_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortInTrays.CheckedChanged
        On Error Resume Next
        Dim sortValue As Integer = 0
        Err.Clear()

        If SortInTrays.Enabled And Trim(ComboBox2.Text) <> "" Then
            SortInTrays.Enabled = False
            If SortInTrays.Checked Then
                sortValue = 1
            Else
                sortValue = 0
            End If
            If ComboBox1.SelectedIndex = 0 Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("SortInTrays", sortValue)
                If sortValue = 0 Then
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("SortInTrays", sortValue)
                End If
            Else
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("SortInTrays", sortValue)
                If sortValue = 0 Then
                    Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Selravio\pdf\printer\" & ComboBox2.Text, True).SetValue("SortInTrays", sortValue)
                End If
            End If
            SortInTrays.Enabled = True
        End If
        Err.Clear()
    End Sub
End Class
