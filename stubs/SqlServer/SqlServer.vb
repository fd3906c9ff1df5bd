' Stand-in for Microsoft SQL Server as System.Data.SqlClient reaches it: a TDS 7.4 listener on
' 127.0.0.1 that signs any login in and runs SQL batches and sp_executesql calls against SQLite,
' one file DIR/<catalog>.db per catalog.
' Usage: SqlServer.exe --data DIR [--port N] [--create Name=script.sql ...]
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Mono.Data.Sqlite

Module SqlServer

    Private msDataFolder As String
    Private miNextSpid As Integer = 51

    Sub Main(args As String())
        Dim iPort As Integer = 1433
        CultureInfo.DefaultThreadCurrentCulture = CultureInfo.InvariantCulture
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        For i As Integer = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--data" : msDataFolder = Path.GetFullPath(args(i + 1))
                Case "--port" : iPort = CInt(args(i + 1))
            End Select
        Next
        Directory.CreateDirectory(msDataFolder)
        For i As Integer = 0 To args.Length - 2 Step 2
            If args(i) = "--create" Then CreateCatalog(args(i + 1).Split("="c)(0), args(i + 1).Substring(args(i + 1).IndexOf("="c) + 1))
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, iPort)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & iPort)
        Do
            Dim session As New TdsSession(listener.AcceptTcpClient(), Interlocked.Increment(miNextSpid))
            Dim worker As New Thread(AddressOf session.Run)
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    ''' <summary>
    ''' Creates catalog sName from a T-SQL script unless its file exists; a failed script leaves no file.
    ''' </summary>
    Private Sub CreateCatalog(sName As String, sScript As String)
        Dim sPath As String = Path.Combine(msDataFolder, sName & ".db")
        If File.Exists(sPath) Then Return
        Try
            Using catalog As SqliteConnection = OpenCatalog(sPath)
                For Each sStatement In TSql.Statements(File.ReadAllText(sScript))
                    Using command As New SqliteCommand(sStatement, catalog)
                        command.ExecuteNonQuery()
                    End Using
                Next
            End Using
        Catch ex As Exception
            File.Delete(sPath)
            Console.Error.WriteLine("creating " & sName & " from " & sScript & ": " & ex.Message)
            Environment.Exit(1)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a catalog file in write-ahead-log mode: a commit does not wait for the disk, and readers
    ''' do not block writers. (Mono.Data.Sqlite sets the journal mode on every open, DELETE unless told.)
    ''' </summary>
    Public Function OpenCatalog(sPath As String) As SqliteConnection
        Dim catalog As New SqliteConnection("Data Source=" & sPath & ";Journal Mode=WAL")
        catalog.Open()
        Return catalog
    End Function

    ''' <summary>
    ''' The catalog file for a login's database name, matched without case; Nothing if none.
    ''' </summary>
    Public Function CatalogPath(sName As String) As String
        Return Directory.GetFiles(msDataFolder, "*.db").FirstOrDefault(
            Function(sFile) String.Equals(Path.GetFileNameWithoutExtension(sFile), sName, StringComparison.OrdinalIgnoreCase))
    End Function
End Module
