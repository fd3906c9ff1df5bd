''' <summary>
''' Shows a conversion step's progress in frmMain.lblStatus as its message and "n of total". The
''' run is on the UI thread, so each update also lets the window process its events; that is how a
''' tick on frmMain.CheckBoxCancel reaches the conversion loops.
''' </summary>
Public Class Status
    Private iTotal As Integer
    Private iCount As Integer = 0

    Public Sub New(total As Integer)
        iTotal = total
    End Sub

    ''' <summary>
    ''' Moves on to the next row; the loops call it before the row is processed.
    ''' </summary>
    Public Sub incrementCount()
        iCount += 1
    End Sub

    Public Sub UpdateStatus(message As String, Optional bMessageOnly As Boolean = False)
        UpdateMessage(message, bMessageOnly)
    End Sub

    ''' <summary>
    ''' bMessageOnly True shows the message alone, without the count, e.g. "Conversion complete!".
    ''' </summary>
    Public Sub UpdateMessage(message As String, bMessageOnly As Boolean)
        frmMain.lblStatus.Text = If(bMessageOnly, message, message & "  (" & iCount & " of " & iTotal & ")")
        frmMain.lblStatus.Refresh()
        Application.DoEvents()
    End Sub

End Class
