Imports System.Data.SqlClient

Namespace Conversions

    ''' <summary>
    ''' Shows the destination's ConversionLog rows in LogId order. It reads through con when the
    ''' caller sets it, otherwise through its own connection to ServerName and DatabaseName.
    ''' </summary>
    Public Class frmLog
        Public ServerName As String
        Public DatabaseName As String
        Public con As SqlConnection

        Private Sub frmLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Dim logConnection As SqlConnection = con
            Dim dtLog As New DataTable

            If logConnection Is Nothing Then
                logConnection = New SqlConnection("Data Source=" & ServerName & ";Initial Catalog=" & DatabaseName & ";Integrated Security=SSPI;")
            End If
            ' Fill opens and closes a closed connection itself and leaves an open one open.
            Try
                Using da As New SqlDataAdapter("SELECT * FROM ConversionLog ORDER BY LogId", logConnection)
                    da.Fill(dtLog)
                End Using
                dgvLog.DataSource = dtLog
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Conversion log not read", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If con Is Nothing Then logConnection.Dispose()
            End Try
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            Me.Close()
        End Sub

    End Class

End Namespace
