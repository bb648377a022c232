' Stand-in for the music library's core server and its stores, which cannot be had here.
' Each folder named on the command line is a store, served as plain files at http://127.0.0.N:9080/
' (N = 1 for the first folder). The core listens on 127.0.0.1 at the given port and computes
' /debug/textalbums and /debug from those folders at each request.
' Start: mono LibraryServer.exe <core port> <store folder> [<store folder> ...]
Public Module LibraryServer

    Public Sub Main(args As String())
        Start(CInt(args(0)), args.Skip(1).ToArray())
        Console.WriteLine("Core at 127.0.0.1:" & args(0) & ", stores at 127.0.0.1 to 127.0.0." & (args.Length - 1) & " port 9080. Ctrl+C stops.")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts one listener a store and one for the core; returns them, so that a caller can stop them.</summary>
    Public Function Start(corePort As Integer, folders As String()) As List(Of HttpListener)
        Dim stores = folders.Select(Function(folder) Path.GetFullPath(folder)).ToArray()
        Dim listeners As New List(Of HttpListener)
        For n = 1 To stores.Length
            Dim root = stores(n - 1)
            listeners.Add(Listen("http://127.0.0." & n & ":9080/", Sub(context) ServeFile(root, context)))
        Next
        listeners.Add(Listen("http://127.0.0.1:" & corePort & "/", Sub(context) ServeCore(stores, context)))
        Return listeners
    End Function

    Private Function Listen(prefix As String, handler As Action(Of HttpListenerContext)) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Dim serve As New Threading.Thread(
            Sub()
                While listener.IsListening
                    Dim context As HttpListenerContext
                    Try
                        context = listener.GetContext()
                    Catch ex As Exception
                        Exit While
                    End Try
                    Try
                        handler(context)
                    Catch ex As Exception
                        Send(context, 500, Text.Encoding.UTF8.GetBytes(ex.Message))
                    End Try
                End While
            End Sub)
        serve.IsBackground = True
        serve.Start()
        Return listener
    End Function

    Private Sub Send(context As HttpListenerContext, status As Integer, body As Byte(), Optional type As String = "text/plain; charset=utf-8")
        context.Response.StatusCode = status
        context.Response.ContentType = type
        context.Response.ContentLength64 = body.Length
        context.Response.OutputStream.Write(body, 0, body.Length)
        context.Response.OutputStream.Close()
    End Sub

    ''' <summary>A store: the file under its folder that the path names.</summary>
    Private Sub ServeFile(root As String, context As HttpListenerContext)
        Dim file = Path.Combine(root, Uri.UnescapeDataString(context.Request.Url.AbsolutePath).TrimStart("/"c))
        If IO.File.Exists(file) Then
            Send(context, 200, IO.File.ReadAllBytes(file), If(file.EndsWith(".jpg"), "image/jpeg", "text/plain; charset=utf-8"))
        Else
            Send(context, 404, Text.Encoding.UTF8.GetBytes("Not found"))
        End If
    End Sub

    Private Sub ServeCore(stores As String(), context As HttpListenerContext)
        Select Case context.Request.Url.AbsolutePath
            Case "/debug/textalbums"
                Send(context, 200, Text.Encoding.UTF8.GetBytes(String.Join(vbLf, TextAlbums(stores))))
            Case "/debug"
                Send(context, 200, Text.Encoding.UTF8.GetBytes(Disks(stores)), "text/html; charset=utf-8")
            Case Else
                Send(context, 404, Text.Encoding.UTF8.GetBytes("Not found"))
        End Select
    End Sub

    ''' <summary>The album folders of a store: each folder under Music/music2 that holds a .fse of its own name.</summary>
    Private Function AlbumFiles(root As String) As String()
        Dim music = Path.Combine(root, "Music", "music2")
        If Not Directory.Exists(music) Then Return {}
        Return Directory.GetDirectories(music).OrderBy(Function(folder) folder).
            Select(Function(folder) Path.Combine(folder, Path.GetFileName(folder) & ".fse")).Where(AddressOf IO.File.Exists).ToArray()
    End Function

    ''' <summary>One line an album of every store: its folder URL, the artist, and the name with [n/m].</summary>
    Private Function TextAlbums(stores As String()) As List(Of String)
        Dim lines As New List(Of String)
        For n = 1 To stores.Length
            For Each file In AlbumFiles(stores(n - 1))
                Dim fse = IO.File.ReadAllText(file)
                Dim value = Function(pattern As String) Regex.Match(fse, pattern).Groups(1).Value
                lines.Add("http://127.0.0." & n & ":9080/Music/music2/" & Path.GetFileName(Path.GetDirectoryName(file)) & "/" & vbTab &
                          value("ArtistName ""(.*?)""") & vbTab & value("Album \{\s*Name ""(.*?)""") &
                          " [" & value("MediaNumber (\d+)") & "/" & value("MediaCount (\d+)") & "]")
            Next
        Next
        Return lines
    End Function

    ''' <summary>The debug page's Disks table: a row a store with its name, host, size and free space in KB.</summary>
    Private Function Disks(stores As String()) As String
        Dim page As New Text.StringBuilder("<html><body>" & vbLf & "<h2>Disks</h2><table width='80%' border='1' cellpadding='4' cellspacing='0'>" & vbLf)
        For n = 1 To stores.Length
            Dim root = stores(n - 1)
            Dim drive = DriveInfo.GetDrives().Where(Function(d) root.StartsWith(d.RootDirectory.FullName)).OrderBy(Function(d) d.RootDirectory.FullName.Length).Last()
            page.Append("<tr><td>" & Path.GetFileName(root) & "</td><td>" & root & "</td><td>127.0.0." & n & "</td><td>9080</td><td>" &
                        AlbumFiles(root).Length & "</td><td>online</td><td>" & drive.TotalSize \ 1024 & "</td><td>" & drive.AvailableFreeSpace \ 1024 & "</td></tr>" & vbLf)
        Next
        Return page.Append("</table>" & vbLf & "</body></html>" & vbLf).ToString()
    End Function
End Module
