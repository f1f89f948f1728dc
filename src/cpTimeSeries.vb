' Collects the title rows and bucket lines of a time series, validating each line as it is added
' and keeping the buckets in time order without overlap. AddBucket splits a line on the delimiter
' and lets cpBucket check its fields. It then compares the new start with the start and end of the
' last bucket kept, and appends only buckets that pass every check. Both Add methods return a
' message code, which tells the caller whether a line was refused and why.
Option Compare Text
Public Class cpTimeSeries
    Private acpBucketList As New List(Of cpBucket)
    Private acpTitleRowList As New List(Of cpTitleRow)
    Private lngMaximumNumberOfBuckets As Long = Long.MaxValue

    Public ReadOnly Property MaximumNumberOfBuckets As Long
        Get
            Return lngMaximumNumberOfBuckets
        End Get
    End Property

    Public ReadOnly Property NumberOfBuckets As Long
        Get
            Return acpBucketList.Count
        End Get
    End Property

    Public Function AddBucket(strLine As String, strDelimiter As String) As frmCheckTimeSeries.cpTypeOfMessage
        ' Lines that do not split into exactly three parts are refused before any bucket is built.
        Dim arrData() As String = Split(strLine, strDelimiter)
        Select Case arrData.GetLength(0)
            Case 3
            Case Else
                Return frmCheckTimeSeries.cpTypeOfMessage.cpBucketIsNotThreeColumns
        End Select

        If NumberOfBuckets < MaximumNumberOfBuckets Then
            Dim citmNewBucket As New cpBucket(arrData)
            Select Case citmNewBucket.TypeOfMessage
                Case frmCheckTimeSeries.cpTypeOfMessage.cpNoProblemSoFar
                    If NumberOfBuckets > 0 Then
                        ' A start earlier than the previous start is out of order, unless it lies
                        ' in the doubtful autumn hour and its reading one hour later is not before
                        ' the previous start. In that case the start object held by the new bucket
                        ' is moved to that later reading and then checked against the previous
                        ' end.
                        If citmNewBucket.BucketStartcpDateTime.DateUTC < LastBucket.BucketStartcpDateTime.DateUTC Then
                            If citmNewBucket.BucketStartcpDateTime.DayLightSavingTime = frmCheckTimeSeries.cpDayLightSavingTime.Doubt Then
                                If citmNewBucket.BucketStartcpDateTime.DateUTCOneHourLater < LastBucket.BucketStartcpDateTime.DateUTC Then
                                    Return frmCheckTimeSeries.cpTypeOfMessage.cpBucketStartDateNotSorted
                                Else
                                    citmNewBucket.BucketStartcpDateTime.DateUTC = citmNewBucket.BucketStartcpDateTime.DateUTCOneHourLater
                                    If citmNewBucket.BucketStartcpDateTime.DateUTC < LastBucket.BucketEndcpDateTime.DateUTC Then
                                        Return frmCheckTimeSeries.cpTypeOfMessage.cpBucketStartDateOverlapping
                                    End If
                                    ' Setting the end again checks it against the moved start, with its
                                    ' own later reading.
                                    citmNewBucket.BucketEnd = citmNewBucket.BucketEnd
                                    ' If re-checking the end fails, the bucket is not kept, but
                                    ' its new message is still returned below.
                                    If citmNewBucket.TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpNoProblemSoFar Then
                                        acpBucketList.Add(citmNewBucket)
                                    End If
                                End If
                            Else
                                Return frmCheckTimeSeries.cpTypeOfMessage.cpBucketStartDateNotSorted
                            End If
                        Else
                            ' A start at or after the previous start must also not precede the
                            ' previous end, so a start equal to the previous end is accepted. The
                            ' doubtful-hour correction is tried here in the same way.
                            If citmNewBucket.BucketStartcpDateTime.DateUTC < LastBucket.BucketEndcpDateTime.DateUTC Then
                                If citmNewBucket.BucketStartcpDateTime.DayLightSavingTime = frmCheckTimeSeries.cpDayLightSavingTime.Doubt Then
                                    If citmNewBucket.BucketStartcpDateTime.DateUTCOneHourLater < LastBucket.BucketEndcpDateTime.DateUTC Then
                                        Return frmCheckTimeSeries.cpTypeOfMessage.cpBucketStartDateOverlapping
                                    Else
                                        citmNewBucket.BucketStartcpDateTime.DateUTC = citmNewBucket.BucketStartcpDateTime.DateUTCOneHourLater
                                        ' Setting the end again checks it against the moved start, with its
                                        ' own later reading.
                                        citmNewBucket.BucketEnd = citmNewBucket.BucketEnd
                                        If citmNewBucket.TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpNoProblemSoFar Then
                                            acpBucketList.Add(citmNewBucket)
                                        End If
                                    End If
                                Else
                                    Return frmCheckTimeSeries.cpTypeOfMessage.cpBucketStartDateOverlapping
                                End If
                            Else
                                acpBucketList.Add(citmNewBucket)
                            End If
                        End If
                    Else
                        ' The first bucket is kept without ordering checks.
                        acpBucketList.Add(citmNewBucket)
                    End If
                Case Else
            End Select
            ' Returns the bucket's own message, so on every path cpNoProblemSoFar here means the
            ' bucket was appended and any other code means it was not.
            Return citmNewBucket.TypeOfMessage
        Else
            Return frmCheckTimeSeries.cpTypeOfMessage.cpTimeSeriesIsTooLong
        End If
    End Function

    ''' <summary>
    ''' Column count and titles are checked by cpTitleRow itself; the row is stored only when no
    ''' problem was found.
    ''' </summary>
    Public Function AddTitleRow(strLine As String, strDelimiter As String) As frmCheckTimeSeries.cpTypeOfMessage
        Dim arrData() As String = Split(strLine, strDelimiter)
        Dim citmNewTitleRow As New cpTitleRow(arrData)

        Select Case citmNewTitleRow.TypeOfMessage
            Case frmCheckTimeSeries.cpTypeOfMessage.cpNoProblemSoFar
                acpTitleRowList.Add(citmNewTitleRow)
            Case Else
        End Select
        Return citmNewTitleRow.TypeOfMessage
    End Function

    Public Function LastBucket() As cpBucket
        ' Returns Nothing when empty; AddBucket only calls it once at least one bucket is stored.
        If NumberOfBuckets > 0 Then
            Return acpBucketList.Item(CInt(NumberOfBuckets - 1))
        Else
            Return Nothing
        End If
    End Function
End Class
