Namespace My

    ' The compiler supplies Main and My.Application for MyType WindowsForms; this part names the
    ' main form and saves My.Settings when the program shuts down.
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Eldelin.frmMain
        End Sub
    End Class
End Namespace
