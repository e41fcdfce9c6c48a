Namespace My
    ' The start of the program: FrmDSS, the hidden tray form, is the main form, and the program
    ' ends when it closes.
    Partial Friend Class MyApplication
        <Global.System.Diagnostics.DebuggerStepThrough()>
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = False
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThrough()>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DSS.FrmDSS
            ' The program ends when FrmDSS closes. Under Mono the end of the message loop can be lost
            ' to an Application.DoEvents that follows the Close, so the process is ended here.
            AddHandler Me.MainForm.FormClosed, Sub() Global.System.Environment.Exit(0)
        End Sub
    End Class
End Namespace
