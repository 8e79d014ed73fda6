Imports System.Data.SqlClient
''' <summary>
''' Printer access goes through WMI on the local machine (".").
''' </summary>
Public Class Class_h_print

    ''' <summary>
    ''' Returns an empty string when no printer is marked default; if several are returned, the last
    ''' one wins. WMI errors reach the caller.
    ''' </summary>
    Public Shared Function printer_get_default() As String
        Dim xdefaultprinter As String = ""
        Dim xcomputer As String = "."

        Dim objWMIService As Object = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & xcomputer & "\root\cimv2")
        Dim objPrinters = objWMIService.ExecQuery("Select * from Win32_Printer where default = true")
        For Each objPrinter In objPrinters
            xdefaultprinter = objPrinter.name
        Next
        Return xdefaultprinter
    End Function

    Public Shared Sub printer_set_default(xdruckername As String)
        Try
            Dim xcomputer As String = "."
            Dim objWMIService As Object = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & xcomputer & "\root\cimv2")
            ' Backslashes and single quotes are escaped for the WQL string literal, since network
            ' printer names contain backslashes.
            Dim objPrinters = objWMIService.ExecQuery("Select * from Win32_Printer where name = '" & Replace(Replace(xdruckername, "\", "\\"), "'", "\'") & "'")
            For Each objPrinter In objPrinters
                objPrinter.SetDefaultPrinter()
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing both when no printers exist and when WMI fails, so callers must check for
    ''' Nothing.
    ''' </summary>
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
            If objPrinters.count > 0 Then
                For Each objPrinter In objPrinters
                    Dim row As DataRow = xtable.NewRow()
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
    ''' S is the single-line text size and B the available width. Width 250, B 100 and height 12
    ''' give 30, scaled and not rounded up to whole lines.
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
    ''' Only these six umlaut codes are replaced; all other codes stay as they are.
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
