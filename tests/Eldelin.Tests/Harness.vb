' Opens frmMain as the program shows it, and closes the message boxes that a job shows.
Public Module Harness

    Public Function Open() As Eldelin.frmMain
        Dim form As New Eldelin.frmMain()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Opens the form in Backup mode on the given backup folder (a new one by default), and scans it.</summary>
    Public Function ScanBackup(Optional folder As String = Nothing) As Eldelin.frmMain
        Dim form = Open()
        form.rbMode3.Checked = True
        form.txtFolderPath.Text = If(folder, BackupFolder.Make())
        form.btnScanBackup.PerformClick()
        Return form
    End Function

    ''' <summary>Runs the action, closing every other window that opens meanwhile; returns how many were closed.</summary>
    Public Function CloseDialogs(action As Action) As Integer
        Dim closed = 0
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   For Each other In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is Eldelin.frmMain).ToList()
                                       other.Close()
                                       closed += 1
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        Return closed
    End Function

    Public Function Items(list As ListBox) As String()
        Return list.Items.Cast(Of Object)().Select(Function(item) item.ToString()).ToArray()
    End Function

    Public Function Tree(form As Eldelin.frmMain) As String()
        Return form.TreeView1.Nodes.Cast(Of TreeNode)().SelectMany(Function(artist) artist.Nodes.Cast(Of TreeNode)().Select(Function(album) artist.Text & "/" & album.Text)).OrderBy(Function(s) s).ToArray()
    End Function

    Public Function Album(form As Eldelin.frmMain, artist As String, name As String) As TreeNode
        Return form.TreeView1.Nodes(artist).Nodes.Cast(Of TreeNode)().First(Function(node) node.Text = name)
    End Function
End Module
