''' <summary>
''' xUnit tests of Backup mode (rbMode3). Each test builds a temp folder of durable.fse albums with
''' BackupFolder, scans it through Harness, and checks the album tree, the debug log, the details
''' list, the cover label, and the CSV and quick-list files written into the scanned folder. Of the
''' six folders that Make writes, four albums are expected in the tree, while the short and nocount
''' files show up only in the log. Tests that expect message boxes count them through
''' Harness.CloseDialogs, which closes them so that the click can return.
''' </summary>
Public Class BackupTests

    <Fact>
    Public Sub ScanBackupAddsEveryAlbumUnderItsArtist()
        Using form = Harness.ScanBackup()
            ' A two-disc album gets one node per disc, named with [n of m]. Single-disc albums
            ' keep their bare name, and the short and nocount folders add nothing.
            Assert.Equal({"Alpha/First", "Alpha/Second [1 of 2]", "Alpha/Second [2 of 2]", "Beta/Streamed"}, Harness.Tree(form))
            Assert.Equal("Artists:  2, Albums:  4", form.lblAlbumProgress.Text)
            Assert.Equal("Scan Backup", form.btnScanBackup.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AShortOrBrokenFileIsLoggedAndTheScanGoesOn()
        Using form = Harness.ScanBackup()
            Dim log = String.Join(vbLf, Harness.Items(form.lstDebug))
            Assert.Contains("FSE file is far too small, so not going to attempt to read it", log)
            Assert.Contains("Failed to parse file correctly, missing element.", log)
            Assert.Contains("nocount", log)
            Assert.Equal(4, Harness.Tree(form).Length)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingFolderIsRefused()
        Using form = Harness.Open()
            form.rbMode3.Checked = True
            form.txtFolderPath.Text = "/no/such/backup"
            ' The missing folder brings up exactly one message box, and the tree stays empty.
            Assert.Equal(1, Harness.CloseDialogs(Sub() form.btnScanBackup.PerformClick()))
            Assert.Contains("Sorry I cannot find a backup in: /no/such/backup", form.lstDebug.Items(0).ToString())
            Assert.Equal(0, form.TreeView1.Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub CancelScanStopsTheScan()
        Using form = Harness.Open()
            form.rbMode3.Checked = True
            form.txtFolderPath.Text = BackupFolder.Make()
            ' While the scan runs (the button reads Cancel Scan), each change of the progress
            ' label queues a second click with BeginInvoke, so that the click runs from the
            ' message loop during the scan rather than inside the label's event. The scan must
            ' then end with nothing added.
            AddHandler form.lblAlbumProgress.TextChanged, Sub()
                                                             If form.btnScanBackup.Text = "Cancel Scan" Then form.BeginInvoke(New Action(AddressOf form.btnScanBackup.PerformClick))
                                                         End Sub
            form.btnScanBackup.PerformClick()
            Assert.Equal(0, form.TreeView1.Nodes.Count)
            Assert.Contains("Backup scan cancelled by user clicking the cancel button!", Harness.Items(form.lstDebug)(0))
            Assert.Equal("Scan Backup", form.btnScanBackup.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SelectingAnAlbumShowsItsDetailsAndCover()
        Using form = Harness.ScanBackup()
            form.TreeView1.SelectedNode = Harness.Album(form, "Alpha", "First")
            Dim folder = Path.Combine(form.txtFolderPath.Text, "Music", "first")
            ' Expected figures from BackupFolder.Album: release date 2009-3-7 becomes 20090307;
            ' Genre: Guitar comes from Styles, and the Rock - Indie - Britpop line from Genre,
            ' MetaStyle and Style; 16 bits at 44100 Hz shows as 16bit/44.1khz; track 2 is 50 Mb
            ' and 180 + 130 = 310 s, shown as 5m10s.
            Assert.Equal({"Artist: Alpha", "Album: First", "Disk: 1 of 1", "Release date: 20090307", "Track count: 3", "Track type: FLAC",
                          "rock-id", "Genre: Guitar", "Genre: Rock - Indie - Britpop", "Sample: 16bit/44.1khz", "", "Tracks",
                          "1. Song 1 (25 Mb) - 4m5s", "2. Song 2 (50 Mb) - 5m10s", "3. Song 3 (75 Mb) - 6m15s", "", "File location:", folder},
                         Harness.Items(form.lstAlbumDetails))
            Assert.Equal("Size: 40x30", form.lblCoverSize.Text)

            form.TreeView1.SelectedNode = Harness.Album(form, "Alpha", "Second [2 of 2]")
            Assert.Equal("Disk: 2 of 2", form.lstAlbumDetails.Items(2))
            ' The second disc has no Artwork block, so the cover box must be empty.
            Assert.Null(form.pbCover.Image)
            Assert.Equal("No cover found.", form.lblCoverSize.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExportToCsvWritesAlbumsAndTracksWithoutRhapsody()
        Using form = Harness.ScanBackup()
            form.btnCreateCSV.PerformClick()
            Dim albums = File.ReadAllLines(Path.Combine(form.txtFolderPath.Text, "backup-albums.csv"))
            Dim tracks = File.ReadAllLines(Path.Combine(form.txtFolderPath.Text, "backup-tracks.csv"))
            ' The header plus the three non-Rhapsody albums: First and both discs of Second.
            Assert.Equal(4, albums.Length)
            Assert.StartsWith("""Artist"",""Album"",""Tracks""", albums(0))
            Assert.DoesNotContain(albums, Function(line) line.Contains("Streamed"))
            ' The header plus three albums of three tracks each.
            Assert.Equal(10, tracks.Length)
            ' The third track of disc 2: 3 × 26214400 = 78643200 bytes and 180 + 3 × 65 = 375
            ' seconds, with import date 2012-11-25 and release date 2009-3-7 padded to eight
            ' digits.
            Assert.Contains("""Alpha"",""Second"",""3"",""Song 3"",""3"",""2"",""2"",""20121125"",""20090307"",""16"",""44100"",""FLAC"",""78643200"",""375""", tracks)
        End Using
    End Sub

    <Fact>
    Public Sub CsvLinesQuoteEveryFieldAndPadTheDates()
        Dim folder = Path.Combine(Path.GetTempPath(), "eldelin-quoted-" & Guid.NewGuid().ToString("N"))
        ' The names hold backslash-escaped quotes, and month "" yields release date 20090007.
        BackupFolder.Add(folder, "quoted", BackupFolder.Album("The \""Q\"" Band", "Say \""Hi\""", 1, "1", "FLAC", month:=""))
        Using form = Harness.ScanBackup(folder)
            form.btnCreateCSV.PerformClick()
            Dim lines = File.ReadAllLines(Path.Combine(form.txtFolderPath.Text, "backup-albums.csv"))
            ' Captures the inside of each quoted field and treats a doubled quote as part of the
            ' field, so the comma in the joined genres does not split a column.
            Dim columns = Function(line As String) Text.RegularExpressions.Regex.Matches(line, "(^|,)""((?:[^""]|"""")*)""").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(2).Value).ToArray()
            Assert.Equal(15, columns(lines(0)).Length)
            Dim album = columns(lines(1))
            Assert.Equal(15, album.Length)
            ' Each quote in the artist and album names comes out doubled in the CSV field.
            Assert.Equal({"The """"Q"""" Band", "Say """"Hi""""", "3", "3", "1", "1", "20121125", "20090007", "rock-id", "16", "44100", "FLAC"}, album.Take(12).ToArray())
            Assert.Equal({"quoted", "Guitar,Rock - Indie - Britpop"}, album.Skip(12).Take(2).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub GenerateQuickListWritesOneLineAnAlbum()
        Using form = Harness.ScanBackup()
            form.btnQuickList.PerformClick()
            Assert.Equal({"Alpha - First", "Alpha - Second [1 of 2]", "Alpha - Second [2 of 2]", "Beta - Streamed"},
                         File.ReadAllLines(Path.Combine(form.txtFolderPath.Text, "backup-quicklist.txt")).OrderBy(Function(s) s).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ExportsOfAnEmptyTreeAreRefused()
        Using form = Harness.Open()
            form.rbMode3.Checked = True
            Assert.Equal(1, Harness.CloseDialogs(Sub() form.btnQuickList.PerformClick()))
            Assert.Contains("No albums to create a quick list from, please scan some music.", form.lstDebug.Items(0).ToString())
            Assert.Equal(1, Harness.CloseDialogs(Sub() form.btnCreateCSV.PerformClick()))
            Assert.Contains("No albums to create a CSV file from, please scan some music.", form.lstDebug.Items(0).ToString())
        End Using
    End Sub
End Class
