' Stands in for Microsoft Excel, which these machines do not have: a sheet as ExcelDataReader read
' it, and the ranges that frmCheckTimeSeries.ReadExcelFile walks through.
Public Class Worksheet
    Friend ReadOnly Application As Application
    Private ReadOnly objValues As List(Of Object())
    Private ReadOnly objFormats As List(Of String())

    Friend Sub New(theApplication As Application, theValues As List(Of Object()), theFormats As List(Of String()))
        Application = theApplication
        objValues = theValues
        objFormats = theFormats
    End Sub

    ''' <summary>
    ''' Nothing to show: the stand-in has no window.
    ''' </summary>
    Public Sub Activate()
    End Sub

    ''' <summary>
    ''' One cell given as an address such as "A1".
    ''' </summary>
    Public ReadOnly Property Range(strAddress As String) As Range
        Get
            Dim intColumn As Integer = 0
            Dim intPosition As Integer = 0
            While Char.IsLetter(strAddress(intPosition))
                intColumn = intColumn * 26 + Asc(Char.ToUpper(strAddress(intPosition))) - Asc("A") + 1
                intPosition += 1
            End While
            Dim intRow As Integer = CInt(strAddress.Substring(intPosition))
            Return New Range(Me, intRow, intColumn, intRow, intColumn, False)
        End Get
    End Property

    ''' <summary>
    ''' The cell's value, Nothing outside what was read. Rows and columns count from 1.
    ''' </summary>
    Private Function Value(intRow As Integer, intColumn As Integer) As Object
        If intRow < 1 OrElse intRow > objValues.Count OrElse intColumn < 1 OrElse intColumn > objValues(intRow - 1).Length Then
            Return Nothing
        End If
        Return objValues(intRow - 1)(intColumn - 1)
    End Function

    ''' <summary>
    ''' Whether any cell of the block holds a value.
    ''' </summary>
    Friend Function HasValue(intFirstRow As Integer, intFirstColumn As Integer, intLastRow As Integer, intLastColumn As Integer) As Boolean
        For intRow As Integer = intFirstRow To intLastRow
            For intColumn As Integer = intFirstColumn To intLastColumn
                If Convert.ToString(Value(intRow, intColumn)) <> "" Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' The cell's value written with its number format in the thread's culture, as Excel shows it.
    ''' </summary>
    Friend Function Text(intRow As Integer, intColumn As Integer) As String
        Dim objValue As Object = Value(intRow, intColumn)
        If objValue Is Nothing Then Return ""
        Dim strFormat As String = objFormats(intRow - 1)(intColumn - 1)
        Return New ExcelNumberFormat.NumberFormat(If(strFormat, "General")).Format(objValue, System.Threading.Thread.CurrentThread.CurrentCulture)
    End Function
End Class

Public Class Range
    Implements IEnumerable
    Private ReadOnly objWorksheet As Worksheet
    Private ReadOnly intFirstRow As Integer
    Private ReadOnly intFirstColumn As Integer
    Private ReadOnly intLastRow As Integer
    Private ReadOnly intLastColumn As Integer
    ''' <summary>
    ''' For Each goes through rows when the range came from Rows, else through cells.
    ''' </summary>
    Private ReadOnly blnByRows As Boolean

    Friend Sub New(theWorksheet As Worksheet, intTheFirstRow As Integer, intTheFirstColumn As Integer, intTheLastRow As Integer, intTheLastColumn As Integer, blnTheByRows As Boolean)
        objWorksheet = theWorksheet
        intFirstRow = intTheFirstRow
        intFirstColumn = intTheFirstColumn
        intLastRow = intTheLastRow
        intLastColumn = intTheLastColumn
        blnByRows = blnTheByRows
    End Sub

    Public Sub [Select]()
        objWorksheet.Application.Selection = Me
    End Sub

    ''' <summary>
    ''' The block around this range, grown until every row and column along its border, corners
    ''' included, is empty.
    ''' </summary>
    Public ReadOnly Property CurrentRegion As Range
        Get
            Dim intTop As Integer = intFirstRow
            Dim intLeft As Integer = intFirstColumn
            Dim intBottom As Integer = intLastRow
            Dim intRight As Integer = intLastColumn
            Dim blnGrown As Boolean = True
            While blnGrown
                blnGrown = False
                If intTop > 1 AndAlso objWorksheet.HasValue(intTop - 1, intLeft - 1, intTop - 1, intRight + 1) Then intTop -= 1 : blnGrown = True
                If objWorksheet.HasValue(intBottom + 1, intLeft - 1, intBottom + 1, intRight + 1) Then intBottom += 1 : blnGrown = True
                If intLeft > 1 AndAlso objWorksheet.HasValue(intTop - 1, intLeft - 1, intBottom + 1, intLeft - 1) Then intLeft -= 1 : blnGrown = True
                If objWorksheet.HasValue(intTop - 1, intRight + 1, intBottom + 1, intRight + 1) Then intRight += 1 : blnGrown = True
            End While
            Return New Range(objWorksheet, intTop, intLeft, intBottom, intRight, False)
        End Get
    End Property

    Public ReadOnly Property Rows As Range
        Get
            Return New Range(objWorksheet, intFirstRow, intFirstColumn, intLastRow, intLastColumn, True)
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(objWorksheet, intFirstRow, intFirstColumn, intLastRow, intLastColumn, False)
        End Get
    End Property

    ''' <summary>
    ''' The shown text of the range's first cell.
    ''' </summary>
    Public ReadOnly Property Text As String
        Get
            Return objWorksheet.Text(intFirstRow, intFirstColumn)
        End Get
    End Property

    Public Iterator Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        For intRow As Integer = intFirstRow To intLastRow
            If blnByRows Then
                Yield New Range(objWorksheet, intRow, intFirstColumn, intRow, intLastColumn, False)
            Else
                For intColumn As Integer = intFirstColumn To intLastColumn
                    Yield New Range(objWorksheet, intRow, intColumn, intRow, intColumn, False)
                Next
            End If
        Next
    End Function
End Class
