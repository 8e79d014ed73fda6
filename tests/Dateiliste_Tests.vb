''' <summary>
''' Checks how the start form lists Office files, what its count label, buttons and error messages
''' show, how options are saved to and restored from the settings file, and what the Excel and
''' clipboard exports hold. Each body runs through Auf_UI on the shared STA thread, starting from
''' Neuer_Start with a fresh temporary folder, and the UI collection keeps xUnit from running these
''' tests alongside other tests in that collection.
''' </summary>
<Collection("UI")>
Public Class Dateiliste_Tests

    ''' <summary>
    ''' The listing is expected to skip the tilde file, the text file and the backup folder's file,
    ''' and to skip sub/z.doc unless subfolders are on.
    ''' </summary>
    Private Function Ordner_mit_Dateien() As String
        Dim ordner As String = Neuer_Start()
        IO.Directory.CreateDirectory(ordner & "/sub")
        IO.Directory.CreateDirectory(ordner & "/ConvertOffice (Backup)")
        For Each datei As String In {"x.doc", "y.xls", "~tmp.doc", "notiz.txt", "sub/z.doc", "ConvertOffice (Backup)/w.doc"}
            Ole_Datei(ordner & "/" & datei)
        Next
        Return ordner
    End Function

    ''' <summary>
    ''' The folder above, listed with "Alle".
    ''' </summary>
    Private Function Alle_gelistet() As String
        Dim ordner As String = Ordner_mit_Dateien()
        ' Alle lists both kinds of file, and the list is expected to be built when the folder
        ' field is left, as Ordner_eingeben does.
        f.all.Checked = True
        Ordner_eingeben(ordner)
        Return ordner
    End Function

    <Fact>
    Sub Liste_zeigt_die_gewaehlten_Dateien_des_Ordners_und_seiner_Unterordner()
        Auf_UI(Sub()
                   Dim ordner As String = Alle_gelistet()
                   Assert.Equal({"x.doc", "y.xls"}, Spalte("Datei").OrderBy(Function(d) d))
                   Assert.Equal("2 Dateien", f.lbl_anzahl.Text)
                   Assert.True(f.Button1.Enabled)
                   Assert.True(f.btn_excel.Visible And f.btn_clipboard.Visible)
                   ' The folder is entered again after each option change so the list is rebuilt;
                   ' z.doc joins, and w.doc in the backup folder stays out.
                   f.chb_Subdirs.Checked = True
                   Ordner_eingeben(ordner)
                   Assert.Equal({"x.doc", "y.xls", "z.doc"}, Spalte("Datei").OrderBy(Function(d) d))
                   f.Word.Checked = True
                   Ordner_eingeben(ordner)
                   Assert.Equal({"x.doc", "z.doc"}, Spalte("Datei").OrderBy(Function(d) d))
               End Sub)
    End Sub

    <Fact>
    Sub Option_zeigt_den_Speicherknopf_und_listet_neu()
        Auf_UI(Sub()
                   Dim ordner As String = Ordner_mit_Dateien()
                   f.Word.Checked = True
                   Ordner_eingeben(ordner)
                   Assert.Equal({"x.doc"}, Spalte("Datei"))
                   ' The option gets focus before it is checked, as a click would give it, and no
                   ' folder is entered again: the check by itself is expected to relist.
                   f.Excel.Focus()
                   f.Excel.Checked = True
                   Assert.Equal({"y.xls"}, Spalte("Datei"))
                   Assert.True(f.btn_ini.Visible And f.lbl_ini.Visible)
               End Sub)
    End Sub

    <Fact>
    Sub Ungueltiger_Ordner_wird_gemeldet_und_listet_nichts()
        Auf_UI(Sub()
                   Dim ordner As String = Neuer_Start()
                   ' This is set up before the folder is entered because the message box is modal,
                   ' and its loop keeps the UI thread pumping so the timer can press OK.
                   Dim titel As List(Of String) = Antworten(DialogResult.OK)
                   Ordner_eingeben(ordner & "/fehlt")
                   Assert.Equal({"Verzeichnis wählen"}, titel)
                   Assert.Equal("0 Dateien", f.lbl_anzahl.Text)
                   Assert.False(f.Button1.Enabled)
               End Sub)
    End Sub

    <Fact>
    Sub Speichern_schreibt_die_Optionen_und_der_naechste_Start_zeigt_sie()
        Auf_UI(Sub()
                   Dim ordner As String = Ordner_mit_Dateien()
                   Ordner_eingeben(ordner)
                   f.chb_Subdirs.Focus()
                   f.chb_Subdirs.Checked = True
                   f.all.Checked = True
                   Dim titel As List(Of String) = Antworten(DialogResult.OK)
                   f.btn_ini.PerformClick()
                   Assert.Equal({"INI-Datei"}, titel)
                   Assert.False(f.btn_ini.Visible)
                   ' Neuer_Start deleted the settings file, so exactly these four lines are
                   ' written in this order; Alle is stored as word=1 plus excel=1.
                   Assert.Equal({"directory=" & ordner, "recursive=1", "word=1", "excel=1"}, IO.File.ReadAllLines(vini_datei))
                   f = New start
                   start_01()
                   Assert.True(f.all.Checked And f.chb_Subdirs.Checked)
               End Sub)
    End Sub

    <Fact>
    Sub Speichern_ohne_Ordner_schreibt_nichts()
        Auf_UI(Sub()
                   Neuer_Start()
                   f.chb_Subdirs.Focus()
                   f.chb_Subdirs.Checked = True
                   ' No folder was entered, so saving is expected to stop with an error status and
                   ' write no file.
                   f.btn_ini.PerformClick()
                   Assert.Equal("Es wurde keine BBNr eingegeben.", f.status_fehler.Text)
                   Assert.False(IO.File.Exists(vini_datei))
               End Sub)
    End Sub

    <Fact>
    Sub Excel_Ausgabe_bekommt_die_Kopfzeile_und_jede_Zeile()
        Auf_UI(Sub()
                   Dim ordner As String = Alle_gelistet()
                   Dim ausgabe As New IO.StringWriter()
                   Dim konsole As IO.TextWriter = Console.Out
                   Console.SetOut(ausgabe)
                   Try
                       f.btn_excel.PerformClick()
                   Finally
                       Console.SetOut(konsole)
                   End Try
                   Assert.Equal("", f.status_fehler.Text)
                   ' Splitting on CR and LF without empty entries handles either line ending; data
                   ' rows are cut to their second field, the file name.
                   Dim zeilen As String() = ausgabe.ToString().Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
                   Assert.Equal({"ID" & vbTab & "Datei" & vbTab & "Verzeichnis" & vbTab & "Error_text", "x.doc", "y.xls"}, zeilen.Select(Function(z) If(z.StartsWith("ID"), z, z.Split(vbTab)(1))).OrderBy(Function(z) z))
               End Sub)
    End Sub

    <Fact>
    Sub Zwischenablage_bekommt_die_Kopfzeile_und_jede_Zeile()
        Auf_UI(Sub()
                   Dim ordner As String = Alle_gelistet()
                   ' Reading the clipboard needs the STA thread from Auf_UI.
                   f.btn_clipboard.PerformClick()
                   Dim text As String = Clipboard.GetText()
                   Assert.Contains("Datei" & vbTab & "Verzeichnis", text)
                   Assert.Contains("x.doc" & vbTab & ordner, text)
                   Assert.Contains("y.xls" & vbTab & ordner, text)
               End Sub)
    End Sub
End Class
