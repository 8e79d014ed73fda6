' Stand-in for Microsoft Excel (ProgId "Excel.Application"), a host program that is not rebuilt here.
' Its active sheet is a table of cells in memory; made visible, it prints the sheet to standard output.
<Runtime.InteropServices.ProgId("Excel.Application")>
Public Class Excel_Application
    Friend zellen As New Dictionary(Of (Integer, Integer), Object)
    Private _visible As Boolean
    Public Property DisplayAlerts As Boolean = True
    Public Property UserControl As Boolean
    Public Property Selection As Range
    Public ReadOnly Property ActiveWindow As New Window
    Public ReadOnly Property Workbooks As New Workbooks(Me)

    Public ReadOnly Property Application As Excel_Application
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Range("B2") is one cell; Range(from, to) spans two ranges.
    ''' </summary>
    Public Function Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
        Dim von As Range = TryCast(Cell1, Range)
        If von Is Nothing Then
            Dim buchstaben As String = New String(CStr(Cell1).TakeWhile(AddressOf Char.IsLetter).ToArray())
            Dim spalte As Integer = buchstaben.ToUpper().Aggregate(0, Function(n, c) n * 26 + Asc(c) - 64)
            von = New Range(Me, CInt(Mid(Cell1, buchstaben.Length + 1)), spalte, 1, 1)
        End If
        If Cell2 Is Nothing Then Return von
        Dim bis As Range = Cell2
        Return New Range(Me, von.zeile, von.spalte, bis.zeile + bis.zeilen - von.zeile, bis.spalte + bis.spalten - von.spalte)
    End Function

    Public Function Columns(ByVal Index As Integer) As Range
        Return New Range(Me, 1, Index, 1048576, 1)
    End Function

    ''' <summary>
    ''' Set to True, it writes the filled cells of the sheet, a row a line, cells split by tabs.
    ''' </summary>
    Public Property Visible As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
            If Not value OrElse zellen.Count = 0 Then Exit Property
            Dim spalten As Integer = zellen.Keys.Max(Function(k) k.Item2)
            For z As Integer = 1 To zellen.Keys.Max(Function(k) k.Item1)
                Dim zeile As New List(Of String)
                For s As Integer = 1 To spalten
                    Dim wert As Object = Nothing
                    zellen.TryGetValue((z, s), wert)
                    zeile.Add(Convert.ToString(wert))
                Next
                Console.WriteLine(String.Join(vbTab, zeile))
            Next
        End Set
    End Property
End Class

Public Class Workbooks
    Private ReadOnly excel As Excel_Application

    Friend Sub New(ByVal xexcel As Excel_Application)
        excel = xexcel
    End Sub

    Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Boolean = False) As Workbook
        Return New Workbook(Filename)
    End Function

    ''' <summary>
    ''' A new workbook: its empty sheet becomes the active one.
    ''' </summary>
    Public Sub Add()
        excel.zellen = New Dictionary(Of (Integer, Integer), Object)
    End Sub
End Class

Public Class Workbook
    Inherits Office_Document
    Public Property CheckCompatibility As Boolean = True

    Public Sub New(ByVal Filename As String)
        MyBase.New(Filename)
    End Sub
End Class

Public Class Range
    Private ReadOnly excel As Excel_Application
    Friend ReadOnly zeile, spalte, zeilen, spalten As Integer

    Friend Sub New(ByVal xexcel As Excel_Application, ByVal xzeile As Integer, ByVal xspalte As Integer, ByVal xzeilen As Integer, ByVal xspalten As Integer)
        excel = xexcel
        zeile = xzeile
        spalte = xspalte
        zeilen = xzeilen
        spalten = xspalten
    End Sub

    Public Function Resize(ByVal RowSize As Integer, ByVal ColumnSize As Integer) As Range
        If RowSize < 1 OrElse ColumnSize < 1 Then Throw New ArgumentOutOfRangeException("RowSize, ColumnSize", "Resize braucht mindestens eine Zeile und eine Spalte.")
        Return New Range(excel, zeile, spalte, RowSize, ColumnSize)
    End Function

    ''' <summary>
    ''' Takes a 2-D array and fills only this range's own cells from it.
    ''' </summary>
    Public WriteOnly Property Value As Object
        Set(ByVal value As Object)
            Dim werte As Array = value
            For z As Integer = 0 To Math.Min(zeilen, werte.GetLength(0)) - 1
                For s As Integer = 0 To Math.Min(spalten, werte.GetLength(1)) - 1
                    excel.zellen((zeile + z, spalte + s)) = werte.GetValue(werte.GetLowerBound(0) + z, werte.GetLowerBound(1) + s)
                Next
            Next
        End Set
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Nothing is drawn here, so there are no widths to fit.
    ''' </summary>
    Public Sub AutoFit()
    End Sub

    Public Sub [Select]()
        excel.Selection = Me
    End Sub
End Class

Public Class Window
    Public Property WindowState As Integer
    Public ReadOnly Property Caption As String = "Mappe1"
End Class
