Imports System.Threading

''' <summary>
''' Module Allgemein holds one form and the shared tables for the whole process, and WinForms wants
''' one UI thread: every test body runs on this one STA thread, one after the other.
''' </summary>
Module Helfer
    Private ReadOnly arbeit As New Concurrent.BlockingCollection(Of Action)
    Private ui_thread As Thread

    Sub Auf_UI(ByVal body As Action)
        If ui_thread Is Nothing Then
            ui_thread = New Thread(Sub()
                                       For Each a As Action In arbeit.GetConsumingEnumerable()
                                           a()
                                       Next
                                   End Sub)
            ui_thread.SetApartmentState(ApartmentState.STA)
            ui_thread.IsBackground = True
            ui_thread.Start()
        End If
        Dim fehler As Exception = Nothing
        Dim fertig As New ManualResetEventSlim()
        arbeit.Add(Sub()
                       Try
                           body()
                       Catch ex As Exception
                           fehler = ex
                       End Try
                       fertig.Set()
                   End Sub)
        fertig.Wait()
        If fehler IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(fehler).Throw()
    End Sub

    ''' <summary>
    ''' Answers the next message box with its button for antwort (Mono's buttons carry the English
    ''' name of the answer); its caption is added to the list.
    ''' </summary>
    Function Antworten(ByVal antwort As DialogResult) As List(Of String)
        Dim titel As New List(Of String)
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms
                                       For Each knopf As Button In box.Controls.OfType(Of Button)()
                                           If box IsNot f AndAlso knopf.Text = antwort.ToString() Then
                                               timer.Stop()
                                               titel.Add(box.Text)
                                               knopf.PerformClick()
                                               Exit Sub
                                           End If
                                       Next
                                   Next
                               End Sub
        timer.Start()
        Return titel
    End Function

    ''' <summary>
    ''' A fresh start form, shown, with Word and Excel started as at the program's start, the
    ''' settings file removed and a new empty folder to work in.
    ''' </summary>
    Function Neuer_Start() As String
        f = New start
        f.Show()
        vexcel_use = True
        start_08()
        vconvert_macro = False
        vini_datei = Class_h.programm_verzeichnis & Class_h.programm_datei & ".ini"
        IO.File.Delete(vini_datei)
        Dim ordner As String = IO.Path.Combine(IO.Path.GetTempPath(), "ConvertOffice_Test_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(ordner)
        Return ordner
    End Function

    ''' <summary>
    ''' An OLE compound document header, with a VBA project's stream name when makro is set.
    ''' </summary>
    Sub Ole_Datei(ByVal pfad As String, Optional ByVal makro As Boolean = False)
        Dim inhalt As New List(Of Byte) From {&HD0, &HCF, &H11, &HE0, &HA1, &HB1, &H1A, &HE1}
        inhalt.AddRange(New Byte(503) {})
        If makro Then inhalt.AddRange(Text.Encoding.Unicode.GetBytes("_VBA_PROJECT"))
        IO.File.WriteAllBytes(pfad, inhalt.ToArray())
    End Sub

    ''' <summary>
    ''' Types the folder into the folder field and leaves it, as a user does.
    ''' </summary>
    Sub Ordner_eingeben(ByVal ordner As String)
        f.Verzeichnis.Focus()
        f.Verzeichnis.Text = ordner
        f.Dateien.Focus()
        Application.DoEvents()
    End Sub

    Function Spalte(ByVal name As String) As List(Of String)
        Return dt_dateien.Rows.Cast(Of DataRow)().Select(Function(r) Convert.ToString(r(name))).ToList()
    End Function
End Module
