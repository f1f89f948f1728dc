''' <summary>
''' Each test runs the program as a user does: the form is shown, a path is typed, Check is
''' pressed and the Result box is read. Run with TZ=Europe/Brussels under an X display.
''' </summary>
Public Class CheckTimeSeriesTests
    Private Const Title As String = "Start;End;Value"

    ''' <summary>
    ''' PerformClick runs the whole check synchronously, so txtResult already holds the outcome when
    ''' it is read. Disposing the form at the end of Using closes it before the next test.
    ''' </summary>
    Private Shared Function Check(strPathAndFileName As String, Optional blnClickAgainWhileReading As Boolean = False) As String
        Using objForm As New frmCheckTimeSeries
            objForm.Show()
            objForm.Controls("txtPathAndFileName").Text = strPathAndFileName
            Dim objCheck As Button = CType(objForm.Controls("cmdCheck"), Button)
            ' A click posted now waits in the queue until the check's own DoEvents handles it.
            If blnClickAgainWhileReading Then objForm.BeginInvoke(New MethodInvoker(AddressOf objCheck.PerformClick))
            objCheck.PerformClick()
            Return objForm.Controls("txtResult").Text
        End Using
    End Function

    Private Shared Function CheckLines(strExtension As String, ParamArray strLines() As String) As String
        ' The name depends only on the extension, so each call overwrites the file of the previous
        ' call with that extension.
        Dim strPathAndFileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "CheckTimeSeriesTest" & strExtension)
        ' With no lines this writes an empty file, which FileWithoutTitleOrBucketIsReported uses.
        IO.File.WriteAllLines(strPathAndFileName, strLines)
        Return Check(strPathAndFileName)
    End Function

    <Fact>
    Public Sub StartOpensTheMainForm()
        ' The entry point's declaring type is the application class, which creates the main form.
        ' Its constructor, OnCreateMainForm and MainForm are not public, so reflection with
        ' NonPublic flags reaches them.
        Dim objType As Type = GetType(frmCheckTimeSeries).Assembly.EntryPoint.DeclaringType
        Dim objFlags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim objApplication As Object = Activator.CreateInstance(objType, True)
        objType.GetMethod("OnCreateMainForm", objFlags).Invoke(objApplication, Nothing)
        Dim objForm As Form = objType.GetProperty("MainForm", objFlags).GetValue(objApplication)
        Assert.IsType(Of frmCheckTimeSeries)(objForm)
        Assert.Equal("Check Time Series", objForm.Text)
    End Sub

    <Fact>
    Public Sub CorrectTextAndCsvFilesPass()
        For Each strExtension As String In {".txt", ".csv"}
            ' The title is followed by four lines, one of them blank, and the last has no end
            ' date. The expected count of 3 buckets shows that the blank line is skipped and that
            ' a missing end is allowed on the last bucket.
            Dim strResult As String = CheckLines(strExtension, Title, "2015/03/01 00:00:00;2015/03/01 01:00:00;5", "", "2015/03/01 01:00:00;2015/03/01 02:00:00;6", "2015/03/01 03:00:00;;7")
            Assert.StartsWith("Information: No problems found in the time series.", strResult)
            Assert.Contains("3 buckets were handled.", strResult)
        Next
    End Sub

    <Fact>
    Public Sub ClickWhileAFileIsReadIsIgnored()
        Dim strPathAndFileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "CheckTimeSeriesTestClick.txt")
        IO.File.WriteAllLines(strPathAndFileName, {Title, "2015/03/01 00:00:00;2015/03/01 01:00:00;5"})
        ' The second click arrives while the first check is running, and the result still reports
        ' a clean run.
        Assert.StartsWith("Information: No problems found in the time series.", Check(strPathAndFileName, True))
    End Sub

    <Fact>
    Public Sub MissingFileAndOtherExtensionAreRefused()
        Assert.StartsWith("Warning: This file does not exist.", Check(IO.Path.Combine(IO.Path.GetTempPath(), "NoSuchFile.txt")))
        Assert.StartsWith("Warning: This file extention is not allowed.", CheckLines(".dat", Title))
    End Sub

    <Theory>
    <InlineData("Start;End", "The title line has not exactly 3 columns.")>
    <InlineData("Begin;End;Value", "The first column of the title line is not the word 'Start'.")>
    <InlineData(" start ;Stop;Value", "The second column of the title line is not the word 'End'.")>
    <InlineData("Start;End; ", "The third column of the title line can't be blank.")>
    Public Sub TitleRowFaultsAreReported(strTitle As String, strMessage As String)
        ' Leading and trailing blanks and case are tolerated in the first column. For example, "
        ' start " passes, so the error comes from "Stop" in the second column.
        Assert.StartsWith("Blocking Error: " & strMessage, CheckLines(".txt", strTitle, "2015/03/01 00:00:00;2015/03/01 01:00:00;5"))
    End Sub

    <Theory>
    <InlineData("2015/03/01 01:00:00;2015/03/01 02:00:00", "There is a bucket that has not exactly 3 columns.")>
    <InlineData(";2015/03/01 02:00:00;5", "There is a start date missing in the time series.")>
    <InlineData("2015/3/1 01:00:00;2015/03/01 02:00:00;5", "There is a start date in the wrong format.")>
    <InlineData("2015/03/01 01:00:00;2015/03/01 2:00;5", "There is an end date in the wrong format.")>
    <InlineData("2015/02/30 01:00:00;2015/03/01 02:00:00;5", "There is a wrong date in the time series.")>
    <InlineData("2015/03/01 01:00:00;2015/03/01 01:00:00;5", "There is a end date in the time series that does not come after the start date.")>
    <InlineData("2015/03/01 01:00:00;2015/03/01 02:00:00; ", "There is an empty value the time series.")>
    <InlineData("2015/02/28 23:00:00;2015/03/01 00:00:00;5", "The start dates are not sorted in the time series.")>
    <InlineData("2015/03/01 00:30:00;2015/03/01 02:00:00;5", "There is in the time series a bucket that is overlapping the previous bucket.")>
    <InlineData("2015/03/29 02:30:00;2015/03/29 03:00:00;5", "There is a date in the time series that due to summertime does not exists.")>
    Public Sub BucketFaultsAreReported(strBucket As String, strMessage As String)
        ' Each faulty bucket follows a valid 00:00–01:00 bucket. For example, a start of 00:30
        ' falls before the previous end of 01:00, which is an overlap. 02:30 on 2015/03/29 falls
        ' in the hour that Brussels skips when summer time starts.
        Assert.StartsWith("Blocking Error: " & strMessage, CheckLines(".txt", Title, "2015/03/01 00:00:00;2015/03/01 01:00:00;5", strBucket))
    End Sub

    <Fact>
    Public Sub MissingEndBeforeTheLastBucketIsReported()
        ' The same blank end that passes on the last bucket is blocking here, because another
        ' bucket follows.
        Assert.StartsWith("Blocking Error: There is an end date missing in the timeseries.", CheckLines(".txt", Title, "2015/03/01 00:00:00;;5", "2015/03/01 01:00:00;2015/03/01 02:00:00;6"))
    End Sub

    <Fact>
    Public Sub FileWithoutTitleOrBucketIsReported()
        Assert.StartsWith("Blocking Error: There is no title line defined in the document.", CheckLines(".txt"))
        Assert.StartsWith("Blocking Error: There is no bucket defined in the document.", CheckLines(".txt", Title))
    End Sub

    <Fact>
    Public Sub RepeatedAutumnHourIsAccepted()
        ' On 2015/10/25, Brussels clocks go back from 03:00 to 02:00, so 02:00–03:00 happens
        ' twice. That lets the second bucket end at 02:00 after starting at 02:30, and lets the
        ' third start at 02:00 again.
        Dim strResult As String = CheckLines(".txt", Title, "2015/10/25 02:00:00;2015/10/25 02:30:00;1", "2015/10/25 02:30:00;2015/10/25 02:00:00;2", "2015/10/25 02:00:00;2015/10/25 03:00:00;3")
        Assert.StartsWith("Information: No problems found in the time series.", strResult)
        Assert.Contains("3 buckets were handled.", strResult)
    End Sub

    <Theory>
    <InlineData("correct.xlsx", "Information: No problems found in the time series.")>
    <InlineData("endbeforestart.xls", "Blocking Error: There is a end date in the time series that does not come after the start date.")>
    Public Sub WorkbooksAreChecked(strFileName As String, strMessage As String)
        ' The workbooks are read from the data folder next to the test assembly.
        Assert.StartsWith(strMessage, Check(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", strFileName)))
    End Sub

    <Fact>
    Public Sub FileThatIsNoWorkbookIsReported()
        ' The previous culture is kept so it can be restored once the assertions have run.
        Dim objCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("nl-BE")
        ' The file has an .xlsx extension but holds plain text, so reading it as a workbook
        ' throws. That failure is reported with the message about starting Excel.
        Assert.StartsWith("Blocking Error: The application could not start Excel on this machine", CheckLines(".xlsx", Title))
        ' The culture that the workbook was read under is put back after the failure too.
        Assert.Equal("nl-BE", Threading.Thread.CurrentThread.CurrentCulture.Name)
        Threading.Thread.CurrentThread.CurrentCulture = objCulture
    End Sub

    <Fact>
    Public Sub SemicolonAtTheStartOfAValueIsRefused()
        Dim objTimeSeries As New cpTimeSeries
        ' With "|#-#|" as the separator, a semicolon no longer splits columns, so it stays inside
        ' the value title and the bucket value, where it is refused.
        Assert.Equal(frmCheckTimeSeries.cpTypeOfMessage.cpTimeSeriesHasNoValidValueTitle, objTimeSeries.AddTitleRow("Start|#-#|End|#-#|;Value", "|#-#|"))
        Assert.Equal(frmCheckTimeSeries.cpTypeOfMessage.cpBucketValueContainsWrongCharacter, objTimeSeries.AddBucket("2015/03/01 00:00:00|#-#|2015/03/01 01:00:00|#-#|;5", "|#-#|"))
    End Sub
End Class
