' Validates one data line of a time series, made of a start date, an end date and a value, and
' records the outcome as a single message code. The constructor passes the three fields through
' the property setters in order. Each setter trims its text, checks it and may overwrite
' TypeOfMessage. The later fields are only set while that code is still cpNoProblemSoFar. Dates
' must have the shape yyyy/MM/dd HH:mm:ss and become cpDateTime objects, whose UTC instants are
' used to compare end with start. Option Compare Text makes the string comparisons here
' case-insensitive.
Option Compare Text
Public Class cpBucket
    Private acpTypeOfMessage As frmCheckTimeSeries.cpTypeOfMessage
    Private cpdtmBucketEnd As cpDateTime
    Private cpdtmBucketStart As cpDateTime
    Private strBucketEnd As String
    Private strBucketStart As String
    Private strBucketValue As String

    ''' <summary>
    ''' Checks only the shape: a four-digit year, two digits for each other part, and one whitespace
    ''' between date and time. Values such as month 13 pass here and are rejected when cpDateTime
    ''' parses them.
    ''' </summary>
    Private Function CheckDateFormat(strDate As String) As Boolean
        Return System.Text.RegularExpressions.Regex.IsMatch(strDate, "^\d{4}\/\d{2}\/\d{2}\s\d{2}:\d{2}:\d{2}$")
    End Function

    Sub New(arrData() As String)
        Select Case arrData.GetLength(0)
            Case 3
                TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpNoProblemSoFar
                ' Start is set first because the end setter compares against the start's
                ' cpDateTime. When start fails, end and value stay unset and the start's message
                ' remains.
                BucketStart = arrData(0)
                If TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpNoProblemSoFar Then
                    BucketEnd = arrData(1)
                Else

                End If
                If TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpNoProblemSoFar Then
                    BucketValue = arrData(2)
                Else

                End If
            Case Else
                TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpTitleIsNotThreeColumns
        End Select
    End Sub

    Public Property BucketEnd As String
        Get
            Return strBucketEnd
        End Get
        Set(value As String)
            strBucketEnd = Trim(value)
            ' An empty end is accepted: the end date becomes Nothing and the message is left
            ' unchanged.
            If strBucketEnd = "" Then
                cpdtmBucketEnd = Nothing
            ElseIf CheckDateFormat(strBucketEnd) Then
                cpdtmBucketEnd = New cpDateTime(strBucketEnd)
                TypeOfMessage = cpdtmBucketEnd.TypeOfMessage
                If TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpNoProblemSoFar Then
                    If cpdtmBucketStart.DateUTC < cpdtmBucketEnd.DateUTC Then
                    Else
                        ' If the end lies in the hour before the autumn switch (Doubt), its later
                        ' reading is tried. With start 02:30 and end 02:15 in that hour, the end's
                        ' first reading precedes the start but its reading one hour later follows
                        ' it. So the end's UTC is moved there and the bucket stays valid.
                        If cpdtmBucketEnd.DayLightSavingTime = frmCheckTimeSeries.cpDayLightSavingTime.Doubt Then
                            If cpdtmBucketStart.DateUTC < cpdtmBucketEnd.DateUTCOneHourLater Then
                                cpdtmBucketEnd.DateUTC = cpdtmBucketEnd.DateUTCOneHourLater
                            Else
                                TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpBucketEndDateNotAfterStartDate
                            End If
                        Else
                            TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpBucketEndDateNotAfterStartDate
                        End If
                    End If
                Else

                End If
            Else
                TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpBucketEndDateInWrongFormat
            End If
        End Set
    End Property

    Public ReadOnly Property BucketEndcpDateTime As cpDateTime
        Get
            Return cpdtmBucketEnd
        End Get
    End Property

    Public Property BucketStart As String
        Get
            Return strBucketStart
        End Get
        Set(value As String)
            strBucketStart = Trim(value)
            ' Unlike an empty end, an empty start is an error.
            If strBucketStart = "" Then
                cpdtmBucketStart = Nothing
                TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpBucketStartDateNotThere
            ElseIf CheckDateFormat(strBucketStart) Then
                cpdtmBucketStart = New cpDateTime(strBucketStart)
                TypeOfMessage = cpdtmBucketStart.TypeOfMessage
            Else
                TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpBucketStartDateInWrongFormat
            End If
        End Set
    End Property

    Public ReadOnly Property BucketStartcpDateTime As cpDateTime
        Get
            Return cpdtmBucketStart
        End Get
    End Property

    Public Property BucketValue As String
        Get
            Return strBucketValue
        End Get
        Set(value As String)
            strBucketValue = Trim(value)
            Select Case strBucketValue
                Case ""
                    strBucketValue = ""
                    TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpBucketNoValue
                Case Else
                    ' A semicolon anywhere clears the value. No numeric check is made.
                    If value.IndexOf(";") >= 0 Then
                        strBucketValue = ""
                        TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpBucketValueContainsWrongCharacter
                    Else

                    End If
            End Select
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
End Class
