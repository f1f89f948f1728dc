' Parses a local date-time string of the form yyyy/MM/dd HH:mm:ss and converts it to UTC with the
' machine's local time zone. It then classifies the time against the spring and autumn clock
' changes, taken as the Sunday on or after 25 March at 02:00 and 25 October at 03:00. A time in
' the hour after the spring change is flagged as not existing. A time in the hour before the
' autumn change is doubtful and keeps two UTC readings, DateUTC and the one an hour later in
' DateUTCOneHourLater, so callers can choose the later one when order requires it.
Option Compare Text
Public Class cpDateTime
    Private acpTypeOfMessage As frmCheckTimeSeries.cpTypeOfMessage
    Private dtmDateLocal As DateTime
    Private dtmDateUTC As DateTime
    Private dtmDateUTCOneHourLater As DateTime
    Private dtmDateLocalOneHourLater As DateTime
    Private cpDateTimeDayLightSavingTime As frmCheckTimeSeries.cpDayLightSavingTime

    Sub New(strDate As String)
        Dim objSpecificCultureLikeInBelgium As Globalization.CultureInfo = New Globalization.CultureInfo("nl-BE")
        Dim objCurrentThreadCurrentCulture As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' The nl-BE culture is set for the whole constructor because SwitchToSummerTime and
        ' SwitchToWinterTime pass day/month/year strings that VB converts using the current
        ' culture. The caller's culture is restored at the end, which is reached after errors too
        ' since the Catch takes every exception.
        System.Threading.Thread.CurrentThread.CurrentCulture = objSpecificCultureLikeInBelgium
        Try
            DateLocal = DateTime.ParseExact(strDate, "yyyy/MM/dd HH:mm:ss", objSpecificCultureLikeInBelgium)
            acpTypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpNoProblemSoFar
            Dim dtmStartSummerTime As DateTime = SwitchToSummerTime(Year(DateLocal))
            ' From the spring switch up to 3599 seconds after it, 02:00:00 to 02:59:59, the clock
            ' time is skipped. From one hour before the autumn switch to just before it, 02:00:00
            ' to 02:59:59, it is doubtful.
            Dim dtmLastHourOfSummerTime As DateTime = DateAdd("s", +3599, dtmStartSummerTime)
            Dim dtmStartWinterTime As DateTime = SwitchToWinterTime(Year(DateLocal))
            Dim dtmJustBeforeWinterTimeStarts As DateTime = DateAdd("s", -3600, dtmStartWinterTime)
            ' Inside the summer range the skipped hour is tested first, then the doubtful hour.
            ' Anything outside the range, including exactly 03:00 on the autumn switch day, counts
            ' as winter time.
            If DateLocal >= dtmStartSummerTime And DateLocal < dtmStartWinterTime Then
                If DateLocal <= dtmLastHourOfSummerTime Then
                    DayLightSavingTime = frmCheckTimeSeries.cpDayLightSavingTime.DoesNotExist
                Else
                    If DateLocal >= dtmJustBeforeWinterTimeStarts Then
                        DayLightSavingTime = frmCheckTimeSeries.cpDayLightSavingTime.Doubt
                    Else
                        DayLightSavingTime = frmCheckTimeSeries.cpDayLightSavingTime.SummerTime
                    End If
                End If
            Else
                DayLightSavingTime = frmCheckTimeSeries.cpDayLightSavingTime.WinterTime
            End If

            Select Case DayLightSavingTime
                Case frmCheckTimeSeries.cpDayLightSavingTime.DoesNotExist
                    acpTypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpDateDoesNotExist
                Case frmCheckTimeSeries.cpDayLightSavingTime.Doubt
                    Debug.Print("I have to make an eduacated guess; I prefer the Summertime")
                    ' DateUTC is moved one hour earlier and DateLocal is recomputed from it, while
                    ' the first readings become the one-hour-later pair. For other classifications
                    ' that pair keeps the DateTime default.
                    Dim dtmDateUTCSave As DateTime = DateAdd(DateInterval.Hour, -1, dtmDateUTC)
                    Dim dtmDateLocalSave As DateTime = dtmDateUTCSave.ToLocalTime
                    Dim dtmDateLocalOneHourLaterSave As DateTime = dtmDateLocal
                    Dim dtmDateUTCOneHourLaterSave As DateTime = dtmDateUTC
                    dtmDateLocal = dtmDateLocalSave
                    dtmDateUTC = dtmDateUTCSave
                    dtmDateLocalOneHourLater = dtmDateLocalOneHourLaterSave
                    dtmDateUTCOneHourLater = dtmDateUTCOneHourLaterSave
                    Debug.Print("Local Time     : " & Format(dtmDateLocal, "dd/MM/yyyy HH:mm:ss"))
                    Debug.Print("Zomertijd?     : " & dtmDateLocal.IsDaylightSavingTime)
                    Debug.Print("My calculation : " & DayLightSavingTime.ToString)
                    Debug.Print("UTC Time       : " & Format(dtmDateUTC, "dd/MM/yyyy HH:mm:ss"))
                    Debug.Print("- But it can be also this")
                    Debug.Print("Local Time     : " & Format(dtmDateLocalOneHourLater, "dd/MM/yyyy HH:mm:ss"))
                    Debug.Print("Zomertijd?     : " & dtmDateLocalOneHourLater.IsDaylightSavingTime)
                    Debug.Print("UTC Time       : " & Format(dtmDateUTCOneHourLater, "dd/MM/yyyy HH:mm:ss"))
                    Debug.Print("-")
                Case frmCheckTimeSeries.cpDayLightSavingTime.SummerTime
                Case frmCheckTimeSeries.cpDayLightSavingTime.WinterTime
            End Select
        Catch ex As Exception
            acpTypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpDateIsWrong
        End Try
        System.Threading.Thread.CurrentThread.CurrentCulture = objCurrentThreadCurrentCulture
    End Sub

    Public Property DateLocal As DateTime
        Get
            Return dtmDateLocal
        End Get
        Set(value As DateTime)
            dtmDateLocal = value
            DateUTC = dtmDateLocal.ToUniversalTime
        End Set
    End Property

    Public Property DateUTC As DateTime
        Get
            Return dtmDateUTC
        End Get
        Set(value As DateTime)
            dtmDateUTC = value.ToUniversalTime
        End Set
    End Property

    Public ReadOnly Property DateUTCOneHourLater As DateTime
        Get
            Return dtmDateUTCOneHourLater
        End Get
    End Property

    Public Property DayLightSavingTime As frmCheckTimeSeries.cpDayLightSavingTime
        Get
            Return cpDateTimeDayLightSavingTime
        End Get
        Set(value As frmCheckTimeSeries.cpDayLightSavingTime)
            cpDateTimeDayLightSavingTime = value
        End Set
    End Property

    Public Property TypeOfMessage As frmCheckTimeSeries.cpTypeOfMessage
        Get
            Return acpTypeOfMessage
        End Get
        Set(value As frmCheckTimeSeries.cpTypeOfMessage)
            acpTypeOfMessage = value
        End Set
    End Property

    Private Function NextSunday(dtmDate As DateTime) As DateTime
        ' Weekday with vbMonday gives 1 for Monday to 7 for Sunday, so going seven days on and
        ' back by that number lands on the Sunday on or after the date, keeping the time. A
        ' Wednesday 25 March (3) moves 4 days to Sunday 29 March, and a Sunday 25 March stays put.
        Return DateAdd(DateInterval.Day, -Weekday(dtmDate, vbMonday), DateAdd(DateInterval.Day, 7, dtmDate))
    End Function

    Function SwitchToSummerTime(lngYear As Long) As DateTime
        Return NextSunday("25/03/" & lngYear & " 02:00")
    End Function

    Function SwitchToWinterTime(lngYear As Long) As DateTime
        Return NextSunday("25/10/" & lngYear & " 03:00")
    End Function


End Class
