' Stand-in for a document opened in Microsoft Word or a workbook opened in Microsoft Excel, which
' are not to be had here. It works on the bytes of the file it was opened from.
Public Class Office_Document
    Private ReadOnly inhalt As Byte()

    ''' <summary>
    ''' Reads the whole file, so the original stays unchanged and unlocked. A file that is not an
    ''' OLE compound document is refused, as Word and Excel do.
    ''' </summary>
    Public Sub New(ByVal FileName As String)
        inhalt = IO.File.ReadAllBytes(FileName)
        Dim ole As Byte() = {&HD0, &HCF, &H11, &HE0, &HA1, &HB1, &H1A, &HE1}
        If inhalt.Length < 8 OrElse Not inhalt.Take(8).SequenceEqual(ole) Then
            Throw New IO.InvalidDataException("Die Datei '" & IO.Path.GetFileName(FileName) & "' ist kein Office-Dokument.")
        End If
    End Sub

    ''' <summary>
    ''' True when the bytes hold the stream name "_VBA_PROJECT" in UTF-16LE, at an even or odd offset.
    ''' </summary>
    Public ReadOnly Property HasVBProject As Boolean
        Get
            Return Text.Encoding.Unicode.GetString(inhalt).Contains("_VBA_PROJECT") OrElse
                Text.Encoding.Unicode.GetString(inhalt, 1, inhalt.Length - 1).Contains("_VBA_PROJECT")
        End Get
    End Property

    Public Sub SaveAs(ByVal FileName As String, Optional ByVal FileFormat As Integer = 0)
        IO.File.WriteAllBytes(FileName, inhalt)
    End Sub

    Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
    End Sub
End Class
