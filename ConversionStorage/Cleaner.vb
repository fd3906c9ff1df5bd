Imports ConversionStorage.Domain

''' <summary>
''' Readies legacy text for the destination's varchar columns.
''' </summary>
Public Module Cleaner

    ''' <summary>
    ''' Trims the text and drops control characters and characters beyond Latin-1, which a varchar
    ''' column cannot hold; a change beyond the trim is logged with the text before and after.
    ''' Nothing becomes "".
    ''' </summary>
    Public Function cleanText(text As String, logs As List(Of ConversionLog), logTemplate As ConversionLog) As String
        If text Is Nothing Then Return String.Empty
        Dim trimmed As String = text.Trim()
        Dim cleaned As String = New String(trimmed.Where(Function(c) Not Char.IsControl(c) AndAlso AscW(c) <= 255).ToArray()).Trim()
        If cleaned <> trimmed Then
            AddLog(logs, ConversionLogWriter.CreateLogEntry(logTemplate, "Removed characters the destination cannot hold", Nothing, trimmed, cleaned, EventType.Invalid_Entry))
        End If
        Return cleaned
    End Function
End Module
