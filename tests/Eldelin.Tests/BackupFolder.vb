' Makes a small backup folder of album durable.fse files, in the format that frmMain reads.
Public Module BackupFolder

    ''' <summary>
    ''' Builds the text of one durable.fse with three tracks whose numbers let tests check derived
    ''' figures: track t lasts 180 + 65 × t seconds (track 1: 245 s, shown as 4m5s) and has t ×
    ''' 26214400 bytes (track 1: exactly 25 MB, shown as 25 Mb). An empty count leaves out the
    ''' MediaCount line, and an empty cover leaves out the Artwork block.
    ''' </summary>
    Public Function Album(artist As String, name As String, number As Integer, count As String, type As String,
                          Optional cover As String = "", Optional month As String = "3") As String
        Dim text As New Text.StringBuilder()
        text.Append("Durable {" & vbLf & vbTab & "Artist {" & vbLf & vbTab & vbTab & "Name """ & artist & """" & vbLf & vbTab & "}" & vbLf)
        text.Append(vbTab & "Album {" & vbLf & vbTab & vbTab & "Name """ & name & """" & vbLf & vbTab & "}" & vbLf)
        ' The 240-dash Notes value makes every generated file far longer than the bare two-line
        ' file that Make writes for the short folder.
        text.Append(vbTab & "Notes """ & New String("-"c, 240) & """" & vbLf & vbTab & "MediaNumber " & number & vbLf)
        If count <> "" Then text.Append(vbTab & "MediaCount " & count & vbLf)
        ' Month is written as given, so month "" leaves the line without a value; the CSV test
        ' expects that release date as 20090007.
        text.Append(vbTab & "ReleaseDate {" & vbLf & vbTab & vbTab & "Year 2009" & vbLf & vbTab & vbTab & "Month " & month & vbLf & vbTab & vbTab & "Day 7" & vbLf & vbTab & "}" & vbLf)
        text.Append(vbTab & "ImportDate {" & vbLf & vbTab & vbTab & "Year 2012" & vbLf & vbTab & vbTab & "Month 11" & vbLf & vbTab & vbTab & "Day 25" & vbLf & vbTab & "}" & vbLf)
        text.Append(vbTab & "Tags ""rock-id""" & vbLf & vbTab & "Genre ""Rock""" & vbLf & vbTab & "MetaStyle ""Indie""" & vbLf & vbTab & "Style ""Britpop""" & vbLf & vbTab & "Styles ""Guitar""" & vbLf)
        ' Make pairs this with a real JPEG of that file name in the same album folder.
        If cover <> "" Then text.Append(vbTab & "Artwork {" & vbLf & vbTab & vbTab & "Key ""cover.jpg""" & vbLf & vbTab & vbTab & "File """ & cover & """" & vbLf & vbTab & vbTab & "Size 1234" & vbLf & vbTab & "}" & vbLf)
        For track = 1 To 3
            text.Append(vbTab & "Tracks {" & vbLf & vbTab & vbTab & "Name ""Song " & track & """" & vbLf & vbTab & vbTab & "FileName ""0" & track & " Song.flac""" & vbLf)
            text.Append(vbTab & vbTab & "TrackNumber " & track & vbLf & vbTab & vbTab & "Length " & (180 + track * 65) & vbLf & vbTab & vbTab & "SampleRate 44100" & vbLf)
            text.Append(vbTab & vbTab & "ChannelCount 2" & vbLf & vbTab & vbTab & "BitsPerSample 16" & vbLf & vbTab & vbTab & "FileSize " & (track * 26214400) & "l" & vbLf)
            text.Append(vbTab & vbTab & "FileType """ & type & """" & vbLf & vbTab & "}" & vbLf)
        Next
        Return text.Append("}" & vbLf).ToString()
    End Function

    ''' <summary>Writes one album folder under root and returns the folder.</summary>
    Public Function Add(root As String, folder As String, content As String) As String
        ' Every album lives in root/Music/<folder> as durable.fse, and the returned folder is what
        ' the details list shows as File location.
        Dim path = IO.Path.Combine(root, "Music", folder)
        Directory.CreateDirectory(path)
        File.WriteAllText(IO.Path.Combine(path, "durable.fse"), content)
        Return path
    End Function

    ''' <summary>Four good albums (one on two discs, one with a cover, one Rhapsody), one short file and one without MediaCount.</summary>
    Public Function Make() As String
        ' A fresh GUID-named temp folder for each call, so each scan sees only these six folders.
        Dim root = IO.Path.Combine(IO.Path.GetTempPath(), "eldelin-backup-" & Guid.NewGuid().ToString("N"))
        Dim first = Add(root, "first", Album("Alpha", "First", 1, "1", "FLAC", "folder.jpg"))
        ' 40x30 is the size that the details test reads back from lblCoverSize.
        Using cover As New Drawing.Bitmap(40, 30)
            cover.Save(IO.Path.Combine(first, "folder.jpg"), Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        Add(root, "second-1", Album("Alpha", "Second", 1, "2", "FLAC"))
        Add(root, "second-2", Album("Alpha", "Second", 2, "2", "FLAC"))
        Add(root, "rhapsody", Album("Beta", "Streamed", 1, "1", "Rhapsody"))
        ' Only the opening and closing lines; the scan is expected to log it as too small and skip
        ' it.
        Add(root, "short", "Durable {" & vbLf & "}" & vbLf)
        ' With no MediaCount the album is expected to be logged as a missing element and left out
        ' of the tree.
        Add(root, "nocount", Album("Gamma", "Broken", 1, "", "FLAC"))
        Return root
    End Function
End Module
