Option Compare Text

Public Class frmCheckTimeSeries
    ''' <summary>
    ''' Holds the series being built during one check and is Nothing between checks. HandleLine adds
    ''' to it, and SetWarning reads MaximumNumberOfBuckets from it, so both may only run while a
    ''' check is in progress.
    ''' </summary>
    Private acpTimeSeries As cpTimeSeries

    ''' <summary>
    ''' Only chooses the prefix and the trailing line breaks in SetWarning; no code compares the
    ''' numeric values.
    ''' </summary>
    Private Enum cpLevel
        cpBlockingError = 0
        cpDebug = 1
        cpInformation = 2
        cpWarning = 3
    End Enum

    Public Enum cpDayLightSavingTime
        SummerTime = 0
        WinterTime = 1
        Doubt = 2
        DoesNotExist = 3
    End Enum

    ''' <summary>
    ''' Serves both as the result code that AddBucket and AddTitleRow return through HandleLine and
    ''' as the key SetWarning uses to add detail text. cpNoProblemSoFar is the only value that lets
    ''' a reader go on to the next line.
    ''' </summary>
    Public Enum cpTypeOfMessage
        cpBucketIsNotThreeColumns = 0
        cpBucketEndDateInWrongFormat = 1
        cpBucketStartDateInWrongFormat = 2
        cpBucketEndDateNotAfterStartDate = 3
        cpBucketEndDateNotThereForNotLastBucket = 4
        cpBucketNoValue = 5
        cpBucketStartDateNotThere = 6
        cpBucketStartDateNotSorted = 7
        cpBucketStartDateOverlapping = 8
        cpBucketValueContainsWrongCharacter = 9
        cpDateDoesNotExist = 10
        cpDateIsWrong = 11
        cpDebug = 12
        cpExcelCouldNotStart = 13
        cpFileDoesNotExist = 14
        cpFileExtention = 15
        cpInformation = 16
        cpNoProblemSoFar = 17
        cpTimeSeriesHasNoBuckets = 18
        cpTimeSeriesHasNoEndTitle = 19
        cpTimeSeriesHasNoStartTitle = 20
        cpTimeSeriesHasNoValidValueTitle = 21
        cpTimeSeriesHasNoValueTitle = 22
        cpTimeSeriesHasNoTitleLine = 23
        cpTimeSeriesHasOverlapping = 24
        cpTimeSeriesIsCorrect = 25
        cpTimeSeriesIsTooLong = 26
        cpTimeSeriesIsWrong = 27
        cpTitleIsNotThreeColumns = 28
    End Enum

    Private Sub cmdCheck_Click(ByVal theSender As System.Object, ByVal theEventArguments As System.EventArgs) Handles cmdCheck.Click
        Dim lngBucketNumber As Long
        Dim strPathAndFileName As String

        ' A check runs while acpTimeSeries is set. A click that DoEvents lets through during a read
        ' is ignored, so it cannot replace or clear the series being read.
        If acpTimeSeries IsNot Nothing Then Exit Sub
        ' A new series for every click means sorting and overlap checks never see buckets from a
        ' file checked earlier.
        acpTimeSeries = New cpTimeSeries

        Try
            strPathAndFileName = txtPathAndFileName.Text
            txtResult.Text = ""
            ' Clears the old result and lets the form repaint before a read that may take a while.
            Application.DoEvents()

            ' Select Case True runs the first case that holds. OrdinalIgnoreCase means "data.CSV"
            ' goes to ReadTextFile, and ".xls" cannot match a name ending in ".xlsx", so the two
            ' Excel cases never overlap.
            If System.IO.File.Exists(strPathAndFileName) Then
                Select Case True
                    Case strPathAndFileName.EndsWith(".txt", StringComparison.OrdinalIgnoreCase) : ReadTextFile()
                        'Text file 
                    Case strPathAndFileName.EndsWith(".csv", StringComparison.OrdinalIgnoreCase) : ReadTextFile()
                        'Text file 
                    Case strPathAndFileName.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase)
                        'Excel 2007 or higher document
                        ReadExcelFile()
                    Case strPathAndFileName.EndsWith(".xls", StringComparison.OrdinalIgnoreCase)
                        'Excel 2003 or lower document
                        ReadExcelFile()
                    Case Else
                        ' lngBucketNumber is passed as 0; SetWarning does not use the number for
                        ' this message type.
                        SetWarning(cpLevel.cpWarning, cpTypeOfMessage.cpFileExtention, "This file extention is not allowed.", lngBucketNumber)
                End Select
            Else
                SetWarning(cpLevel.cpWarning, cpTypeOfMessage.cpFileDoesNotExist, "This file does not exist.", lngBucketNumber)
            End If
            ' These diagnostics have their own Try, so an exception here, for example when no
            ' bucket was added and LastBucket gives Nothing, is printed and not thrown out of the
            ' click handler.
            Try
                Debug.Print("Start Last Bucket:" & acpTimeSeries.LastBucket.BucketStartcpDateTime.DateUTC)
                Debug.Print("End Last Bucket  :" & acpTimeSeries.LastBucket.BucketEndcpDateTime.DateUTC)
                Debug.Print("Start Last Bucket:" & acpTimeSeries.LastBucket.BucketStartcpDateTime.DateLocal)
                Debug.Print("End Last Bucket  :" & acpTimeSeries.LastBucket.BucketEndcpDateTime.DateLocal)
            Catch ex As Exception
                Debug.Print("Something went wrong")
            End Try
        Finally
            ' Runs after an exception too, so the guard above lets the next click start a new
            ' check.
            acpTimeSeries = Nothing
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Handle the an item from the source.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function HandleLine(ByVal strLine As String, ByVal strDelimiter As String, ByVal lngBucketNumber As Long) As cpTypeOfMessage
        ' lngBucketNumber counts non-empty lines including the title, so line n is bucket n - 1.
        ' SetWarning subtracts that one again when it prints a bucket number.
        Dim lastBucket As cpBucket

        If lngBucketNumber > 1 Then
            lastBucket = acpTimeSeries.LastBucket
            ' When no bucket exists yet, the line is the first bucket, and there is no previous
            ' end date to check.
            If lastBucket Is Nothing Then
                HandleLine = acpTimeSeries.AddBucket(strLine, strDelimiter)
            Else
                If lastBucket.BucketEnd = "" Then
                    HandleLine = cpTypeOfMessage.cpBucketEndDateNotThereForNotLastBucket
                Else
                    HandleLine = acpTimeSeries.AddBucket(strLine, strDelimiter)
                End If
            End If
            ' Each failing result is shown once here, so the readers only have to stop. A result
            ' not listed shows no message, but the reader still stops on it because it differs
            ' from cpNoProblemSoFar.
            Select Case HandleLine
                Case cpTypeOfMessage.cpBucketIsNotThreeColumns
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpBucketIsNotThreeColumns, "There is a bucket that has not exactly 3 columns.", lngBucketNumber)
                Case cpTypeOfMessage.cpBucketEndDateNotThereForNotLastBucket
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpBucketEndDateNotThereForNotLastBucket, "There is an end date missing in the timeseries.", lngBucketNumber - 1)
                Case cpTypeOfMessage.cpBucketEndDateInWrongFormat
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpBucketStartDateInWrongFormat, "There is an end date in the wrong format.", lngBucketNumber)
                Case cpTypeOfMessage.cpBucketStartDateInWrongFormat
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpBucketStartDateInWrongFormat, "There is a start date in the wrong format.", lngBucketNumber)
                Case cpTypeOfMessage.cpBucketStartDateNotThere
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpBucketStartDateNotThere, "There is a start date missing in the time series.", lngBucketNumber)
                Case cpTypeOfMessage.cpBucketEndDateNotAfterStartDate
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpBucketEndDateNotAfterStartDate, "There is a end date in the time series that does not come after the start date.", lngBucketNumber)
                Case cpTypeOfMessage.cpBucketStartDateNotSorted
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpBucketStartDateNotSorted, "The start dates are not sorted in the time series.", lngBucketNumber)
                Case cpTypeOfMessage.cpBucketStartDateOverlapping
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpBucketStartDateOverlapping, "There is in the time series a bucket that is overlapping the previous bucket.", lngBucketNumber)
                Case cpTypeOfMessage.cpBucketNoValue
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpBucketNoValue, "There is an empty value the time series.", lngBucketNumber)
                Case cpTypeOfMessage.cpBucketValueContainsWrongCharacter
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpBucketValueContainsWrongCharacter, "There is a value with a ';' in the time series.", lngBucketNumber)
                Case cpTypeOfMessage.cpDateIsWrong
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpDateIsWrong, "There is a wrong date in the time series.", lngBucketNumber)
                Case cpTypeOfMessage.cpDateDoesNotExist
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpDateIsWrong, "There is a date in the time series that due to summertime does not exists.", lngBucketNumber)
                Case cpTypeOfMessage.cpTimeSeriesIsTooLong
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpTimeSeriesIsTooLong, "There are too many buckets in the time series.", lngBucketNumber)
                Case cpTypeOfMessage.cpNoProblemSoFar
                    'Everything is still fine
                    SetWarning(cpLevel.cpDebug, cpTypeOfMessage.cpInformation, "", lngBucketNumber)
            End Select
        Else
            'The first line of a time series has a different layout.
            '   First column: Name of the column of startdates
            '   Second column: Name of the column of enddates
            '   Third column: Name of the column of values
            HandleLine = acpTimeSeries.AddTitleRow(strLine, strDelimiter)
            ' A good title row writes no text; the first bucket line shows the first progress
            ' message.
            Select Case HandleLine
                Case cpTypeOfMessage.cpNoProblemSoFar
                    'Everything is still fine
                Case cpTypeOfMessage.cpTitleIsNotThreeColumns
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpTitleIsNotThreeColumns, "The title line has not exactly 3 columns.", lngBucketNumber)
                Case cpTypeOfMessage.cpTimeSeriesHasNoEndTitle
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpTimeSeriesHasNoEndTitle, "The second column of the title line is not the word 'End'.", lngBucketNumber)
                Case cpTypeOfMessage.cpTimeSeriesHasNoStartTitle
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpTimeSeriesHasNoStartTitle, "The first column of the title line is not the word 'Start'.", lngBucketNumber)
                Case cpTypeOfMessage.cpTimeSeriesHasNoValueTitle
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpTimeSeriesHasNoValueTitle, "The third column of the title line can't be blank.", lngBucketNumber)
                Case cpTypeOfMessage.cpTimeSeriesHasNoValidValueTitle
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpTimeSeriesHasNoValidValueTitle, "The third column of the title line can't contain a ';'.", lngBucketNumber)
            End Select
        End If
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Reads a file with excel.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ReadExcelFile()
        ' Every COM object Excel hands out is kept in its own variable so Finally can release each
        ' one. All start as Nothing so cleanup also works when a failure comes before they are
        ' assigned.
        Dim objCellRange As Microsoft.Office.Interop.Excel.Range = Nothing
        Dim objRowRange As Microsoft.Office.Interop.Excel.Range = Nothing
        Dim objCurrentRegion As Microsoft.Office.Interop.Excel.Range = Nothing
        Dim objWorkbook As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim objWorkbooks As Microsoft.Office.Interop.Excel.Workbooks = Nothing
        Dim objWorksheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim objWorksheets As Microsoft.Office.Interop.Excel.Sheets = Nothing
        Dim objApplication As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim lngNumberOfLine As Long
        Dim intCellCount As Byte
        Dim strLine As String
        Dim strPathAndFileName As String
        Dim oldCI As System.Globalization.CultureInfo
        Dim strDelimiter As String

        ' The thread culture is saved here and restored in Finally, whatever happens in between.
        oldCI = System.Threading.Thread.CurrentThread.CurrentCulture
        Try
            lngNumberOfLine = 0

            ' The type cpDebug adds no detail in SetWarning, so the user sees only "Debug: "
            ' followed by this text while Excel starts.
            SetWarning(cpLevel.cpDebug, cpTypeOfMessage.cpDebug, "Please wait a bit, application tries to start Excel.", lngNumberOfLine)
            strPathAndFileName = txtPathAndFileName.Text
            'Start Excel and get application object. 
            objApplication = New Microsoft.Office.Interop.Excel.ApplicationClass
            objApplication.Visible = True
            objApplication.UserControl = True
            objWorkbooks = objApplication.Workbooks
            ' From here on Excel calls run under the en-US culture until Finally puts the saved
            ' culture back.
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

            objWorkbook = objWorkbooks.Open(strPathAndFileName)
            objWorksheets = objWorkbook.Sheets
            ' Only the first sheet of the workbook is read.
            objWorksheet = objWorksheets.Item(1)
            ' Make sheet visible (if run from another worksheet sheet could be first hidden) 
            objWorksheet.Activate()
            objWorksheet.Range("A1").Select()
            ' Select all cells with values using CurrentRegion function from first cell of first sheet 
            objCurrentRegion = objApplication.Selection.CurrentRegion

            Dim returnMessage As cpTypeOfMessage

            lngNumberOfLine = 0
            ' Cells are joined with this string instead of ";", and the same string goes to
            ' HandleLine so AddTitleRow and AddBucket split on it.
            strDelimiter = "|#-#|"

            ' Reading each line of the TWF
            For Each objRowRange In objCurrentRegion.Rows
                ' Counts every row; the decrement below removes rows that give no text, so numbers
                ' match those of ReadTextFile, which counts only non-empty lines.
                lngNumberOfLine += 1
                'Rebuild the line from the different columns.
                strLine = Nothing
                ' Only the first three cells of a row are joined; later cells are read and
                ' released but ignored. An empty leading cell keeps its column position: cells "",
                ' "x", "" give "|#-#|x|#-#|".
                intCellCount = 0
                For Each objCellRange In objRowRange.Cells
                    intCellCount += 1
                    If intCellCount > 3 Then
                    Else
                        If strLine = "" Then
                            If intCellCount = 1 Then
                                strLine = objCellRange.Text
                            Else
                                strLine = strDelimiter & objCellRange.Text
                            End If
                        Else
                            strLine = strLine & strDelimiter & objCellRange.Text
                        End If
                    End If
                    ' Each cell and row is released as the loop moves on, instead of all at the
                    ' end.
                    ReleaseComObject(objCellRange)
                Next
                ReleaseComObject(objRowRange)
                ' strLine stays empty only when no text was built before a second cell, as in a
                ' one-column region with an empty cell. Such a row is skipped and not counted.
                If strLine = "" Then
                    lngNumberOfLine -= 1
                    returnMessage = cpTypeOfMessage.cpNoProblemSoFar
                Else
                    returnMessage = HandleLine(strLine, strDelimiter, lngNumberOfLine)
                End If
                Select Case returnMessage
                    Case cpTypeOfMessage.cpNoProblemSoFar
                        'Nothing to be done will continue
                    Case Else
                        Exit For
                End Select
            Next
            ' Counts are checked only when every line passed. A count of 0 means no title row, and
            ' 1 means a title row but no bucket.
            If returnMessage = cpTypeOfMessage.cpNoProblemSoFar Then
                Select Case True
                    Case lngNumberOfLine = 0 : returnMessage = cpTypeOfMessage.cpTimeSeriesHasNoTitleLine
                    Case lngNumberOfLine = 1 : returnMessage = cpTypeOfMessage.cpTimeSeriesHasNoBuckets
                End Select
            End If
            ' Failures inside HandleLine were already shown, so only these three outcomes write
            ' text here.
            Select Case returnMessage
                Case cpTypeOfMessage.cpNoProblemSoFar
                    SetWarning(cpLevel.cpInformation, cpTypeOfMessage.cpTimeSeriesIsCorrect, "No problems found in the time series.", lngNumberOfLine)
                Case cpTypeOfMessage.cpTimeSeriesHasNoTitleLine
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpTimeSeriesHasNoTitleLine, "There is no title line defined in the time series.", lngNumberOfLine)
                Case cpTypeOfMessage.cpTimeSeriesHasNoBuckets
                    SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpTimeSeriesHasNoBuckets, "There is no bucket defined in the time series.", lngNumberOfLine)
            End Select

        Catch ex As Exception
            ' Catches every exception in the block, including ones raised while opening the
            ' workbook, reading cells or checking lines, and reports each one as Excel not
            ' starting.
            SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpExcelCouldNotStart, "The application could not start Excel on this machine", lngNumberOfLine)
        Finally
            ' close and release objects, also after a failure.
            ' The workbook is closed before Quit; Excel exits only after the references below are
            ' released too.
            If objWorkbook IsNot Nothing Then objWorkbook.Close()
            If objApplication IsNot Nothing Then
                objApplication.UserControl = True
                objApplication.Quit()
            End If

            ' The wrapper swallows exceptions, so releasing a reference that is Nothing or was
            ' already released in the loop does not stop the rest of the cleanup.
            ReleaseComObject(objCellRange)
            ReleaseComObject(objCurrentRegion)
            ReleaseComObject(objWorksheet)
            objWorksheet = Nothing
            ReleaseComObject(objWorksheets)
            ReleaseComObject(objWorkbook)
            ReleaseComObject(objWorkbooks)
            ReleaseComObject(objApplication)
            ' Restored last, after all Excel objects are released.
            System.Threading.Thread.CurrentThread.CurrentCulture = oldCI
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Reads a file with comma's.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ReadTextFile()
        Dim strLine As String
        Dim enc As System.Text.Encoding
        Dim lngNumberOfLine As Long
        Dim returnMessage As cpTypeOfMessage
        Dim strDelimiter As String

        strLine = Nothing
        returnMessage = cpTypeOfMessage.cpNoProblemSoFar
        ' Code page 28591 is ISO-8859-1, which maps each byte to one character, so decoding never
        ' fails on any byte sequence.
        enc = System.Text.Encoding.GetEncoding(28591)
        Dim strPathAndFileName As String = txtPathAndFileName.Text
        lngNumberOfLine = 0
        strDelimiter = ";"
        Dim rd1 As New System.IO.StreamReader(strPathAndFileName, enc)
        ' Peek returns -1 at the end of the stream, which ends the loop.
        While rd1.Peek <> -1 'Else end of file TWF
            strLine = rd1.ReadLine
            ' Only lines that are exactly empty are skipped and not counted. A line of spaces is
            ' counted and goes to HandleLine.
            If strLine = "" Then
            Else
                lngNumberOfLine += 1
                returnMessage = HandleLine(strLine, strDelimiter, lngNumberOfLine)
                Select Case returnMessage
                    Case cpTypeOfMessage.cpNoProblemSoFar
                        'Nothing to be done will continue
                    Case Else
                        ' The message for this line was already shown by HandleLine, and the final
                        ' Select below does not match it.
                        Exit While
                End Select
            End If
        End While
        ' Same rule as in ReadExcelFile: 0 counted lines means no title, 1 means a title without
        ' buckets.
        If returnMessage = cpTypeOfMessage.cpNoProblemSoFar Then
            Select Case True
                Case lngNumberOfLine = 0 : returnMessage = cpTypeOfMessage.cpTimeSeriesHasNoTitleLine
                Case lngNumberOfLine = 1 : returnMessage = cpTypeOfMessage.cpTimeSeriesHasNoBuckets
            End Select
        End If
        Select Case returnMessage
            Case cpTypeOfMessage.cpNoProblemSoFar
                SetWarning(cpLevel.cpInformation, cpTypeOfMessage.cpTimeSeriesIsCorrect, "No problems found in the time series.", lngNumberOfLine)
            Case cpTypeOfMessage.cpTimeSeriesHasNoTitleLine
                SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpTimeSeriesHasNoTitleLine, "There is no title line defined in the document.", lngNumberOfLine)
            Case cpTypeOfMessage.cpTimeSeriesHasNoBuckets
                SetWarning(cpLevel.cpBlockingError, cpTypeOfMessage.cpTimeSeriesHasNoBuckets, "There is no bucket defined in the document.", lngNumberOfLine)
        End Select
        'Close the file
        rd1.Close()
    End Sub

    ''' <summary>
    ''' Marshal.ReleaseComObject lowers the runtime wrapper's reference count. Any exception, such
    ''' as the one for Nothing, is swallowed. Setting the ByVal parameter to Nothing leaves the
    ''' caller's variable unchanged.
    ''' </summary>
    Public Sub ReleaseComObject(ByVal theObject As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(theObject)
            theObject = Nothing
        Catch ex As Exception
            theObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the full text in two steps: the level gives a prefix plus strMessage, then the type
    ''' appends detail. The result replaces txtResult.Text, so only the last message stays visible.
    ''' </summary>
    Private Sub SetWarning(ByVal theLevel As cpLevel, ByVal theTypeOfMessage As cpTypeOfMessage, ByVal strMessage As String, ByVal lngBucketNumber As Long)
        Dim strTemp As String
        Select Case theLevel
            ' Every level except Debug adds blank lines after the message, which keeps the detail
            ' text apart.
            Case cpLevel.cpWarning : strTemp = "Warning: " & strMessage & vbCrLf & vbCrLf
            Case cpLevel.cpDebug : strTemp = "Debug: " & strMessage
            Case cpLevel.cpBlockingError : strTemp = "Blocking Error: " & strMessage & vbCrLf & vbCrLf
            Case cpLevel.cpInformation : strTemp = "Information: " & strMessage & vbCrLf & vbCrLf
            Case Else : strTemp = "Level not defined: " & strMessage & vbCrLf
        End Select

        Select Case theTypeOfMessage
            ' Adds nothing, so the text is just the prefix and the message.
            Case cpTypeOfMessage.cpDebug
                'Do not display messages
            Case cpTypeOfMessage.cpExcelCouldNotStart
                strTemp = strTemp & "The file was not checked." & vbCrLf
                strTemp = strTemp & "A possible work around is convert your Excel document to a CSV file." & vbCrLf
                strTemp = strTemp & "Another possible work around is start Excel before you start the application to test."
            Case cpTypeOfMessage.cpFileDoesNotExist
                strTemp = strTemp & "Make sure the path is correct."
            Case cpTypeOfMessage.cpFileExtention
                strTemp = strTemp & "Only "".txt"", "".csv"", "".xls"" and "".xlsx"" are allowed."
            Case cpTypeOfMessage.cpInformation
                strTemp = strTemp & "Bucket " & lngBucketNumber - 1 & "."
            Case cpTypeOfMessage.cpTimeSeriesHasNoTitleLine
                strTemp = strTemp & "The file was checked." & vbCrLf
                strTemp = strTemp & "The structure and the content were not correct." & vbCrLf & vbCrLf
                strTemp = strTemp & "There is no title line in the time series." & vbCrLf
            ' The count passed is the number of lines including the title: 2 gives "1 bucket was
            ' handled." and 11 gives "10 buckets were handled.".
            Case cpTypeOfMessage.cpTimeSeriesIsCorrect
                strTemp = strTemp & "The file was checked." & vbCrLf
                strTemp = strTemp & "The structure and the content were correct." & vbCrLf
                If lngBucketNumber = 2 Then
                    strTemp = strTemp & lngBucketNumber - 1 & " bucket was handled. " & vbCrLf
                Else
                    strTemp = strTemp & lngBucketNumber - 1 & " buckets were handled. " & vbCrLf
                End If
            Case cpTypeOfMessage.cpTimeSeriesIsTooLong
                strTemp = strTemp & "The file was checked." & vbCrLf
                ' Reads acpTimeSeries, so this branch needs a check in progress; it is reached
                ' only from HandleLine.
                strTemp = strTemp & "There is a maximum of " & acpTimeSeries.MaximumNumberOfBuckets & " buckets possible in a time series." & vbCrLf
                strTemp = strTemp & "This file has more buckets in it." & vbCrLf
                strTemp = strTemp & "Bucket " & lngBucketNumber - 1 & ": Size of timeseries becomes too big." & vbCrLf
            ' All bucket errors share this text. The specific message is already in the prefix
            ' line and the number printed is one below the value passed.
            Case cpTypeOfMessage.cpBucketIsNotThreeColumns, _
            cpTypeOfMessage.cpBucketEndDateInWrongFormat, _
            cpTypeOfMessage.cpBucketStartDateInWrongFormat, _
            cpTypeOfMessage.cpBucketEndDateNotAfterStartDate, _
            cpTypeOfMessage.cpBucketEndDateNotThereForNotLastBucket, _
            cpTypeOfMessage.cpBucketNoValue, _
            cpTypeOfMessage.cpBucketStartDateNotThere, _
            cpTypeOfMessage.cpBucketStartDateNotSorted, _
            cpTypeOfMessage.cpBucketStartDateOverlapping, _
            cpTypeOfMessage.cpBucketValueContainsWrongCharacter, _
            cpTypeOfMessage.cpDateDoesNotExist, _
            cpTypeOfMessage.cpDateIsWrong, _
            cpTypeOfMessage.cpTimeSeriesIsWrong
                strTemp = strTemp & "The file was checked." & vbCrLf
                strTemp = strTemp & "The structure and the content were not correct." & vbCrLf & vbCrLf
                strTemp = strTemp & "Bucket " & lngBucketNumber - 1 & ": There is an error in the time series." & vbCrLf
            Case cpTypeOfMessage.cpTitleIsNotThreeColumns
                strTemp = strTemp & "The file was checked." & vbCrLf
                strTemp = strTemp & "The structure and the content were not correct." & vbCrLf & vbCrLf
                strTemp = strTemp & "There is an error in the title of the time series." & vbCrLf
            ' Used for types without their own branch, such as the title errors other than a wrong
            ' column count. The message then appears both in the prefix line and at the end.
            Case Else
                strTemp = strTemp & "The file was checked." & vbCrLf
                strTemp = strTemp & "The structure and the content were not correct." & vbCrLf & vbCrLf
                strTemp = strTemp & strMessage
        End Select
        Me.txtResult.Text = strTemp
        ' Lets the form repaint right away, since checking runs on the UI thread.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Builds one bucket from fixed text and prints the summer-time and winter-time switch moments
    ''' for the year of its start and of its end.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim aBucket As cpBucket
        ' The entries follow the column order of a bucket line: start, end, value. The start falls
        ' in 2019 and the end in 2020, so the prints cover two years.
        Dim strFieldOfEntries(2) As String
        strFieldOfEntries(0) = "2019/01/01 02:30:00"
        strFieldOfEntries(1) = "2020/01/01 02:15:00"
        strFieldOfEntries(2) = "10"
        aBucket = New cpBucket(strFieldOfEntries)

        Try
            ' Year is taken from the local date of each end point. Any exception is swallowed, so
            ' the lines after a failing call are not printed.
            Debug.Print("Switch to summer time (Start): " & aBucket.BucketStartcpDateTime.SwitchToSummerTime(Year(aBucket.BucketStartcpDateTime.DateLocal)))
            Debug.Print("Switch to winter time (Start): " & aBucket.BucketStartcpDateTime.SwitchToWinterTime(Year(aBucket.BucketStartcpDateTime.DateLocal)))
            Debug.Print("Switch to summer time (End): " & aBucket.BucketEndcpDateTime.SwitchToSummerTime(Year(aBucket.BucketEndcpDateTime.DateLocal)))
            Debug.Print("Switch to winter time (End): " & aBucket.BucketEndcpDateTime.SwitchToWinterTime(Year(aBucket.BucketEndcpDateTime.DateLocal)))
        Catch ex As Exception

        End Try

    End Sub
End Class
