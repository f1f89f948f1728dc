' Stands in for Microsoft Excel, which these machines do not have: only the members that
' frmCheckTimeSeries.ReadExcelFile calls. Workbooks are read with ExcelDataReader; no window is
' shown and there is no Excel process to start or end.
Public Class Application
    Public Property Visible As Boolean
    Public Property UserControl As Boolean
    Public ReadOnly Property Workbooks As Workbooks
    ''' <summary>
    ''' The range that Range.Select last selected.
    ''' </summary>
    Public Property Selection As Object

    Public Sub New()
        Workbooks = New Workbooks(Me)
    End Sub

    Public Sub Quit()
    End Sub
End Class

Public Class ApplicationClass
    Inherits Application
End Class

Public Class Workbooks
    Private ReadOnly objApplication As Application

    Friend Sub New(theApplication As Application)
        objApplication = theApplication
    End Sub

    ''' <summary>
    ''' Reads every sheet of an .xls or .xlsx file; a file that is not a workbook throws.
    ''' </summary>
    Public Function Open(strFilename As String) As Workbook
        Return New Workbook(objApplication, strFilename)
    End Function
End Class

Public Class Workbook
    Public Property Sheets As Sheets

    Friend Sub New(theApplication As Application, strFilename As String)
        Sheets = New Sheets
        Using objStream As New System.IO.FileStream(strFilename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
            Using objReader As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(objStream)
                Do
                    Dim objValues As New List(Of Object())
                    Dim objFormats As New List(Of String())
                    While objReader.Read()
                        Dim objRowValues(objReader.FieldCount - 1) As Object
                        Dim objRowFormats(objReader.FieldCount - 1) As String
                        For intColumn As Integer = 0 To objReader.FieldCount - 1
                            objRowValues(intColumn) = objReader.GetValue(intColumn)
                            objRowFormats(intColumn) = objReader.GetNumberFormatString(intColumn)
                        Next
                        objValues.Add(objRowValues)
                        objFormats.Add(objRowFormats)
                    End While
                    Sheets.Worksheets.Add(New Worksheet(theApplication, objValues, objFormats))
                Loop While objReader.NextResult()
            End Using
        End Using
    End Sub

    Public Sub Close()
        Sheets = Nothing
    End Sub
End Class

Public Class Sheets
    Friend ReadOnly Worksheets As New List(Of Worksheet)

    ''' <summary>
    ''' Counts from 1, as in Excel.
    ''' </summary>
    Public ReadOnly Property Item(intIndex As Integer) As Worksheet
        Get
            Return Worksheets(intIndex - 1)
        End Get
    End Property
End Class
