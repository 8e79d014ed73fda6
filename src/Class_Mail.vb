' Builds an HTML report from the rows of Allgemein.dt_Mail_messages and sends it over SMTP.
' mail_erstellen is the entry point: it calls mail_body for the text, checks the same table for
' rows whose Error column is true, and hands the text and that flag to send_mail. The flag sets
' both the mail priority and a subject suffix, so the subject shows success or failure. Failures
' while building or sending are logged through Class_h_log.write_log rather than thrown.
Imports System
Imports System.Net
Imports System.Net.Mail
Imports System.Windows.Forms
Imports System.Threading.Timer

Public Class Class_Mail
    Public Sub mail_erstellen()
        Dim mail_text As String = mail_body()

        ' Stays False when the filter finds no error row or when filtering throws, for example on
        ' a missing Error column, so the mail then goes out as a normal OK report.
        Dim xerror As Boolean = False
        Try
            Dim dv As New DataView
            With dv
                .Table = Allgemein.dt_Mail_messages
                .RowFilter = "Error=true"
            End With
            ' One error row is enough to mark the whole mail as an error report.
            If dv.Count > 0 Then
                xerror = True
            End If
        Catch ex As Exception
        End Try

        ' The return value of send_mail is not checked, so a failed send is visible only in the
        ' log and in the status that send_mail shows itself.
        send_mail("shop@sender.example", "recipient@inbox.example", Allgemein.vMail_CC, "", Allgemein.vMail_subject, True, mail_text, xerror)

    End Sub

    ''' <summary>
    ''' Returns a complete HTML page with a style block, one line per message row, and a footer with
    ''' version, computer and program folder. With an empty table the Meldungen heading and the
    ''' lines are left out, and the footer is still written.
    ''' </summary>
    Public Function mail_body() As String
        '-----------------------------------------------------
        'Aufgabe: Erstellen des Mail-Textes
        '-----------------------------------------------------
        Dim html As String

        html = "<html><head><title>eShop Logt</title>"
        html += "<style type='text/css'>"
        html += "h1 { font-family:Verdana; font-size:10pt; font-weight:bold; color:navy; } "
        html += "h2 { font-family:Verdana; font-size:10pt; font-weight:bold; color:red; } "
        html += "h3 { font-family:Verdana; font-size:7pt; font-weight:bold; color:navy; } "
        html += "h4 { font-family:Verdana; font-size:7pt; font-weight:bold; color:red; } "
        html += "h5 { font-family:Verdana; font-size:7pt; font-weight:normal; color:navy; } "
        html += "span.OK { font-family:Verdana; font-size:7pt; font-weight:normal; color:navy; } "
        html += "span.error { font-family:Verdana; font-size:7pt; font-weight:normal; color:red; } "
        html += "span.OK_f { font-family:Verdana; font-size:7pt; font-weight:bold; color:navy; } "
        html += "span.error_f { font-family:Verdana; font-size:7pt; font-weight:bold; color:red; } "
        html += "</style></head><body style=""font-family:Verdana; font-size:8pt; font-weight:normal; color:black; &"">"
        Dim xclass As String
        Dim xclass_f As String

        Dim xheader As String = ""
        Dim dvPos As New DataView
        Try
            With dvPos
                .Table = Allgemein.dt_Mail_messages
            End With
            If dvPos.Count > 0 Then
                html += "<h1>Meldungen</h1>"
                ' Rows are written in the table's own order, with no filter or sort, so error and
                ' OK lines stay mixed in the order they were added.
                For i = 0 To dvPos.Count - 1
                    ' The error column picks the CSS class: red text for errors and navy for OK,
                    ' matching the span.error and span.OK rules in the style block.
                    If dvPos(i)("error") = True Then
                        xclass = "<span class =""error"">"
                        xclass_f = "<span class =""error_f"">"
                    Else
                        xclass = "<span class =""OK"">"
                        xclass_f = "<span class =""OK_f"">"
                    End If
                    html += xclass
                    ' The message text is HTML-encoded, so characters such as < or & in a message
                    ' show up as written instead of breaking the markup.
                    html += Class_h.text_to_html(dvPos(i)("message"))
                    html += "</span><br>"
                Next
            End If
        Catch ex As Exception
            ' On a failure the lines added so far stay in html and the footer is still appended,
            ' so a partial report is sent rather than none.
            Class_h_log.write_log(True, Allgemein.vlog_file, Allgemein.vlog_table, True, "Mail", "mail_body()", Err.Description)
        End Try
        html += "</br>"
        html = html & "<h5>Version " & Allgemein.vversion & ", gestartet von " & Class_h_environment.computer() & " - " & Class_h.programm_verzeichnis() & " </h5><br>"
        html += "</body></html>"

        Return html
    End Function

    ''' <summary>
    ''' Returns True only after Send completes. On any exception it logs the error, shows it through
    ''' status_fehler_show of a new Class_ConvertOffice, and falls off the end, which returns False.
    ''' </summary>
    Public Function send_mail(xfrom As String, xto As String, xcc As String, xbcc As String, xsubject As String, xhtml As Boolean, xbody As String, ximportance As Boolean) As Boolean
        '-----------------------------------------------------
        'Aufgabe: Mail-Versand
        '-----------------------------------------------------
        'Parameter: xfrom: Senader
        '           xto; xcc, xbcc: Empfänger, Kopie, BKopie
        '           xsubject: Mail-Betreff
        '           xhtml: HTML-Body ja/nein
        '           xbody: Text
        '           ximportance: Normal/High
        'Return   : True, wenn das Mail versendet wurde
        '-----------------------------------------------------

        Dim objConvertOffice As New Class_ConvertOffice
        Try
            Dim newClient As New SmtpClient
            Dim newMail As New Net.Mail.MailMessage

            Dim xhost As String = "smtp.world4you.com"
            Dim xport As Integer = 587
            Dim xuser As String = ""
            Dim xpass As String = ""
            xuser = Allgemein.vMail_SMTP_user
            xpass = Allgemein.vMail_SMTP_pwd

            'Mailempfänger
            Dim xalt As String = xto
            Dim xpos As Integer = 0
            Dim yalt As String
            ' Recipients are split on semicolons: the first entry, then at most five more in the
            ' loop, so at most six addresses are taken. For "a;b;c", "a" is added and xalt becomes
            ' "b;c". Pass 1 adds "b" and leaves "c". Pass 2 finds no semicolon, adds "c" and
            ' exits.
            If xto <> "" Then
                xpos = InStr(xto, ";")
                If xpos = 0 Then
                    newMail.To.Add(Trim(xto))
                Else
                    xto = Left(xto, xpos - 1)
                    newMail.To.Add(Trim(xto))
                    xalt = Mid(xalt, xpos + 1)
                    For i = 1 To 5
                        xpos = InStr(xalt, ";")
                        If xpos = 0 Then
                            ' With xpos at 0, Mid from position 1 is the whole remainder, which is
                            ' the last entry.
                            xto = Mid(xalt, xpos + 1)
                            If Trim(xto) <> "" Then newMail.To.Add(Trim(xto))
                            Exit For
                        Else
                            xto = Left(xalt, xpos - 1)
                            ' An empty entry such as "a;;b" is skipped, as Add would throw on it.
                            If Trim(xto) <> "" Then newMail.To.Add(Trim(xto))
                            xalt = Mid(xalt, xpos + 1)
                        End If
                    Next
                End If
            End If
            yalt = xcc
            ' CC is split in the same way and has the same limit of six addresses.
            If xcc <> "" Then
                Dim ypos As Integer = InStr(xcc, ";")
                If ypos = 0 Then
                    newMail.CC.Add(Trim(xcc))
                Else
                    xcc = Left(xcc, ypos - 1)
                    newMail.CC.Add(Trim(xcc))
                    yalt = Mid(yalt, ypos + 1)
                    For i = 1 To 5
                        ypos = InStr(yalt, ";")
                        If ypos = 0 Then
                            xcc = Mid(yalt, ypos + 1)
                            If Trim(xcc) <> "" Then newMail.CC.Add(Trim(xcc))
                            Exit For
                        Else
                            xcc = Left(yalt, ypos - 1)
                            If Trim(xcc) <> "" Then newMail.CC.Add(Trim(xcc))
                            yalt = Mid(yalt, ypos + 1)
                        End If
                    Next
                End If
            End If
            'SMTP-Server definieren
            newClient.Host = xhost
            newClient.Port = xport

            'Authentifizierung: Die Usernamen und Passwort sind von der Email Adresse bereits vorhanden!
            If xuser <> "" And xpass <> "" Then 'E-Mail-Adressen authentifizieren
                Dim xNetcred As New NetworkCredential(xuser, xpass)
                newClient.UseDefaultCredentials = False
                newClient.Credentials = xNetcred
            End If
            ' With EnableSsl on port 587, SmtpClient upgrades the connection with STARTTLS before
            ' it sends.
            newClient.EnableSsl = True
            newMail.From = New MailAddress(xfrom)
            ' BCC is passed to Add as it is and is not split on semicolons like To and CC.
            If xbcc <> "" Then
                newMail.Bcc.Add(xbcc)
            End If
            ' ximportance drives two things: High or Low priority, and the subject suffix, so
            ' "Import" becomes "Import: Fehler" or "Import: OK".
            If ximportance = True Then
                newMail.Priority = MailPriority.High
            Else
                newMail.Priority = MailPriority.Low
            End If

            If ximportance = True Then
                xsubject = xsubject & ": Fehler"
            Else
                xsubject = xsubject & ": OK"
            End If
            newMail.Subject = xsubject
            newMail.IsBodyHtml = xhtml
            newMail.Body = xbody

            'Mail-Versand
            newClient.Send(newMail)

            Return True
        Catch ex As Exception
            Dim xxerror As String
            xxerror = "Fehler beim Senden des Mails (" & Err.Description & ")."
            Class_h_log.write_log(True, Allgemein.vlog_file, Allgemein.vlog_table, True, "Mail", "send_mail()", xxerror)
            objConvertOffice.status_fehler_show(xxerror, True)
        End Try
    End Function

End Class
