<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests

    <Fact>
    Public Sub TheWindowOpensInCoreModeWithTheSettings()
        ' A fresh form is expected to show the saved settings in its five boxes, start in Core
        ' mode with rbMode4 disabled, and title itself with a four-part version.
        Using form As Eldelin.frmMain = Harness.Open()
            Dim settings = Eldelin.My.MySettings.Default
            Assert.Matches("^Eldelin Library Interrogator: \d+\.\d+\.\d+\.\d+$", form.Text)
            Assert.Equal(settings.CSVFolder, form.txtCSVFolder.Text)
            Assert.Equal(settings.FSEFolder, form.txtFolderPath.Text)
            Assert.Equal(settings.StoreFolder, form.txtStorePath.Text)
            Assert.Equal(settings.CoreIP, form.txtCoreIP.Text)
            Assert.Equal(settings.StoreIP, form.txtStoreIP.Text)
            Assert.True(form.rbMode1.Checked)
            Assert.False(form.rbMode4.Enabled)
            Assert.True(form.btnScanCore.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TheBoxesAreSavedOnCloseAndThereOnTheNextStart()
        ' A new value each run, so a match cannot come from an earlier run's saved settings.
        Dim run = Guid.NewGuid().ToString("N")
        Dim values = {"/tmp/csv-" & run, "/tmp/backup-" & run, "/tmp/store-" & run, "127.0.0.1:" & run, "127.0.0." & run}
        Dim form = Harness.Open()
        Dim boxes = Function(f As Eldelin.frmMain) {f.txtCSVFolder, f.txtFolderPath, f.txtStorePath, f.txtCoreIP, f.txtStoreIP}
        For i = 0 To 4
            boxes(form)(i).Text = values(i)
        Next
        form.Close()
        ' Reload drops any values held in memory, so the second form can see the new values only
        ' if closing the first form saved them.
        Eldelin.My.MySettings.Default.Reload()
        Using again = Harness.Open()
            Assert.Equal(values, boxes(again).Select(Function(box) box.Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub EachModeShowsItsOwnBoxesAndButtons()
        Using form = Harness.Open()
            ' Lists the names of the visible controls among these eight, in this fixed order, so
            ' each assertion fixes both which controls show and which hide.
            Dim shown = Function() {form.txtCoreIP, form.lblCoreInfo, form.btnScanCore, form.txtStoreIP, form.btnScanStore,
                                    form.txtFolderPath, form.btnSelectFolder, form.btnScanBackup}.Where(Function(c) c.Visible).Select(Function(c) c.Name).ToArray()
            form.rbMode2.Checked = True
            Assert.Equal({"txtCoreIP", "lblCoreInfo", "txtStoreIP", "btnScanStore"}, shown())
            form.rbMode3.Checked = True
            Assert.Equal({"txtFolderPath", "btnSelectFolder", "btnScanBackup"}, shown())
            ' Mode 1 comes last, to check that its boxes return after other modes hid them.
            form.rbMode1.Checked = True
            Assert.Equal({"txtCoreIP", "lblCoreInfo", "btnScanCore"}, shown())
        End Using
    End Sub
End Class
