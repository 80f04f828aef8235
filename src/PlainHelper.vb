''' <summary>
''' The printer, registry and translation calls that Form1 makes.
''' </summary>
Module PlainHelper

    Public Function GetDefaultPrinterName() As String
        Return New System.Drawing.Printing.PrinterSettings().PrinterName
    End Function

    ''' <summary>The installed printers, one name to a CRLF-separated line.</summary>
    Public Function GetPrinterNames() As String
        Dim names As String = ""
        For Each printername As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            If names <> "" Then names = names & vbCrLf
            names = names & printername
        Next
        Return names
    End Function

    Public Function PaperSizes(ByVal printerName As String) As System.Drawing.Printing.PrinterSettings.PaperSizeCollection
        Dim settings As New System.Drawing.Printing.PrinterSettings
        settings.PrinterName = printerName
        Return settings.PaperSizes
    End Function

    ''' <summary>The printer's trays, one to a CRLF-separated line as: number, "name".</summary>
    Public Function PrinterBins(ByVal printerName As String) As String
        Dim settings As New System.Drawing.Printing.PrinterSettings
        Dim bins As String = ""
        settings.PrinterName = printerName
        For Each source As System.Drawing.Printing.PaperSource In settings.PaperSources
            If bins <> "" Then bins = bins & vbCrLf
            bins = bins & source.RawKind & ", " & Chr(34) & source.SourceName & Chr(34)
        Next
        Return bins
    End Function

    ''' <summary>
    ''' One registry value as text, named by a path such as HKCU\Software\...\Name: the hive, the
    ''' key, then the value's name after the last backslash. Reads give "" where the key or the
    ''' value is missing; writes store a string value and, with create, make a missing key.
    ''' </summary>
    Public Property RegistryRW_STR(ByVal path As String, ByVal create As Boolean) As String
        Get
            Dim key As Microsoft.Win32.RegistryKey = RegistryHive(path).OpenSubKey(KeyName(path), False)
            If key Is Nothing Then Return ""
            Using key
                Return CStr(key.GetValue(ValueName(path), ""))
            End Using
        End Get
        Set(ByVal value As String)
            Dim key As Microsoft.Win32.RegistryKey
            If create Then
                key = RegistryHive(path).CreateSubKey(KeyName(path))
            Else
                key = RegistryHive(path).OpenSubKey(KeyName(path), True)
            End If
            If key Is Nothing Then Return
            Using key
                key.SetValue(ValueName(path), value, Microsoft.Win32.RegistryValueKind.String)
            End Using
        End Set
    End Property

    Private Function RegistryHive(ByVal path As String) As Microsoft.Win32.RegistryKey
        If UCase(Split(path, "\")(0)) = "HKLM" Then Return Microsoft.Win32.Registry.LocalMachine
        Return Microsoft.Win32.Registry.CurrentUser
    End Function

    Private Function KeyName(ByVal path As String) As String
        Return Mid(path, InStr(path, "\") + 1, InStrRev(path, "\") - InStr(path, "\") - 1)
    End Function

    Private Function ValueName(ByVal path As String) As String
        Return Mid(path, InStrRev(path, "\") + 1)
    End Function

    ''' <summary>
    ''' The text in the user's interface language, from the table Languages\xx.txt beside the
    ''' program (xx the language's two-letter name), one English=Translation line each; the text
    ''' itself where there is no table or no line.
    ''' </summary>
    Public Function Translate(ByVal text As String) As String
        Dim table As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Languages", System.Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName & ".txt")
        If System.IO.File.Exists(table) Then
            For Each line As String In System.IO.File.ReadAllLines(table)
                If line.StartsWith(text & "=") Then Return Mid(line, Len(text) + 2)
            Next
        End If
        Return text
    End Function

End Module
