Imports System.Data.SqlClient

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes only while mLogFileFileStream reports CanWrite; otherwise the message goes to debug
    ''' output and the log file never receives it.
    ''' </summary>
    Public Sub WriteLogEntry(msg As String)
        If (mLogFileFileStream.CanWrite) Then
            mLogFileStreamWriter.WriteLine(msg)
        Else
            Debug.WriteLine("Can't write to log")
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the area choices, the image options, the convert button and the menu
    ''' together; CheckBoxCancel is not touched here.
    ''' </summary>
    Public Sub SetFormState(Enabled As Boolean)
        grpAreas.Enabled = Enabled
        gbImageOptions.Enabled = Enabled
        btnConvert.Enabled = Enabled
        MenuStrip1.Enabled = Enabled
    End Sub

    ''' <summary>
    ''' Stores the same eleven keys that LoadSettings reads, so each text box keeps its value across
    ''' restarts; the confirmation box is shown after Save returns.
    ''' </summary>
    Public Sub SaveSettings()
        My.Settings.SourceServer = txtSrcServer.Text
        My.Settings.SourceData = txtSrcData.Text
        My.Settings.DestServer = txtDestSql.Text
        My.Settings.DestDatabase = txtDestDatabase.Text
        My.Settings.LogFolder = txtLogFolder.Text
        My.Settings.ImageLocation = txtSrcImages.Text
        My.Settings.ImageDestLocation = txtDestImages.Text
        My.Settings.SourceText = txtSrcFiles.Text
        My.Settings.SharedServer = txtSharedServer.Text
        My.Settings.SourceDataFile = txtDataFile.Text
        My.Settings.ProjectCounty = txtProjectCounty.Text
        My.Settings.Save()
        MessageBox.Show("Server settings were successfully saved", "Settings Saved", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Counterpart of SaveSettings with the same key-to-box pairs; keys that were never saved come
    ''' back as their default setting values.
    ''' </summary>
    Public Sub LoadSettings()

        txtSrcServer.Text = My.Settings.SourceServer
        txtSrcData.Text = My.Settings.SourceData
        txtDestSql.Text = My.Settings.DestServer
        txtDestDatabase.Text = My.Settings.DestDatabase

        txtLogFolder.Text = My.Settings.LogFolder
        txtSrcImages.Text = My.Settings.ImageLocation
        txtDestImages.Text = My.Settings.ImageDestLocation
        txtSrcFiles.Text = My.Settings.SourceText
        txtSharedServer.Text = My.Settings.SharedServer
        txtDataFile.Text = My.Settings.SourceDataFile
        txtProjectCounty.Text = My.Settings.ProjectCounty

    End Sub

    ''' <summary>
    ''' Opens a connection to the destination server and database and fills cboInstruments; any
    ''' failure in Open or ExecuteReader goes up to the caller.
    ''' </summary>
    Public Sub LoadInstruments()

        'SET UP CONNECTION
        Dim conn As New SqlConnection
        Dim cmd As New SqlCommand
        Dim dr As SqlDataReader
        Dim mySelectQuery As String

        Dim server As String = txtDestSql.Text
        Dim database As String = txtDestDatabase.Text
        ' [database] is replaced first, then [server]; for example, server SQL01 and database
        ' Recording give "Data Source=SQL01;Initial Catalog=Recording;Integrated Security=SSPI;",
        ' so the Windows login is used.
        Dim cnStr As String = Replace(Replace("Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;", "[database]", database), "[server]", server)
        conn.ConnectionString = cnStr
        conn.Open()
        cmd.Connection = conn

        'SET UP QUERY, LOAD UP THE INSTRUMENT DROPDOWN
        mySelectQuery = "SELECT Name FROM Instruments ORDER BY Name"
        cmd.CommandText = mySelectQuery

        'READ DATA FROM MS SQL
        dr = cmd.ExecuteReader()

        ' The list is cleared before it is refilled, so calling this again does not duplicate
        ' names; the blank item added next lets the box show no instrument.
        cboInstruments.Items.Clear()
        cboInstruments.Items.Add("")
        While dr.Read()
            ' Appending "" turns a DBNull Name into an empty string rather than failing.
            cboInstruments.Items.Add(dr("Name") & "")
        End While
        dr.Close()
        conn.Close()
    End Sub

    ''' <summary>
    ''' Follows the same connection and read steps as LoadInstruments, but reads
    ''' Departments.DeptName into cboDepartments.
    ''' </summary>
    Public Sub LoadDepartments()

        'SET UP CONNECTION
        Dim conn As New SqlConnection
        Dim cmd As New SqlCommand
        Dim dr As SqlDataReader
        Dim mySelectQuery As String

        Dim server As String = txtDestSql.Text
        Dim database As String = txtDestDatabase.Text
        Dim cnStr As String = Replace(Replace("Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;", "[database]", database), "[server]", server)
        conn.ConnectionString = cnStr
        conn.Open()
        cmd.Connection = conn

        'SET UP QUERY, LOAD UP THE DEPARTMENT DROPDOWN
        mySelectQuery = "SELECT DeptName FROM Departments ORDER BY DeptName"
        cmd.CommandText = mySelectQuery

        'READ DATA FROM MS SQL
        dr = cmd.ExecuteReader()

        cboDepartments.Items.Clear()
        cboDepartments.Items.Add("")
        While dr.Read()
            ' A null DeptName becomes an empty string through the same "" concatenation.
            cboDepartments.Items.Add(dr("DeptName") & "")
        End While
        dr.Close()
        conn.Close()
    End Sub

    ''' <summary>
    ''' Adds a blank entry and then RECORDER, MARRIAGE, MARRIAGE APPLICATIONS, BIRTH and DEATH in
    ''' that order; every test is on a non-empty constant, so all five are always added.
    ''' </summary>
    Public Sub LoadImageDepartmentList()

        cboDeptImageList.Items.Add("")
        If (Not String.IsNullOrEmpty(LAND_DEPT_NAME)) Then
            cboDeptImageList.Items.Add(LAND_DEPT_NAME)
        End If
        If (Not String.IsNullOrEmpty(MARRIAGE_DEPT_NAME)) Then
            cboDeptImageList.Items.Add(MARRIAGE_DEPT_NAME)
        End If
        If (Not String.IsNullOrEmpty(MARRIAGE_APP_DEPT_NAME)) Then
            cboDeptImageList.Items.Add(MARRIAGE_APP_DEPT_NAME)
        End If
        If (Not String.IsNullOrEmpty(BIRTH_DEPT_NAME)) Then
            cboDeptImageList.Items.Add(BIRTH_DEPT_NAME)
        End If
        If (Not String.IsNullOrEmpty(DEATH_DEPT_NAME)) Then
            cboDeptImageList.Items.Add(DEATH_DEPT_NAME)
        End If

    End Sub

    Private Sub linkSaveSettings_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        SaveSettings()
    End Sub

    ''' <summary>
    ''' Cancelling the folder dialog leaves txtSrcFiles unchanged; dlgFolder is shared with
    ''' btnLog_Click, so its last SelectedPath carries over between the two.
    ''' </summary>
    Private Sub btnSrcBrowse_Click(sender As Object, e As EventArgs) Handles btnSrcBrowse.Click
        If dlgFolder.ShowDialog() = DialogResult.OK Then
            txtSrcFiles.Text = dlgFolder.SelectedPath
        End If
    End Sub

    Private Sub btnLog_Click(sender As Object, e As EventArgs) Handles btnLog.Click
        If dlgFolder.ShowDialog() = DialogResult.OK Then
            txtLogFolder.Text = dlgFolder.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Settings must be loaded first, because the list loads below read txtDestSql and
    ''' txtDestDatabase from the boxes that LoadSettings fills.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        LoadSettings()

        ' Only the database name is tested; a blank server with a non-blank database still tries
        ' to connect.
        If (txtDestDatabase.Text <> "") Then
            LoadDepartments()
        End If

        If (txtDestDatabase.Text <> "") Then
            LoadInstruments()
        End If

        If (txtDestDatabase.Text <> "") Then
            LoadImageDepartmentList()
        End If

        ' The title reads ProjectCounty from My.Settings, not from txtProjectCounty, so unsaved
        ' edits to the box do not show here.
        Text = My.Settings.ProjectCounty & " Data and Image Conversion"
        ' A network-deployed (ClickOnce) install shows its deployment version; any other install
        ' shows the assembly product version.
        If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Then
            lblVersion.Text = "Version " & System.Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.ToString
        Else
            lblVersion.Text = "Version " & Application.ProductVersion
        End If

    End Sub

    Private Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click

        ' The box is enabled and cleared before Convert so that a user tick during the run is the
        ' only thing that can set it.
        CheckBoxCancel.Enabled = True
        CheckBoxCancel.Checked = False

        Convert()

        ' A cancel is reported only when mWarning is set: mWarning false gives "Done!" whatever
        ' the box shows, while mWarning true with the box ticked gives "Process Canceled", and
        ' without the tick gives the warning message.
        If (Not mWarning) Then
            MessageBox.Show("Done!")
        Else
            If (CheckBoxCancel.Checked = True) Then
                MessageBox.Show("Process Canceled")
            Else
                MessageBox.Show("Done, but there were warnings")
            End If
        End If

        ' Resets the box so that it cannot be ticked between runs.
        CheckBoxCancel.Enabled = False
        CheckBoxCancel.Checked = False
    End Sub

    Private Sub btnSetTestValues_Click(sender As Object, e As EventArgs) Handles btnSetTestValues.Click
        SetTestVaribleValues()
    End Sub

End Class
