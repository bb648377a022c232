''' <summary>
''' Double-clicking the details list should hand its text to Notepad. The test points
''' ELDELIN_NOTEPAD_TEXT at a temp file and expects it to hold every details line, each ended by
''' CRLF, starting with the First album's artist.
''' </summary>
Public Class NotepadTests

    <Fact>
    Public Sub DoubleClickingTheDetailsHandsNotepadTheWholeList()
        Dim shown = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("ELDELIN_NOTEPAD_TEXT", shown)
        Using form = Harness.ScanBackup()
            form.TreeView1.SelectedNode = Harness.Album(form, "Alpha", "First")
            GetType(Control).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(form.lstAlbumDetails, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)})
            Assert.Equal(String.Join(vbCrLf, Harness.Items(form.lstAlbumDetails)) & vbCrLf, File.ReadAllText(shown))
            Assert.StartsWith("Artist: Alpha" & vbCrLf & "Album: First" & vbCrLf, File.ReadAllText(shown))
        End Using
    End Sub
End Class
