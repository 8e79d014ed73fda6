''' <summary>
''' Declares an empty public class with no members.
''' </summary>
Public Class Class_Allgemein
End Class
