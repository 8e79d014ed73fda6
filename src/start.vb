' Drives the main window of a tool that lists Word and Excel files in a chosen folder and converts
' them. Fade timers raise the opacity on start and lower it to close, and a third timer fades out
' the status text. Picking a folder, editing the path or ticking a file-type or subfolder box
' refills the file grid through dateien_fill. These edits also show the INI button, which writes
' the settings back. Rows in the grid can be copied to the clipboard or exported to a visible
' Excel workbook, reusing one shared Excel instance across clicks.
Imports System.IO

Public Class start

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The conversion itself is run by Class_ConvertOffice; this form only starts it.
        Dim h As New ConvertOffice.Class_ConvertOffice
        h.Start(True)
    End Sub

    Private Sub Timer_start_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_start.Tick
        ' Each tick adds 0.05, so a window starting at 0 needs 20 ticks to become fully opaque,
        ' after which the timer stops itself.
        Me.Opacity = Me.Opacity + 0.05
        If Me.Opacity = 1 Then
            Me.Timer_start.Enabled = False
        End If
    End Sub

    Private Sub Timer_ende_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_ende.Tick
        Try

            ' Mirror of the fade-in: 20 ticks of 0.05 from full opacity, then the form closes and
            ' the whole application exits.
            Me.Opacity = Me.Opacity - 0.05
            If Me.Opacity = 0 Then
                Me.Close()
                Application.Exit()
            End If
        Catch ex As Exception
            ' Any failure during the fade still ends the application rather than leaving it
            ' half-faded.
            Application.Exit()
        End Try


    End Sub

    Private Sub Timer_status_ausblenden_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_status_ausblenden.Tick
        Try
            Dim r As Integer
            Dim g As Integer
            Dim b As Integer
            ' The interval is set on every tick, so whatever interval the timer was started with
            ' applies to the first tick only.
            Timer_status_ausblenden.Interval = 15
            r = Me.Status.ForeColor.R
            g = Me.Status.ForeColor.G
            b = Me.Status.ForeColor.B
            ' Each tick lightens all three channels by 5. From black (0,0,0), tick 50 sets 250 and
            ' tick 51 computes 255, so all three reach 255 together. The timer then stops and
            ' clears the text instead of drawing the last colour.
            b = b + 5
            r = r + 5
            g = g + 5
            If b >= 255 And g >= 255 And r >= 255 Then
                Me.Timer_status_ausblenden.Enabled = False
                Me.Status.Text = ""
                Application.DoEvents()
                Exit Sub
            End If
            ' Clamping is needed because a channel that started above 250 can pass 255 before the
            ' others catch up, and FromArgb rejects values over 255.
            If b > 255 Then b = 255
            If r > 255 Then r = 255
            If g > 255 Then g = 255
            Me.Status.ForeColor = Color.FromArgb(0, r, g, b)

            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub start_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Only the shared references to the Excel and Word instances are cleared here; each is
            ' wrapped separately so one failure cannot skip the other.
            objExcel = Nothing
        Catch ex As Exception

        End Try
        Try
            objWord = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Timer_import_start_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_import_start.Tick

    End Sub

    Private Sub Timer_abbruch_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_abbruch.Tick
        ' Alles anhalten! 
        Me.Timer_abbruch.Enabled = False
        Me.Timer_ende.Enabled = True
    End Sub

    Private Sub btn_ini_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ini.Click
        Try
            Dim h As New Class_ConvertOffice
            Dim fehlertext As String
            Dim verz As String
            h.status_show("INI-Datei aktualisieren", False)
            h.status_fehler_show("", True)
            ' The directory is checked before anything is written, so an empty path leaves the INI
            ' file untouched.
            If Len(f.Verzeichnis.Text) = 0 Then
                fehlertext = "Es wurde keine BBNr eingegeben."
                h.status_fehler_show(fehlertext, True)
                f.Verzeichnis.Focus()
                Exit Sub
            End If
            verz = Trim(f.Verzeichnis.Text)
            ' Each setting is written separately, and the first failing write stops the handler
            ' with Class_h.error_description shown. Keys written before the failure keep their new
            ' values.
            If Class_h.ini_schreiben(vini_datei, "directory", verz) = False Then
                h.status_fehler_show(Class_h.error_description, True)
                Exit Sub
            End If
            If Me.chb_Subdirs.Checked = True Then
                If Class_h.ini_schreiben(vini_datei, "recursive", "1") = False Then
                    h.status_fehler_show(Class_h.error_description, True)
                    Exit Sub
                End If
            Else
                If Class_h.ini_schreiben(vini_datei, "recursive", "0") = False Then
                    h.status_fehler_show(Class_h.error_description, True)
                    Exit Sub
                End If

            End If
            ' Ticking "all" forces both the word and the excel flags to 1, whatever the individual
            ' boxes say.
            If Me.Word.Checked = True Or Me.all.Checked = True Then
                If Class_h.ini_schreiben(vini_datei, "word", "1") = False Then
                    h.status_fehler_show(Class_h.error_description, True)
                    Exit Sub
                End If
            Else
                If Class_h.ini_schreiben(vini_datei, "word", "0") = False Then
                    h.status_fehler_show(Class_h.error_description, True)
                    Exit Sub
                End If

            End If
            If Me.Excel.Checked = True Or Me.all.Checked = True Then
                If Class_h.ini_schreiben(vini_datei, "excel", "1") = False Then
                    h.status_fehler_show(Class_h.error_description, True)
                    Exit Sub
                End If
            Else
                If Class_h.ini_schreiben(vini_datei, "excel", "0") = False Then
                    h.status_fehler_show(Class_h.error_description, True)
                    Exit Sub
                End If

            End If
            MsgBox("Die INI-Datei wurde aktualisiert.", MsgBoxStyle.Information, "INI-Datei")
            ' Hiding the button and label marks the settings as saved; the CheckedChanged handlers
            ' below show them again after the next user change.
            Me.btn_ini.Visible = False
            Me.lbl_ini.Visible = False
            h.status_show("", True)
            h.status_fehler_show("", True)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub btn_clipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_clipboard.Click
        Try
            Dim dataObj As DataObject

            ' Header text is always included, and the grid is selected in full just to build the
            ' clipboard content, then deselected again.
            Me.Dateien.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            Me.Dateien.SelectAll()
            dataObj = Me.Dateien.GetClipboardContent()
            Clipboard.SetDataObject(dataObj)
            Me.Dateien.ClearSelection()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btn_excel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_excel.Click
        ' Selektierte Datensätze nach Excel ausgeben
        Dim h As New ConvertOffice.Class_ConvertOffice
        h.status_show("Excel Ausgabe", False)
        h.status_fehler_show("", True)
        Dim ix As Integer = 0
        Dim jx As Integer = 0

        Try
            Dim zeilen As Integer
            Dim spalten As Integer

            zeilen = Me.Dateien.Rows.Count
            spalten = Me.Dateien.Columns.Count

            If zeilen = 0 Then
                ' Fehler 
                xtext_fehler = "Es wurden keine Teilnehmer selektiert."
                h.status_fehler_show(xtext_fehler, True)
            End If
            Cursor.Current = Cursors.WaitCursor
            Application.UseWaitCursor = True
            ' VB array bounds are upper limits, so this is zeilen + 1 rows by spalten columns.
            ' With 3 grid rows and 4 columns, row 0 holds the 4 column names and rows 1 to 3 hold
            ' the grid rows 0 to 2.
            Dim xarr(zeilen, spalten - 1) As Object

            For ix = 0 To spalten - 1
                xarr(0, ix) = Me.Dateien.Columns(ix).Name
            Next
            For jx = 1 To zeilen
                For ix = 0 To spalten - 1
                    Try
                        ' A cell that cannot be read is skipped and stays Nothing, which ends up
                        ' as an empty cell in Excel.
                        xarr(jx, ix) = Me.Dateien.Item(ix, jx - 1).Value
                    Catch ex As Exception
                        ' Na egal 
                    End Try
                Next

            Next
            ' EXCEL Objekt oeffnen
            If objExcel Is Nothing Then
                Try

                    ' The Excel instance is created only once and kept in objExcel, so later
                    ' clicks add another workbook to the same instance.
                    objExcel = CreateObject("Excel.application", "")
                Catch ex As Exception
                    Class_h_log.write_log(True, vlog_file, vlog_table, True, "Start_08", "Excel Initialisieren", Err.Description)
                    xtext_fehler = "MS Excel kann nicht initialisiert werden (" & Err.Description & ")."
                    h.status_fehler_show(xtext_fehler, True)
                    objExcel = Nothing
                    Application.UseWaitCursor = False
                End Try
            End If
            If Not objExcel Is Nothing Then
                Try
                    objExcel.Application.Workbooks.Add()
                Catch ex As Exception
                    xtext_fehler = "Workbooks add (" & Err.Description & ")."
                    h.status_fehler_show(xtext_fehler, True)
                    ' The hidden instance is quit and the reference dropped, so that the next
                    ' click starts a fresh Excel instance.
                    Try
                        ' Quitting on failure keeps a broken hidden instance from being reused on
                        ' the next click.
                        objExcel.Application.Quit()
                    Catch
                    End Try
                    objExcel = Nothing
                    Application.UseWaitCursor = False
                    Exit Sub
                End Try
                Try
                    ' The array is written in one call to the block of zeilen + 1 rows by
                    ' spalten columns starting at A1, the header row on top of the grid rows.
                    objExcel.Application.Range("A1").Resize(zeilen + 1, spalten).Value = xarr
                Catch ex As Exception
                    xtext_fehler = "Array einfügen (" & Err.Description & ")."
                    h.status_fehler_show(xtext_fehler, True)
                    objExcel = Nothing
                    Application.UseWaitCursor = False
                    Exit Sub
                End Try
                Try
                    ' Selecting the columns from 1 through spalten lets one AutoFit call size
                    ' every exported column to its content.
                    objExcel.Application.range(objExcel.Application.Columns(1), objExcel.Application.columns(spalten)).Select()
                    objExcel.Application.Selection.Columns.AutoFit()
                Catch ex As Exception

                End Try

                Try
                    objExcel.Application.Range("A1").Select()
                    objExcel.Application.ActiveWindow.WindowState = -4137
                    ' Making Excel visible and giving it UserControl hands the workbook to the
                    ' user. AppActivate then brings its window forward by caption; failures here
                    ' are ignored because the data is already written.
                    objExcel.Application.visible = True
                    objExcel.Application.UserControl = True

                    AppActivate(objExcel.Application.activeWindow.Caption)

                Catch ex As Exception

                End Try
                Application.UseWaitCursor = False

            End If

            h.status_show("", False)
            h.status_fehler_show("", True)

        Catch ex As Exception
            h.status_fehler_show(Err.Description, True)
        End Try

    End Sub

    Private Sub Dateien_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles Dateien.CellFormatting
        ' Einfärben der Werte 
        Select Case (Dateien.Columns(e.ColumnIndex).Name)
            Case "Error_text"
                Try
                    Dim feld As Object
                    feld = f.Dateien.Item("Error_text", e.RowIndex).Value
                    If feld = "OK" Then
                        e.CellStyle.ForeColor = Color.Green
                    Else
                        e.CellStyle.ForeColor = Color.Red
                    End If

                Catch ex As Exception

                End Try


        End Select

    End Sub

    Private Sub verz_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles verzeichnis_btn.Click
        Dim fd As New FolderBrowserDialog
        Dim h As New ConvertOffice.Class_ConvertOffice
        h.status_show("", False)
        h.status_fehler_show("", False)
        Try
            fd.RootFolder = System.Environment.SpecialFolder.MyComputer
            ' The dialog opens at the path typed in the box. If the box is empty it falls back to
            ' vverzeichnis, and if that is empty too the dialog's default is kept.
            If Len(Me.Verzeichnis.Text) = 0 Then
                ' Nix vorhanden.
                If vverzeichnis <> "" Then
                    fd.SelectedPath = vverzeichnis
                Else
                End If
            Else
                fd.SelectedPath = Me.Verzeichnis.Text
            End If
        Catch ex As Exception

        End Try

        fd.ShowNewFolderButton = False

        Select Case fd.ShowDialog()
            ' The file list is refilled only when the user confirms a folder; cancelling leaves
            ' the box and grid unchanged.
            Case DialogResult.OK
                Me.Verzeichnis.Text = fd.SelectedPath
                h.dateien_fill()
        End Select
    End Sub

    Private Sub chb_Subdirs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chb_Subdirs.CheckedChanged
        Dim h As New ConvertOffice.Class_ConvertOffice
        ' Checking Focused limits the reaction to changes the user makes on this box. A Checked
        ' value set in code while the box lacks focus neither shows the INI button nor refills the
        ' list.
        If Me.chb_Subdirs.Focused = True Then
            Me.btn_ini.Visible = True
            Me.lbl_ini.Visible = True
            ' Without a directory there is nothing to list, so only the INI button is shown.
            If Len(Me.Verzeichnis.Text) > 0 Then
                ' Dateiliste aktualisieren. 
                h.dateien_fill()

            End If
        End If
    End Sub

    Private Sub Word_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Word.CheckedChanged
        Dim h As New ConvertOffice.Class_ConvertOffice
        ' Same pattern as the subfolder box: a user change marks the INI settings as unsaved and
        ' refills the list for the new file-type choice.
        If Me.Word.Focused = True Then
            Me.btn_ini.Visible = True
            Me.lbl_ini.Visible = True
            If Len(Me.Verzeichnis.Text) > 0 Then
                ' Dateiliste aktualisieren. 
                h.dateien_fill()

            End If
        End If
    End Sub

    Private Sub Excel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Excel.CheckedChanged
        Dim h As New ConvertOffice.Class_ConvertOffice
        ' Same pattern for the Excel box; with "all" ticked, btn_ini still writes excel as 1
        ' whatever this box says.
        If Me.Excel.Focused = True Then
            Me.btn_ini.Visible = True
            Me.lbl_ini.Visible = True
            If Len(Me.Verzeichnis.Text) > 0 Then
                ' Dateiliste aktualisieren. 
                h.dateien_fill()

            End If
        End If
    End Sub

    Private Sub all_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles all.CheckedChanged
        Dim h As New ConvertOffice.Class_ConvertOffice
        ' Same pattern for "all", which btn_ini treats as ticking both Word and Excel.
        If Me.all.Focused = True Then
            Me.btn_ini.Visible = True
            Me.lbl_ini.Visible = True
            If Len(Me.Verzeichnis.Text) > 0 Then
                ' Dateiliste aktualisieren. 
                h.dateien_fill()

            End If
        End If

    End Sub

    Private Sub Verzeichnis_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Verzeichnis.Leave
        Dim h As New ConvertOffice.Class_ConvertOffice
        ' Leaving the path box refills the list every time it holds text, even when the text was
        ' not changed.
        If Len(Me.Verzeichnis.Text) > 0 Then
            ' Dateiliste aktualisieren. 
            h.dateien_fill()

        End If
    End Sub
End Class
