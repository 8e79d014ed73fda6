' Shared helper routines used across the program: locating the program folder, reading and writing
' a key=value settings file, HTML-encoding text, counting substrings, AES encryption to Base64,
' querying and changing printers over WMI, and writing log lines to a file and the event log.
' Several routines catch their exceptions and report failure through a return value such as "",
' False or Nothing. ini_schreiben and printer_set_default also leave the exception message in
' Class_h.error_description, for callers to read after a False result. The printer routines use
' late-bound WMI objects, so their member calls are resolved only at run time.
Imports System.Data.SqlClient
Public Class Class_h
    ''' <summary>
    ''' Holds the message of the last failure from ini_schreiben or printer_set_default. It is set
    ''' only on failure and never cleared on success, so it is meaningful only right after a False
    ''' result.
    ''' </summary>
    Public Shared error_description As String = ""

    ''' <summary>
    ''' The folder of ConvertOffice.exe, ending in a path separator.
    ''' </summary>
    Public Shared Function programm_verzeichnis() As String
        programm_verzeichnis = System.IO.Path.GetDirectoryName(GetType(Class_h).Assembly.Location) & System.IO.Path.DirectorySeparatorChar
    End Function
    ''' <summary>
    ''' File name of the assembly that contains Class_h, without its folder.
    ''' </summary>
    Public Shared Function programm_datei() As String
        programm_datei = System.IO.Path.GetFileName(GetType(Class_h).Assembly.Location)
    End Function

    ''' <summary>
    ''' The settings file holds key=value lines; keys are compared without case. A missing file or
    ''' key gives "".
    ''' </summary>
    Public Shared Function ini_einlesen(ByVal xdatei As String, ByVal xkey As String) As String
        ini_einlesen = ""
        Try
            If System.IO.File.Exists(xdatei) Then
                For Each xzeile As String In System.IO.File.ReadAllLines(xdatei)
                    ' The first matching line wins, and the value is everything after the first
                    ' "=", untrimmed. For key "port", the line "Port = 587" matches and gives "
                    ' 587", leading space included.
                    If ini_key_ist(xzeile, xkey) Then Return Mid(xzeile, InStr(xzeile, "=") + 1)
                Next
            End If
        Catch objexception As Exception
            ini_einlesen = ""
        End Try
    End Function

    ''' <summary>
    ''' Replaces the key's line or adds one; the file is created when it does not exist.
    ''' </summary>
    Public Shared Function ini_schreiben(ByVal xdatei As String, ByVal xkey As String, ByVal xwert As String) As Boolean
        ini_schreiben = False
        Try
            Dim xzeilen As New List(Of String)
            If System.IO.File.Exists(xdatei) Then xzeilen.AddRange(System.IO.File.ReadAllLines(xdatei))
            ' Only the first line with the key is replaced. Later duplicates stay in the file, and
            ' ini_einlesen keeps reading the first one.
            Dim xindex As Integer = xzeilen.FindIndex(Function(z) ini_key_ist(z, xkey))
            If xindex >= 0 Then
                ' The line is written as key=value without spaces, using the casing of xkey.
                xzeilen(xindex) = xkey & "=" & xwert
            Else
                xzeilen.Add(xkey & "=" & xwert)
            End If
            ' All lines are written back in one call, so a failure while reading leaves the file
            ' as it was.
            System.IO.File.WriteAllLines(xdatei, xzeilen)
            ini_schreiben = True
        Catch objexception As Exception
            error_description = objexception.Message
            ini_schreiben = False
        End Try
    End Function
    Private Shared Function ini_key_ist(ByVal xzeile As String, ByVal xkey As String) As Boolean
        Dim xpos As Integer = InStr(xzeile, "=")
        ' A line without "=" never matches, and AndAlso skips Left for it, since Left would reject
        ' a length of -1. Only the key part of the line is trimmed, so an xkey with surrounding
        ' spaces never matches.
        ini_key_ist = xpos > 0 AndAlso LCase(Trim(Left(xzeile, xpos - 1))) = LCase(xkey)
    End Function

    Public Shared Function text_to_html(ByVal xtext As String) As String
        text_to_html = System.Net.WebUtility.HtmlEncode(xtext)
    End Function

    Public Shared Function instr_count(ByVal xtext As String, ByVal xteil As String) As Integer
        instr_count = 0
        ' An empty xteil returns 0 at once. InStr would otherwise return the start position every
        ' time, and the loop would never advance.
        If Len(xteil) = 0 Then Exit Function
        Dim xpos As Integer = InStr(xtext, xteil)
        Do While xpos > 0
            instr_count += 1
            ' The next search starts after the match, so matches do not overlap: "aaaa" with "aa"
            ' is found at positions 1 and 3, which counts 2.
            xpos = InStr(xpos + Len(xteil), xtext, xteil)
        Loop
    End Function

    ''' <summary>
    ''' Key and IV are taken as UTF-8 bytes, cut or filled with zeros to 32 and 16 bytes. xmode is
    ''' a CipherMode value (1 = CBC). The result is Base64; any failure gives "".
    ''' </summary>
    Public Shared Function AES_Encrypt(ByVal xtext As String, ByVal xkey As String, ByVal xiv As String, ByVal xunicode As Boolean, ByVal xmode As Integer) As String
        AES_Encrypt = ""
        Try
            Dim key As Byte() = System.Text.Encoding.UTF8.GetBytes(xkey)
            Dim iv As Byte() = System.Text.Encoding.UTF8.GetBytes(xiv)
            ' A key length of 32 bytes selects AES-256. The lengths count bytes, so a key with
            ' multi-byte UTF-8 characters reaches 32 with fewer characters.
            ReDim Preserve key(31)
            ReDim Preserve iv(15)
            Dim daten As Byte() = System.Text.Encoding.UTF8.GetBytes(xtext)
            ' xunicode switches the plaintext to UTF-16 bytes, so the same text gives a different
            ' result depending on this flag. Decryption has to use the same choice.
            If xunicode Then daten = System.Text.Encoding.Unicode.GetBytes(xtext)
            Using aes As System.Security.Cryptography.Aes = System.Security.Cryptography.Aes.Create()
                ' The Integer is converted to the CipherMode enum on assignment. Padding stays at
                ' the Aes default, PKCS7.
                aes.Mode = xmode
                Using enc As System.Security.Cryptography.ICryptoTransform = aes.CreateEncryptor(key, iv)
                    AES_Encrypt = Convert.ToBase64String(enc.TransformFinalBlock(daten, 0, daten.Length))
                End Using
            End Using
        Catch objexception As Exception
            AES_Encrypt = ""
        End Try
    End Function
End Class
Public Class Class_h_print

    Public Shared Function printer_get_default() As String
        Dim xdefaultprinter As String = ""
        Dim xcomputer As String = "."

        ' Queries WMI on the local machine ("."). There is no Try here, so a WMI failure reaches
        ' the caller.
        Dim objWMIService As Object = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & xcomputer & "\root\cimv2")
        Dim objPrinters = objWMIService.ExecQuery("Select * from Win32_Printer where default = true")
        ' If several printers report as default, the last one wins. With none, the result is "".
        For Each objPrinter In objPrinters
            xdefaultprinter = objPrinter.name
        Next
        Return xdefaultprinter
    End Function

    ''' <summary>
    ''' Returns False, with the error in Class_h.error_description, when WMI fails.
    ''' </summary>
    Public Shared Function printer_set_default(xdruckername As String) As Boolean
        printer_set_default = False
        Try
            Dim xcomputer As String = "."
            Dim objWMIService As Object = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & xcomputer & "\root\cimv2")
            ' Backslashes and single quotes are escaped for the WQL string literal, so a printer
            ' named \\srv\Laser 1 is searched as \\\\srv\\Laser 1.
            Dim objPrinters = objWMIService.ExecQuery("Select * from Win32_Printer where name = '" & Replace(Replace(xdruckername, "\", "\\"), "'", "\'") & "'")
            For Each objPrinter In objPrinters
                objPrinter.SetDefaultPrinter()
            Next
            ' True is returned even when no printer matched the name, since the loop then runs
            ' zero times.
            printer_set_default = True
        Catch ex As Exception
            Class_h.error_description = ex.Message
        End Try
    End Function

    Public Shared Function printer_list() As DataTable
        Dim dt As DataTable = Nothing
        Dim xtable As New DataTable
        xtable.TableName = "Drucker"
        Dim column As New DataColumn()
        With column
            .ColumnName = "Drucker"
            .DataType = Type.GetType("System.String")
            .AllowDBNull = True
            .MaxLength = 250
        End With
        xtable.Columns.Add(column)

        Try
            Dim xcomputer As String = "."
            Dim objWMIService As Object = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & xcomputer & "\root\cimv2")
            Dim objPrinters = objWMIService.ExecQuery("Select * from Win32_Printer")
            ' Returns Nothing, not an empty table, when WMI reports no printers or fails. Callers
            ' must therefore test for Nothing.
            If objPrinters.count > 0 Then
                For Each objPrinter In objPrinters
                    Dim row As DataRow = xtable.NewRow()
                    ' DataRow lookup by column name ignores case, so "drucker" reaches the Drucker
                    ' column.
                    row("drucker") = objPrinter.name
                    xtable.Rows.Add(row)
                Next
                dt = xtable
            End If
        Catch ex As Exception
            dt = Nothing
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' S is a measured text size and B the available width. Text wider than B is treated as
    ''' wrapping into S.Width / B lines, without rounding: width 300, height 12 and B 100 give 36,
    ''' and width 250 gives 30.
    ''' </summary>
    Public Shared Function textbox_height(S As SizeF, B As Double) As Double
        If S.Width > B Then
            textbox_height = S.Width / B * S.Height
        Else
            textbox_height = S.Height
        End If
    End Function

End Class
Public Class Class_h_rtf

    ''' <summary>
    ''' Replaces only six markers, each the character ´ followed by a two-digit hex code, with
    ''' German umlauts. Replace is case-sensitive here, so "´E4" is left as it is, and all other
    ''' text passes through unchanged.
    ''' </summary>
    Public Shared Function rtf_to_text(xtext As String) As String
        xtext = Replace(xtext, "´e4", "ä")
        xtext = Replace(xtext, "´f6", "ö")
        xtext = Replace(xtext, "´fc", "ü")

        xtext = Replace(xtext, "´d6", "Ö")
        xtext = Replace(xtext, "´c4", "Ä")
        xtext = Replace(xtext, "´dc", "Ü")

        rtf_to_text = xtext
    End Function

End Class
Public Class Class_h_file
    Public Shared Function exists(ByVal xdatei As String) As Boolean
        exists = System.IO.File.Exists(xdatei)
    End Function
    Public Shared Function filename_get(ByVal xdatei As String) As String
        filename_get = System.IO.Path.GetFileName(xdatei)
    End Function
    Public Shared Function filename_without_extension_get(ByVal xdatei As String) As String
        filename_without_extension_get = System.IO.Path.GetFileNameWithoutExtension(xdatei)
    End Function
    ''' <summary>
    ''' The extension with its dot, e.g. ".doc".
    ''' </summary>
    Public Shared Function extension_get(ByVal xdatei As String) As String
        extension_get = System.IO.Path.GetExtension(xdatei)
    End Function
    ''' <summary>
    ''' Unlike programm_verzeichnis, GetDirectoryName returns the folder without a trailing
    ''' separator.
    ''' </summary>
    Public Shared Function directory_get(ByVal xdatei As String) As String
        directory_get = System.IO.Path.GetDirectoryName(xdatei)
    End Function
End Class
Public Class Class_h_log
    ''' <summary>
    ''' xfile appends one dated line to Allgemein.vlog_file_name, xeventlog writes the entry to the
    ''' event log. A failure to log is swallowed.
    ''' </summary>
    Public Shared Sub write_log(ByVal xeventlog As Boolean, ByVal xfile As Boolean, ByVal xtable As Boolean, ByVal xerror As Boolean, ByVal xsource As String, ByVal xstep As String, ByVal xtext As String)
        ' xfehler is the status word in both outputs: "Fehler" for errors and "OK" otherwise.
        Dim xfehler As String = IIf(xerror, "Fehler", "OK")
        If xfile Then
            Try
                ' Each call writes one tab-separated line with timestamp, status, source, step and
                ' text. AppendAllText creates the file when it is missing.
                System.IO.File.AppendAllText(Allgemein.vlog_file_name, Format(Now, "yyyy-MM-dd HH:mm:ss") & vbTab & xfehler & vbTab & xsource & vbTab & xstep & vbTab & xtext & vbCrLf)
            Catch objexception As Exception
            End Try
        End If
        If xeventlog Then
            Try
                ' Allgemein.vcaption is used as the event source name. Errors are logged with the
                ' Error type and everything else as Information.
                EventLog.WriteEntry(Allgemein.vcaption, xsource & " - " & xstep & ": " & xtext, IIf(xerror, EventLogEntryType.Error, EventLogEntryType.Information))
            Catch objexception As Exception
            End Try
        End If
    End Sub
End Class
