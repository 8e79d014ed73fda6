''' <summary>
''' A form that takes a username and password, runs each through Class_h.AES_Encrypt with the shared
''' vcredentials_crypt_key, IV, unicode and mode settings, and checks the result. Both buttons
''' validate and encrypt in the same order, username then password, and stop at the first empty
''' input or empty encryption result. Button1 copies the result to the clipboard as key=value text.
''' INIwrite_btn writes the same three entries to vini_datei, then updates v_db_user and v_db_pwd
''' and closes the form.
''' </summary>
Public Class Credentials_crypt
    Private Sub Abbrechen_Click(sender As Object, e As EventArgs)
        Me.Close()           ' Formular beenden
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Try

            Dim tmp_string As String = ""
            ' The clipboard text has three CRLF-separated lines: "credentials_crypt=1", then the
            ' user field name with its encrypted value, then the password field name with its
            ' value, and no line break after the last one.
            tmp_string = tmp_string & "credentials_crypt=1" & Chr(13) & Chr(10)

            Dim t_title As String = "Zugansgdaten verschlüsseln"
            Dim t_enc As String

            If Len(Username.Text) = 0 Then
                MsgBox("Es wurde kein Username eingegeben.")
                Exit Sub
            End If

            ' An empty string returned by AES_Encrypt is treated as an encryption failure and
            ' stops the click before anything is copied.
            t_enc = Class_h.AES_Encrypt(Username.Text, vcredentials_crypt_key, vcredentials_crypt_iv, vcredentials_crypt_unicode, vcredentials_crypt_mode)

            If t_enc = "" Then
                MsgBox("Fehler beim Verschlüsseln (Username)", MsgBoxStyle.Critical, t_title)
                Exit Sub
            End If

            tmp_string = tmp_string & vcredentials_crypt_field_user & "=" & t_enc & Chr(13) & Chr(10)

            ' ########################################################


            If Len(pwd.Text) = 0 Then
                MsgBox("Es wurde kein Password eingegeben.", MsgBoxStyle.Critical, t_title)
                Exit Sub
            End If

            t_enc = Class_h.AES_Encrypt(pwd.Text, vcredentials_crypt_key, vcredentials_crypt_iv, vcredentials_crypt_unicode, vcredentials_crypt_mode)

            If t_enc = "" Then
                MsgBox("Fehler beim Verschlüsseln (Password)", MsgBoxStyle.Critical, t_title)
                Exit Sub
            End If

            tmp_string = tmp_string & vcredentials_crypt_field_pwd & "=" & t_enc

            ' This is reached only after both values encrypted, so the clipboard is replaced only
            ' by complete text.
            Clipboard.Clear()
            Clipboard.SetText(tmp_string)

            MsgBox("Die Zugansgdaten (verschlüsselt) wurden in die Zwischenablage kopiert.", MsgBoxStyle.Information, "Zugansgdaten verschlüsseln")

        Catch ex As Exception
            ' Err.Description holds the message of the exception just caught.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Zugansgdaten verschlüsseln")

        End Try


    End Sub

    Private Sub INIwrite_btn_Click(sender As Object, e As EventArgs) Handles INIwrite_btn.Click

        Try

            Dim t_title As String = "Zugansgdaten verschlüsseln"
            Dim t_enc_user As String
            Dim t_enc_pwd As String

            If Len(Username.Text) = 0 Then
                MsgBox("Es wurde kein Username eingegeben.")
                Exit Sub
            End If

            t_enc_user = Class_h.AES_Encrypt(Username.Text, vcredentials_crypt_key, vcredentials_crypt_iv, vcredentials_crypt_unicode, vcredentials_crypt_mode)

            If t_enc_user = "" Then
                MsgBox("Fehler beim Verschlüsseln (Username)", MsgBoxStyle.Critical, t_title)
                Exit Sub
            End If

            ' ########################################################


            If Len(pwd.Text) = 0 Then
                MsgBox("Es wurde kein Password eingegeben.", MsgBoxStyle.Critical, t_title)
                Exit Sub
            End If

            t_enc_pwd = Class_h.AES_Encrypt(pwd.Text, vcredentials_crypt_key, vcredentials_crypt_iv, vcredentials_crypt_unicode, vcredentials_crypt_mode)

            If t_enc_pwd = "" Then
                MsgBox("Fehler beim Verschlüsseln (Password)", MsgBoxStyle.Critical, t_title)
                Exit Sub
            End If

            ' ########################################################

            If Class_h.ini_schreiben(vini_datei, "credentials_crypt", "1") = False OrElse
               Class_h.ini_schreiben(vini_datei, vcredentials_crypt_field_user, t_enc_user) = False OrElse
               Class_h.ini_schreiben(vini_datei, vcredentials_crypt_field_pwd, t_enc_pwd) = False Then
                ' OrElse stops at the first failed write, so earlier keys may already be in the
                ' INI file while later ones are not; the message comes from
                ' Class_h.error_description.
                MsgBox(Class_h.error_description, MsgBoxStyle.Critical, t_title)
                Exit Sub
            End If

            ' The plain-text values are stored only after all three INI writes succeed.
            v_db_user = Username.Text
            v_db_pwd = pwd.Text

            MsgBox("Die INI-Datei wurde aktulalisiert.", MsgBoxStyle.Information, "Zugansgdaten verschlüsseln")

            Me.Close()

        Catch ex As Exception

        End Try


    End Sub

End Class
