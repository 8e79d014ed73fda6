Public Class class_h_db
    ''' <summary>
    ''' xtyp 2: SQL Server through OLE DB, server\instance (the server alone without an instance).
    ''' </summary>
    Public Shared Function ConnectionString(ByVal xtyp As Integer, ByVal xserver As String, ByVal xinstance As String, ByVal xdb As String, ByVal xuser As String, ByVal xpwd As String) As String
        ConnectionString = ""
        If xtyp = 2 Then
            If xinstance <> "" Then xserver = xserver & "\" & xinstance
            ConnectionString = "Provider=SQLOLEDB;Data Source=" & xserver & ";"
            If xdb <> "" Then ConnectionString = ConnectionString & "Initial Catalog=" & xdb & ";"
            ConnectionString = ConnectionString & "User ID=" & xuser & ";Password=" & xpwd & ";"
        End If
    End Function
End Class
