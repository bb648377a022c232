<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnSelectFolder = New System.Windows.Forms.Button()
        Me.lblCoreInfo = New System.Windows.Forms.Label()
        Me.btnScanStore = New System.Windows.Forms.Button()
        Me.btnScanCore = New System.Windows.Forms.Button()
        Me.lblStore = New System.Windows.Forms.Label()
        Me.lblCore = New System.Windows.Forms.Label()
        Me.txtStoreIP = New System.Windows.Forms.TextBox()
        Me.txtCoreIP = New System.Windows.Forms.TextBox()
        Me.btnStoreFolder = New System.Windows.Forms.Button()
        Me.txtStorePath = New System.Windows.Forms.TextBox()
        Me.btnScanBackup = New System.Windows.Forms.Button()
        Me.txtFolderPath = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnQuickList = New System.Windows.Forms.Button()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnBrowseCSV = New System.Windows.Forms.Button()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.txtCSVFolder = New System.Windows.Forms.TextBox()
        Me.lblAlbumProgress = New System.Windows.Forms.Label()
        Me.lstDebug = New System.Windows.Forms.ListBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblCoverSize = New System.Windows.Forms.Label()
        Me.lblArtist = New System.Windows.Forms.Label()
        Me.pbCover = New System.Windows.Forms.PictureBox()
        Me.lstAlbumDetails = New System.Windows.Forms.ListBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbMode4 = New System.Windows.Forms.RadioButton()
        Me.rbMode3 = New System.Windows.Forms.RadioButton()
        Me.rbMode2 = New System.Windows.Forms.RadioButton()
        Me.rbMode1 = New System.Windows.Forms.RadioButton()
        Me.btnCreateCSV = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.pbCover, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSelectFolder)
        Me.GroupBox1.Controls.Add(Me.lblCoreInfo)
        Me.GroupBox1.Controls.Add(Me.btnScanStore)
        Me.GroupBox1.Controls.Add(Me.btnScanCore)
        Me.GroupBox1.Controls.Add(Me.lblStore)
        Me.GroupBox1.Controls.Add(Me.lblCore)
        Me.GroupBox1.Controls.Add(Me.txtStoreIP)
        Me.GroupBox1.Controls.Add(Me.txtCoreIP)
        Me.GroupBox1.Controls.Add(Me.btnStoreFolder)
        Me.GroupBox1.Controls.Add(Me.txtStorePath)
        Me.GroupBox1.Controls.Add(Me.btnScanBackup)
        Me.GroupBox1.Controls.Add(Me.txtFolderPath)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(879, 46)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Backup Folder"
        '
        'btnSelectFolder
        '
        Me.btnSelectFolder.Image = My.Resources.Resources.Folder_Open
        Me.btnSelectFolder.Location = New System.Drawing.Point(372, 14)
        Me.btnSelectFolder.Name = "btnSelectFolder"
        Me.btnSelectFolder.Size = New System.Drawing.Size(25, 25)
        Me.btnSelectFolder.TabIndex = 6
        Me.btnSelectFolder.UseVisualStyleBackColor = True
        '
        'lblCoreInfo
        '
        Me.lblCoreInfo.AutoSize = True
        Me.lblCoreInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCoreInfo.Location = New System.Drawing.Point(219, 19)
        Me.lblCoreInfo.Name = "lblCoreInfo"
        Me.lblCoreInfo.Size = New System.Drawing.Size(15, 16)
        Me.lblCoreInfo.TabIndex = 16
        Me.lblCoreInfo.Text = "?"
        '
        'btnScanStore
        '
        Me.btnScanStore.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScanStore.Location = New System.Drawing.Point(763, 14)
        Me.btnScanStore.Name = "btnScanStore"
        Me.btnScanStore.Size = New System.Drawing.Size(110, 25)
        Me.btnScanStore.TabIndex = 15
        Me.btnScanStore.Text = "Scan Store"
        Me.btnScanStore.UseVisualStyleBackColor = True
        '
        'btnScanCore
        '
        Me.btnScanCore.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScanCore.Location = New System.Drawing.Point(763, 14)
        Me.btnScanCore.Name = "btnScanCore"
        Me.btnScanCore.Size = New System.Drawing.Size(110, 25)
        Me.btnScanCore.TabIndex = 14
        Me.btnScanCore.Text = "Scan Core"
        Me.btnScanCore.UseVisualStyleBackColor = True
        '
        'lblStore
        '
        Me.lblStore.AutoSize = True
        Me.lblStore.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStore.Location = New System.Drawing.Point(260, 20)
        Me.lblStore.Name = "lblStore"
        Me.lblStore.Size = New System.Drawing.Size(58, 16)
        Me.lblStore.TabIndex = 13
        Me.lblStore.Text = "Store IP:"
        '
        'lblCore
        '
        Me.lblCore.AutoSize = True
        Me.lblCore.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCore.Location = New System.Drawing.Point(8, 19)
        Me.lblCore.Name = "lblCore"
        Me.lblCore.Size = New System.Drawing.Size(55, 16)
        Me.lblCore.TabIndex = 12
        Me.lblCore.Text = "Core IP:"
        '
        'txtStoreIP
        '
        Me.txtStoreIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStoreIP.Location = New System.Drawing.Point(324, 15)
        Me.txtStoreIP.Name = "txtStoreIP"
        Me.txtStoreIP.Size = New System.Drawing.Size(148, 24)
        Me.txtStoreIP.TabIndex = 11
        '
        'txtCoreIP
        '
        Me.txtCoreIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCoreIP.Location = New System.Drawing.Point(67, 15)
        Me.txtCoreIP.Name = "txtCoreIP"
        Me.txtCoreIP.Size = New System.Drawing.Size(148, 24)
        Me.txtCoreIP.TabIndex = 10
        '
        'btnStoreFolder
        '
        Me.btnStoreFolder.Image = My.Resources.Resources.Folder_Open
        Me.btnStoreFolder.Location = New System.Drawing.Point(372, 15)
        Me.btnStoreFolder.Name = "btnStoreFolder"
        Me.btnStoreFolder.Size = New System.Drawing.Size(25, 25)
        Me.btnStoreFolder.TabIndex = 9
        Me.btnStoreFolder.UseVisualStyleBackColor = True
        '
        'txtStorePath
        '
        Me.txtStorePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStorePath.Location = New System.Drawing.Point(10, 15)
        Me.txtStorePath.Name = "txtStorePath"
        Me.txtStorePath.Size = New System.Drawing.Size(356, 24)
        Me.txtStorePath.TabIndex = 8
        '
        'btnScanBackup
        '
        Me.btnScanBackup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScanBackup.Location = New System.Drawing.Point(763, 14)
        Me.btnScanBackup.Name = "btnScanBackup"
        Me.btnScanBackup.Size = New System.Drawing.Size(110, 25)
        Me.btnScanBackup.TabIndex = 5
        Me.btnScanBackup.Text = "Scan Backup"
        Me.btnScanBackup.UseVisualStyleBackColor = True
        '
        'txtFolderPath
        '
        Me.txtFolderPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFolderPath.Location = New System.Drawing.Point(10, 15)
        Me.txtFolderPath.Name = "txtFolderPath"
        Me.txtFolderPath.Size = New System.Drawing.Size(356, 24)
        Me.txtFolderPath.TabIndex = 4
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnQuickList)
        Me.GroupBox2.Controls.Add(Me.btnCreateCSV)
        Me.GroupBox2.Controls.Add(Me.TreeView1)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 88)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(305, 497)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Album Browser"
        '
        'btnQuickList
        '
        Me.btnQuickList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnQuickList.Location = New System.Drawing.Point(7, 466)
        Me.btnQuickList.Name = "btnQuickList"
        Me.btnQuickList.Size = New System.Drawing.Size(144, 25)
        Me.btnQuickList.TabIndex = 17
        Me.btnQuickList.Text = "Generate QuickList"
        Me.btnQuickList.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.Location = New System.Drawing.Point(7, 19)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(287, 441)
        Me.TreeView1.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnBrowseCSV)
        Me.GroupBox3.Controls.Add(Me.lbl1)
        Me.GroupBox3.Controls.Add(Me.txtCSVFolder)
        Me.GroupBox3.Controls.Add(Me.lblAlbumProgress)
        Me.GroupBox3.Controls.Add(Me.lstDebug)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 591)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(879, 99)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Debug Information"
        '
        'btnBrowseCSV
        '
        Me.btnBrowseCSV.Image = CType(resources.GetObject("btnBrowseCSV.Image"), System.Drawing.Image)
        Me.btnBrowseCSV.Location = New System.Drawing.Point(848, 68)
        Me.btnBrowseCSV.Name = "btnBrowseCSV"
        Me.btnBrowseCSV.Size = New System.Drawing.Size(25, 25)
        Me.btnBrowseCSV.TabIndex = 10
        Me.btnBrowseCSV.UseVisualStyleBackColor = True
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl1.Location = New System.Drawing.Point(413, 72)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(107, 16)
        Me.lbl1.TabIndex = 9
        Me.lbl1.Text = "Log/CSV Folder:"
        '
        'txtCSVFolder
        '
        Me.txtCSVFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCSVFolder.Location = New System.Drawing.Point(526, 69)
        Me.txtCSVFolder.Name = "txtCSVFolder"
        Me.txtCSVFolder.Size = New System.Drawing.Size(319, 24)
        Me.txtCSVFolder.TabIndex = 8
        '
        'lblAlbumProgress
        '
        Me.lblAlbumProgress.AutoSize = True
        Me.lblAlbumProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAlbumProgress.Location = New System.Drawing.Point(4, 72)
        Me.lblAlbumProgress.Name = "lblAlbumProgress"
        Me.lblAlbumProgress.Size = New System.Drawing.Size(121, 16)
        Me.lblAlbumProgress.TabIndex = 7
        Me.lblAlbumProgress.Text = "Artists: 0, Albums: 0"
        '
        'lstDebug
        '
        Me.lstDebug.FormattingEnabled = True
        Me.lstDebug.Location = New System.Drawing.Point(6, 19)
        Me.lstDebug.Name = "lstDebug"
        Me.lstDebug.Size = New System.Drawing.Size(867, 43)
        Me.lstDebug.TabIndex = 6
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblCoverSize)
        Me.GroupBox4.Controls.Add(Me.lblArtist)
        Me.GroupBox4.Controls.Add(Me.pbCover)
        Me.GroupBox4.Controls.Add(Me.lstAlbumDetails)
        Me.GroupBox4.Location = New System.Drawing.Point(315, 88)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(568, 497)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Album Details"
        '
        'lblCoverSize
        '
        Me.lblCoverSize.AutoSize = True
        Me.lblCoverSize.Location = New System.Drawing.Point(9, 222)
        Me.lblCoverSize.Name = "lblCoverSize"
        Me.lblCoverSize.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCoverSize.Size = New System.Drawing.Size(47, 13)
        Me.lblCoverSize.TabIndex = 4
        Me.lblCoverSize.Text = "Size 0x0"
        '
        'lblArtist
        '
        Me.lblArtist.AutoSize = True
        Me.lblArtist.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArtist.Location = New System.Drawing.Point(6, 19)
        Me.lblArtist.Name = "lblArtist"
        Me.lblArtist.Size = New System.Drawing.Size(51, 16)
        Me.lblArtist.TabIndex = 2
        Me.lblArtist.Text = "lblArtist"
        '
        'pbCover
        '
        Me.pbCover.Location = New System.Drawing.Point(9, 19)
        Me.pbCover.Name = "pbCover"
        Me.pbCover.Size = New System.Drawing.Size(200, 200)
        Me.pbCover.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbCover.TabIndex = 1
        Me.pbCover.TabStop = False
        '
        'lstAlbumDetails
        '
        Me.lstAlbumDetails.FormattingEnabled = True
        Me.lstAlbumDetails.Location = New System.Drawing.Point(215, 19)
        Me.lstAlbumDetails.Name = "lstAlbumDetails"
        Me.lstAlbumDetails.Size = New System.Drawing.Size(347, 472)
        Me.lstAlbumDetails.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbMode4)
        Me.GroupBox5.Controls.Add(Me.rbMode3)
        Me.GroupBox5.Controls.Add(Me.rbMode2)
        Me.GroupBox5.Controls.Add(Me.rbMode1)
        Me.GroupBox5.Location = New System.Drawing.Point(4, 5)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(879, 31)
        Me.GroupBox5.TabIndex = 10
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Mode"
        '
        'rbMode4
        '
        Me.rbMode4.AutoSize = True
        Me.rbMode4.Location = New System.Drawing.Point(619, 10)
        Me.rbMode4.Name = "rbMode4"
        Me.rbMode4.Size = New System.Drawing.Size(120, 17)
        Me.rbMode4.TabIndex = 3
        Me.rbMode4.Text = "Browse Store Folder"
        Me.rbMode4.UseVisualStyleBackColor = True
        '
        'rbMode3
        '
        Me.rbMode3.AutoSize = True
        Me.rbMode3.Location = New System.Drawing.Point(405, 10)
        Me.rbMode3.Name = "rbMode3"
        Me.rbMode3.Size = New System.Drawing.Size(132, 17)
        Me.rbMode3.TabIndex = 2
        Me.rbMode3.Text = "Browse Backup Folder"
        Me.rbMode3.UseVisualStyleBackColor = True
        '
        'rbMode2
        '
        Me.rbMode2.AutoSize = True
        Me.rbMode2.Location = New System.Drawing.Point(222, 10)
        Me.rbMode2.Name = "rbMode2"
        Me.rbMode2.Size = New System.Drawing.Size(111, 17)
        Me.rbMode2.TabIndex = 1
        Me.rbMode2.Text = "Browse Live Store"
        Me.rbMode2.UseVisualStyleBackColor = True
        '
        'rbMode1
        '
        Me.rbMode1.AutoSize = True
        Me.rbMode1.Checked = True
        Me.rbMode1.Location = New System.Drawing.Point(43, 10)
        Me.rbMode1.Name = "rbMode1"
        Me.rbMode1.Size = New System.Drawing.Size(108, 17)
        Me.rbMode1.TabIndex = 0
        Me.rbMode1.TabStop = True
        Me.rbMode1.Text = "Browse Live Core"
        Me.rbMode1.UseVisualStyleBackColor = True
        '
        'btnCreateCSV
        '
        Me.btnCreateCSV.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreateCSV.Location = New System.Drawing.Point(163, 466)
        Me.btnCreateCSV.Name = "btnCreateCSV"
        Me.btnCreateCSV.Size = New System.Drawing.Size(131, 25)
        Me.btnCreateCSV.TabIndex = 16
        Me.btnCreateCSV.Text = "Export to CSV"
        Me.btnCreateCSV.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(886, 692)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "Eldelin Library Interrogator"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.pbCover, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnScanBackup As System.Windows.Forms.Button
    Friend WithEvents txtFolderPath As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lstDebug As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelectFolder As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblAlbumProgress As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents txtCSVFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblArtist As System.Windows.Forms.Label
    Friend WithEvents pbCover As System.Windows.Forms.PictureBox
    Friend WithEvents lstAlbumDetails As System.Windows.Forms.ListBox
    Friend WithEvents btnBrowseCSV As System.Windows.Forms.Button
    Friend WithEvents lblCoverSize As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rbMode2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMode1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMode3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMode4 As System.Windows.Forms.RadioButton
    Friend WithEvents txtStorePath As System.Windows.Forms.TextBox
    Friend WithEvents btnStoreFolder As System.Windows.Forms.Button
    Friend WithEvents txtStoreIP As System.Windows.Forms.TextBox
    Friend WithEvents txtCoreIP As System.Windows.Forms.TextBox
    Friend WithEvents lblStore As System.Windows.Forms.Label
    Friend WithEvents lblCore As System.Windows.Forms.Label
    Friend WithEvents btnScanCore As System.Windows.Forms.Button
    Friend WithEvents btnQuickList As System.Windows.Forms.Button
    Friend WithEvents btnScanStore As System.Windows.Forms.Button
    Friend WithEvents lblCoreInfo As System.Windows.Forms.Label
    Friend WithEvents btnCreateCSV As System.Windows.Forms.Button

End Class
