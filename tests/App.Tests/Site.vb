Imports System.Diagnostics
Imports Microsoft.Data.Sqlite

' A copy of the built site (src/) with a database of its own, started with the README's start
' command on a free port, shared by all tests. Its web.config also names a second database,
' "Other", for ?Conn=.
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Each run gets a fresh temporary folder, so the copied site and its databases never meet
    ''' those of another run.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "dynform-tests-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly BaseUrl As String
    Private ReadOnly Host As Process

    Public Sub New()
        Dim repo As String = AppContext.BaseDirectory
        ' Walks up from the test output folder to the repository root, which is recognised by its
        ' start.sh.
        Do Until File.Exists(Path.Combine(repo, "start.sh"))
            repo = Path.GetDirectoryName(repo)
        Loop
        Dim src As String = Path.Combine(repo, "src")
        For Each file_ As String In Directory.GetFiles(src, "*", SearchOption.AllDirectories)
            Dim relative As String = Path.GetRelativePath(src, file_)
            ' Skips build output under obj and every App_Data file except the .sql scripts, so no
            ' database or log is copied over from src.
            If relative.StartsWith("obj") OrElse (relative.StartsWith("App_Data") AndAlso Not relative.EndsWith(".sql")) Then Continue For
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(Root, relative)))
            File.Copy(file_, Path.Combine(Root, relative))
        Next
        Dim config As String = Path.Combine(Root, "web.config")
        ' Inserts the Other connection just before the closing tag; if web.config had no
        ' connectionStrings element, Replace would change nothing.
        File.WriteAllText(config, File.ReadAllText(config).Replace("</connectionStrings>",
            "<add name=""Other"" connectionString=""Data Source=|DataDirectory|/Other.db"" providerName=""Mono.Data.Sqlite""/></connectionStrings>"))
        ' Random.Next excludes its upper bound, so the port falls between 20000 and 28999.
        Dim port As Integer = New Random().Next(20000, 29000)
        BaseUrl = "http://127.0.0.1:" & port & "/"
        ' start.sh receives the port and the copied root as its two arguments.
        Host = Process.Start(New ProcessStartInfo(Path.Combine(repo, "start.sh"), {port.ToString(), Root}) With {.RedirectStandardOutput = True})
        Try
            Using client As New HttpClient()
                ' Polls Login.aspx up to 120 times with half a second between tries, about a
                ' minute. While the host is still starting, a refused connection surfaces from
                ' .Result as an AggregateException and is ignored. If no try succeeds, setup
                ' carries on anyway.
                For attempt As Integer = 1 To 120
                    Try
                        If client.GetAsync(BaseUrl & "Login.aspx").Result.IsSuccessStatusCode Then Exit For
                    Catch ex As AggregateException
                    End Try
                    Threading.Thread.Sleep(500)
                Next
            End Using
            ' The first form, shown when the designer opens: a group with a question.
            Dim designer As New Designer(Me)
            ' Seeds the content the tests expect, in this order: the form, a group in it, then a
            ' question of type "T" in that group.
            designer.NewForm("Sample")
            designer.AddGroup("Sample group")
            designer.AddQuestion("Sample group", "Sample question", "T")
        Catch
            ' An object whose constructor throws is never handed to anyone who could dispose it,
            ' so the host and folder are cleaned up here before rethrowing.
            Dispose()
            Throw
        End Try
    End Sub

    ' Runs a query on one of the site's databases (DynForm, Other) and returns the rows.
    Public Function Query(ByVal database As String, ByVal sql As String) As List(Of Object())
        Dim rows As New List(Of Object())
        Using conn As New SqliteConnection("Data Source=" & Path.Combine(Root, "App_Data", database & ".db"))
            conn.Open()
            Using cmd As SqliteCommand = conn.CreateCommand()
                cmd.CommandText = sql
                ' ExecuteReader runs every statement in the text, so a schema script followed by
                ' an insert works; only rows from statements that return results are collected.
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        ' A VB array bound is the last index, so FieldCount - 1 gives one slot per
                        ' column.
                        Dim row(reader.FieldCount - 1) As Object
                        reader.GetValues(row)
                        rows.Add(row)
                    End While
                End Using
            End Using
        End Using
        Return rows
    End Function

    Public Function LogText() As String
        Dim log As String = Path.Combine(Root, "App_Data", "DynForm.log")
        ' A missing log reads as "", so callers can still take a Substring from a length measured
        ' earlier.
        Return If(File.Exists(log), File.ReadAllText(log), "")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree that start.sh launched, so the server is gone
        ' before its folder is deleted.
        Host.Kill(True)
        Host.WaitForExit()
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' Ties the collection name "Site" to one Site instance. xUnit creates it once for every class
''' marked Collection("Site"), disposes it after them, and runs those classes one at a time.
''' </summary>
<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of Site)
End Class
