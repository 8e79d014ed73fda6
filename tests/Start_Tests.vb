''' <summary>
''' Checks the program's start and the settings file helpers. main is expected to show the form with
''' options read from the file and to log its start, and the helpers are expected to round-trip
''' keys.
''' </summary>
<Collection("UI")>
Public Class Start_Tests

    <Fact>
    Sub Start_zeigt_die_Optionen_der_INI_Datei_und_schreibt_das_Log()
        Auf_UI(Sub()
                   f = New start
                   Dim log As String = Class_h.programm_verzeichnis & "ConvertOffice.log"
                   ' This is deleted first so the log check sees only this start's lines.
                   IO.File.Delete(log)
                   IO.File.WriteAllLines(Class_h.programm_verzeichnis & "ConvertOffice.exe.ini", {"word=1", "excel=1", "recursive=1", "SQL_User=konto"})
                   Dim gesehen As String = ""
                   ' main returns only when the form closes, so the timer waits until it is
                   ' visible, records its state and closes it.
                   Dim timer As New Timer With {.Interval = 100}
                   AddHandler timer.Tick, Sub()
                                              If Not f.Visible Then Exit Sub
                                              timer.Stop()
                                              gesehen = f.Text & " " & f.Label_version.Text & " Alle=" & f.all.Checked & " Subdirs=" & f.chb_Subdirs.Checked & " Konvertieren=" & f.Button1.Enabled
                                              f.Close()
                                          End Sub
                   timer.Start()
                   Allgemein.main()
                   ' word=1 with excel=1 checks Alle, and with nothing listed Konvertieren stays
                   ' disabled.
                   Assert.Equal("ConvertOffice 0.01 Alle=True Subdirs=True Konvertieren=False", gesehen)
                   Assert.Equal("konto", v_db_user)
                   Assert.Contains(IO.File.ReadAllLines(log), Function(z) z.Contains("Start_01") AndAlso z.Contains("Version=0.01"))
               End Sub)
    End Sub

    <Fact>
    Sub INI_Datei_liest_was_geschrieben_wurde_und_ersetzt_vorhandene_Schluessel()
        ' No form is needed, so this runs without Auf_UI. A missing file reads as empty, an equals
        ' sign inside a value survives, and rewriting a key replaces its line in place.
        Dim datei As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ini")
        Assert.Equal("", Class_h.ini_einlesen(datei, "word"))
        Assert.True(Class_h.ini_schreiben(datei, "word", "1"))
        Assert.True(Class_h.ini_schreiben(datei, "directory", "/tmp/a=b"))
        Assert.True(Class_h.ini_schreiben(datei, "word", "0"))
        Assert.Equal("0", Class_h.ini_einlesen(datei, "word"))
        Assert.Equal("/tmp/a=b", Class_h.ini_einlesen(datei, "directory"))
        Assert.Equal("", Class_h.ini_einlesen(datei, "excel"))
        Assert.Equal({"word=0", "directory=/tmp/a=b"}, IO.File.ReadAllLines(datei))
    End Sub
End Class
