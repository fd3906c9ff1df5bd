Imports ConversionStorage.Domain

''' <summary>
''' Builds ConversionLog entries from a record's log template, or writes them straight to the
''' destination.
''' </summary>
Public Class ConversionLogWriter

    ''' <summary>
    ''' A copy of logTemplate (its document, number and section) carrying this event.
    ''' </summary>
    Public Shared Function CreateLogEntry(logTemplate As ConversionLog, comment As String, ex As Exception, originalValue As String,
                                          newValue As String, type As EventType) As ConversionLog
        Return New ConversionLog With {
            .DocID = If(logTemplate Is Nothing, 0, logTemplate.DocID),
            .DocNumber = If(logTemplate Is Nothing, String.Empty, logTemplate.DocNumber),
            .ConversionSection = If(logTemplate Is Nothing, String.Empty, logTemplate.ConversionSection),
            .Comment = comment, .OriginalValue = originalValue, .NewValue = newValue,
            .Exception = If(ex Is Nothing, String.Empty, ex.Message),
            .InnerException = If(ex Is Nothing OrElse ex.InnerException Is Nothing, String.Empty, ex.InnerException.ToString()),
            .Type = type.ToString().Replace("_", " ")}
    End Function

    Public Shared Sub LogException(docID As Integer, docNumber As String, section As ConversionSections, comment As String, ex As Exception, type As EventType)
        WriteConversionLog(docID, docNumber, String.Empty, String.Empty, ex.Message,
                           If(ex.InnerException Is Nothing, String.Empty, ex.InnerException.ToString()), comment, section.ToString(), type.ToString())
    End Sub

    ''' <summary>
    ''' Adds a validation problem for one column: sEventDetails is the value as read and realData the
    ''' value used instead, if any.
    ''' </summary>
    Public Shared Sub logErrorMessages(sColumn As String, sEventType As String, sEventDescription As String, sEventResolution As String,
                                       sEventDetails As String, realData As String, logs As List(Of ConversionLog), logTemplate As ConversionLog)
        Dim log As ConversionLog = CreateLogEntry(logTemplate, sEventDescription & " (" & sColumn & "): " & sEventResolution, Nothing, sEventDetails, realData, EventType.Invalid_Entry)
        log.Type = sEventType
        AddLog(logs, log)
    End Sub
End Class
