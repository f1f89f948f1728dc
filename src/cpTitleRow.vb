' Checks the header line of a time series: three columns, the first two reading Start and End, the
' third a non-empty value title without a semicolon.
Option Compare Text
Public Class cpTitleRow
    Private acpTypeOfMessage As frmCheckTimeSeries.cpTypeOfMessage
    Private strTitleBucketEnd As String
    Private strTitleBucketStart As String
    Private strTitleBucketValue As String

    ''' <summary>
    ''' All three setters run even after one fails, and each failure overwrites the message, so the
    ''' last failing column decides it. For Begin;Stop;Value the start fails first, then the end,
    ''' and cpTimeSeriesHasNoEndTitle is what remains.
    ''' </summary>
    Sub New(arrData() As String)
        Select Case arrData.GetLength(0)
            Case 3
                TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpNoProblemSoFar
                TitleBucketStart = arrData(0)
                TitleBucketEnd = arrData(1)
                TitleBucketValue = arrData(2)
            Case Else
                TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpTitleIsNotThreeColumns
        End Select
    End Sub

    Public Property TitleBucketEnd As String
        Get
            Return strTitleBucketEnd
        End Get
        Set(value As String)
            ' Matching ignores case and surrounding spaces, so end or END is accepted and stored
            ' as End; anything else leaves an empty title.
            Select Case Trim(value.ToLower)
                Case "end"
                    strTitleBucketEnd = "End"
                Case Else
                    strTitleBucketEnd = ""
                    TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpTimeSeriesHasNoEndTitle
            End Select
        End Set
    End Property

    Public Property TitleBucketStart As String
        Get
            Return strTitleBucketStart
        End Get
        Set(value As String)
            ' Stored as Start whatever its case; anything else leaves an empty title.
            Select Case Trim(value.ToLower)
                Case "start"
                    strTitleBucketStart = "Start"
                Case Else
                    strTitleBucketStart = ""
                    TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpTimeSeriesHasNoStartTitle
            End Select
        End Set
    End Property

    Public Property TitleBucketValue As String
        Get
            Return strTitleBucketValue
        End Get
        Set(value As String)
            ' A title that is empty after trimming sets cpTimeSeriesHasNoValueTitle.
            strTitleBucketValue = Trim(value)
            Select Case strTitleBucketValue
                Case ""
                    strTitleBucketValue = ""
                    TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpTimeSeriesHasNoValueTitle
                Case Else
                    ' A semicolon anywhere rejects the value title.
                    If strTitleBucketValue.IndexOf(";") >= 0 Then
                        strTitleBucketValue = ""
                        TypeOfMessage = frmCheckTimeSeries.cpTypeOfMessage.cpTimeSeriesHasNoValidValueTitle
                    Else

                    End If
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Written by each setter; the constructor's initial cpNoProblemSoFar survives only if every
    ''' column passes.
    ''' </summary>
    Public Property TypeOfMessage As frmCheckTimeSeries.cpTypeOfMessage
        Get
            Return acpTypeOfMessage
        End Get
        Set(value As frmCheckTimeSeries.cpTypeOfMessage)
            acpTypeOfMessage = value
        End Set
    End Property
End Class
