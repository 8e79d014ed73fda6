' Queries a SQL Server instance over OLE DB for administrative facts: the database list, a
' database's log size and recovery model, the server's version banner, indexes, database and file
' details, tables and their space use. Every query method builds its connection string through
' class_h_db.ConnectionString, opens its own connection, loads the result and closes it again, so
' no connection state is shared between calls. On an exception each one logs through
' Class_h_log.write_log, copies Err.Description into Class_h.error_description and returns a
' sentinel (Nothing, -1 or an empty string) that callers have to check. server_version_text is
' plain string work on a version number and the banner from server_productname, and
' list_tables_with_size joins list_tables with one table_size call per table.
Imports System.Data.OleDb
Imports System.io
Public Class Class_h_db_sql_server

    ''' <summary>
    ''' Runs the system procedure sp_databases in the database named by xdb and returns its rows
    ''' unchanged; on failure the result is Nothing and the reason sits in
    ''' Class_h.error_description.
    ''' </summary>
    Public Shared Function list_db(ByVal xserver As String, ByVal xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim mycmd As New OleDbCommand
        list_db = Nothing
        Dim myconn As New OleDbConnection
        Try
            Dim tab As New DataTable
            myconn.ConnectionString = class_h_db.ConnectionString(2, xserver, xinstance, xdb, xuser, xpwd)
            myconn.Open()
            mycmd.Connection = myconn
            mycmd.CommandType = CommandType.StoredProcedure
            mycmd.CommandText = "sp_databases"
            Dim myreader = mycmd.ExecuteReader
            tab.Load(myreader)
            list_db = tab
            myconn.Close()
        Catch objException As Exception
            Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "SQL_Server", "list_db()", Err.Description)
            Class_h.error_description = Err.Description
            list_db = Nothing
            ' Close on a connection that never opened does not throw, so this cleanup works
            ' whether Open or a later step failed.
            myconn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns the log size for xdb from DBCC SQLPERF(LOGSPACE), which reports one row for every
    ''' database on the instance; -1 means either an error or that no single row matched.
    ''' </summary>
    Public Shared Function log_size(ByVal xserver As String, ByVal xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As Double
        Dim mycmd As New OleDbCommand
        log_size = -1
        Dim myconn As New OleDbConnection
        Try
            Dim tab As New DataTable
            myconn.ConnectionString = class_h_db.ConnectionString(2, xserver, xinstance, xdb, xuser, xpwd)
            myconn.Open()
            mycmd.Connection = myconn
            mycmd.CommandText = "dbcc sqlperf(logspace)"
            Dim myreader = mycmd.ExecuteReader
            tab.Load(myreader)
            tab.TableName = "Table_Log_Size"

            Dim myView As New DataView
            With myView
                .Table = tab
                ' The comparison follows the table's CaseSensitive setting, false by default, so
                ' xdb matches regardless of letter case.
                .RowFilter = "[Database Name] ='" & xdb & "'"
            End With
            ' Only a single match is accepted; zero or several rows leave -1. Column index 1 is
            ' the second column of the DBCC output, the log size in megabytes.
            If myView.Count = 1 Then
                log_size = myView(0)(1)
            End If
            myconn.Close()
        Catch objException As Exception
            Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "SQL_Server", "log_size()", Err.Description)
            Class_h.error_description = Err.Description
            log_size = -1
            myconn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Connects to master rather than to xdb and reads recovery_model_desc (for example SIMPLE or
    ''' FULL) from sys.databases; returns an empty string on error or when no database has that
    ''' name.
    ''' </summary>
    Public Shared Function RecoveryModel(ByVal xserver As String, ByVal xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As String
        Dim mycmd As New OleDbCommand
        RecoveryModel = ""
        Dim myconn As New OleDbConnection
        Try
            Dim tab As New DataTable
            myconn.ConnectionString = class_h_db.ConnectionString(2, xserver, xinstance, "master", xuser, xpwd)
            myconn.Open()
            mycmd.Connection = myconn
            mycmd.CommandText = "SELECT recovery_model_desc FROM sys.databases where name = ?"
            ' OLE DB binds parameters by position to the ? placeholder, so @name is only a label
            ' and the order of AddWithValue calls is what counts.
            mycmd.Parameters.AddWithValue("@name", xdb)
            Dim myreader = mycmd.ExecuteReader
            ' Guards the Rows(0) access: with no matching database the reader is empty and the
            ' empty-string result stays.
            If myreader.HasRows Then
                tab.Load(myreader)
                RecoveryModel = tab.Rows(0)(0)
            End If
            myconn.Close()
        Catch objException As Exception
            Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "SQL_Server", "RecoveryModel()", Err.Description)
            Class_h.error_description = Err.Description
            RecoveryModel = ""
            myconn.Close()
        End Try
    End Function
    Public Shared Function server_version_text(ByVal xversion_sql_server As String, ByVal xproductname As String) As String
        Dim xmssql_variante As String = ""
        Dim xmssql_x86 As String = ""
        Dim xmssql_versiontext As String = ""
        'Ausgeben des Produktnames

        If xproductname <> "" Then
            'Variante ? Enterprise o.ä.
            If InStr(xproductname, "Express") > 0 Then
                xmssql_variante = "Express "
            End If
            If InStr(xproductname, "(Intel X86)") > 0 Then
                xmssql_x86 = "x86 "
            End If
            ' Tested after the x86 marker, so a banner containing both reports x64.
            If InStr(xproductname, "(X64)") > 0 Then
                xmssql_x86 = "x64 "
            End If
            'Versionanmie
            xmssql_versiontext = Trim(Left(xproductname, InStr(xproductname, "-")))
            ' With the line above, keeps the banner up to and including its first hyphen and drops
            ' the word Microsoft: "Microsoft SQL Server X (RTM) - ..." becomes "SQL Server X (RTM)
            ' -". With no hyphen InStr gives 0 and the label stays empty.
            xmssql_versiontext = Trim(Replace(xmssql_versiontext, "Microsoft", ""))
        End If

        Try
            Dim zw As String()
            ' "10.50.4000.0" splits into 10, 50, 4000 and 0. The major part is compared as text,
            ' so a major written as 8 without the leading zero does not match "08" and falls to
            ' Case Else.
            zw = Split(xversion_sql_server, ".")
            Select Case zw(0)
                Case "08"
                    'SQL Server 2000
                    server_version_text = " (SQL Server 2000 / Ver. " & xversion_sql_server & ")"
                Case "09"
                    'SQL Server 2005
                    server_version_text = " (SQL Server 2005 " & xmssql_variante & xmssql_x86
                    'SP1 Unbekannt
                    Try
                        ' Only build 5000 earns the SP4 label; the inner Try absorbs a version
                        ' with fewer than three parts so just the suffix is skipped.
                        Select Case zw(2)
                            Case "5000"
                                server_version_text = server_version_text & "SP4 "
                        End Select
                    Catch

                    End Try
                    server_version_text = server_version_text & "/ Ver. " & xversion_sql_server & ")"
                Case "10"
                    ' Minor version 50 separates R2 from plain 2008; the plain branch adds neither
                    ' architecture nor service pack.
                    If zw(1) = "50" Then
                        'SQL Server 2008 R2
                        server_version_text = " (SQL Server 2008 R2 " & xmssql_variante & xmssql_x86
                        'SP
                        Try
                            ' Worked example: build 4000 fails "< 4000" but passes "< 6000", so
                            ' SP2 is appended; below 2500 no label is added.
                            If CDbl(zw(2)) < 2500 Then
                            ElseIf CDbl(zw(2)) < 4000 Then
                                'SP1 03.03.2011
                                server_version_text = server_version_text & "SP1 "
                            ElseIf CDbl(zw(2)) < 6000 Then
                                'SP2 26.09.2012
                                server_version_text = server_version_text & "SP2 "
                            Else
                                'SP3 21.05.2014
                                server_version_text = server_version_text & "SP3 "
                            End If
                        Catch
                        End Try
                        server_version_text = server_version_text & "/ Ver. " & xversion_sql_server & ")"
                    Else
                        'SQL Server 2008
                        server_version_text = " (SQL Server 2008 " & xmssql_variante & "/ Ver. " & xversion_sql_server & ")"
                    End If
                Case "11"
                    'SQL Server 2012
                    server_version_text = " (SQL Server 2012 " & xmssql_variante & xmssql_x86
                    'SP 
                    Try
                        ' Same scheme for 2012: below 3000 no label, up to 5057 SP1, up to 6019
                        ' SP2, from 6020 SP3.
                        If CDbl(zw(2)) < 3000 Then
                        ElseIf CDbl(zw(2)) < 5058 Then
                            'SP1 09.07.2012
                            server_version_text = server_version_text & "SP1 "
                        ElseIf CDbl(zw(2)) < 6020 Then
                            'SP2 24.09.2014
                            server_version_text = server_version_text & "SP2 "
                        Else
                            'SP3 13.10.2015
                            server_version_text = server_version_text & "SP3 "
                        End If
                    Catch
                    End Try
                    server_version_text = server_version_text & "/ Ver. " & xversion_sql_server & ")"
                Case "12"
                    'SQL Server 2014
                    server_version_text = " (SQL Server 2014 " & xmssql_variante & xmssql_x86
                    ' Here and in the 2016 branch there is no inner Try, so a missing or
                    ' non-numeric build part reaches the outer catch and the result is just "
                    ' (Ver. ...)".
                    If CDbl(zw(2)) < 4100 Then
                    Else
                        'SP1 21.05.2015
                        server_version_text = server_version_text & "SP1 "
                    End If
                    server_version_text = server_version_text & "/ Ver. " & xversion_sql_server & ")"
                Case "13"
                    'SQL Server 2016 
                    server_version_text = " (SQL Server 2016 " & xmssql_variante & xmssql_x86
                    If CDbl(zw(2)) < 4001 Then
                    Else
                        'SP1  16.11.2016
                        server_version_text = server_version_text & "SP1 "
                    End If
                    server_version_text = server_version_text & "/ Ver. " & xversion_sql_server & ")"

                Case Else
                    'Produktname unbekannt
                    server_version_text = xmssql_versiontext & xmssql_variante & xmssql_x86 & " (Ver. " & xversion_sql_server & ")"
            End Select
        Catch objexception As Exception
            ' Any exception in the branches reduces the text to the raw version in parentheses.
            server_version_text = " (Ver. " & xversion_sql_server & ")"
        End Try


    End Function
    Public Shared Function server_productname(ByVal xserver As String, ByVal xinstance As String, ByVal xuser As String, ByVal xpwd As String) As String
        Dim mycmd As New OleDbCommand
        server_productname = ""
        Dim myconn As New OleDbConnection
        Try
            myconn.ConnectionString = class_h_db.ConnectionString(2, xserver, xinstance, "", xuser, xpwd)
            myconn.Open()
            mycmd.CommandText = "Select @@Version"
            mycmd.Connection = myconn
            ' The query is executed once for the DBNull test and again to fetch the returned
            ' value.
            If IsDBNull(mycmd.ExecuteScalar) = True Then
                server_productname = ""
            Else
                server_productname = Trim(mycmd.ExecuteScalar)
            End If
            myconn.Close()
        Catch objException As Exception
            Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "SQL_Server", "server_productname()", Err.Description)
            Class_h.error_description = Err.Description
            server_productname = ""
            myconn.Close()
        End Try

    End Function
    ''' <summary>
    ''' Runs sp_helpindex for xtable inside xdb, giving one row per index of that table.
    ''' </summary>
    Public Shared Function list_index(ByVal xserver As String, ByVal xinstance As String, ByVal xdb As String, ByVal xtable As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim mycmd As New OleDbCommand
        list_index = Nothing
        Dim myconn As New OleDbConnection
        Try
            Dim tab As New DataTable
            myconn.ConnectionString = class_h_db.ConnectionString(2, xserver, xinstance, xdb, xuser, xpwd)
            myconn.Open()
            mycmd.Connection = myconn
            mycmd.CommandType = CommandType.StoredProcedure
            mycmd.Parameters.AddWithValue("@objname", xtable)
            mycmd.CommandText = "sp_helpindex"
            Dim myreader = mycmd.ExecuteReader
            tab.Load(myreader)
            list_index = tab
            myconn.Close()
        Catch objException As Exception
            Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "SQL_Server", "list_index()", Err.Description)
            Class_h.error_description = Err.Description
            list_index = Nothing
            myconn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Runs sp_helpdb for xdb and loads only its first result set, the one-row summary of that
    ''' database.
    ''' </summary>
    Public Shared Function list_db_info(ByVal xserver As String, ByVal xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim mycmd As New OleDbCommand
        list_db_info = Nothing
        Dim myconn As New OleDbConnection
        Try
            Dim tab As New DataTable
            myconn.ConnectionString = class_h_db.ConnectionString(2, xserver, xinstance, "", xuser, xpwd)
            myconn.Open()
            mycmd.Connection = myconn
            mycmd.CommandType = CommandType.StoredProcedure
            mycmd.Parameters.AddWithValue("@objname", xdb)
            mycmd.CommandText = "sp_helpdb"
            Dim myreader = mycmd.ExecuteReader
            tab.Load(myreader)
            list_db_info = tab
            myconn.Close()
        Catch objException As Exception
            Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "SQL_Server", "list_db_info()", Err.Description)
            Class_h.error_description = Err.Description
            list_db_info = Nothing
            myconn.Close()
        End Try
    End Function
    Public Shared Function list_db_info_files(ByVal xserver As String, ByVal xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim mycmd As New OleDbCommand
        list_db_info_files = Nothing
        Dim myconn As New OleDbConnection
        Try
            Dim tab As New DataTable
            myconn.ConnectionString = class_h_db.ConnectionString(2, xserver, xinstance, "", xuser, xpwd)
            myconn.Open()
            mycmd.Connection = myconn
            mycmd.CommandType = CommandType.StoredProcedure
            mycmd.Parameters.AddWithValue("@objname", xdb)
            mycmd.CommandText = "sp_helpdb"
            Dim myreader = mycmd.ExecuteReader
            ' sp_helpdb with a database name returns the summary first and the file list second;
            ' NextResult skips the summary so the table holds one row per data or log file.
            myreader.NextResult()
            tab.Load(myreader)
            list_db_info_files = tab
            myconn.Close()
        Catch objException As Exception
            Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "SQL_Server", "list_db_info_files()", Err.Description)
            Class_h.error_description = Err.Description
            list_db_info_files = Nothing
            myconn.Close()
        End Try
    End Function
    ''' <summary>
    ''' sp_tables without arguments returns tables, views and system tables with the TABLE_OWNER,
    ''' TABLE_NAME and TABLE_TYPE columns list_tables_with_size relies on.
    ''' </summary>
    Public Shared Function list_tables(ByVal xserver As String, ByVal xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim mycmd As New OleDbCommand
        list_tables = Nothing
        Dim myconn As New OleDbConnection
        Try
            Dim tab As New DataTable
            myconn.ConnectionString = class_h_db.ConnectionString(2, xserver, xinstance, xdb, xuser, xpwd)
            myconn.Open()
            mycmd.Connection = myconn
            mycmd.CommandType = CommandType.StoredProcedure
            mycmd.CommandText = "sp_tables"
            Dim myreader = mycmd.ExecuteReader
            tab.Load(myreader)
            list_tables = tab
            myconn.Close()
        Catch objException As Exception
            Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "SQL_Server", "list_tables()", Err.Description)
            Class_h.error_description = Err.Description
            list_tables = Nothing
            myconn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Runs sp_spaceused for one object in xdb; the single result row holds the sizes as text
    ''' ending in KB.
    ''' </summary>
    Public Shared Function table_size(ByVal xserver As String, ByVal xinstance As String, ByVal xdb As String, ByVal xtable As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        Dim mycmd As New OleDbCommand
        table_size = Nothing
        Dim myconn As New OleDbConnection
        Try
            Dim tab As New DataTable
            myconn.ConnectionString = class_h_db.ConnectionString(2, xserver, xinstance, xdb, xuser, xpwd)
            myconn.Open()
            mycmd.Connection = myconn
            mycmd.CommandType = CommandType.StoredProcedure
            mycmd.Parameters.AddWithValue("@objname", xtable)
            mycmd.CommandText = "sp_spaceused"
            Dim myreader = mycmd.ExecuteReader
            tab.Load(myreader)
            table_size = tab
            myconn.Close()
        Catch objException As Exception
            Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "SQL_Server", "table_size()", Err.Description)
            Class_h.error_description = Err.Description
            table_size = Nothing
            myconn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Adds Server, Datenbank, Data and Index_size columns to the sp_tables result and fills them
    ''' for each table not owned by sys through a separate table_size call, which opens its own
    ''' connection per table. Views and system tables keep DBNull in the new columns. If list_tables
    ''' or a table_size call returns Nothing, the resulting exception lands in this catch and the
    ''' whole result is Nothing.
    ''' </summary>
    Public Shared Function list_tables_with_size(ByVal xserver As String, ByVal xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As DataTable
        list_tables_with_size = Nothing
        Try
            Dim tab As DataTable
            Dim tab_size As DataTable
            tab = list_tables(xserver, xinstance, xdb, xuser, xpwd)
            'Tabelle um Feelder erweitern
            Dim xcolumn As New DataColumn
            With xcolumn
                .ColumnName = "Server"
                .DataType = Type.GetType("System.String")
            End With
            tab.Columns.Add(xcolumn)
            xcolumn = New DataColumn
            With xcolumn
                .ColumnName = "Datenbank"
                .DataType = Type.GetType("System.String")
            End With
            tab.Columns.Add(xcolumn)
            xcolumn = New DataColumn
            With xcolumn
                .ColumnName = "Data"
                .DataType = Type.GetType("System.Double")
            End With
            tab.Columns.Add(xcolumn)
            xcolumn = New DataColumn
            With xcolumn
                .ColumnName = "Index_size"
                .DataType = Type.GetType("System.Double")
            End With
            tab.Columns.Add(xcolumn)

            For ir As Integer = 0 To tab.Rows.Count - 1
                If tab.Rows(ir)("TABLE_TYPE") = "TABLE" Then
                    If tab.Rows(ir)("TABLE_OWNER") <> "sys" Then

                        ' Owner and name are bracketed, e.g. [dbo].[Orders], so names with spaces
                        ' or dots reach sp_spaceused as one object.
                        tab_size = table_size(xserver, xinstance, xdb, "[" & tab.Rows(ir)("TABLE_OWNER") & "].[" & tab.Rows(ir)("TABLE_NAME") & "]", xuser, xpwd)
                        ' DataTable column lookup ignores case for a unique name, so "server"
                        ' addresses the Server column added above.
                        tab.Rows(ir)("server") = xserver
                        tab.Rows(ir)("Datenbank") = xdb
                        ' sp_spaceused returns text such as "1024 KB"; removing KB and trimming
                        ' lets CDbl give 1024, so both size columns hold kilobytes.
                        tab.Rows(ir)("Data") = CDbl(Trim(Replace(tab_size.Rows(0)("Data"), "KB", "")))
                        tab.Rows(ir)("Index_size") = CDbl(Trim(Replace(tab_size.Rows(0)("Index_size"), "KB", "")))

                    End If
                End If
            Next
            list_tables_with_size = tab
        Catch objException As Exception
            Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "SQL_Server", "list_tables_with_size()", Err.Description)
            Class_h.error_description = Err.Description
            list_tables_with_size = Nothing
        End Try
    End Function
End Class
