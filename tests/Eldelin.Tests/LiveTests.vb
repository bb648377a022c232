''' <summary>Starts the stand-in core (127.0.0.1:8181) and its two sample stores for the tests of the live jobs.</summary>
Public Class LiveStub
    Implements IDisposable

    ''' <summary>
    ''' The path is found five folder levels above the folder the tests run from, so it holds only
    ''' while the build output stays at that depth.
    ''' </summary>
    Public Shared ReadOnly Stores As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/stores"))
    Private ReadOnly listeners As List(Of Net.HttpListener) = LibraryServer.LibraryServer.Start(8181, {Path.Combine(Stores, "store1"), Path.Combine(Stores, "store2")})

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing each listener also ends its serving thread, because the pending GetContext then
        ' throws.
        listeners.ForEach(Sub(listener) listener.Close())
    End Sub
End Class

''' <summary>
''' Through IClassFixture, one LiveStub serves every test in this class, so ports 8181 and 9080 are
''' bound only once.
''' </summary>
Public Class LiveTests
    Implements IClassFixture(Of LiveStub)

    ''' <summary>Opens the form in Core mode (or Store mode with a store IP) on the stub, with a new CSV folder, and scans.</summary>
    Private Shared Function Scan(Optional storeIP As String = "", Optional coreIP As String = "127.0.0.1:8181") As Eldelin.frmMain
        Dim form = Harness.Open()
        form.txtCoreIP.Text = coreIP
        ' Each scan gets its own CSV folder, because the exports and core-html_debug.txt are
        ' written there and the tests read them back.
        form.txtCSVFolder.Text = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "eldelin-csv-" & Guid.NewGuid().ToString("N"))).FullName
        If storeIP = "" Then
            form.btnScanCore.PerformClick()
        Else
            ' Store mode is selected first, because btnScanStore is shown only in that mode.
            form.rbMode2.Checked = True
            form.txtStoreIP.Text = storeIP
            form.btnScanStore.PerformClick()
        End If
        Return form
    End Function

    <Fact>
    Public Sub ScanCoreAddsTheAlbumsOfEveryStore()
        Using form = Scan()
            ' Only the two-disc album keeps its [n/m] in the node name.
            Assert.Equal({"Alpha/Blue [1/2]", "Alpha/Blue [2/2]", "Alpha/Yellow", "Beta/Green", "Gamma/Red"}, Harness.Tree(form))
            Assert.EndsWith("Total Rows Read: 5" & vbCrLf & "127.0.0.1:8181", File.ReadAllText(Path.Combine(form.txtCSVFolder.Text, "core-html_debug.txt")))
            Assert.Contains(Harness.Items(form.lstDebug), Function(line) line.EndsWith(" - Found 3 Tags"))
        End Using
    End Sub

    <Fact>
    Public Sub ScanStoreAddsOnlyThatStoresAlbums()
        Using form = Scan("127.0.0.2")
            Assert.Equal({"Alpha/Yellow", "Gamma/Red"}, Harness.Tree(form))
            form.btnQuickList.PerformClick()
            ' The quick list is named after the store address, with its dots turned into dashes.
            Assert.Equal({"Alpha - Yellow", "Gamma - Red"}, File.ReadAllLines(Path.Combine(form.txtCSVFolder.Text, "store-127-0-0-2-quicklist.txt")).OrderBy(Function(s) s).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub CoreInfoListsEveryStore()
        Using form = Harness.Open()
            form.txtCoreIP.Text = "127.0.0.1:8181"
            ' A Label has no PerformClick, so its protected OnClick is called through reflection
            ' to raise Click.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.lblCoreInfo, {EventArgs.Empty})
            Dim found = Harness.Items(form.lstDebug).Where(Function(line) line.Contains("Found Store")).Reverse().ToArray()
            Assert.Equal(2, found.Length)
            ' Sizes are shown in mb here, while the core's Disks table gives KB.
            Assert.Matches(" - Found Store: store1, 127\.0\.0\.1, Size:\d+mb, Free:\d+mb$", found(0))
            Assert.Matches(" - Found Store: store2, 127\.0\.0\.2, Size:\d+mb, Free:\d+mb$", found(1))
        End Using
    End Sub

    <Fact>
    Public Sub SelectingAStoreAlbumShowsItsDetailsTagNamesAndCover()
        Using form = Scan()
            Dim node = Harness.Album(form, "Alpha", "Blue [1/2]")
            form.TreeView1.SelectedNode = node
            ' File location is expected to be the folder of the path kept in the node's Name.
            Assert.Equal({"Artist: Alpha", "Album: Blue", "Disk: 1 of 2", "Release date: 20010601", "Track count: 2", "Track type: FLAC", "Tags: Favourite",
                          "Genre: Rock - Indie - Britpop", "Sample: 24bit/96khz", "", "Tracks", "1. Blue 1 (30 Mb) - 3m50s", "2. Blue 2 (60 Mb) - 4m20s",
                          "", "File location:", Path.GetDirectoryName(node.Name)}, Harness.Items(form.lstAlbumDetails))
            Assert.Equal("Size: 60x60", form.lblCoverSize.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AlbumsOfOneStoreShowOneAfterAnotherWithoutWaiting()
        Using form = Scan("127.0.0.1")
            Dim clock = Stopwatch.StartNew()
            For Each node In form.TreeView1.Nodes.Cast(Of TreeNode)().SelectMany(Function(artist) artist.Nodes.Cast(Of TreeNode)()).ToArray()
                form.TreeView1.SelectedNode = node
                ' The first word of the node text is the album name, before any [n/m].
                Assert.Equal("Album: " & node.Text.Split(" "c)(0), form.lstAlbumDetails.Items(1))
                Assert.Equal("Size: 60x60", form.lblCoverSize.Text)
            Next
            ' Twenty seconds is the limit for all store1 albums, each with its details and 60x60
            ' cover loaded.
            Assert.InRange(clock.Elapsed.TotalSeconds, 0, 20)
        End Using
    End Sub

    <Fact>
    Public Sub ExportsAfterACoreScanNameTheCoreAndTheTags()
        Using form = Scan()
            form.btnCreateCSV.PerformClick()
            form.btnQuickList.PerformClick()
            ' The core address keeps its colon in the file names; only the dots become dashes.
            Dim prefix = Path.Combine(form.txtCSVFolder.Text, "core-127-0-0-1:8181")
            Dim albums = File.ReadAllLines(prefix & "-albums.csv")
            ' The header plus five album rows; the tracks file holds a header and ten tracks.
            Assert.Equal(6, albums.Length)
            Assert.Contains(albums, Function(line) line.StartsWith("""Beta"",""Green"",""2"",""2"",""1"",""1"",""20120102"",""19990601"",""Favourite,Party"",""24"",""96000"",""FLAC"","))
            Assert.Equal(11, File.ReadAllLines(prefix & "-tracks.csv").Length)
            Assert.Equal(5, File.ReadAllLines(prefix & "-quicklist.txt").Length)
        End Using
    End Sub

    <Fact>
    Public Sub AnUnreachableCoreAddsNothing()
        ' Nothing listens on port 1, so the first request, to /debug/textalbums, fails and is
        ' logged.
        Using form = Scan(coreIP:="127.0.0.1:1")
            Assert.Equal(0, form.TreeView1.Nodes.Count)
            Assert.Contains(Harness.Items(form.lstDebug), Function(line) line.EndsWith(" - Failed to connect to: http://127.0.0.1:1/debug/textalbums"))
        End Using
    End Sub
End Class
