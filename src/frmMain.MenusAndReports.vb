' Collects the main form's menu and button handlers with the routines they start. Each report
' launcher builds an SQL Server connection string with integrated security from the destination
' server and database boxes, opens it, shows the wait cursor, runs one report routine, then
' restores the cursor and closes the connection. The connection-check items try to open a
' connection to the source over OLE DB or to the destination over SqlClient, and report the
' outcome in a message box. The browse buttons copy a folder or file picked in a dialog into a
' text box, and canceling leaves the box unchanged.
Imports SolraLix.ElteRix
Imports ConversionStorage
Imports ConversionReview
Imports Microsoft.Office.Interop
Imports System.Management
Imports DocuPro
Imports System.Data.SqlClient
Imports System.IO.Compression

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Global variables"
    ''' <summary>
    ''' The run's ConversionLog.txt, opened by Convert and closed when it ends.
    ''' </summary>
    Public mLogFileFileStream As System.IO.FileStream
    Public mLogFileStreamWriter As System.IO.StreamWriter
    ''' <summary>
    ''' Set by Convert when the run was canceled or logged a problem.
    ''' </summary>
    Public mWarning As Boolean
    ''' <summary>
    ''' Handed to the log form opened from the second View Conversion Log item, while the first item
    ''' gives that form only the server and database names.
    ''' </summary>
    Public SharedConnection As SqlConnection
#End Region

#Region "Subs and Functions for Oracle"

    ''' <summary>
    ''' Blanks all nine table names and historical-index field names in one call, replacing whatever
    ''' values they held before.
    ''' </summary>
    Public Sub setODBCOtherVariables()
        militaryDischargeTable = ""
        titlesTable = ""
        historicalIndexTable = ""
        sHIListingNameFromField = ""
        sHIListingNameToField = ""
        sHIImagePathField = ""
        sHIFileNameField = ""
        sHIPageNumberField = ""
        sHIParentField = ""
    End Sub

#End Region


#Region "Common Subs and Functions"


    Private Sub txtDestDatabase_Leave(sender As Object, e As EventArgs) Handles txtDestDatabase.Leave
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The chosen folder fills the source images box; canceling the dialog leaves the current text
    ''' in place.
    ''' </summary>
    Private Sub btnImageBrowse_Click(sender As Object, e As EventArgs) Handles btnImageBrowse.Click
        If dlgFolder.ShowDialog = DialogResult.OK Then
            txtSrcImages.Text = dlgFolder.SelectedPath
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles radCopySkip.CheckedChanged

    End Sub


    ''' <summary>
    ''' Runs the document count report against the destination database and writes its output under
    ''' the folder in the log folder box.
    ''' </summary>
    Public Sub CreateDocCountReport()
        Dim con As New SqlConnection

        Dim strServer As String = txtDestSql.Text
        Dim strDatabase As String = txtDestDatabase.Text

        Dim sConnection As String
        Dim strLogFolder As String = txtLogFolder.Text

        sConnection = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        ' The placeholders are swapped for the box contents, so server SQL01 and database Records
        ' give "Data Source=SQL01;Initial Catalog=Records;Integrated Security=SSPI;".
        sConnection = sConnection.Replace("[database]", strDatabase).Replace("[server]", strServer)

        con.ConnectionString = sConnection
        ' Open runs before the Try, so if it throws, the cursor is never changed, the Finally does
        ' not run, and the exception reaches the caller.
        con.Open()

        Cursor = Cursors.WaitCursor
        Try
            DoDocCountsReport(con, strLogFolder)
        Finally
            Cursor = Cursors.Default

            con.Close()
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same connection and cursor steps as CreateDocCountReport, but runs the marriage
    ''' license balance report.
    ''' </summary>
    Public Sub CreateMarriageLicenseReport()
        Dim con As New SqlConnection

        Dim strServer As String = txtDestSql.Text
        Dim strDatabase As String = txtDestDatabase.Text

        Dim sConnection As String
        Dim strLogFolder As String = txtLogFolder.Text

        sConnection = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        sConnection = sConnection.Replace("[database]", strDatabase).Replace("[server]", strServer)

        con.ConnectionString = sConnection
        con.Open()

        Cursor = Cursors.WaitCursor
        Try
            DoMarriageLicenseBalanceReport(con, strLogFolder)
        Finally
            Cursor = Cursors.Default

            con.Close()
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same connection and cursor steps as CreateDocCountReport, but runs the titles
    ''' balancing report.
    ''' </summary>
    Public Sub CreateTitlesReport()
        Dim con As New SqlConnection

        Dim strServer As String = txtDestSql.Text
        Dim strDatabase As String = txtDestDatabase.Text

        Dim sConnection As String
        Dim strLogFolder As String = txtLogFolder.Text

        sConnection = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        sConnection = sConnection.Replace("[database]", strDatabase).Replace("[server]", strServer)

        con.ConnectionString = sConnection
        con.Open()

        Cursor = Cursors.WaitCursor
        Try
            DoTitlesBalancingReport(con, strLogFolder)
        Finally
            Cursor = Cursors.Default

            con.Close()
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same connection steps as the other launchers, and also builds a Status with
    ''' argument 0 that is passed to the conversion report along with the connection and log folder.
    ''' </summary>
    Public Sub CreateConversionReport()
        Dim con As New SqlConnection

        Dim strServer As String = txtDestSql.Text
        Dim strDatabase As String = txtDestDatabase.Text

        Dim sConnection As String
        Dim strLogFolder As String = txtLogFolder.Text

        sConnection = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        sConnection = sConnection.Replace("[database]", strDatabase).Replace("[server]", strServer)

        con.ConnectionString = sConnection
        con.Open()

        Cursor = Cursors.WaitCursor
        Dim status As New Status(0)

        Try
            DoConversionReport(con, strLogFolder, status)
        Finally
            Cursor = Cursors.Default

            con.Close()
            con.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the destination connection for FindDocumentsWithoutImages and hands the same server
    ''' and database to DataController.CreateConnectionString before the search runs.
    ''' </summary>
    Public Sub FindDocsWithoutImages()
        Dim con As New SqlConnection

        Dim strServer As String = txtDestSql.Text
        Dim strDatabase As String = txtDestDatabase.Text

        Dim sConnection As String

        sConnection = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        sConnection = sConnection.Replace("[database]", strDatabase).Replace("[server]", strServer)

        con.ConnectionString = sConnection
        con.Open()

        DataController.CreateConnectionString(strServer, strDatabase)

        Cursor = Cursors.WaitCursor

        Dim status As New Status(0)

        ' These steps are not wrapped in Try/Finally, so the cursor reset and the connection close
        ' below run only when the search returns normally.
        FindDocumentsWithoutImages(con, status)

        Cursor = Cursors.Default

        con.Close()
        con.Dispose()
    End Sub

#End Region

#Region "Common Subs and Functions"

    Private Sub btnTest_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub SaveServerSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveServerSettingsToolStripMenuItem.Click
        SaveSettings()
    End Sub

    ''' <summary>
    ''' Tests the source server with the SQLOLEDB provider: bError starts False and is set only if
    ''' Open throws, so any exception at all counts as a failed connection and its details are not
    ''' shown.
    ''' </summary>
    Private Sub CheckSourceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckSourceToolStripMenuItem.Click
        Dim sConnection As String
        Dim sServer As String = txtSrcServer.Text
        Dim sDatabase As String = txtSrcData.Text


        sConnection = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;Initial Catalog=[database];Data Source=[server];"
        sConnection = sConnection.Replace("[database]", sDatabase).Replace("[server]", sServer)
        Dim bError As Boolean
        Dim cn As New OleDb.OleDbConnection
        cn.ConnectionString = sConnection
        Try
            cn.Open()
            cn.Close()
        Catch ex As Exception
            bError = True
        End Try
        If bError Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


    End Sub

    ''' <summary>
    ''' Tests the destination with the same connection string the report launchers build, so a
    ''' success here means their Open call can succeed for the same box contents.
    ''' </summary>
    Private Sub CheckDestinationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckDestinationToolStripMenuItem.Click
        Dim sConnection As String
        Dim sServer As String = txtDestSql.Text
        Dim sDatabase As String = txtDestDatabase.Text

        sConnection = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        sConnection = sConnection.Replace("[database]", sDatabase).Replace("[server]", sServer)
        Dim bError As Boolean
        Dim cn As New SqlClient.SqlConnection
        cn.ConnectionString = sConnection
        Try
            cn.Open()
            cn.Close()
        Catch ex As Exception
            bError = True
        End Try
        If bError Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' This item and Balancing Report both start the conversion report.
    ''' </summary>
    Private Sub ReportsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReportsToolStripMenuItem.Click
        CreateConversionReport()
    End Sub

#End Region

    Private Sub radSrc_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The Using block disposes the log form when the dialog closes; this form gets no connection,
    ''' only the server and database names.
    ''' </summary>
    Private Sub ViewConversionLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewConversionLogToolStripMenuItem.Click
        Using ofrm As New Conversions.frmLog
            ofrm.ServerName = txtDestSql.Text
            ofrm.DatabaseName = txtDestDatabase.Text

            ofrm.ShowDialog()
        End Using
    End Sub

    Private Sub txtDate_Leave(sender As Object, e As EventArgs) Handles txtDate.Leave
        ' When focus leaves the box, its text is replaced with the result of AutoFormatDate.
        txtDate.Text = AutoFormatDate(txtDate.Text)
    End Sub

    Private Sub txtDate_TextChanged(sender As Object, e As EventArgs) Handles txtDate.TextChanged


    End Sub

    ''' <summary>
    ''' Unlike the first View Conversion Log item, this one also gives the form SharedConnection and
    ''' disposes it after ShowDialog returns.
    ''' </summary>
    Private Sub ViewConversionLogToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ViewConversionLogToolStripMenuItem1.Click
        Dim ofrm As New Conversions.frmLog
        ofrm.ServerName = txtDestSql.Text
        ofrm.DatabaseName = txtDestDatabase.Text
        ofrm.con = SharedConnection
        ofrm.ShowDialog()
        ofrm.Dispose()

    End Sub

    ''' <summary>
    ''' Does the same as CheckSourceToolStripMenuItem_Click for the second menu's Check Source item.
    ''' </summary>
    Private Sub CheckSourceToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CheckSourceToolStripMenuItem1.Click
        Dim sConnection As String
        Dim sServer As String = txtSrcServer.Text
        Dim sDatabase As String = txtSrcData.Text


        sConnection = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;Initial Catalog=[database];Data Source=[server];"
        sConnection = sConnection.Replace("[database]", sDatabase).Replace("[server]", sServer)
        Dim bError As Boolean
        Dim cn As New OleDb.OleDbConnection
        cn.ConnectionString = sConnection
        Try
            cn.Open()
            cn.Close()
        Catch ex As Exception
            bError = True
        End Try
        If bError Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Does the same as CheckDestinationToolStripMenuItem_Click for the second menu's Check
    ''' Destination item.
    ''' </summary>
    Private Sub CheckDestinationToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CheckDestinationToolStripMenuItem1.Click
        Dim sConnection As String
        Dim sServer As String = txtDestSql.Text
        Dim sDatabase As String = txtDestDatabase.Text

        sConnection = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
        sConnection = sConnection.Replace("[database]", sDatabase).Replace("[server]", sServer)
        Dim bError As Boolean
        Dim cn As New SqlClient.SqlConnection
        cn.ConnectionString = sConnection
        Try
            cn.Open()
            cn.Close()
        Catch ex As Exception
            bError = True
        End Try
        If bError Then
            MessageBox.Show("Could not connect to database", "Database or server not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Successfully connected to database", "Connection successful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub SaveServerSettingsToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles SaveServerSettingsToolStripMenuItem1.Click
        SaveSettings()
    End Sub

    Private Sub BalancingReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BalancingReportToolStripMenuItem.Click
        CreateConversionReport()
    End Sub

    Private Sub ExitToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem1.Click
        Me.Close()
    End Sub

    Private Sub btnFile_Click(sender As Object, e As EventArgs) Handles btnFile.Click
        If dlgFile.ShowDialog = DialogResult.OK Then
            ' SafeFileName holds only the file name and extension, so the folder of the chosen
            ' file does not go into the data file box.
            txtDataFile.Text = dlgFile.SafeFileName
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause; when it runs, it fills the log folder box that the report launchers
    ''' read as their output folder.
    ''' </summary>
    Private Sub btnLog_Click_1(sender As Object, e As EventArgs)
        If dlgFolder.ShowDialog = DialogResult.OK Then
            txtLogFolder.Text = dlgFolder.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' The chosen folder fills the destination images box; canceling leaves it unchanged.
    ''' </summary>
    Private Sub btnDestImage_Click(sender As Object, e As EventArgs) Handles btnDestImage.Click
        If dlgFolder.ShowDialog = DialogResult.OK Then
            txtDestImages.Text = dlgFolder.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' These menu items each start one report launcher, so every connection and cursor step happens
    ''' in that launcher and none happens here.
    ''' </summary>
    Private Sub DocCountReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DocCountReportToolStripMenuItem.Click
        CreateDocCountReport()
    End Sub


    Private Sub MarriageLicenseReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MarriageLicenseReportToolStripMenuItem.Click
        CreateMarriageLicenseReport()
    End Sub

    Private Sub TitlesReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TitlesReportToolStripMenuItem.Click
        CreateTitlesReport()
    End Sub

    Private Sub miDocsWithoutImages_Click(sender As Object, e As EventArgs) Handles miDocsWithoutImages.Click
        FindDocsWithoutImages()
    End Sub

    Private Sub grpDest_Enter(sender As Object, e As EventArgs)

    End Sub

    Private Sub TabPage2_Click(sender As Object, e As EventArgs) Handles TabPage2.Click

    End Sub

    Private Sub Label8_Click(sender As Object, e As EventArgs) Handles Label8.Click

    End Sub

    Private Sub chkSearch_CheckedChanged(sender As Object, e As EventArgs) Handles chkSearch.CheckedChanged

    End Sub

End Class
