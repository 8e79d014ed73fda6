' Stand-in for Microsoft Word (ProgId "Word.Application"), a host program that is not rebuilt here.
<Runtime.InteropServices.ProgId("Word.Application")>
Public Class Word_Application
    Public ReadOnly Property Documents As New Documents

    Public ReadOnly Property Application As Word_Application
        Get
            Return Me
        End Get
    End Property
End Class

Public Class Documents
    Public Function Open(ByVal FileName As String) As Office_Document
        Return New Office_Document(FileName)
    End Function
End Class
