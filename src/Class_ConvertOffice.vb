''' <summary>
''' Finds old-format .doc and .xls files in a chosen folder, optionally including its subfolders,
''' and lists them in a grid. It then converts each one through Word or Excel automation into a file
''' of the same name with an appended "x" or "m", and moves the original into a backup subfolder.
''' dateien_fill builds the shared dt_dateien table, collects the folders into vfolders and lets
''' dateien_add fill the rows, while datagrid_fill binds the table to the form's grid. Start runs
''' start_01_prüfen and then start_02_convert, which works through that same table row by row and
''' records each result in its Error_text column. All output goes through the form object f.
''' </summary>
Public Class Class_ConvertOffice

    '###  Status ##################################################################################################

    Public Sub status_show(ByVal xtext As String, ByVal xerror As Boolean)
        ' Red marks an error and navy a normal message. DoEvents lets the label repaint even while
        ' a long loop blocks the UI thread.
        If xerror Then
            f.Status.ForeColor = Color.Red
        Else
            f.Status.ForeColor = Color.Navy
        End If
        f.Status.Text = xtext
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Public Sub status_ausblenden(ByVal xsekunden As Integer)
        ' The interval is in milliseconds, so seconds are scaled: a call with 5 gives 5000.
        f.Timer_status_ausblenden.Interval = xsekunden * 1000
        f.Timer_status_ausblenden.Enabled = True
    End Sub
    ''' <summary>
    ''' This works like status_show but writes to the separate error label. This keeps a failure
    ''' message visible while progress text keeps changing.
    ''' </summary>
    Public Sub status_fehler_show(ByVal xtext As String, ByVal xerror As Boolean)
        If xerror Then
            f.status_fehler.ForeColor = Color.Red
        Else
            f.status_fehler.ForeColor = Color.Navy
        End If
        f.status_fehler.Text = xtext
        System.Windows.Forms.Application.DoEvents()
    End Sub

    '###  Tabelle - Dateien #######################################################################################

    Public Sub dateien_fill()
        ' A fresh table is built on every call, so the previous file list and its results are
        ' discarded.
        dt_dateien = New Data.DataTable
        dt_dateien.TableName = "dateien"
        Dim xcolumn As DataColumn = New DataColumn
        With xcolumn
            .ColumnName = "ID"
            .DataType = System.Type.GetType("System.Int32")
            ' IDs are assigned automatically as rows are added, starting at 1.
            .AutoIncrement = True
            .AutoIncrementSeed = 1
            .AutoIncrementStep = 1
        End With
        dt_dateien.Columns.Add(xcolumn)
        xcolumn = New DataColumn
        With xcolumn
            .ColumnName = "Datei"
            .DataType = System.Type.GetType("System.String")
        End With
        dt_dateien.Columns.Add(xcolumn)
        xcolumn = New DataColumn
        With xcolumn
            .ColumnName = "Verzeichnis"
            .DataType = System.Type.GetType("System.String")
        End With
        dt_dateien.Columns.Add(xcolumn)
        xcolumn = New DataColumn
        With xcolumn
            .ColumnName = "Error_text"
            .DataType = System.Type.GetType("System.String")
        End With
        dt_dateien.Columns.Add(xcolumn)
        ' The empty table is bound right away, so the grid shows the new columns even if no folder
        ' is scanned.
        datagrid_fill()
        Dim vdir As String = ""
        ' vfolders holds indexes 0 through vfolders_count inclusive. Resetting the count to 0
        ' leaves only the root folder unless get_subfolders raises it.
        vfolders_count = 0
        ' With an empty folder field, nothing is scanned and the table stays empty.
        If Len(f.Verzeichnis.Text) > 0 Then
            vdir = f.Verzeichnis.Text
            If Class_h_directory.exists(vdir) Then
                If Not f.chb_Subdirs.Checked Then
                    ' keine Unterordner .. nur den ersten Ordner speichern
                    vfolders(0) = vdir
                Else
                    vfolders(0) = vdir
                    'Unterverzeichnisse ermitteln und speichern
                    Call get_subfolders(vdir)
                End If
                'vorheriger Schritt.....Datei einlesen
                dateien_add()
            Else
                MsgBox(Prompt:="Das gewählte Verzeichnis '" & f.Verzeichnis.Text & "' ist ungültig.",
                       Buttons:=MsgBoxStyle.Critical, Title:="Verzeichnis wählen")
            End If
        End If
        datagrid_fill()
        status_show("", False)
        status_fehler_show("", False)
        ' The export and clipboard controls and Button1 are only switched on when at least one
        ' file was found.
        If dt_dateien.Rows.Count > 0 Then
            f.Button1.Enabled = True
            f.btn_excel.Visible = True
            f.lbl_excel.Visible = True
            f.btn_clipboard.Visible = True
            f.lbl_clipboard.Visible = True
        End If
        f.lbl_anzahl.Text = dt_dateien.Rows.Count & " Dateien"
    End Sub
    Public Sub dateien_add()
        'für aktuelle Dateibearbeitung Dateien ermitteln
        Try
            Dim vneu As DataRow
            Dim vextension As String
            Dim vdir As String = ""
            ' The upper bound is inclusive, so with vfolders_count = 0 exactly one folder,
            ' vfolders(0), is scanned.
            For vi As Integer = 0 To vfolders_count
                vdir = vfolders(vi)
                status_show("Dateien ermitteln (" & vdir & ")", False)
                If Class_h_directory.exists(vdir) Then
                    ' Any folder whose path contains the backup folder name is skipped, so
                    ' originals that were already moved are not listed again.
                    If InStr(vdir, vBackup_Directory) = 0 Then
                        For Each ie As String In System.IO.Directory.GetFiles(vdir)
                            'Merker: die Datei '~$0402.xls' soll bei Gleichheit zum beenden sein.
                            If Left(Class_h_file.filename_get(ie), 1) <> "~" Then
                                ' The extension is lowercased, so ".XLS" also matches. Only exact
                                ' ".doc" and ".xls" are taken, so ".docx" and ".xlsx" files fall
                                ' through the Select.
                                vextension = LCase(Class_h_file.extension_get(ie))
                                Select Case vextension
                                    Case ".doc"
                                        If f.Word.Checked Or f.all.Checked Then
                                            vneu = dt_dateien.NewRow
                                            vneu.Item("Datei") = Class_h_file.filename_get(ie)
                                            ' DataTable column lookup falls back to a
                                            ' case-insensitive match, so "verzeichnis" resolves to
                                            ' the "Verzeichnis" column.
                                            vneu.Item("verzeichnis") = Class_h_file.directory_get(ie)
                                            dt_dateien.Rows.Add(vneu)
                                        End If
                                    Case ".xls"
                                        If f.Excel.Checked Or f.all.Checked Then
                                            vneu = dt_dateien.NewRow
                                            vneu.Item("Datei") = Class_h_file.filename_get(ie)
                                            vneu.Item("verzeichnis") = Class_h_file.directory_get(ie)
                                            dt_dateien.Rows.Add(vneu)
                                        End If
                                End Select
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any failure ends the scan of all remaining folders. Rows already added stay in the
            ' table.
            status_fehler_show(Err.Description, True)
        End Try
    End Sub
    '###  Tabelle - Mail_messages #################################################################################

    Public Sub Mail_messages_add(ByVal xerror As Boolean, ByVal xmessage As String, ByVal xtyp As String)
        ' dt_Mail_messages must already have columns "error", "message" and "typ". Any failure
        ' while adding is swallowed without a trace.
        Try
            Dim vneu As DataRow = dt_Mail_messages.NewRow
            vneu.Item("error") = xerror
            vneu.Item("message") = xmessage
            vneu.Item("typ") = xtyp
            dt_Mail_messages.Rows.Add(vneu)
        Catch ex As Exception
        End Try
    End Sub

    '###  Start - beenden #########################################################################################

    Public Sub Start(ByVal xmanuell As Boolean)
        status_show("", False)
        status_fehler_show("", False)
        ' Messages from an earlier run are dropped before this run adds its own.
        dt_Mail_messages.Clear()
        'Prüfungen
        If Not start_01_prüfen(xmanuell) Then
            beenden()
        Else
            If start_02_convert() = False Then
            End If
        End If
    End Sub
    Public Function start_02_convert()
        Dim vreturn As Object = False
        Dim vname As String = ""
        Dim vverzeichnis As String = ""
        Dim vtext As String = ""
        Dim vbackup_datei As String = ""
        Dim verror_anzahl As Integer
        Try
            ' Without rows, the user is sent back to the folder field and the jump skips straight
            ' to the return.
            If dt_dateien.Rows.Count = 0 Then
                vtext = "Es wurden keine Dateien gewählt."
                status_fehler_show(vtext, True)
                f.Verzeichnis.Focus()
                GoTo Line_start_02_convert_Ende
            End If
            Dim vanzahl As Integer = dt_dateien.Rows.Count
            Dim vantwort As Integer
            If vanzahl = 1 Then
                vantwort = MsgBox(Prompt:="Soll eine Datei konvertiert werden?",
                    Buttons:=MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2,
                    Title:="Dateien konvertieren")
            Else
                vantwort = MsgBox(Prompt:="Soll " & vanzahl & " Dateien konvertiert werden?",
                    Buttons:=MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2,
                    Title:="Dateien konvertieren")
            End If
            ' No is also the default button, so pressing Enter cancels the run.
            If vantwort = MsgBoxResult.No Then GoTo Line_start_02_convert_Ende
            status_show("Prüfen ...", False)
            System.Windows.Forms.Application.UseWaitCursor = True
            status_show("Konvertieren ...", False)
            f.Button1.Enabled = False
            Dim objDoc As Object
            Dim objXls As Object
            Dim vOK As Boolean
            Dim vdateiname_konvertiert As String = ""
            Dim vdateiname_kurz As String = ""
            For i As Integer = 0 To dt_dateien.Rows.Count - 1
                vname = dt_dateien.Rows(i).Item("Datei")
                status_show("Datei '" & vname & " konvertieren (" & i & " / " & vanzahl & ")", False)
                vverzeichnis = dt_dateien.Rows(i).Item("verzeichnis")
                ' A trailing backslash is ensured so folder and file name can be joined by plain
                ' concatenation.
                If Right(vverzeichnis, 1) <> "\" Then vverzeichnis = vverzeichnis & "\"
                vbackup_datei = vverzeichnis & vBackup_Directory
                If Right(vbackup_datei, 1) <> "\" Then vbackup_datei = vbackup_datei & "\" & vname
                vOK = True
                vdateiname_konvertiert = ""
                ' The short name is used only in error texts. For example, a 35-character name
                ' ending in ".xls" becomes its first 24 characters + "..." + ".xls", 31 characters
                ' in all.
                If Len(vname) > 30 Then
                    vdateiname_kurz = Left(vname, 24) & "..." & Class_h_file.extension_get(vname)
                Else
                    vdateiname_kurz = vname
                End If
                ' The checks all run and each overwrites Error_text, so only the last failing
                ' check's message remains.
                If Not Class_h_file.exists(vverzeichnis & vname) Then
                    dt_dateien.Rows(i).Item("Error_text") = "Datei nicht gefunden"
                    vOK = False
                End If
                If Class_h_file.exists(vbackup_datei) Then
                    dt_dateien.Rows(i).Item("Error_text") = "Backupdatei bereits vorhanden"
                    vOK = False
                End If
                ' Both the "x" and the "m" target names are checked, whichever one conversion
                ' would produce, so an existing file is never overwritten.
                If Class_h_file.exists(vverzeichnis & vname & "x") Then
                    dt_dateien.Rows(i).Item("Error_text") = "Datei '" & vdateiname_kurz & "x' bereits vorhanden"
                    vOK = False
                End If
                If Class_h_file.exists(vverzeichnis & vname & "m") Then
                    dt_dateien.Rows(i).Item("Error_text") = "Datei '" & vdateiname_kurz & "m' bereits vorhanden"
                    vOK = False
                End If
                If vOK Then
                    'Wenn Datei. Konvertieren
                    Try
                        ' The Word step handles only names ending in ".doc" and does nothing for
                        ' ".xls" rows.
                        If LCase(Right(vname, 4)) = ".doc" Then
                            objDoc = objWord.application.Documents.Open(vverzeichnis & vname)
                            ' A file with a macro project gets the "m" name and save format 13,
                            ' and any other file gets the "x" name and format 12. Macro files are
                            ' only converted when vconvert_macro is set.
                            If objDoc.HasVBProject Then
                                ' The target name is recorded before saving, so the cleanup below
                                ' knows which file to remove if a later step fails.
                                vdateiname_konvertiert = vverzeichnis & vname & "m"
                                If vconvert_macro Then
                                    objDoc.SaveAs(FileName:=vverzeichnis & vname & "m", FileFormat:=13)
                                Else
                                    vOK = False
                                    dt_dateien.Rows(i).Item("Error_text") = "enthält Makros"
                                End If
                            Else
                                vdateiname_konvertiert = vverzeichnis & vname & "x"
                                objDoc.SaveAs(FileName:=vverzeichnis & vname & "x", FileFormat:=12)
                            End If
                            ' The document is closed without saving, so the original .doc is left
                            ' untouched after SaveAs.
                            objDoc.Close(SaveChanges:=False)
                        End If
                    Catch ex As Exception
                        vOK = False
                        dt_dateien.Rows(i).Item("Error_text") = Err.Description
                        ' A document left open by a failed SaveAs is closed; after a failed Open
                        ' this Close fails and is ignored.
                        Try
                            objDoc.Close(SaveChanges:=False)
                        Catch
                        End Try
                    End Try
                    If vOK = False Then
                        ' The existence check prevents a delete when nothing was written, for
                        ' example when a macro file was refused.
                        If Class_h_file.exists(vdateiname_konvertiert) Then
                            'löschen
                            Try
                                System.IO.File.Delete(vdateiname_konvertiert)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
                ' This block is reached only if the Word step did not fail, and it acts only on
                ' ".xls" names.
                If vOK Then
                    'Wenn Datei. Konvertieren
                    If LCase(Right(vname, 4)) = ".xls" Then
                        Try
                            ' The third argument of Workbooks.Open opens the workbook read-only,
                            ' so the original cannot be changed by the save.
                            objXls = objExcel.application.Workbooks.Open(vverzeichnis & vname, , True)
                            ' Alerts and the compatibility check are turned off so SaveAs runs
                            ' without prompts that would stop the automation. Alerts are switched
                            ' back on after Close.
                            objExcel.Application.DisplayAlerts = False
                            objXls.CheckCompatibility = False
                            ' As with Word, macro workbooks go to the "m" name with format 52 and
                            ' others to the "x" name with format 51.
                            If objXls.HasVBProject Then
                                vdateiname_konvertiert = vverzeichnis & vname & "m"
                                If vconvert_macro Then
                                    objXls.SaveAs(vverzeichnis & vname & "m", 52)
                                Else
                                    vOK = False
                                    dt_dateien.Rows(i).Item("Error_text") = "enthält Makros"
                                End If
                            Else
                                vdateiname_konvertiert = vverzeichnis & vname & "x"
                                objXls.SaveAs(vverzeichnis & vname & "x", 51)
                            End If
                            objXls.Close()
                            objExcel.Application.DisplayAlerts = True
                        Catch ex As Exception
                            vOK = False
                            dt_dateien.Rows(i).Item("Error_text") = Err.Description
                            ' A workbook left open by a failed SaveAs is closed and the alerts
                            ' switched back on; after a failed Open this Close fails and is ignored.
                            Try
                                objXls.Close(False)
                                objExcel.Application.DisplayAlerts = True
                            Catch
                            End Try
                        End Try
                        If vOK = False Then
                            If Class_h_file.exists(vdateiname_konvertiert) Then
                                'löschen
                                Try
                                    System.IO.File.Delete(vdateiname_konvertiert)
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    End If
                End If
                'Datei kopieren
                If vOK Then
                    Try
                        ' The backup folder is created per source directory on first use.
                        If Not Class_h_directory.exists(vverzeichnis & vBackup_Directory) Then
                            Try
                                System.IO.Directory.CreateDirectory(vverzeichnis & vBackup_Directory)
                            Catch ex As Exception
                                vOK = False
                                dt_dateien.Rows(i).Item("Error_text") = "Backup: " & Err.Description
                            End Try
                        End If
                        If vOK Then
                            ' The original is moved, not copied, so only the converted file stays
                            ' in the source folder.
                            System.IO.File.Move(vverzeichnis & vname, vbackup_datei)
                        End If
                    Catch ex As Exception
                        vOK = False
                        dt_dateien.Rows(i).Item("Error_text") = "Backup: " & Err.Description
                    End Try
                    ' If the backup step fails, the converted file is removed as well, so the
                    ' folder is not left holding both the original and its converted copy.
                    If vOK = False Then
                        'löschen
                        Try
                            System.IO.File.Delete(vdateiname_konvertiert)
                        Catch ex As Exception
                        End Try
                    End If
                End If
                If vOK Then
                    ' Only rows with no failure get "OK". Failed rows keep the message of the step
                    ' that stopped them.
                    dt_dateien.Rows(i).Item("Error_text") = "OK"
                End If
                If Not vOK Then verror_anzahl = verror_anzahl + 1
                ' The grid is refreshed after each file so progress and error texts show up during
                ' the run.
                datagrid_fill()
            Next
            System.Windows.Forms.Application.UseWaitCursor = False
            System.Windows.Forms.Application.DoEvents()
            ' The success text uses the total row count, because zero errors means every row was
            ' converted. Only then is the timer armed, with 5 seconds.
            If verror_anzahl = 0 Then
                If vanzahl = 1 Then
                    status_show("Eine Datei wurde konvertiert.", False)
                Else
                    status_show(vanzahl & " Dateien wurde konvertiert.", False)
                End If
                status_ausblenden(5)
            Else
                If verror_anzahl = 1 Then
                    status_show("Eine Datei konnte nicht konvertiert werden.", True)
                Else
                    status_show(verror_anzahl & " Dateien konnten nicht konvertiert werden.", True)
                End If
            End If
        Catch ex As Exception
            ' An unexpected error ends the whole run. It is logged, shown, queued as a mail
            ' message, and the wait cursor is reset, since the normal reset above is skipped.
            vtext = Err.Description
            Class_h_log.write_log(True, vlog_file, vlog_table, True, "start_02_convert()", "", vtext)
            status_fehler_show(vtext, True)
            Mail_messages_add(True, vtext, "Convert")
            System.Windows.Forms.Application.UseWaitCursor = False
            System.Windows.Forms.Application.DoEvents()
        End Try
' Both early exits land here. vreturn is not changed anywhere, so the result is False.
Line_start_02_convert_Ende:
        Return vreturn
    End Function
    Public Function start_01_prüfen(ByVal xmanuell As Boolean) As Boolean
        Return True
    End Function
    '###  DataGrid_fill() #########################################################################################

    Public Function datagrid_fill()
        Try
            ' The table is rebound and styled on every call, so the column settings are reapplied
            ' after each refresh.
            With f.Dateien
                .DataSource = dt_dateien
                .ReadOnly = True
                .AllowDrop = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .RowHeadersVisible = False
            End With
            ' The ID column is hidden because it only numbers rows internally.
            With f.Dateien.Columns("ID")
                .Visible = False
                .ReadOnly = True
            End With
            With f.Dateien.Columns("Datei")
                .Width = 250
                .ReadOnly = True
                .ToolTipText = "Datei"
            End With
            With f.Dateien.Columns("Verzeichnis")
                .Visible = True
                .Width = 250
                .ReadOnly = True
                .ToolTipText = "Verzeichnis"
            End With
            With f.Dateien.Columns("Error_text")
                .Visible = True
                .Width = 550
                .ReadOnly = True
                .ToolTipText = "Konvertierung"
                .HeaderText = "Konvertierung"
            End With
        Catch ex As Exception
            Dim vtext As String = Err.Description
            ' A failure, such as a missing column, is shown in the error label instead of being
            ' thrown to the caller.
            status_fehler_show("Datagrid_fill(): " & vtext, True)
        End Try
    End Function

    '###  beenden() ###############################################################################################

    Public Sub beenden()
        ' The end of the run is logged first. The form's Timer_ende is then started rather than
        ' acting directly in this method.
        Class_h_log.write_log(False, vlog_file, vlog_table, False, "Beenden()", "Ende", "")
        f.Timer_ende.Enabled = True
    End Sub

End Class
