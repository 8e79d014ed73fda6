<Collection("UI")>
Public Class Konvertieren_Tests
    ''' <summary>
    ''' Appended to a folder path, it names that folder's backup subfolder.
    ''' </summary>
    Private Const backup As String = "/ConvertOffice (Backup)/"

    ''' <summary>
    ''' Lists the folder with "Alle" and subfolders, and clicks Konvertieren with the given answer.
    ''' </summary>
    Private Function Konvertieren(ByVal ordner As String, ByVal antwort As DialogResult) As List(Of String)
        f.all.Checked = True
        f.chb_Subdirs.Checked = True
        Ordner_eingeben(ordner)
        ' This is set up before the click because the confirmation box is modal, and it returns
        ' the captions it answered.
        Dim titel As List(Of String) = Antworten(antwort)
        f.Button1.PerformClick()
        Return titel
    End Function

    <Fact>
    Sub Konvertieren_speichert_im_neuen_Format_und_sichert_die_Originale()
        Auf_UI(Sub()
                   Dim ordner As String = Neuer_Start()
                   Ole_Datei(ordner & "/a.doc")
                   Ole_Datei(ordner & "/b.xls")
                   Assert.Equal({"Dateien konvertieren"}, Konvertieren(ordner, DialogResult.Yes))
                   Assert.Equal({"OK", "OK"}, Spalte("Error_text"))
                   Assert.Equal("2 Dateien wurde konvertiert.", f.Status.Text)
                   Assert.Equal("", f.status_fehler.Text)
                   For Each datei As String In {"a.doc", "b.xls"}
                       ' Each file is expected as its old name plus x, with the original in the
                       ' backup folder and gone from the listed folder.
                       Assert.True(IO.File.Exists(ordner & "/" & datei & "x"))
                       Assert.True(IO.File.Exists(ordner & backup & datei))
                       Assert.False(IO.File.Exists(ordner & "/" & datei))
                   Next
               End Sub)
    End Sub

    <Fact>
    Sub Dateien_mit_Makros_werden_nur_mit_convert_macro_konvertiert()
        Auf_UI(Sub()
                   Dim ordner As String = Neuer_Start()
                   Ole_Datei(ordner & "/c.doc", makro:=True)
                   Ole_Datei(ordner & "/d.xls", makro:=True)
                   ' Neuer_Start left vconvert_macro off, so both files are expected to be skipped
                   ' with a macro note and left in place.
                   Konvertieren(ordner, DialogResult.Yes)
                   Assert.Equal({"enthält Makros", "enthält Makros"}, Spalte("Error_text"))
                   Assert.Equal({"c.doc", "d.xls"}, IO.Directory.GetFiles(ordner).Select(AddressOf IO.Path.GetFileName).OrderBy(Function(d) d))
                   vconvert_macro = True
                   ' The second run lists the folder again, and with macros allowed the new names
                   ' end in m.
                   Konvertieren(ordner, DialogResult.Yes)
                   Assert.Equal({"OK", "OK"}, Spalte("Error_text"))
                   Assert.Equal({"c.docm", "d.xlsm"}, IO.Directory.GetFiles(ordner).Select(AddressOf IO.Path.GetFileName).OrderBy(Function(d) d))
               End Sub)
    End Sub

    <Fact>
    Sub Vorhandene_neue_Datei_oder_Sicherung_halten_die_Datei_an()
        Auf_UI(Sub()
                   Dim ordner As String = Neuer_Start()
                   Ole_Datei(ordner & "/x.doc")
                   ' Only the existence of x.docx matters, so an empty file is enough; y.xls
                   ' already has a copy in its own backup folder.
                   IO.File.WriteAllText(ordner & "/x.docx", "")
                   IO.Directory.CreateDirectory(ordner & "/sub" & backup)
                   Ole_Datei(ordner & "/sub/y.xls")
                   Ole_Datei(ordner & "/sub" & backup & "y.xls")
                   Konvertieren(ordner, DialogResult.Yes)
                   Assert.Equal({"Backupdatei bereits vorhanden", "Datei 'x.docx' bereits vorhanden"}, Spalte("Error_text").OrderBy(Function(t) t))
                   Assert.Equal("2 Dateien konnten nicht konvertiert werden.", f.Status.Text)
                   Assert.True(IO.File.Exists(ordner & "/x.doc") And IO.File.Exists(ordner & "/sub/y.xls"))
                   ' No new file is written when the backup copy already exists.
                   Assert.False(IO.File.Exists(ordner & "/sub/y.xlsx"))
               End Sub)
    End Sub

    <Fact>
    Sub Nein_konvertiert_nichts()
        Auf_UI(Sub()
                   Dim ordner As String = Neuer_Start()
                   Ole_Datei(ordner & "/a.doc")
                   Assert.Equal({"Dateien konvertieren"}, Konvertieren(ordner, DialogResult.No))
                   Assert.Equal({""}, Spalte("Error_text"))
                   ' Answering No is expected to leave the folder exactly as it was, without even
                   ' a backup folder.
                   Assert.Equal({ordner & "/a.doc"}, IO.Directory.GetFileSystemEntries(ordner))
               End Sub)
    End Sub

    <Fact>
    Sub Fehler_beim_Oeffnen_laesst_die_zuvor_konvertierte_Datei_stehen()
        Auf_UI(Sub()
                   ' The subfolder is listed after the folder, so a.doc is converted before bad.doc.
                   Dim ordner As String = Neuer_Start()
                   IO.Directory.CreateDirectory(ordner & "/sub")
                   Ole_Datei(ordner & "/a.doc")
                   IO.File.WriteAllText(ordner & "/sub/bad.doc", "kein OLE")
                   Konvertieren(ordner, DialogResult.Yes)
                   ' This is left unsorted because the rows keep the listing order and the checks
                   ' below go by index.
                   Assert.Equal({"a.doc", "bad.doc"}, Spalte("Datei"))
                   Assert.Equal("OK", Spalte("Error_text")(0))
                   Assert.Contains("kein Office-Dokument", Spalte("Error_text")(1))
                   ' The failure of bad.doc does not undo a.doc's conversion, and the unreadable
                   ' file stays where it was.
                   Assert.True(IO.File.Exists(ordner & "/a.docx"))
                   Assert.True(IO.File.Exists(ordner & "/sub/bad.doc"))
               End Sub)
    End Sub
End Class
