' Builds a two-level tree of artists and albums from one of three sources, then shows album
' details and exports lists from it. The sources are a live core's tab-separated album listing
' fetched over HTTP, the same listing filtered to one store, or a folder tree of durable.fse
' files. Artist nodes are keyed by artist name, and each album node's Name holds the path or URL
' of its FSE file. Selecting an album and exporting to CSV both re-read that file through
' ReadFSEFile. FSE text has its line feeds swapped for "¬" before the regex helpers extract
' fields. The shared Running flag lets the scan and export loops stop: they call
' Application.DoEvents, which lets a second click on the same button clear the flag.
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.Text

Public Class frmMain
    'Browse window details
    Const WM_SETTEXT As Int32 = &HC
    ''' <summary>
    ''' The "A" alias selects the ANSI entry point, so the class and title strings are marshalled as
    ''' ANSI; here it finds the edit child of another process's main window.
    ''' </summary>
    Private Declare Function FindWindowEx Lib "user32.dll" Alias "FindWindowExA" ( _
        ByVal hWnd1 As IntPtr, _
        ByVal hWnd2 As IntPtr, _
        ByVal lpsz1 As String, _
        ByVal lpsz2 As String) As IntPtr

    ''' <summary>
    ''' Declared with a String lParam so WM_SETTEXT can pass the text directly; the ANSI alias means
    ''' non-ANSI characters in album details may not survive the transfer.
    ''' </summary>
    Private Declare Function SendMessageByString Lib "user32.dll" Alias "SendMessageA" ( _
      ByVal hwnd As IntPtr, ByVal uMsg As Int32, _
      ByVal wParam As IntPtr, ByVal lParam As String) As Int32


    ''' <summary>
    ''' Total albums expected, used as the "of N" figure in progress text; the backup counting pass
    ''' sets it, and a core scan sets it to the number of listing lines.
    ''' </summary>
    Private QAalbumCount As Integer
    ''' <summary>
    ''' Albums added to the tree by the current scan; reset when each scan starts, and used as the
    ''' total in export progress.
    ''' </summary>
    Private albumCount As Integer
    ''' <summary>
    ''' Artist nodes created by the current scan; it only increases when a new top-level key
    ''' appears.
    ''' </summary>
    Private artistCount As Integer
    ''' <summary>
    ''' Set to 1 while a scan or export runs and 0 to stop it; loops test it after DoEvents has
    ''' given a Cancel click the chance to clear it.
    ''' </summary>
    Private Running As Integer
    ''' <summary>
    ''' Set by SetMode to "core", "store", "backup" or "folder"; the quick list and CSV export use
    ''' it to pick their output folder and file stem.
    ''' </summary>
    Private CSVPrefix As String
    ''' <summary>
    ''' Output folder plus file stem; each writer appends a suffix such as "-albums.csv".
    ''' ReadCoreIP, the quick list and the export handler all overwrite it.
    ''' </summary>
    Private CSVFullPrefix As String = ""

    ''' <summary>
    ''' Maps tag ids read from each store's tag index to tag names. Only ReadTags fills it, during
    ''' core and store scans, so after a backup scan it keeps whatever the last live scan loaded.
    ''' Lookups fall back to the raw tag when an id is missing.
    ''' </summary>
    Private Tags_Dictionary As New Dictionary(Of String, String)

    ''' <summary>
    ''' Restores the saved paths and addresses into the text boxes. The fourth mode button starts
    ''' disabled, so only the core, store and backup modes can be picked.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Eldelin Library Interrogator: " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & "." & My.Application.Info.Version.Revision

        txtCSVFolder.Text = My.Settings.CSVFolder
        txtFolderPath.Text = My.Settings.FSEFolder
        txtStorePath.Text = My.Settings.StoreFolder
        txtCoreIP.Text = My.Settings.CoreIP
        txtStoreIP.Text = My.Settings.StoreIP

        lblCoverSize.Text = ""
        lblArtist.Text = "Please scan a Core, Store or Backup Folder to proceed."
        lstAlbumDetails.Visible = False
        rbMode4.Enabled = False
    End Sub

    ''' <summary>
    ''' Writes the current text box values back to user settings so the next Load restores them.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.CSVFolder = txtCSVFolder.Text
        My.Settings.FSEFolder = txtFolderPath.Text
        My.Settings.StoreFolder = txtStorePath.Text
        My.Settings.CoreIP = txtCoreIP.Text
        My.Settings.StoreIP = txtStoreIP.Text
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Resets the tree, the detail list, the debug log, the cover and the labels to the state they
    ''' have before any scan; SetMode and every scan start call it.
    ''' </summary>
    Private Sub ClearDetails()
        TreeView1.Nodes.Clear()
        lstAlbumDetails.Items.Clear()
        lstAlbumDetails.Visible = False
        lstDebug.Items.Clear()
        lblArtist.Text = "Please scan a Core, Store or Backup Folder to proceed."
        lblCoverSize.Text = ""
        lblAlbumProgress.Text = "Artists: 0, Albums: 0"
        pbCover.Image = Nothing

    End Sub

    ''' <summary>
    ''' The chosen folder is saved to settings straight away, not only when the form closes.
    ''' </summary>
    Private Sub btnSelectFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFolder.Click


        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtFolderPath.Text = FolderBrowserDialog1.SelectedPath
            My.Settings.FSEFolder = txtFolderPath.Text
            My.Settings.Save()
        End If
    End Sub
    Private Sub btnBrowseCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseCSV.Click
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtCSVFolder.Text = FolderBrowserDialog1.SelectedPath
            My.Settings.CSVFolder = txtCSVFolder.Text
            My.Settings.Save()
        End If
    End Sub
    Private Sub btnStoreFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStoreFolder.Click
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtStorePath.Text = FolderBrowserDialog1.SelectedPath
            My.Settings.StoreFolder = txtStorePath.Text
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' The same button both starts and cancels. While ReadStoresFSE runs, DoEvents lets a second
    ''' click re-enter this handler and take the cancel branch.
    ''' </summary>
    Private Sub btnScanBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScanBackup.Click

        ' This cancel branch only clears Running; the recursive readers check the flag at entry
        ' and unwind. This re-entrant call then runs the re-enable block below before the scan
        ' itself finishes.
        If btnScanBackup.Text = "Cancel Scan" Then
            Running = 0
            DebugMessage("Backup scan cancelled by user clicking the cancel button!")

        Else

            ' Trailing backslashes are removed so that later joins with "\" produce single
            ' separators.
            txtFolderPath.Text = txtFolderPath.Text.TrimEnd("\")
            txtCSVFolder.Text = txtCSVFolder.Text.TrimEnd("\")

            If My.Computer.FileSystem.DirectoryExists(txtFolderPath.Text) = False Then
                MsgBox("Sorry I cannot find a backup in: " & txtFolderPath.Text & ", please check the location is valid.")
                DebugMessage("Sorry I cannot find a backup in: " & txtFolderPath.Text & ", please check the location is valid.")
                Exit Sub

            End If

            ' Inputs are locked so that the folder and the export settings can't change under a
            ' running scan.
            btnScanBackup.Text = "Cancel Scan"
            txtFolderPath.Enabled = False
            txtCSVFolder.Enabled = False
            btnSelectFolder.Enabled = False
            btnBrowseCSV.Enabled = False
            btnCreateCSV.Enabled = False
            btnQuickList.Enabled = False
            GroupBox5.Enabled = False

            ' Counters are reset before counting; QAalbumCount must start at 0 because
            ' CountStoresFSE only adds to it.
            Running = 1
            albumCount = 0
            artistCount = 0
            QAalbumCount = 0
            TreeView1.Nodes.Clear()
            TreeView1.Sort()
            ClearDetails()
            lblArtist.Text = "Please wait, I'm working..."
            lblAlbumProgress.Text = "Counting albums, please wait..."

            DebugMessage("Counting albums in backup, this could take a while if it is a network or USB disk.")
            Application.DoEvents()
            ' Two passes over the folder tree: the first only counts durable.fse files, which
            ' gives the total shown as "of N" while the second pass parses each one.
            CountStoresFSE(txtFolderPath.Text)

            ReadStoresFSE(txtFolderPath.Text)

        End If

        ' Runs both when the scan finishes and when a cancel click re-enters the handler, so
        ' controls come back as soon as either path ends.
        txtFolderPath.Enabled = True
        txtCSVFolder.Enabled = True
        btnCreateCSV.Enabled = True
        btnSelectFolder.Enabled = True
        btnBrowseCSV.Enabled = True
        btnQuickList.Enabled = True
        GroupBox5.Enabled = True

        Running = 0
        btnScanBackup.Text = "Scan Backup"
        ' Str puts a leading space before non-negative numbers, so 12 shows as "Artists:  12" with
        ' two spaces.
        lblAlbumProgress.Text = "Artists: " & Str(artistCount) & ", Albums: " & Str(albumCount)
        lblArtist.Text = "Please Select an album."
    End Sub

    ''' <summary>
    ''' Cancels or starts a whole-core scan; it passes an empty store filter, so every listing line
    ''' is accepted.
    ''' </summary>
    Private Sub btnScanCore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScanCore.Click
        If btnScanCore.Text = "Cancel Scan" Then
            'Stop Core Scanning
            Running = 0
            DebugMessage("Core scan cancelled by user clicking the cancel button!")

        Else

            btnScanCore.Text = "Cancel Scan"
            txtCoreIP.Enabled = False
            txtCSVFolder.Enabled = False

            btnBrowseCSV.Enabled = False
            btnCreateCSV.Enabled = False
            btnQuickList.Enabled = False
            GroupBox5.Enabled = False

            Running = 1
            albumCount = 0
            artistCount = 0
            QAalbumCount = 0
            TreeView1.Nodes.Clear()
            TreeView1.Sort()
            ClearDetails()
            lblArtist.Text = "Please wait, I'm working..."

            Application.DoEvents()

            ' An empty storeFilter makes the filter test in ReadCoreIP a plain search for ":".
            ReadCoreIP(txtCoreIP.Text, "")

        End If

        txtCoreIP.Enabled = True
        txtCSVFolder.Enabled = True
        btnBrowseCSV.Enabled = True
        btnCreateCSV.Enabled = True
        btnQuickList.Enabled = True
        GroupBox5.Enabled = True

        Running = 0
        btnScanCore.Text = "Scan Core"
        lblAlbumProgress.Text = "Artists: " & Str(artistCount) & ", Albums: " & Str(albumCount)
        lblArtist.Text = "Please Select an album."
    End Sub
    ''' <summary>
    ''' Same flow as the core scan, but the store address is passed as a filter, so only albums
    ''' whose path contains "&lt;storeIP&gt;:" are added.
    ''' </summary>
    Private Sub btnScanStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScanStore.Click
        If btnScanStore.Text = "Cancel Scan" Then
            'Stop Store Scanning
            Running = 0
            DebugMessage("Core scan cancelled by user clicking the cancel button!")

        Else
            btnScanStore.Text = "Cancel Scan"
            txtCoreIP.Enabled = False
            txtCSVFolder.Enabled = False

            btnBrowseCSV.Enabled = False
            btnCreateCSV.Enabled = False
            btnQuickList.Enabled = False
            GroupBox5.Enabled = False

            Running = 1
            albumCount = 0
            artistCount = 0
            QAalbumCount = 0
            TreeView1.Nodes.Clear()
            TreeView1.Sort()
            ClearDetails()
            lblArtist.Text = "Please wait, I'm working..."

            Application.DoEvents()
            ReadCoreIP(txtCoreIP.Text, txtStoreIP.Text)
        End If

        txtCoreIP.Enabled = True
        txtCSVFolder.Enabled = True
        btnBrowseCSV.Enabled = True
        btnCreateCSV.Enabled = True
        btnQuickList.Enabled = True
        GroupBox5.Enabled = True

        Running = 0

        btnScanStore.Text = "Scan Store"
        lblAlbumProgress.Text = "Artists: " & Str(artistCount) & ", Albums: " & Str(albumCount)
        lblArtist.Text = "Please Select an album."
    End Sub

    ''' <summary>
    ''' Fetches the core's text album listing and loads the tag names, then adds one tree node per
    ''' listing line that passes the store filter. It stops early when Running drops to 0.
    ''' </summary>
    Public Sub ReadCoreIP(ByVal coreIP As String, ByVal storeFilter As String)
        ' GetFSEPage returns an empty list when the request fails, so the loop below does nothing
        ' and the counts stay at 0.
        Dim coreList As ArrayList = GetFSEPage("http://" & coreIP & "/debug/textalbums")
        Dim TheReleaseDirectory, TheReleaseName, TheFullLine, TheFullFSEPath As String
        Dim albumFields() As Object
        Dim ii As Integer

        Try
            ' Dumps the raw listing, its row count and the address to "<CSV
            ' folder>\core-html_debug.txt". A write failure is only reported, and the scan goes
            ' on.
            CSVFullPrefix = txtCSVFolder.Text.TrimEnd("\") & "\core"
            My.Computer.FileSystem.WriteAllText(CSVFullPrefix & "-html_debug.txt", Join(coreList.ToArray, vbCrLf), False)
            My.Computer.FileSystem.WriteAllText(CSVFullPrefix & "-html_debug.txt", vbCrLf & "Total Rows Read: " & coreList.Count, True)
            My.Computer.FileSystem.WriteAllText(CSVFullPrefix & "-html_debug.txt", vbCrLf & coreIP, True)

        Catch ex As Exception
            MsgBox(ex.Message)
            DebugMessage(ex.Message)
        End Try

        ' Every line counts toward the total, including lines the store filter later drops, so a
        ' store scan shows fewer added than "of N".
        QAalbumCount = coreList.Count

        DebugMessage("Albums found in core: " & coreList.Count)

        If storeFilter <> "" Then DebugMessage("Filtering for Store: " & storeFilter)
        ' The tag names must be loaded before any album is displayed or exported, because both map
        ' tag ids through Tags_Dictionary.
        ReadTags()

        For ii = 0 To coreList.Count - 1

            TheFullLine = coreList.Item(ii)
            ' Each line is tab-separated: field 0 is the album's location, field 1 the artist and
            ' field 2 the album title ending in a disk marker in square brackets.
            albumFields = Split(TheFullLine, vbTab)
            TheReleaseDirectory = albumFields.GetValue(1).ToString.Trim
            ' The title is cut one character before the last "[", which drops the space before the
            ' marker: for "Title [1/2]" the "[" is at index 6, so Substring(0, 5) gives "Title".
            TheReleaseName = albumFields.GetValue(2).ToString.Substring(0, albumFields.GetValue(2).ToString.LastIndexOf("[") - 1)
            TheFullFSEPath = albumFields.GetValue(0).ToString & albumFields.GetValue(0).ToString.TrimEnd("/").Substring(albumFields.GetValue(0).ToString.TrimEnd("/").LastIndexOf("/") + 1) & ".fse"
            ' Takes the text from the last "[" onward with spaces removed, so "[2 / 3]" becomes
            ' "[2/3]".
            Dim DiskNumber As String = albumFields.GetValue(2).ToString.Substring(albumFields.GetValue(2).ToString.LastIndexOf("[")).Replace(" ", "")

            ' Single-disk albums get no suffix; otherwise a space is prefixed, so the node reads
            ' "Title [2/3]".
            If DiskNumber = "[1/1]" Then
                DiskNumber = ""
            Else

                DiskNumber = " " & DiskNumber
            End If

            'Filter store
            If TheFullFSEPath.Contains(storeFilter & ":") Then

                ' Artists are keyed by name at the top level only, so two lines with the same
                ' artist share one node.
                If Not TreeView1.Nodes.ContainsKey(TheReleaseDirectory) Then
                    TreeView1.Nodes.Add(TheReleaseDirectory, TheReleaseDirectory)
                    artistCount = artistCount + 1
                End If

                albumCount = albumCount + 1
                ' The node's Name is the FSE location; TreeView1_AfterSelect and the CSV export
                ' hand it to ReadFSEFile. Album titles may repeat under one artist, since
                ' Nodes.Add allows duplicate keys.
                TreeView1.Nodes(TheReleaseDirectory).Nodes.Add(TheFullFSEPath, TheReleaseName & DiskNumber)

                ' The UI is pumped and the label refreshed only every 100 albums, which keeps
                ' large listings fast while still letting a Cancel click through.
                If albumCount Mod 100 = 0 Then
                    Application.DoEvents()
                    lblAlbumProgress.Text = "Adding Artists: " & Str(artistCount) & ", Albums: " & Str(albumCount) & " of " & Str(QAalbumCount)
                End If

                ' Checked after each added album, so a cancel stops the loop at the next accepted
                ' line.
                If Running = 0 Then
                    Exit For
                End If
            End If
        Next
        If storeFilter <> "" Then DebugMessage("Albums in store: " & albumCount)
        lblAlbumProgress.Text = "Adding Artists: " & Str(artistCount) & ", Albums: " & Str(albumCount) & " of " & Str(QAalbumCount)
    End Sub


    ''' <summary>
    ''' Depth-first walk that counts the durable.fse files in each subfolder of FolderName. Only
    ''' subfolders are searched, so a durable.fse directly in the starting folder is not counted.
    ''' </summary>
    Public Sub CountStoresFSE(ByVal FolderName As String)
        'Recursive

        If Running = 0 Then Exit Sub

        Dim subFolder As String
        Dim tempfileName As String

        Try
            ' Any exception, such as an unreadable folder, is swallowed, and the remaining
            ' siblings at this level are skipped with it.
            For Each subFolder In System.IO.Directory.GetDirectories(FolderName)
                For Each tempfileName In System.IO.Directory.GetFiles(subFolder, "durable.fse")
                    QAalbumCount = QAalbumCount + 1
                    ' The label is refreshed every 100 files, and the DoEvents there is what lets
                    ' a Cancel click stop the count.
                    If QAalbumCount Mod 100 = 0 Then
                        Application.DoEvents()
                        lblAlbumProgress.Text = "Found: " & Str(QAalbumCount) & " albums so far"
                    End If
                Next
                ' Recursion happens after the folder's own files are counted, so the count follows
                ' the same order as ReadStoresFSE.
                CountStoresFSE(subFolder)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same walk as CountStoresFSE, but each durable.fse found is parsed into the tree by
    ''' ScanFSEFile; folder errors are logged instead of silently dropped.
    ''' </summary>
    Public Sub ReadStoresFSE(ByVal FolderName As String)
        'Recursive

        If Running = 0 Then Exit Sub

        Dim subFolder As String
        Dim tempfileName As String
        Try
            For Each subFolder In System.IO.Directory.GetDirectories(FolderName)

                For Each tempfileName In System.IO.Directory.GetFiles(subFolder, "durable.fse")
                    ' Running is not checked per file here; a cancel takes effect when the next
                    ' recursive call starts.
                    ScanFSEFile(tempfileName)

                Next
                ReadStoresFSE(subFolder)
            Next
        Catch ex As Exception
            DebugMessage(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads one local FSE file and adds only its artist and album node; the full parse happens
    ''' later in ReadFSEFile when the album is selected or exported.
    ''' </summary>
    Public Sub ScanFSEFile(ByVal Filename As String)
        Dim fseFileConent As String = ""

        Try
            ' If reading fails, the content stays "" and the size check below ends the method.
            fseFileConent = My.Computer.FileSystem.ReadAllText(Filename, System.Text.Encoding.UTF8)
        Catch ex As Exception
            DebugMessage(Filename)
            DebugMessage("Failed to open and read file.")
        End Try

        ' Line feeds become "¬" so that the lazy ".*?" captures can span what were separate lines,
        ' and "¬" can end single-line values.
        fseFileConent = fseFileConent.Replace(vbLf, "¬")

        ' Text under 1000 characters is treated as incomplete and skipped before any parsing; this
        ' threshold is stricter than the 100 that ReadFSEFile uses.
        If fseFileConent.Length < 1000 Then
            DebugMessage(Filename)
            DebugMessage("FSE file is far too small, so not going to attempt to read it")
            Exit Sub
        End If

        Dim releaseName, releaseDir, MediaCount, MediaNumber As String

        Dim DiskNumberText As String


        Try

            ' Two steps: first the text of the first "Album {…}" block up to its first "}", then
            ' the quoted Name inside it. The artist name comes from the Artist block the same way.
            releaseName = RegExpVal("Name \""(.*?)\""\¬", RegExpVal(".Album {(.*?)}", fseFileConent))
            releaseDir = RegExpVal("Name \""(.*?)\""\¬", RegExpVal(".Artist {(.*?)}", fseFileConent))

            ' Each value is captured up to the next "¬", that is, the end of its original line.
            MediaNumber = RegExpVal("MediaNumber (.*?)¬", fseFileConent)
            MediaCount = RegExpVal("MediaCount (.*?)¬", fseFileConent)

            ' A missing MediaCount gives "", which CLng rejects, so the album goes to the catch
            ' below and is not added. For MediaNumber "2" and MediaCount "3" the suffix is " [2 of
            ' 3]".
            If CLng(MediaCount) > 1 Then
                DiskNumberText = " [" & MediaNumber + " of " & MediaCount & "]"
            Else
                DiskNumberText = ""
            End If


            If Not TreeView1.Nodes.ContainsKey(releaseDir) Then
                TreeView1.Nodes.Add(releaseDir, releaseDir)
                artistCount = artistCount + 1
            End If

            albumCount = albumCount + 1
            ' The node's Name is the file path, which ReadFSEFile later opens.
            TreeView1.Nodes(releaseDir).Nodes.Add(Filename, releaseName & DiskNumberText)

            lblAlbumProgress.Text = "Adding Artists: " & Str(artistCount) & ", Albums: " & Str(albumCount) & " of " & Str(QAalbumCount)

            ' Pumps the UI every 50 albums; this is where a Cancel click can be handled during a
            ' backup scan.
            If albumCount Mod 50 = 0 Then
                Application.DoEvents()
            End If

        Catch ex As Exception
            ' Reached when a required field is missing or not numeric; the album is left out of
            ' the tree and counts.
            DebugMessage(Filename)
            DebugMessage("Failed to parse file correctly, missing element.")
        End Try
    End Sub

    ''' <summary>
    ''' Parses one FSE document, read from disk or fetched when the path starts with "http". It then
    ''' either appends album and track rows to the CSV files ("csv") or fills the detail list and
    ''' cover ("display"); any other action only parses.
    ''' </summary>
    Public Sub ReadFSEFile(ByVal FSEPath As String, ByVal action As String)
        Dim fseFileConent As String = ""
        Dim appendLine As String
        Dim TrackList As New ArrayList
        Dim Tags_List As ArrayList
        Dim webFile As Boolean = False

        ' Live listings store URLs and folder scans store file paths, and the "http" prefix is how
        ' the two are told apart.
        If FSEPath.Substring(0, 4).ToLower = "http" Then
            fseFileConent = GetWebPage(FSEPath)
            fseFileConent = fseFileConent.Replace(vbLf, "¬")
            webFile = True
        Else

            Try
                fseFileConent = My.Computer.FileSystem.ReadAllText(FSEPath, System.Text.Encoding.UTF8)
            Catch ex As Exception
                DebugMessage(FSEPath)
                DebugMessage("Failed to open and read file.")
            End Try
            fseFileConent = fseFileConent.Replace(vbLf, "¬")
        End If

        ' GetWebPage returns "" on failure, and a failed local read leaves "", so both end here.
        If fseFileConent.Length < 100 Then
            DebugMessage(FSEPath)
            DebugMessage("FSE file is far too small, so not going to attempt to read it")
            Exit Sub
        End If

        Dim releaseName, releaseDir, artworkName, importDateExp, importFullDate, releaseFullDate, MediaCount, MediaNumber As String
        Dim releaseFullDateExp, releaseYearOnly, DiskNumberText As String
        Dim Tags, Styles, Genres, MetStyles, Styles2 As ArrayList
        Dim trackCount, ii As Integer
        Dim trackTitles, FilePaths, trackNUmbers, trackLengths, sampleRates, channelCounts, bitsPerSample, FileSizes, FileTypes As ArrayList
        Dim StyleMergeList As ArrayList
        Dim albumType As String

        Try
            'Grab Data From FSE File
            releaseDir = IIf(webFile, RegExpVal("ArtistName \""(.*?)\""¬", fseFileConent).Replace("\""", """"""), RegExpVal("Name \""(.*?)\""¬", RegExpVal(".Artist {(.*?)}", fseFileConent)).Replace("\""", """"""))
            ' The first quoted FileType in the document is taken as the album type, which the
            ' "Rhapsody" checks below compare against.
            albumType = RegExpVal("FileType \""(.*?)\""", fseFileConent)
            ' Escaped quotes \" become "" so that the name can sit inside a quoted CSV field.
            releaseName = RegExpVal("Name \""(.*?)\""¬", RegExpVal(".Album {(.*?)}", fseFileConent)).Replace("\""", """""")
            MediaNumber = RegExpVal("MediaNumber (.*?)¬", fseFileConent)
            MediaCount = RegExpVal("MediaCount (.*?)¬", fseFileConent)

            If CLng(MediaCount) > 1 Then
                DiskNumberText = " [" & MediaNumber + " of " & MediaCount & "]"
            Else
                DiskNumberText = ""
            End If

            ' Takes the first quoted string between a cover.jpg entry and the next "Size"; if
            ' either is missing the name is "" and no local cover is found.
            artworkName = RegExpVal("\""(.*?)\""", RegExpVal("cover.jpg\""(.*?)Size", fseFileConent))

            releaseFullDateExp = RegExpVal("ReleaseDate {(.*?)}", fseFileConent)
            ' Each part is left-padded and cut to width: Year "2003", Month "7" and Day "15" give
            ' "20030715", while a missing block gives "00000000".
            releaseFullDate = Microsoft.VisualBasic.Right("0000" & RegExpVal("Year (.*?)¬", releaseFullDateExp), 4) & Microsoft.VisualBasic.Right("00" & RegExpVal("Month (.*?)¬", releaseFullDateExp), 2) & Microsoft.VisualBasic.Right("00" & RegExpVal("Day (.*?)¬", releaseFullDateExp), 2)
            releaseYearOnly = Microsoft.VisualBasic.Right("0000" & RegExpVal("Year (.*?)¬", releaseFullDateExp), 4)

            importDateExp = RegExpVal("ImportDate {(.*?)}", fseFileConent)
            ' The import date is built the same way, so both columns sort as plain text.
            importFullDate = Microsoft.VisualBasic.Right("0000" & RegExpVal("Year (.*?)¬", importDateExp), 4) & Microsoft.VisualBasic.Right("00" & RegExpVal("Month (.*?)¬", importDateExp), 2) & Microsoft.VisualBasic.Right("00" & RegExpVal("Day (.*?)¬", importDateExp), 2)

            ' Web documents hold tags unquoted to the end of the line, and local files hold them
            ' quoted; the list is sorted so that the output order doesn't depend on file order.
            Tags = IIf(webFile, RegExpValArr("Tags (.*?)¬", fseFileConent), RegExpValArr("Tags \""(.*?)\""", fseFileConent))
            Tags.Sort()
            Styles = RegExpValArr("Styles \""(.*?)\""", fseFileConent)
            Genres = RegExpValArr("Genre \""(.*?)\""", fseFileConent)
            MetStyles = RegExpValArr("MetaStyle \""(.*?)\""", fseFileConent)
            ' The lookbehind excludes "MetaStyle" lines, and the space before the quote excludes
            ' "Styles" lines, so this list holds only plain Style values.
            Styles2 = RegExpValArr("(?<!Meta)Style \""(.*?)\""", fseFileConent)

            StyleMergeList = New ArrayList

            'join genre and styles.
            For ii = 0 To Genres.Count - 1
                ' The genre, meta style and style lists are paired by position: index 0 of each
                ' gives, say, "Rock - Indie - Shoegaze". Free-form Styles entries are then added
                ' whole.
                StyleMergeList.Add(Genres(ii).ToString & " - " & MetStyles(ii).ToString & " - " & Styles2(ii).ToString)
            Next

            For ii = 0 To Styles.Count - 1
                StyleMergeList.Add(Styles(ii).ToString)
            Next

            StyleMergeList.Sort()

            'Track Data
            trackTitles = IIf(webFile, RegExpValArr("Tracks {¬\s+TrackName \""(.*?)\""", fseFileConent), RegExpValArr("Tracks {¬\s+Name \""(.*?)\""", fseFileConent))
            FilePaths = RegExpValArr("FileName \""(.*?)\""", fseFileConent)
            trackNUmbers = RegExpValArr("TrackNumber (.*?)¬", fseFileConent)
            trackLengths = RegExpValArr("Length (.*?)¬", fseFileConent)
            sampleRates = RegExpValArr("SampleRate (.*?)¬", fseFileConent)
            channelCounts = RegExpValArr("ChannelCount (.*?)¬", fseFileConent)
            bitsPerSample = RegExpValArr("BitsPerSample (.*?)¬", fseFileConent)
            ' The value is captured up to a trailing letter "l" before the line end, so the digits
            ' alone reach CLng.
            FileSizes = RegExpValArr("FileSize (.*?)l¬", fseFileConent)
            FileTypes = RegExpValArr("FileType \""(.*?)\""", fseFileConent)
            ' The title count sets the number of track rows, and every other per-track list is
            ' indexed in step with it.
            trackCount = trackTitles.Count

            If action = "csv" Then

                ' Albums of this type are logged and left out of both CSV files.
                If albumType = "Rhapsody" Then
                    DebugMessage(releaseDir & "/" & releaseName & ", Skipping as a Rapshody album")
                    Exit Sub
                End If


                Try
                    ' Tag ids are swapped for names where Tags_Dictionary knows them, and kept as
                    ' they are otherwise.
                    Tags_List = New ArrayList

                    For Each tag As Object In Tags
                        If Tags_Dictionary.ContainsKey(tag.ToString) Then
                            Tags_List.Add(Tags_Dictionary.Item(tag.ToString))
                        Else
                            Tags_List.Add(tag.ToString)
                        End If
                    Next


                    'Create album CSV
                    appendLine = """" & releaseDir & """,""" & releaseName & """,""" & trackCount.ToString & """,""" & trackNUmbers(trackCount - 1).ToString & """,""" & MediaNumber & """,""" & MediaCount & """,""" &
                        importFullDate & """,""" & releaseFullDate & """,""" &
                        Join(Tags_List.ToArray, ",") & """,""" &
                         bitsPerSample(0).ToString() & """,""" &
                         sampleRates(0).ToString() & """,""" &
                         FileTypes(0).ToString() & """,""" &
                         System.IO.Path.GetDirectoryName(FSEPath).Remove(0, System.IO.Path.GetDirectoryName(FSEPath).LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1) & """,""" &
                         Join(StyleMergeList.ToArray, ",") & """,""" &
                         System.IO.Path.GetDirectoryName(FSEPath) & """" & vbCrLf

                    'Create track list CSV

                    For ii = 0 To trackCount - 1
                        ' One quoted row per track, built from the parallel lists at the same
                        ' index.
                        TrackList.Add("""" & releaseDir & """,""" & releaseName & """,""" & trackNUmbers(ii).ToString & """,""" & trackTitles(ii).ToString & """,""" & trackCount.ToString & """,""" & MediaNumber & """,""" & MediaCount & """,""" & importFullDate & """,""" & releaseFullDate & """,""" & bitsPerSample(ii).ToString & """,""" & sampleRates(ii).ToString & """,""" & FileTypes(ii).ToString & """,""" & FileSizes(ii).ToString & """,""" & trackLengths(ii).ToString & """" & vbCrLf)
                    Next
                Catch ex As System.Exception
                    ' Any missing per-track value, or an empty track list (which makes index
                    ' trackCount - 1 equal -1), lands here, and this album is skipped without
                    ' writing a partial row.
                    DebugMessage(releaseDir & "/" & releaseName & ", It appears that the track data in this album is corrupt.")
                    Exit Sub
                End Try


                Try
                    ' Rows are appended after the header lines that btnCreateCSV_Click writes at
                    ' the start of each export.
                    My.Computer.FileSystem.WriteAllText(CSVFullPrefix & "-albums.csv", appendLine, True)
                    My.Computer.FileSystem.WriteAllText(CSVFullPrefix & "-tracks.csv", Join(TrackList.ToArray, ""), True)
                Catch ex As System.Exception
                    MsgBox(ex.Message & " I'm guessing you have opened the csv file in excel whilst it is still scanning!!")
                    DebugMessage(ex.Message & " Scan terminated.")
                    ' Clearing Running makes btnCreateCSV_Click's loops stop before the next
                    ' album.
                    Running = 0

                End Try



            End If
            'End Of Write CSV

            If action = "display" Then

                'Write data to gui:
                lblArtist.Text = ""
                ' The list is rebuilt from scratch for each selection.
                lstAlbumDetails.Items.Clear()
                lstAlbumDetails.Visible = True
                lstAlbumDetails.Items.Add("Artist: " & releaseDir)
                lstAlbumDetails.Items.Add("Album: " & releaseName)
                ' Shows "Disk: 1 of 1" even for single-disk albums; only the tree and CSV labels
                ' drop the suffix.
                lstAlbumDetails.Items.Add("Disk: " & MediaNumber + " of " & MediaCount)
                lstAlbumDetails.Items.Add("Release date: " & releaseFullDate)
                lstAlbumDetails.Items.Add("Track count: " & trackTitles.Count)
                lstAlbumDetails.Items.Add("Track type: " & albumType)


                ' Names from the dictionary get a "Tags: " prefix, while unmapped tags are listed
                ' bare.
                For Each tag As Object In Tags
                    If Tags_Dictionary.ContainsKey(tag.ToString) Then
                        lstAlbumDetails.Items.Add("Tags: " & Tags_Dictionary.Item(tag.ToString))
                    Else
                        lstAlbumDetails.Items.Add(tag.ToString)
                    End If

                Next

                For Each genre In StyleMergeList
                    lstAlbumDetails.Items.Add("Genre: " & genre.ToString)
                Next

                ' Uses the first track's values: 16 bits at 44100 shows "16bit/44.1khz".
                If albumType <> "Rhapsody" Then lstAlbumDetails.Items.Add("Sample: " & bitsPerSample(0).ToString & "bit/" & CLng(sampleRates(0).ToString()) / 1000 & "khz")

                lstAlbumDetails.Items.Add("")
                lstAlbumDetails.Items.Add("Tracks")

                For ii = 0 To trackTitles.Count - 1
                    ' 5242880 bytes gives 5242880 / 1024 / 1024 = 5 → "5 Mb". A length of 245
                    ' gives 245 \ 60 = 4 and 245 Mod 60 = 5 → "4m5s".
                    lstAlbumDetails.Items.Add(trackNUmbers(ii).ToString & ". " & trackTitles(ii).ToString & " (" & Math.Round(CLng(FileSizes(ii).ToString()) / 1024 / 1024, 1) & " Mb) - " & (CLng(trackLengths(ii).ToString()) \ 60) & "m" & CLng(trackLengths(ii).ToString()) Mod 60 & "s")
                Next

                lstAlbumDetails.Items.Add("")
                lstAlbumDetails.Items.Add("File location:")
                lstAlbumDetails.Items.Add(System.IO.Path.GetDirectoryName(FSEPath))

                If webFile Then
                    Dim coverURL As String = FSEPath.Substring(0, FSEPath.LastIndexOf("/")) & "/cover.jpg"
                    pbCover.Image = GetWebImage(coverURL)
                Else

                    If My.Computer.FileSystem.FileExists(System.IO.Path.GetDirectoryName(FSEPath) & "\" & artworkName) Then
                        ' The file is read through a stream that the Using block closes, and the
                        ' copy made on the next line stays usable after it closes.
                        Using fs As New System.IO.FileStream(System.IO.Path.GetDirectoryName(FSEPath) & "\" & artworkName, IO.FileMode.Open, IO.FileAccess.Read)
                            ' The copy keeps the image usable once the file is closed.
                            pbCover.Image = New System.Drawing.Bitmap(Image.FromStream(fs))
                        End Using
                    Else
                        pbCover.Image = Nothing
                    End If

                End If

                ' A missing cover or a failed download leaves Image as Nothing, which this label
                ' reports.
                If pbCover.Image IsNot Nothing Then

                    lblCoverSize.Text = "Size: " & pbCover.Image.Width & "x" & pbCover.Image.Height

                Else

                    lblCoverSize.Text = "No cover found."

                End If

            End If

        Catch ex As Exception
            DebugMessage(FSEPath)
            DebugMessage("Failed to parse file correctly, missing element." & ex.Message)
        End Try

    End Sub
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        ' Level 1 nodes are albums, whose Name is the FSE location; choosing an artist node clears
        ' the detail panel.
        If TreeView1.SelectedNode.Level = 1 Then
            ReadFSEFile(TreeView1.SelectedNode.Name, "display")
            Exit Sub
        Else
            lstAlbumDetails.Items.Clear()
            lstAlbumDetails.Visible = False
            lblArtist.Text = "Please Select an album."
            lblCoverSize.Text = ""
            pbCover.Image = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Returns group 1 of the first match, or "" when there is no match, so callers get empty
    ''' strings instead of exceptions for missing fields.
    ''' </summary>
    Public Function RegExpVal(ByVal strPattern As String, ByVal strString As String) As String
        Dim MyRegExp As New Regex(strPattern)
        Dim ourMatch As Match = MyRegExp.Match(strString)
        RegExpVal = ourMatch.Groups(1).Value
    End Function
    ''' <summary>
    ''' Collects group 1 of every match in order; with no match it returns an empty list, which the
    ''' index-based callers then depend on.
    ''' </summary>
    Public Function RegExpValArr(ByVal strPattern As String, ByVal strString As String) As ArrayList
        Dim MyRegExp As New Regex(strPattern)
        Dim ourMatches As MatchCollection = MyRegExp.Matches(strString)
        Dim aryListOut As New ArrayList

        For Each ourMatch As Match In ourMatches
            aryListOut.Add(ourMatch.Groups(1).ToString)
        Next
        Return aryListOut
    End Function

    '-------------------Browser Mode------------------

    Private Sub rbMode1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMode1.CheckedChanged
        ' CheckedChanged fires for the button being cleared as well as the one being set, so the
        ' Checked test makes only the new choice call SetMode.
        If rbMode1.Checked Then
            'Core Mode
            Me.SetMode("Core")

        End If
    End Sub

    Private Sub rbMode2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMode2.CheckedChanged
        If rbMode2.Checked Then
            'Store Mode
            Me.SetMode("Store")
        End If
    End Sub

    Private Sub rbMode3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMode3.CheckedChanged
        If rbMode3.Checked Then
            'Backup Mode
            Me.SetMode("Backup")
        End If
    End Sub

    Private Sub rbMode4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMode4.CheckedChanged
        If rbMode4.Checked Then
            'Disk Mode
            Me.SetMode("Folder")
        End If
    End Sub

    ''' <summary>
    ''' Hides every source-specific control, then shows only those for the chosen mode, and records
    ''' the prefix that the export and quick list use. It also clears the tree, so switching mode
    ''' discards the last scan.
    ''' </summary>
    Private Sub SetMode(ByVal BrowseMode As String)
        ClearDetails()
        txtFolderPath.Visible = False
        btnSelectFolder.Visible = False

        txtStorePath.Visible = False
        btnStoreFolder.Visible = False

        txtCoreIP.Visible = False
        lblCore.Visible = False
        txtStoreIP.Visible = False
        lblStore.Visible = False

        lblCoreInfo.Visible = False
        btnScanBackup.Visible = False
        btnScanCore.Visible = False
        btnScanStore.Visible = False

        ' Any other value leaves every source control hidden and CSVPrefix unchanged.
        Select Case BrowseMode
            Case "Core"

                GroupBox1.Text = "Browse Live Core"
                txtCoreIP.Visible = True
                lblCore.Visible = True

                btnScanCore.Visible = True
                lblCoreInfo.Visible = True
                CSVPrefix = "core"


            Case "Store"

                GroupBox1.Text = "Browse Live Store"
                txtCoreIP.Visible = True
                lblCore.Visible = True
                txtStoreIP.Visible = True
                lblStore.Visible = True

                btnScanStore.Visible = True
                lblCoreInfo.Visible = True
                CSVPrefix = "store"


            Case "Backup"

                GroupBox1.Text = "Backup Folder"
                txtFolderPath.Visible = True
                btnSelectFolder.Visible = True
                btnScanBackup.Visible = True
                CSVPrefix = "backup"

            Case "Folder"

                GroupBox1.Text = "Browse Store Folder"

                txtStorePath.Visible = True
                btnStoreFolder.Visible = True
                ' "folder" matches none of the prefix tests in the export handlers, so no output
                ' path is set for this mode.
                CSVPrefix = "folder"


        End Select
    End Sub

    '------------------------------Buttons----------------------------------
    Private Sub btnQuickList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuickList.Click
        ' Writes "Artist - Album" lines for every album in the tree, in tree order, to a text file
        ' beside the CSV output.
        Dim ListOut As New ArrayList

        If TreeView1.Nodes.Count = 0 Then
            MsgBox("Please scan some music before trying to generate a quick list.")
            DebugMessage("No albums to create a quick list from, please scan some music.")
            Exit Sub
        End If

        DebugMessage("Creating quicklist.")

        ' The tree is exactly two levels deep, so two nested loops reach every album.
        For Each Node As TreeNode In TreeView1.Nodes
            For Each Node2 As TreeNode In Node.Nodes
                ListOut.Add(Node.Text & " - " & Node2.Text)
            Next
        Next

        Try

            If CSVPrefix = "core" Then CSVFullPrefix = txtCSVFolder.Text.TrimEnd("\") & "\core-" & txtCoreIP.Text.Replace(".", "-")
            If CSVPrefix = "store" Then CSVFullPrefix = txtCSVFolder.Text.TrimEnd("\") & "\store-" & txtStoreIP.Text.Replace(".", "-")
            ' Backup lists are written into the backup folder itself, not the CSV folder.
            If CSVPrefix = "backup" Then CSVFullPrefix = txtFolderPath.Text.TrimEnd("\") & "\backup"
            My.Computer.FileSystem.WriteAllText(CSVFullPrefix & "-quicklist.txt", Join(ListOut.ToArray, vbCrLf), False)
        Catch ex As System.Exception
            MsgBox(ex.Message)
            DebugMessage(ex.Message & " Scan terminated.")
            Exit Sub
        End Try

        DebugMessage("Quicklist saved to: " & CSVFullPrefix & "-quicklist.txt")

    End Sub


    ''' <summary>
    ''' Starts or cancels an export. It writes the header rows, then calls ReadFSEFile in "csv" mode
    ''' for every album node in tree order, pumping the UI every 5 albums so Cancel can be clicked.
    ''' </summary>
    Private Sub btnCreateCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateCSV.Click

        Dim scanCount As Integer = 0
        Dim TargetCSVPath As String = ""
        Dim ArtistNode As TreeNode
        Dim AlbumNode As TreeNode


        ' Checked before the cancel test, so even a cancel click needs a non-empty tree, which a
        ' running export always has.
        If TreeView1.Nodes.Count = 0 Then
            MsgBox("Please scan some music before trying to generate a CSV export.")
            DebugMessage("No albums to create a CSV file from, please scan some music.")
            Exit Sub
        End If

        If btnCreateCSV.Text = "Cancel Export" Then
            Running = 0
            DebugMessage("CSV cancelled by clicking the cancel button!")
        Else

            'Check CSV Folder Exists:
            If CSVPrefix = "core" Then TargetCSVPath = txtCSVFolder.Text.TrimEnd("\")
            If CSVPrefix = "store" Then TargetCSVPath = txtCSVFolder.Text.TrimEnd("\")
            ' Backup exports go into the backup folder; for any other prefix TargetCSVPath stays
            ' "", and the existence check below stops the export.
            If CSVPrefix = "backup" Then TargetCSVPath = txtFolderPath.Text.TrimEnd("\")

            If My.Computer.FileSystem.DirectoryExists(TargetCSVPath) = False Then
                MsgBox("Sorry the CSV folder: " & TargetCSVPath & " does not exist, please create it.")
                DebugMessage("Sorry the CSV folder: " & TargetCSVPath & " does not exist, please create it.")
                Exit Sub
            End If

            ' Sets the file stem in the same way as the quick list, so both outputs for one source
            ' share a prefix.
            If CSVPrefix = "core" Then CSVFullPrefix = TargetCSVPath & "\core-" & txtCoreIP.Text.Replace(".", "-")
            If CSVPrefix = "store" Then CSVFullPrefix = TargetCSVPath & "\store-" & txtStoreIP.Text.Replace(".", "-")
            If CSVPrefix = "backup" Then CSVFullPrefix = TargetCSVPath & "\backup"

            btnCreateCSV.Text = "Cancel Export"
            txtCoreIP.Enabled = False
            txtCSVFolder.Enabled = False
            txtStoreIP.Enabled = False
            txtFolderPath.Enabled = False

            btnQuickList.Enabled = False
            btnBrowseCSV.Enabled = False
            btnSelectFolder.Enabled = False
            btnScanBackup.Enabled = False
            btnScanCore.Enabled = False
            btnScanStore.Enabled = False
            GroupBox5.Enabled = False

            Running = 1

            Try
                DebugMessage("Writing CSV Files to: " & CSVFullPrefix)

                ' These writes overwrite both files, which makes each export start fresh;
                ' ReadFSEFile then only appends.
                My.Computer.FileSystem.WriteAllText(CSVFullPrefix & "-albums.csv", """Artist"",""Album"",""Tracks"",""Last Track"",""Disk Number"",""Disks Count"",""Import"",""Release"",""Tags"",""Bits"",""Sample"",""Type"",""FSE"",""Genre"",""Path""" & vbCrLf, False)
                My.Computer.FileSystem.WriteAllText(CSVFullPrefix & "-tracks.csv", """Artist"",""Album"",""Track Number"",""Track"",""Tracks"",""Disk Number"",""Disks Count"",""Import"",""Release"",""Bits"",""Sample"",""Type"",""Size"",""Length""" & vbCrLf, False)
            Catch ex As System.Exception
                MsgBox(ex.Message)
                DebugMessage(ex.Message & " Scan terminated.")
                ' A header write failure clears Running, so both loops below exit at once and the
                ' re-enable block runs.
                Running = 0
            End Try


            ' Running is checked before each artist and each album, which is how both Cancel and a
            ' failed row write stop the export.
            For Each ArtistNode In TreeView1.Nodes
                If Running = 0 Then Exit For
                For Each AlbumNode In ArtistNode.Nodes
                    If Running = 0 Then Exit For
                    scanCount = scanCount + 1

                    ' Each album file is re-read and re-parsed here; nothing from the scan beyond
                    ' the node's Name is reused.
                    ReadFSEFile(AlbumNode.Name, "csv")

                    lblAlbumProgress.Text = "Artists: " & Str(artistCount) & ", Exporting Album: " & scanCount & " of " & Str(albumCount)
                    If scanCount Mod 5 = 0 Then Application.DoEvents()
                Next
            Next
        End If

        txtCoreIP.Enabled = True
        txtCSVFolder.Enabled = True
        txtStoreIP.Enabled = True
        txtFolderPath.Enabled = True
        btnQuickList.Enabled = True
        btnBrowseCSV.Enabled = True
        btnSelectFolder.Enabled = True
        btnScanBackup.Enabled = True
        btnScanCore.Enabled = True
        btnScanStore.Enabled = True

        GroupBox5.Enabled = True

        Running = 0
        btnCreateCSV.Text = "Export to CSV"
        lblAlbumProgress.Text = "Artists: " & Str(artistCount) & ", Albums: " & Str(albumCount)
    End Sub

    ''' <summary>
    ''' Fetches a URL line by line into a list, for the core's album listing. On any failure it logs
    ''' and returns what was read so far, possibly nothing.
    ''' </summary>
    Public Function GetFSEPage(ByVal fullURL As String) As ArrayList
        Dim aryListOut As New ArrayList

        DebugMessage("Initialising core read from: " & fullURL)
        Application.DoEvents()
        Try
            'Get file from url....
            Dim myRequest As HttpWebRequest = WebRequest.Create(fullURL)
            Dim myResponse As HttpWebResponse = myRequest.GetResponse()
            Using myReader As New IO.StreamReader(myResponse.GetResponseStream)

            DebugMessage("Reading core.")
            Application.DoEvents()
            ' A read error stops the loop but keeps the lines already collected.
            Do While myReader.EndOfStream = False
                Try
                    aryListOut.Add(myReader.ReadLine())
                Catch ex As Exception
                    Exit Do
                End Try
            Loop
            End Using

        Catch ex As Exception
            DebugMessage(ex.Message)
            DebugMessage("Failed to connect to: " & fullURL)
        End Try

        DebugMessage("Read core.")
        Application.DoEvents()
        Return aryListOut
    End Function

    ''' <summary>
    ''' Reads a fixed local text file line by line into a list, shaped like GetFSEPage's result.
    ''' </summary>
    Function loadTestFSEPage() As ArrayList
        Dim aryListOut As New ArrayList
        Dim myReader As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader("t:\\textalbums-tester.txt")
        Do While myReader.EndOfStream = False
            Try
                aryListOut.Add(myReader.ReadLine())
            Catch ex As Exception
                Exit Do
            End Try
        Loop

        Return aryListOut
    End Function

    ''' <summary>
    ''' Returns the whole response body as one string, or "" on a connection or read failure;
    ''' callers treat "" as missing data.
    ''' </summary>
    Public Function GetWebPage(ByVal fullURL As String) As String

        Try

            Dim myRequest As HttpWebRequest = WebRequest.Create(fullURL)
            Dim myResponse As HttpWebResponse = myRequest.GetResponse()
            Using myReader As New IO.StreamReader(myResponse.GetResponseStream)

            Try
                Return myReader.ReadToEnd()

            Catch ex As Exception
                DebugMessage(ex.Message)
                DebugMessage("Failed to read data from: " & fullURL)
                Return ""
            End Try
            End Using

        Catch ex As Exception
            DebugMessage(ex.Message)
            DebugMessage("Failed to connect to: " & fullURL)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Downloads an image and returns a detached copy, or Nothing on any failure, which the caller
    ''' shows as "No cover found."
    ''' </summary>
    Public Function GetWebImage(ByVal fullURL As String) As Image
        Try

            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(fullURL)
            Using response As System.Net.WebResponse = request.GetResponse()
                Dim responseStream As System.IO.Stream = response.GetResponseStream()

                ' The copy keeps the image usable once the response, and its connection, is closed.
                Return New System.Drawing.Bitmap(System.Drawing.Image.FromStream(responseStream))
            End Using

        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Inserts at index 0 with a timestamp, so the newest message is always at the top of the log.
    ''' </summary>
    Private Sub DebugMessage(ByVal strMessage As String)
        lstDebug.Items.Insert(0, Now() & " - " & strMessage)
    End Sub

    ''' <summary>
    ''' Lists each disk from the core's /debug page in the log, along with its size and free-space
    ''' figures.
    ''' </summary>
    Private Sub lblCoreInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCoreInfo.Click
        Dim TableList As ArrayList
        Dim ColList As ArrayList
        Dim iii As Integer
        Dim FullHTML As String

        DebugMessage("Reading Store information:")

        FullHTML = GetWebPage("http://" & txtCoreIP.Text & "/debug")
        FullHTML = FullHTML.Replace(vbLf, "¬")

        ' Takes the body of the table after the "Disks" heading and then splits it into rows and
        ' cells; "¬" stands in for line feeds so that the lazy captures can span lines.
        Dim StartCode As String = RegExpVal("Disks</h2><table width='80%' border='1' cellpadding='4' cellspacing='0'>(.*?)</table>", FullHTML)
        TableList = RegExpValArr("<tr>(.*?)</tr>", StartCode)
        For iii = 0 To TableList.Count - 1
            ColList = RegExpValArr("<td>(.*?)</td>", TableList(iii))
            ' Column 6 is rounded to a multiple of 250: 1000000 / 250000 = 4, and 4 * 250 gives
            ' "1000mb". Column 7 is divided by 1000, so 52000 gives "52mb".
            DebugMessage("Found Store: " & ColList(0).ToString & ", " & ColList(2).ToString & ", Size:" & Math.Round(CLng(ColList(6).ToString()) / 250000, 0) * 250 & "mb, Free:" & Math.Round(CLng(ColList(7).ToString()) / 1000, 0) & "mb")
        Next iii

    End Sub
    ''' <summary>
    ''' Rebuilds Tags_Dictionary from scratch. It finds each store address in the core's Disks
    ''' table, then reads that store's tag index and maps each tag id to its quoted name.
    ''' </summary>
    Private Sub ReadTags()

        Dim TableList As ArrayList
        Dim ColList As ArrayList
        Dim iii As Integer
        Dim FullHTML As String
        Dim TagCode As String

        ' Clearing first means ids from stores no longer listed don't linger between scans.
        Tags_Dictionary.Clear()

        DebugMessage("Reading Tag GUID's from each store.")
        Application.DoEvents()

        FullHTML = GetWebPage("http://" & txtCoreIP.Text & "/debug")
        FullHTML = FullHTML.Replace(vbLf, "¬")

        Dim StartCode As String = RegExpVal("Disks</h2><table width='80%' border='1' cellpadding='4' cellspacing='0'>(.*?)</table>", FullHTML)
        TableList = RegExpValArr("<tr>(.*?)</tr>", StartCode)
        For iii = 0 To TableList.Count - 1

            ColList = RegExpValArr("<td>(.*?)</td>", TableList(iii))

            ' Column 2 of each disk row is used as the host of that store's tag index.
            TagCode = GetWebPage("http://" & ColList(2).ToString & ":9080/Music/music2/tagindex.fse")
            TagCode = TagCode.Replace(vbLf, "¬")

            ' Each capture runs from just after "Id " to the first "}", so it holds the id, then
            ' the rest of that tag's block.
            Dim TagCodeData As ArrayList = RegExpValArr("Tags {¬\s+Id (.*?)}", TagCode)
            Dim iTag As Integer

            For iTag = 0 To TagCodeData.Count - 1
                Try
                    ' The key is the text before the first "¬" and the value is the first quoted
                    ' string: "abc¬  Name \"Jazz\"¬" gives "abc" → "Jazz". Duplicate ids make Add
                    ' throw, and each one is logged and skipped.
                    Tags_Dictionary.Add(TagCodeData(iTag).ToString.Remove(TagCodeData(iTag).ToString.IndexOf("¬")), RegExpVal("\""(.*?)\""", TagCodeData(iTag).ToString))
                Catch ex As System.Exception
                    DebugMessage("Error: " & TagCodeData(iTag).ToString.Remove(TagCodeData(iTag).ToString.IndexOf("¬")) & ", " & ex.Message)
                End Try
            Next iTag

        Next iii

        DebugMessage("Found " & Tags_Dictionary.Count & " Tags")

    End Sub

    ''' <summary>
    ''' Opens a new Notepad window and fills its edit box with the detail list, one item per line.
    ''' </summary>
    Private Sub lstAlbumDetails_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lstAlbumDetails.MouseDoubleClick
        'Notepad w/ Album Scan Details
        ' Start the process
        Dim pStartInfo As New ProcessStartInfo("notepad.exe")
        pStartInfo.UseShellExecute = True
        Dim p As Process = Process.Start(pStartInfo)

        ' The pause gives the new process time to create its main window before MainWindowHandle
        ' is read.
        System.Threading.Thread.Sleep(200)

        Dim EnteredText As String = ""

        For Each item In lstAlbumDetails.Items
            EnteredText &= item.ToString & vbCrLf
        Next

        ' FindWindowEx looks for the first child of class "Edit" under that window, and WM_SETTEXT
        ' then replaces its whole content with the collected lines.
        Dim currentAppWindowHandle As IntPtr = p.MainWindowHandle
        ' Get the Handle to the edit box in the notepad window.
        Dim notepadEditboxHandle As IntPtr = FindWindowEx(currentAppWindowHandle, System.IntPtr.Zero, "Edit", "")

        'Send the message to modify the text in the edit box..
        SendMessageByString(notepadEditboxHandle, WM_SETTEXT, IntPtr.Zero, EnteredText)
    End Sub
End Class
