<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class start
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(start))
        Me.Status = New System.Windows.Forms.Label()
        Me.status_fehler = New System.Windows.Forms.Label()
        Me.Timer_start = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_ende = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_import_start = New System.Windows.Forms.Timer(Me.components)
        Me.Label_version = New System.Windows.Forms.Label()
        Me.Timer_status_ausblenden = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_abbruch = New System.Windows.Forms.Timer(Me.components)
        Me.Verzeichnis = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Dateien = New System.Windows.Forms.DataGridView()
        Me.lbl_anzahl = New System.Windows.Forms.Label()
        Me.lbl_ini = New System.Windows.Forms.Label()
        Me.lbl_clipboard = New System.Windows.Forms.Label()
        Me.lbl_excel = New System.Windows.Forms.Label()
        Me.btn_excel = New System.Windows.Forms.Button()
        Me.btn_clipboard = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.all = New System.Windows.Forms.RadioButton()
        Me.Excel = New System.Windows.Forms.RadioButton()
        Me.Word = New System.Windows.Forms.RadioButton()
        Me.chb_Subdirs = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.verzeichnis_btn = New System.Windows.Forms.Button()
        Me.btn_ini = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.Dateien, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Status
        '
        Me.Status.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status.Location = New System.Drawing.Point(271, 684)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(818, 34)
        Me.Status.TabIndex = 5
        '
        'status_fehler
        '
        Me.status_fehler.Location = New System.Drawing.Point(274, 728)
        Me.status_fehler.Name = "status_fehler"
        Me.status_fehler.Size = New System.Drawing.Size(738, 58)
        Me.status_fehler.TabIndex = 6
        '
        'Timer_start
        '
        Me.Timer_start.Enabled = True
        Me.Timer_start.Interval = 25
        '
        'Timer_import_start
        '
        Me.Timer_import_start.Interval = 1000
        '
        'Label_version
        '
        Me.Label_version.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_version.ForeColor = System.Drawing.Color.Gray
        Me.Label_version.Location = New System.Drawing.Point(1028, 768)
        Me.Label_version.Name = "Label_version"
        Me.Label_version.Size = New System.Drawing.Size(66, 18)
        Me.Label_version.TabIndex = 7
        Me.Label_version.Text = "Label1"
        Me.Label_version.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Timer_abbruch
        '
        Me.Timer_abbruch.Interval = 6000
        '
        'Verzeichnis
        '
        Me.Verzeichnis.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Verzeichnis.Location = New System.Drawing.Point(20, 97)
        Me.Verzeichnis.Name = "Verzeichnis"
        Me.Verzeichnis.Size = New System.Drawing.Size(1032, 23)
        Me.Verzeichnis.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Gray
        Me.Label1.Location = New System.Drawing.Point(18, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(675, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Verzeichnis wählen"
        '
        'Dateien
        '
        Me.Dateien.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dateien.Location = New System.Drawing.Point(20, 149)
        Me.Dateien.Name = "Dateien"
        Me.Dateien.Size = New System.Drawing.Size(1074, 499)
        Me.Dateien.TabIndex = 18
        '
        'lbl_anzahl
        '
        Me.lbl_anzahl.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_anzahl.Location = New System.Drawing.Point(920, 651)
        Me.lbl_anzahl.Name = "lbl_anzahl"
        Me.lbl_anzahl.Size = New System.Drawing.Size(175, 19)
        Me.lbl_anzahl.TabIndex = 19
        Me.lbl_anzahl.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lbl_ini
        '
        Me.lbl_ini.Location = New System.Drawing.Point(895, 26)
        Me.lbl_ini.Name = "lbl_ini"
        Me.lbl_ini.Size = New System.Drawing.Size(157, 13)
        Me.lbl_ini.TabIndex = 21
        Me.lbl_ini.Text = "INI-Datei aktualisieren"
        Me.lbl_ini.Visible = False
        '
        'lbl_clipboard
        '
        Me.lbl_clipboard.Location = New System.Drawing.Point(895, 57)
        Me.lbl_clipboard.Name = "lbl_clipboard"
        Me.lbl_clipboard.Size = New System.Drawing.Size(157, 13)
        Me.lbl_clipboard.TabIndex = 23
        Me.lbl_clipboard.Text = "Zwischenablage"
        Me.lbl_clipboard.Visible = False
        '
        'lbl_excel
        '
        Me.lbl_excel.Location = New System.Drawing.Point(667, 36)
        Me.lbl_excel.Name = "lbl_excel"
        Me.lbl_excel.Size = New System.Drawing.Size(157, 13)
        Me.lbl_excel.TabIndex = 25
        Me.lbl_excel.Text = "Excel Ausgabe"
        Me.lbl_excel.Visible = False
        '
        'btn_excel
        '
        Me.btn_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_excel.Location = New System.Drawing.Point(830, 28)
        Me.btn_excel.Name = "btn_excel"
        Me.btn_excel.Size = New System.Drawing.Size(36, 28)
        Me.btn_excel.TabIndex = 24
        Me.btn_excel.UseVisualStyleBackColor = True
        Me.btn_excel.Visible = False
        '
        'btn_clipboard
        '
        Me.btn_clipboard.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_clipboard.Location = New System.Drawing.Point(1058, 49)
        Me.btn_clipboard.Name = "btn_clipboard"
        Me.btn_clipboard.Size = New System.Drawing.Size(36, 28)
        Me.btn_clipboard.TabIndex = 22
        Me.btn_clipboard.UseVisualStyleBackColor = True
        Me.btn_clipboard.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.all)
        Me.GroupBox1.Controls.Add(Me.Excel)
        Me.GroupBox1.Controls.Add(Me.Word)
        Me.GroupBox1.Location = New System.Drawing.Point(20, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(618, 55)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        '
        'all
        '
        Me.all.AutoSize = True
        Me.all.Cursor = System.Windows.Forms.Cursors.Hand
        Me.all.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.all.Location = New System.Drawing.Point(496, 20)
        Me.all.Name = "all"
        Me.all.Size = New System.Drawing.Size(53, 20)
        Me.all.TabIndex = 2
        Me.all.TabStop = True
        Me.all.Text = "Alle"
        Me.all.UseVisualStyleBackColor = True
        '
        'Excel
        '
        Me.Excel.AutoSize = True
        Me.Excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Excel.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Excel.Location = New System.Drawing.Point(257, 20)
        Me.Excel.Name = "Excel"
        Me.Excel.Size = New System.Drawing.Size(172, 20)
        Me.Excel.TabIndex = 1
        Me.Excel.TabStop = True
        Me.Excel.Text = "Excel-Dateien (.xls)"
        Me.Excel.UseVisualStyleBackColor = True
        '
        'Word
        '
        Me.Word.AutoSize = True
        Me.Word.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Word.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Word.Location = New System.Drawing.Point(29, 20)
        Me.Word.Name = "Word"
        Me.Word.Size = New System.Drawing.Size(176, 20)
        Me.Word.TabIndex = 0
        Me.Word.TabStop = True
        Me.Word.Text = "Word-Dateien (.doc)"
        Me.Word.UseVisualStyleBackColor = True
        '
        'chb_Subdirs
        '
        Me.chb_Subdirs.AutoSize = True
        Me.chb_Subdirs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.chb_Subdirs.Location = New System.Drawing.Point(20, 126)
        Me.chb_Subdirs.Name = "chb_Subdirs"
        Me.chb_Subdirs.Size = New System.Drawing.Size(163, 17)
        Me.chb_Subdirs.TabIndex = 27
        Me.chb_Subdirs.Text = "mit Unterverzeichnissen"
        Me.chb_Subdirs.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(18, 657)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(935, 13)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Dateien in das Office 2007 Format (.docx, .xlsx) konvertieren"
        '
        'verzeichnis_btn
        '
        Me.verzeichnis_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.verzeichnis_btn.Image = My.Resources.Resources.folder
        Me.verzeichnis_btn.Location = New System.Drawing.Point(1059, 94)
        Me.verzeichnis_btn.Name = "verzeichnis_btn"
        Me.verzeichnis_btn.Size = New System.Drawing.Size(36, 28)
        Me.verzeichnis_btn.TabIndex = 28
        Me.verzeichnis_btn.UseVisualStyleBackColor = True
        '
        'btn_ini
        '
        Me.btn_ini.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_ini.Image = My.Resources.Resources.disk_blue
        Me.btn_ini.Location = New System.Drawing.Point(1058, 18)
        Me.btn_ini.Name = "btn_ini"
        Me.btn_ini.Size = New System.Drawing.Size(36, 28)
        Me.btn_ini.TabIndex = 20
        Me.btn_ini.UseVisualStyleBackColor = True
        Me.btn_ini.Visible = False
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Enabled = False
        Me.Button1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Image = My.Resources.Resources.Bild_32
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(20, 684)
        Me.Button1.Name = "Button1"
        Me.Button1.Padding = New System.Windows.Forms.Padding(25, 0, 25, 0)
        Me.Button1.Size = New System.Drawing.Size(238, 102)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Konvertieren"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = True
        '
        'start
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1107, 797)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.verzeichnis_btn)
        Me.Controls.Add(Me.chb_Subdirs)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lbl_excel)
        Me.Controls.Add(Me.btn_excel)
        Me.Controls.Add(Me.lbl_clipboard)
        Me.Controls.Add(Me.btn_clipboard)
        Me.Controls.Add(Me.lbl_ini)
        Me.Controls.Add(Me.btn_ini)
        Me.Controls.Add(Me.lbl_anzahl)
        Me.Controls.Add(Me.Dateien)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Verzeichnis)
        Me.Controls.Add(Me.Label_version)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.status_fehler)
        Me.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "start"
        Me.Opacity = 0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "start"
        CType(Me.Dateien, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Status As System.Windows.Forms.Label
    Friend WithEvents status_fehler As System.Windows.Forms.Label
    Friend WithEvents Timer_start As System.Windows.Forms.Timer
    Friend WithEvents Timer_ende As System.Windows.Forms.Timer
    Friend WithEvents Timer_import_start As System.Windows.Forms.Timer
    Friend WithEvents Label_version As System.Windows.Forms.Label
    Friend WithEvents Timer_status_ausblenden As System.Windows.Forms.Timer
    Friend WithEvents Timer_abbruch As System.Windows.Forms.Timer
    Friend WithEvents Verzeichnis As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Dateien As System.Windows.Forms.DataGridView
    Friend WithEvents lbl_anzahl As System.Windows.Forms.Label
    Friend WithEvents btn_ini As System.Windows.Forms.Button
    Friend WithEvents lbl_ini As System.Windows.Forms.Label
    Friend WithEvents lbl_clipboard As System.Windows.Forms.Label
    Friend WithEvents btn_clipboard As System.Windows.Forms.Button
    Friend WithEvents lbl_excel As System.Windows.Forms.Label
    Friend WithEvents btn_excel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents all As System.Windows.Forms.RadioButton
    Friend WithEvents Excel As System.Windows.Forms.RadioButton
    Friend WithEvents Word As System.Windows.Forms.RadioButton
    Friend WithEvents chb_Subdirs As System.Windows.Forms.CheckBox
    Friend WithEvents verzeichnis_btn As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
