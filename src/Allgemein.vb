''' <summary>
''' Starts the conversion program. main sets the defaults, runs the start steps in order, and stops
''' at the first one that returns False. start_01 reads the ini file beside the program into module
''' fields and preselects controls on the form f. start_05 defines the columns of the in-memory
''' message table. start_08 creates the Excel and Word automation objects, and start_10 sets texts
''' and tooltips before running the form's message loop. All state lives in public module fields
''' shared with the form and other classes, so these steps must finish before Application.Run;
''' get_subfolders collects directory paths into vfolders.
''' </summary>
Module Allgemein
    Public vversion As String = ""
    Public xtext_fehler As String = ""
    Public vcaption As String
    Public vcopy As Boolean = False
    Public voffset_schatten As Integer
    Public vlog_eventlog As Boolean
    Public vlog_file As Boolean
    Public vlog_table As Boolean
    Public vlog_file_name As String
    Public dt As New System.Data.DataTable
    Public dt_dateien As New System.Data.DataTable
    Public dt_Mail_messages As New System.Data.DataTable
    Public dt_log As System.Data.DataTable
    Public vsqlwhere As String = ""
    Public cl_al As New Class_Allgemein
    Public cl_h As New Class_h
    Public f As New start
    Public vini_datei As String
    Public vexcel_use As Boolean
    Public vconvert_macro As Boolean = False

    Public objExcel As Object
    Public objWord As Object

    Public vverzeichnis_programm As String
    Public v_db_server As String
    Public v_db_name As String
    Public v_db_user As String = ""
    Public v_db_pwd As String = ""
    Public v_db_table As String
    Public v_db_typ As Integer
    Public vSQL_timeout As Integer = 60

    Public vcredentials_crypt As Boolean = False
    Public vcredentials_crypt_mode As Integer = 1
    Public vcredentials_crypt_unicode As Boolean = False
    Public vcredentials_crypt_key As String = "<crypt-key>"
    Public vcredentials_crypt_iv As String = "<crypt-iv>"
    Public vcredentials_crypt_field_user As String = "SQL_User"
    Public vcredentials_crypt_field_pwd As String = "SQL_pwd"

    Public vstart_abbruch As Boolean = False
    Public vBackup_Directory As String = "ConvertOffice (Backup)"

    Public vverzeichnis As String = ""
    ''' <summary>
    ''' Holds up to 100001 folder paths, filled by get_subfolders from index 1 upward, with
    ''' vfolders_count as the last used index.
    ''' </summary>
    Public vfolders(100000) As String
    Public vfolders_count As Integer
    Public vMail_server As String = ""
    Public vMail_SMTP_user As String = ""
    Public vMail_SMTP_pwd As String = ""
    Public vMail_from As String = ""
    Public vMail_To As String = ""
    Public vMail_CC As String
    Public vMail_subject As String = ""


    ''' <summary>
    ''' The form and the Office COM automation objects need a single-threaded apartment on the main
    ''' thread.
    ''' </summary>
    <STAThread()> _
    Sub main()
        vversion = "0.01"
        vcaption = "ConvertOffice"
        v_db_typ = 2 ' Access
        vexcel_use = True
        vlog_eventlog = False
        vlog_file = True
        vlog_table = False
        ' The log file sits in the program directory and takes the program's file name with its
        ' extension replaced by .log.
        vlog_file_name = Class_h.programm_verzeichnis & class_h_file.filename_without_extension_get(Class_h.programm_datei()) & ".log"

        Application.EnableVisualStyles()

        ' Each step depends on the fields set by the one before it, so a False result ends the
        ' program without showing the form.
        If start_01() = False Then
            Application.Exit()
            Exit Sub
        End If

        If start_05() = False Then
            Application.Exit()
            Exit Sub
        End If

        If start_08() = False Then
            Application.Exit()
            Exit Sub
        End If


        start_10()

    End Sub

    Function start_01() As Boolean
        vverzeichnis_programm = Class_h.programm_verzeichnis

        ' This entry is written before the ini file is read, so it still uses the vlog_file value
        ' of True set in main.
        Class_h_log.write_log(False, vlog_file, vlog_table, False, "Start_01", "Start", "Version=" & vversion)
        vini_datei = vverzeichnis_programm & Class_h.programm_datei & ".ini"
        If class_h_file.exists(vini_datei) = True Then

            Dim V As String = class_h.ini_einlesen(vini_datei, "Log")
            If V <> "" Then
                ' Only a trimmed value of exactly 0 turns file logging off; an empty key or any
                ' other value leaves it on.
                If Trim(V) = "0" Then vlog_file = False
            End If


            ' Office-Anwendungen
            Dim V_Option_Word As Boolean = False
            Dim V_Option_Excel As Boolean = False

            V = class_h.ini_einlesen(vini_datei, "word")
            If V <> "" Then
                If Trim(V) = "1" Then V_Option_Word = True
            End If

            V = class_h.ini_einlesen(vini_datei, "excel")
            If V <> "" Then
                If Trim(V) = "1" Then V_Option_Excel = True
            End If

            V = class_h.ini_einlesen(vini_datei, "convert_macro")
            If V <> "" Then
                If Trim(V) = "1" Then vconvert_macro = True
            End If

            ' Word is checked first as the default, so it stays selected when neither the word nor
            ' the excel key is 1.
            f.Word.Checked = True
            If V_Option_Word = True And V_Option_Excel = True Then
                f.all.Checked = True
            Else
                If V_Option_Word = True Then f.Word.Checked = True
                If V_Option_Excel = True Then f.Excel.Checked = True
            End If

        End If

        ' This and the keys below are read whether or not the ini file was found to exist.
        Dim V_recursive As String = class_h.ini_einlesen(vini_datei, "recursive")
        If V_recursive <> "" Then
            If Trim(V_recursive) = "1" Then
                f.chb_Subdirs.Checked = True
            End If
        End If

        Dim V_verzeichnis As String = class_h.ini_einlesen(vini_datei, "directory")
        ' A configured directory is adopted only if it exists; otherwise vverzeichnis keeps its
        ' empty default.
        If class_h_directory.exists(V_verzeichnis) = True Then
            vverzeichnis = V_verzeichnis
        End If

        ' An empty SQL_User is replaced by sa at the end of this function.
        v_db_server = class_h.ini_einlesen(vini_datei, "SQL_Server")
        v_db_name = class_h.ini_einlesen(vini_datei, "SQL_DB")
        v_db_user = class_h.ini_einlesen(vini_datei, "SQL_User")
        v_db_pwd = class_h.ini_einlesen(vini_datei, "SQL_pwd")
        vMail_SMTP_user = class_h.ini_einlesen(vini_datei, "Mail_SMTP_user")
        vMail_SMTP_pwd = class_h.ini_einlesen(vini_datei, "Mail_SMTP_pwd")

        Dim value As String = class_h.ini_einlesen(vini_datei, "credentials_crypt")
        If value <> "" Then
            If Trim(value) = "1" Then
                vcredentials_crypt = True
            End If
        End If

        ' ----- Default -----
        If v_db_user = "" Then v_db_user = "sa"
        ' ----- Default end -----


        Return True
    End Function

    Function start_05() As Boolean
        Dim xcolumn As System.Data.DataColumn

        ' Tabellen definieren - real und virtuell
        Try
            ' Mail-Messages
            dt_Mail_messages.TableName = "Messages"

            ' The ID column numbers the rows automatically as they are added, so callers only fill
            ' typ, error and message.
            xcolumn = New System.Data.DataColumn
            With xcolumn
                .ColumnName = "ID"
                .DataType = Type.GetType("System.Int32")
                .AutoIncrement = True
            End With
            dt_Mail_messages.Columns.Add(xcolumn)

            xcolumn = New System.Data.DataColumn
            With xcolumn
                .ColumnName = "typ" ' error, message
                .DataType = Type.GetType("System.String")
            End With
            dt_Mail_messages.Columns.Add(xcolumn)

            xcolumn = New System.Data.DataColumn
            With xcolumn
                .ColumnName = "error"
                .DataType = Type.GetType("System.Boolean")
            End With
            dt_Mail_messages.Columns.Add(xcolumn)

            xcolumn = New System.Data.DataColumn
            With xcolumn
                .ColumnName = "message"
                .DataType = Type.GetType("System.String")
            End With
            dt_Mail_messages.Columns.Add(xcolumn)

        Catch x As Exception

        End Try

        ' Any exception while defining the columns is swallowed, so this step returns True in
        ' every case.
        Return True
    End Function

    Function start_08() As Boolean
        Dim cl_convertoffice As New Class_ConvertOffice

        If vexcel_use = True Then
            ' Excel initialisieren
            Try
                ' Both objects are created only when vexcel_use is True, which main always sets.
                objExcel = CreateObject("Excel.application")
            Catch x As Exception
                Class_h_log.write_log(True, vlog_file, vlog_table, True, "Start_08", "Excel initialisieren", Err.Description)
                xtext_fehler = "MS Excel kann nicht initialisiert werden (" & Err.Description & ")."
                cl_convertoffice.status_show("MS Excel initialisieren", False)
                cl_convertoffice.status_fehler_show(Err.Description, True)
                MsgBox(xtext_fehler, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, vcaption)
                vstart_abbruch = True
                objExcel = Nothing
                ' Exit Function leaves the return value at its default of False, so main ends the
                ' program when Excel cannot be started.
                Exit Function
            End Try

            ' Word initialisieren
            Try
                ' A Word failure is reported but not fatal: the function goes on to return True,
                ' and start_10 reacts to vstart_abbruch instead.
                objWord = CreateObject("Word.application")
            Catch x As Exception
                Class_h_log.write_log(True, vlog_file, vlog_table, True, "Start_08", "Word initialisieren", Err.Description)
                xtext_fehler = "MS Word kann nicht initialisiert werden (" & Err.Description & ")."
                cl_convertoffice.status_show("MS Word initialisieren", False)
                cl_convertoffice.status_fehler_show(Err.Description, True)
                MsgBox(xtext_fehler, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, vcaption)
                vstart_abbruch = True
                objWord = Nothing
            End Try
        End If
        Return True
    End Function

    Sub start_10()
        Dim tooltip1 As New ToolTip()

        tooltip1.SetToolTip(f.Button1, "Konvertieren starten")
        tooltip1.SetToolTip(f.Label_version, "Version")
        tooltip1.SetToolTip(f.Word, "Nur Word-Dateien (.doc)")
        tooltip1.SetToolTip(f.Excel, "Nur Excel-Dateien (.xls)")
        tooltip1.SetToolTip(f.all, "Word- und Excel-Dateien (.doc, .xls)")
        tooltip1.SetToolTip(f.verzeichnis_btn, "Verzeichnis wählen")
        tooltip1.SetToolTip(f.chb_Subdirs, "mit Unterverzeichnissen (rekursiv)")


        f.Label2.Text = "Dateien in das Office 2007 Format (.docx, .xlsx) konvertieren, " & _
                        "Originaldateien werden in das Unterverzeichnis '" & vBackup_Directory & "' gesichert."

        f.Text = vcaption
        f.Label_version.Text = vversion

        ' When Word could not be started, conversion cannot be triggered, and the form's abort
        ' timer is enabled.
        If vstart_abbruch = True Then
            f.Button1.Enabled = False
            f.Timer_abbruch.Enabled = True
        Else
        End If

        Try
            ' This call blocks until the form closes, and any exception escaping the message loop
            ' is swallowed.
            Application.Run(f)
        Catch x As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Walks the tree depth-first and stores each folder before its own subfolders. Example: a
    ''' start folder holding A (which contains A1) and B, with vfolders_count at 0, gives A at index
    ''' 1, A1 at 2 and B at 3. The start folder itself is not stored, and the caller must reset
    ''' vfolders_count before a new run.
    ''' </summary>
    Sub get_subfolders(xfolder As String)
        Try
            Dim ordner As String
            Dim subordner() As String
            subordner = System.IO.Directory.GetDirectories(xfolder)
            If subordner.Length > 0 Then
                For i As Integer = 0 To subordner.Length - 1 'für jeden gefundenen Unterordner rekursiv den Sucheinstieg aufrufen
                    vfolders_count = vfolders_count + 1
                    ordner = subordner(i)
                    vfolders(vfolders_count) = ordner
                    get_subfolders(ordner)
                Next
            End If
        Catch x As Exception
            ' An error, such as a directory that cannot be listed, is shown and ends the loop at
            ' that level only; outer levels continue with their next subfolder.
            MsgBox(Err.Description)
        End Try
    End Sub


End Module
