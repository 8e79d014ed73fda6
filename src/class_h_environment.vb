' Reads facts about the machine and session: computer and user names, domain, administrator
' membership, operating system version, folder paths and a count of running processes by name.
' Most lookups catch exceptions and return an empty string or False; the folder helpers do not,
' and those reading environment variables return Nothing when the variable is unset.
Imports System.IO
Public Class Class_h_environment

    Public Shared Function computer()
        Try
            Return My.Computer.Name
        Catch objException As Exception
            Return ""
        End Try
    End Function
    Public Shared Function User()
        Try
            Return Environment.UserName
        Catch objException As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' The app domain's principal policy is switched to WindowsPrincipal before
    ''' Thread.CurrentPrincipal is read, so the role check runs against the current Windows account;
    ''' any failure yields False.
    ''' </summary>
    Public Shared Function isAdmin() As Boolean
        Try
            System.AppDomain.CurrentDomain.SetPrincipalPolicy(System.Security.Principal.PrincipalPolicy.WindowsPrincipal)
            Dim myWIP As System.Security.Principal.WindowsPrincipal
            myWIP = Threading.Thread.CurrentPrincipal
            isAdmin = myWIP.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
        Catch objexception As Exception
            isAdmin = False
        End Try
    End Function
    Public Shared Function OSVersion()
        Try
            Return Environment.OSVersion
        Catch objException As Exception
            Return ""
        End Try
    End Function
    Public Shared Function specialfolder_temp() As String
        specialfolder_temp = Path.GetTempPath()

    End Function
    Public Shared Function specialfolder_system32() As String
        specialfolder_system32 = Environment.GetFolderPath(Environment.SpecialFolder.System)

    End Function

    Public Shared Function specialfolder_userprofile() As String
        specialfolder_userprofile = Environment.GetEnvironmentVariable("userprofile")
    End Function

    Public Shared Function specialfolder_windir() As String
        specialfolder_windir = Environment.GetEnvironmentVariable("windir")
    End Function

    Public Shared Function specialfolder_ProgramFiles_x86() As String
        specialfolder_ProgramFiles_x86 = Environment.GetEnvironmentVariable("ProgramFiles(x86)")
    End Function
    Public Shared Function specialfolder_ProgramFiles() As String
        specialfolder_ProgramFiles = Environment.GetEnvironmentVariable("ProgramFiles")
    End Function
    Public Shared Function Domainname()
        Try
            Dim xdomain As String
            xdomain = Environment.UserDomainName
            ' A user domain equal to the machine name means a local account, reported as an empty
            ' domain.
            If xdomain = computer() Then
                Return ""
            Else
                Return xdomain
            End If

        Catch objException As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Counts rather than detects: the result is the number of processes whose name equals
    ''' xprocess_name ignoring case, 0 when none. Process names carry no .exe extension, so
    ''' "notepad" matches and "notepad.exe" does not.
    ''' </summary>
    Public Shared Function Process_is_running(ByVal xprocess_name As String) As Integer
        Process_is_running = 0
        Dim process_list() As Process
        process_list = Process.GetProcesses
        For i As Integer = 0 To process_list.Length - 1
            If LCase(xprocess_name) = LCase(process_list(i).ProcessName) Then
                Process_is_running += 1
            End If
        Next
    End Function

End Class
