''' <summary>
''' Thin wrappers over System.IO.Directory that turn any exception into False or an empty string,
''' plus get_upper_dir, which derives a parent from a backslash-separated path.
''' </summary>
Public Class class_h_directory
    Public Shared Function exists(ByVal xverz As String) As Boolean
        exists = False
        Try
            If System.IO.Directory.Exists(xverz) = True Then
                exists = True
            End If
        Catch objexception As Exception
            exists = False
        End Try
    End Function
    Public Shared Function create(ByVal xverz As String) As Boolean
        create = False
        Try
            System.IO.Directory.CreateDirectory(xverz)
            create = True
        Catch objexception As Exception
            create = False
        End Try
    End Function
    Public Shared Function delete(ByVal xverz As String, ByVal xrecursive As Boolean) As Boolean
        delete = False
        Try
            System.IO.Directory.Delete(xverz, xrecursive)
            delete = True
        Catch objexception As Exception
            delete = False
        End Try
    End Function
    Public Shared Function get_upper_dir(ByVal xverz As String) As String
        get_upper_dir = ""
        Try
            If Right(xverz, 1) = "\" Then
                xverz = Left(xverz, Len(xverz) - 1)
            End If
            Dim xmin = 1
            ' A path beginning with \\ must score above 3 instead of above 1 in
            ' Class_h.instr_count before any parent is returned; otherwise the result stays empty.
            If Left(xverz, 2) = "\\" Then
                xmin = 3
            End If
            If Class_h.instr_count(xverz, "\") > xmin Then
                ' Cuts after the last backslash, so the parent keeps its trailing backslash:
                ' C:\a\b\ is trimmed to C:\a\b and yields C:\a\.
                get_upper_dir = Left(xverz, InStrRev(xverz, "\"))
            End If
        Catch
            get_upper_dir = ""
        End Try
    End Function
End Class
