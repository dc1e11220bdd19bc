'The program's jobs, run as its users run it: mono OBMERIX.exe from a copy of the build output,
'against the SQL Server stand-in of stubs/SqlServer on a free loopback port.
Public Class StandIn
    Implements IDisposable
    ''' <summary>
    ''' Starts at the build output folder; the constructor then walks Root up until it reaches the
    ''' folder holding stubs.
    ''' </summary>
    Public ReadOnly Root As String = AppContext.BaseDirectory
    Public ReadOnly Folder As String = Directory.CreateTempSubdirectory().FullName
    Public ReadOnly Port As Integer
    Private ReadOnly pServer As Process

    Public Sub New()
        ' BaseDirectory ends in a slash, so it is trimmed first; otherwise GetDirectoryName would
        ' return the same folder and the loop would never climb.
        Do Until Directory.Exists(Path.Combine(Root, "stubs"))
            Root = Path.GetDirectoryName(Root.TrimEnd("/"c))
        Loop
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start() : Port = CType(probe.LocalEndpoint, IPEndPoint).Port : probe.Stop()
        Dim start As New ProcessStartInfo("dotnet") With {.RedirectStandardOutput = True}
        For Each argument In {"run", "--project", Path.Combine(Root, "stubs", "SqlServer"), "--", Port.ToString(), Folder}
            start.ArgumentList.Add(argument)
        Next
        pServer = Process.Start(start)
        Do Until pServer.StandardOutput.ReadLine().Contains("listening")
        Loop
    End Sub

    Public Function ConnectionString(database As String) As String
        Return $"Server=127.0.0.1,{Port};User ID=sa;Password=x;Database={database}"
    End Function

    Public Function Query(database As String, sql As String) As String
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(Folder, database & ".db"))
            connection.Open()
            Return CStr(New SqliteCommand(sql, connection).ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' Kills the whole process tree, because dotnet run starts the server as a child that would
    ''' otherwise keep listening.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        pServer.Kill(True)
    End Sub
End Class

Public Class JobTests
    Implements IClassFixture(Of StandIn)
    Private ReadOnly pServer As StandIn
    ''' <summary>
    ''' xUnit builds a new JobTests for each test, so every test gets its own copy of the program
    ''' and never sees another test's Result.txt or ERRORS.LOG.
    ''' </summary>
    Private ReadOnly pProgram As String = Directory.CreateTempSubdirectory().FullName

    Public Sub New(server As StandIn)
        pServer = server
        ' Needs a Release build of src beforehand, because only this output folder is copied.
        For Each file In Directory.GetFiles(Path.Combine(server.Root, "src", "bin", "Release", "net48"))
            System.IO.File.Copy(file, Path.Combine(pProgram, Path.GetFileName(file)))
        Next
    End Sub

    Private Function Start(ParamArray arguments As String()) As Process
        Dim info As New ProcessStartInfo("mono") With {.WorkingDirectory = pProgram}
        ' Makes Mono accept Windows-style paths such as ".\job.sql".
        info.Environment("MONO_IOMAP") = "all"
        info.ArgumentList.Add(Path.Combine(pProgram, "OBMERIX.exe"))
        For Each argument In arguments
            info.ArgumentList.Add(argument)
        Next
        Return Process.Start(info)
    End Function

    Private Function Text(name As String) As String
        Dim file As String = Path.Combine(pProgram, name)
        ' Returns Nothing for a missing file, which lets tests assert that an output was never
        ' written.
        Return If(System.IO.File.Exists(file), System.IO.File.ReadAllText(file), Nothing)
    End Function

    <Fact>
    Public Sub RunsTheFileWithItsParameters()
        Dim sql As String = Path.Combine(pProgram, "people.sql")
        ' The placeholders differ in case, and the asserts below expect both to be replaced by the
        ' arguments after "0", in order.
        System.IO.File.WriteAllText(sql, "CREATE TABLE people(name TEXT, city TEXT); INSERT INTO people VALUES('@p1', '@P2');")
        Using program As Process = Start(pServer.ConnectionString("people"), sql, "0", "Anna", "Athens")
            Assert.True(program.WaitForExit(60000))
            Assert.Equal(0, program.ExitCode)
        End Using
        Assert.Equal("True", Text("Result.txt"))
        Assert.Equal("Anna,Athens", pServer.Query("people", "SELECT name || ',' || city FROM people"))
        Assert.Equal("CREATE TABLE people(name TEXT, city TEXT); INSERT INTO people VALUES('Anna', 'Athens');", Text("tmp_EXEC_SQL.sql"))
        Assert.EndsWith("THE COMMAND EXECUTED SUCCESSFULLY", Text("ERRORS.LOG"))
    End Sub

    <Fact>
    Public Sub TakesTheDefaultConnectionAndTheProgramFolder()
        System.IO.File.WriteAllText(Path.Combine(pProgram, "Default_CS.txt"), pServer.ConnectionString("default"))
        System.IO.File.WriteAllText(Path.Combine(pProgram, "job.sql"), "CREATE TABLE done(a INTEGER); INSERT INTO done VALUES(7);")
        ' With an empty connection string, the program is expected to read Default_CS.txt and
        ' resolve ".\job.sql" against its working folder.
        Using program As Process = Start("", ".\job.sql", "0")
            Assert.True(program.WaitForExit(60000))
        End Using
        Assert.Equal("True", Text("Result.txt"))
        Assert.Equal("7", pServer.Query("default", "SELECT a FROM done"))
    End Sub

    <Fact>
    Public Sub LogsAFailingStatementAndStaysOpen()
        System.IO.File.WriteAllText(Path.Combine(pProgram, "bad.sql"), "INSERT INTO nowhere VALUES(1);")
        Using program As Process = Start(pServer.ConnectionString("bad"), ".\bad.sql", "1")
            Dim waited As Integer
            ' Polls for up to about 60 seconds (600 × 100 ms), then waits 2 seconds more to show
            ' the program stays running with "1".
            Do Until Text("Result.txt") = "False" OrElse waited > 600
                Threading.Thread.Sleep(100) : waited += 1
            Loop
            Threading.Thread.Sleep(2000)
            Assert.False(program.HasExited)
            program.Kill()
        End Using
        Assert.Equal("False", Text("Result.txt"))
        Assert.Contains("GENERAL: SQLite Error 1: 'no such table: nowhere'.", Text("ERRORS.LOG"))
    End Sub

    <Theory>
    <InlineData("ERRORS.LOG", "Result.txt", "False")>
    <InlineData("Result.txt", "ERRORS.LOG", "no such table: nowhere")>
    Public Sub StaysOpenWhenTheLogOrTheResultCantBeWritten(blocked As String, written As String, says As String)
        ' A folder with that file's name makes writing the file fail, while the other output must
        ' still be written.
        Directory.CreateDirectory(Path.Combine(pProgram, blocked))
        System.IO.File.WriteAllText(Path.Combine(pProgram, "bad.sql"), "INSERT INTO nowhere VALUES(1);")
        Using program As Process = Start(pServer.ConnectionString("blocked"), ".\bad.sql", "1")
            Threading.Thread.Sleep(8000)
            Assert.False(program.HasExited)
            program.Kill()
        End Using
        Assert.Contains(says, Text(written))
    End Sub

    <Fact>
    Public Sub ShowsTheUsageWithoutASqlFile()
        Using program As Process = Start(pServer.ConnectionString("usage"))
            Threading.Thread.Sleep(5000)
            Assert.False(program.HasExited)
            program.Kill()
        End Using
        Assert.All({"Result.txt", "ERRORS.LOG", "tmp_EXEC_SQL.sql"}, Sub(name) Assert.Null(Text(name)))
        Assert.False(System.IO.File.Exists(Path.Combine(pServer.Folder, "usage.db")))
    End Sub
End Class
