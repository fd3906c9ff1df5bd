Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' What the tests share: the one thread that owns the window, the answering of modal windows, and
''' catalogs on the SQL Server stand-in that test.sh starts (SOLRALIX_TEST_SERVER, SOLRALIX_TEST_DATA).
''' </summary>
Friend Module Fixture
    Public ReadOnly Server As String = Environment.GetEnvironmentVariable("SOLRALIX_TEST_SERVER")
    Public ReadOnly DataFolder As String = Environment.GetEnvironmentVariable("SOLRALIX_TEST_DATA")
    Public ReadOnly ProjectFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Private ReadOnly mWork As New Concurrent.BlockingCollection(Of Action)
    Private ReadOnly mUiThread As Thread = StartUiThread()
    Private ReadOnly mLegacy As New Lazy(Of String)(Function() NewCatalog("Legacy", "stubs/SqlServer/Legacy.sql"))

    ''' <summary>
    ''' The sample legacy catalog, made once.
    ''' </summary>
    Public ReadOnly Property Legacy As String
        Get
            Return mLegacy.Value
        End Get
    End Property

    Private Function StartUiThread() As Thread
        Dim uiThread As New Thread(Sub()
                                       For Each work In mWork.GetConsumingEnumerable()
                                           work()
                                       Next
                                   End Sub) With {.IsBackground = True}
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        Return uiThread
    End Function

    ''' <summary>
    ''' Runs a test's steps on one thread for the whole run: My.Forms keeps a default frmMain per
    ''' thread, and a window takes its messages on the thread that made it.
    ''' </summary>
    Public Sub OnUi(steps As Action)
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        mWork.Add(Sub()
                      Try
                          steps()
                      Catch ex As Exception
                          failure = ex
                      End Try
                      done.Set()
                  End Sub)
        If Not done.Wait(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("The window's thread did not finish the test's steps.")
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Opens the window as the program starts it: a new default frmMain whose Load reads these
    ''' settings. Log and image folders are new folders named after the destination.
    ''' </summary>
    Public Function OpenMain(destination As String, Optional source As String = Nothing) As frmMain
        Global.SolraLix.My.MyProject.Forms.frmMain = Nothing
        With Global.SolraLix.My.MySettings.Default
            .DestServer = Server
            .DestDatabase = destination
            .SourceServer = Server
            .SourceData = If(source, Legacy)
            .LogFolder = NewFolder(destination & "-log")
            .ImageLocation = NewFolder(destination & "-images")
            .ImageDestLocation = NewFolder(destination & "-converted")
            .ProjectCounty = "Test"
        End With
        Dim main As frmMain = Global.SolraLix.My.MyProject.Forms.frmMain
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    Public Function NewFolder(name As String) As String
        Return Directory.CreateDirectory(Path.Combine(DataFolder, name)).FullName
    End Function

    ''' <summary>
    ''' Ticks the given section boxes, presses Convert and returns the messages shown.
    ''' </summary>
    Public Function ConvertWith(main As frmMain, ParamArray sections() As CheckBox) As List(Of String)
        For Each box In sections
            box.Checked = True
        Next
        Return Answering(AddressOf main.btnConvert.PerformClick)
    End Function

    ''' <summary>
    ''' Runs steps while a timer on the same thread answers each modal window they open: answer gets
    ''' the window first (to press its buttons); one still open after that is closed. Returns the
    ''' text of each window: a message box's message, else the window's title.
    ''' </summary>
    Public Function Answering(steps As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim answered As New HashSet(Of Form)
        Using timer As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each window In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible AndAlso Not answered.Contains(f)).ToList()
                                           answered.Add(window)
                                           Dim message As FieldInfo = window.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           texts.Add(If(message Is Nothing, window.Text, message.GetValue(window)))
                                           Try
                                               If answer IsNot Nothing Then answer(window)
                                           Finally
                                               If window.Visible AndAlso window.DialogResult = DialogResult.None Then window.Close()
                                           End Try
                                       Next
                                   End Sub
            timer.Start()
            steps()
        End Using
        Return texts
    End Function

    ''' <summary>
    ''' Clicks the window's button with this text.
    ''' </summary>
    Public Sub Press(window As Control, text As String)
        AllControls(window).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Sub

    Private Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' A private field of a framework object, for the few dialog parts a test has to type into.
    ''' </summary>
    Public Function PrivateField(owner As Object, ownerType As Type, name As String) As Object
        Return ownerType.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
    End Function

    ''' <summary>
    ''' A new catalog on the stand-in: an empty SQLite file, then each script (a .sql file of the
    ''' project or T-SQL text) run batch by batch.
    ''' </summary>
    Public Function NewCatalog(name As String, ParamArray scripts() As String) As String
        File.WriteAllBytes(Path.Combine(DataFolder, name & ".db"), {})
        Using con = Connect(name)
            For Each script In scripts
                If script.EndsWith(".sql") Then script = File.ReadAllText(Path.Combine(ProjectFolder, script))
                For Each batch In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase).Where(Function(b) b.Trim() <> "")
                    Using cmd As New SqlCommand(batch, con)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            Next
        End Using
        Return name
    End Function

    ''' <summary>
    ''' A destination catalog from src/Database/Destination.sql and any more T-SQL.
    ''' </summary>
    Public Function NewDestination(name As String, ParamArray scripts() As String) As String
        Return NewCatalog(name, {"src/Database/Destination.sql"}.Concat(scripts).ToArray())
    End Function

    Public Function Connect(catalog As String) As SqlConnection
        Dim con As New SqlConnection("Data Source=" & Server & ";Initial Catalog=" & catalog & ";Integrated Security=SSPI;")
        con.Open()
        Return con
    End Function

    ''' <summary>
    ''' The rows a query returns, its values bound as @p0, @p1, ...
    ''' </summary>
    Public Function Rows(catalog As String, sql As String, ParamArray values() As Object) As DataRow()
        Dim table As New DataTable
        Using con = Connect(catalog), adapter As New SqlDataAdapter(sql, con)
            For i = 0 To values.Length - 1
                adapter.SelectCommand.Parameters.AddWithValue("@p" & i, values(i))
            Next
            adapter.Fill(table)
        End Using
        Return table.Rows.Cast(Of DataRow)().ToArray()
    End Function

    ''' <summary>
    ''' A query's rows as text: values joined by ",", rows by "|", e.g. "Oak Hills,OAK|Riverside,RIV".
    ''' </summary>
    Public Function Query(catalog As String, sql As String, ParamArray values() As Object) As String
        Return String.Join("|", Rows(catalog, sql, values).Select(Function(r) String.Join(",", r.ItemArray)))
    End Function

    ''' <summary>
    ''' A TIFF of the given number of blank pages, made with ImageMagick (libgdiplus saves one page).
    ''' </summary>
    Public Sub MakeTiff(file As String, pages As Integer)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using magick = Process.Start(New ProcessStartInfo("convert", "-size 16x16 " & String.Join(" ", Enumerable.Repeat("xc:white", pages)) & " """ & file & """") With {.UseShellExecute = False})
            magick.WaitForExit()
        End Using
    End Sub
End Module
