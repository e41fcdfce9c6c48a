Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' FrmDSS, the tray program, started as the program starts it: its default instance is shown.
''' </summary>
Public Class TrayTests
    Inherits DssTest

    Private Shared Function Start() As FrmDSS
        ' The default instance; Show runs FrmDSS_Load.
        Dim objFRM As FrmDSS = Global.DSS.My.MyProject.Forms.FrmDSS
        objFRM.Show()
        Return objFRM
    End Function

    <Fact>
    Public Sub Start_NoSavedHostOpensSettings_SavedHostStartsWaitLoop()
        Save("")
        Start()
        Assert.Contains("* * * Program started", Log())
        Assert.True(Global.DSS.My.MyProject.Forms.FrmSET.Visible)
        ' Closes the forms and resets the default instances mid-test, so the next Start gets a new
        ' FrmDSS and its Load runs again.
        Dispose()

        ' A saved Choice of -1 is expected to be replaced by 1 on load.
        Save("nas", intChoice:=-1)
        Dim objFRM As FrmDSS = Start()
        Assert.Equal(1, intCHC)
        Assert.True(objFRM.LoopWait.Enabled)
        Assert.False(Application.OpenForms.OfType(Of FrmSET).Any())
    End Sub

    <Fact>
    Public Sub LoopWait_HostOfflineWaits_OnlineStartsLoopMain()
        Save("printer")
        ' The printer is down before the start, so the first LoopWait tick finds it offline.
        Link("printer", "down")
        Try
            Dim objFRM As FrmDSS = Start()
            Assert.True(Pump(Function() Log().Contains("Host 'printer' is NOT online. Waiting.")))
            ' Color samples pixel (8,8) of the tray icon: white while waiting, green (0,176,0)
            ' online, red (220,0,0) after a failed ping.
            Assert.Equal(Drawing.Color.FromArgb(255, 255, 255), Color(objFRM.Tray.Icon))
            Assert.True(objFRM.LoopWait.Enabled)
            ' A long name must reach the log unshortened; the tick is run directly by reflection.
            strHST = "printer.second-floor.office.stub-lan.home.arpa"
            CallPrivate(objFRM, "LoopWait_Tick", Nothing, EventArgs.Empty)
            Assert.Contains($"Host '{strHST}' is NOT online. Waiting.", Log())
            strHST = "printer"
            Link("printer", "up")
            ' Once the printer answers, LoopWait is expected to hand over to LoopMain.
            Assert.True(Pump(Function() objFRM.LoopMain.Enabled))
            Assert.Equal(Drawing.Color.FromArgb(0, 176, 0), Color(objFRM.Tray.Icon))
            Assert.False(objFRM.LoopWait.Enabled)
        Finally
            Link("printer", "up")
        End Try
    End Sub

    <Fact>
    Public Sub LoopMain_SuccessResetsCount_FailuresCountDownToMainRoutine()
        Save("nas", intAttempts:=2)
        Dim objFRM As FrmDSS = Start()
        EndLoops()
        ' BeginLoopMain resets intNUM to 0; setting 1 afterwards shows that a successful ping sets
        ' it back to 0.
        BeginLoopMain()
        intNUM = 1
        Assert.True(Pump(Function() Log().Contains("Host 'nas' is online.")))
        Assert.Equal(0, intNUM)
        Assert.Equal(Drawing.Color.FromArgb(0, 176, 0), Color(objFRM.Tray.Icon))
        strHST = "printer.second-floor.office.stub-lan.home.arpa"
        CallPrivate(objFRM, "LoopMain_Tick", Nothing, EventArgs.Empty)
        Assert.Contains($"Host '{strHST}' is online.", Log())
        strHST = "nas"
        Link("nas", "down")
        Try
            ' With 2 attempts the log shows 1 left, then 0, after which the main routine runs with
            ' Choice 1 from Save.
            Assert.True(Pump(Function() Log().Contains("Host 'nas' is NOT online. Attempt left 1.")))
            Assert.Equal(Drawing.Color.FromArgb(220, 0, 0), Color(objFRM.Tray.Icon))
            ' Here SetSuspendState does not succeed, so the workstation lock is used instead.
            Assert.True(Pump(Function() Log().Contains("SetSuspendState didn't work, LockWorkStation instead.")))
            Assert.Contains("Host 'nas' is NOT online. Attempt left 0.", Log())
            Assert.Contains("Try to apply SetSuspendState PowerState.Suspend, Force = False, DisableWakeEvent = False.", Log())
            Assert.False(objFRM.LoopMain.Enabled)
            ' After the main routine LoopMain is off and LoopWait is running again.
            Assert.True(Pump(Function() objFRM.LoopWait.Enabled))
        Finally
            Link("nas", "up")
        End Try
    End Sub

    <Fact>
    Public Sub MainRoutine_LockHibernateAndGuard()
        Save("nas")
        Dim objFRM As FrmDSS = Start()
        EndLoops()
        ' Choice 5 only locks, with no suspend call.
        intCHC = 5
        CallPrivate(objFRM, "MainRoutine")
        Assert.Contains("Workstation locked.", Log())
        Assert.DoesNotContain("SetSuspendState", Log())
        Assert.True(objFRM.LoopWait.Enabled)

        ' Choice 4 with intHIB -1 asks for hibernation with Force and DisableWakeEvent set;
        ' afterwards the flag in settings reads False.
        intCHC = 4 : intHIB = -1
        CallPrivate(objFRM, "MainRoutine")
        Assert.Contains("Try to apply SetSuspendState PowerState.Hibernate, Force = True, DisableWakeEvent = True.", Log())
        Assert.Equal("False", GetSetting("DynamicSuspendAndLock", ""))

        File.WriteAllText(Logfile(), "")
        ' A stored True is taken as a routine still active: MainRoutine logs the reset, tries no
        ' suspend and stores False.
        SetSetting("DynamicSuspendAndLock", "True")
        CallPrivate(objFRM, "MainRoutine")
        Assert.Contains("Error SetSuspendState seems still to be active, reset applied .", Log())
        Assert.DoesNotContain("Try to apply", Log())
        Assert.Equal("False", GetSetting("DynamicSuspendAndLock", ""))
    End Sub

    <Fact>
    Public Sub PowerModeChanged_SuspendStopsLoops_ResumeWaitsAgain()
        Save("nas")
        Dim objFRM As FrmDSS = Start()
        ' The power events are raised by reflection: Suspend stops both loops, Resume starts
        ' LoopWait.
        CallPrivate(objFRM, "SystemEvents_PowerModeChanged", Nothing, New PowerModeChangedEventArgs(PowerModes.Suspend))
        Assert.False(objFRM.LoopWait.Enabled OrElse objFRM.LoopMain.Enabled)
        CallPrivate(objFRM, "SystemEvents_PowerModeChanged", Nothing, New PowerModeChangedEventArgs(PowerModes.Resume))
        Assert.True(objFRM.LoopWait.Enabled)
        Assert.Contains("PowerModes.Resume.", Log())
    End Sub

    <Fact>
    Public Sub Menu_SettingsStopsLoopsAndOpensSettings()
        Save("nas")
        Dim objFRM As FrmDSS = Start()
        objFRM.MenuItem_Settings.PerformClick()
        ' Opening the settings stops both loops before FrmSET is shown.
        Assert.False(objFRM.LoopWait.Enabled OrElse objFRM.LoopMain.Enabled)
        Assert.True(Global.DSS.My.MyProject.Forms.FrmSET.Visible)
    End Sub

    <Fact>
    Public Sub Menu_OpenLogFileStartsViewer_DisabledWithoutViewer()
        Dim strVIE As String = IO.Path.Combine(Path, "viewer.sh")
        Dim strOUT As String = IO.Path.Combine(Path, "viewer.out")
        ' The script writes its first argument to viewer.out, so the test sees the path the menu
        ' passed.
        File.WriteAllText(strVIE, $"#!/bin/sh{vbLf}echo ""$1"" > '{strOUT}'{vbLf}")
        Process.Start("chmod", $"+x '{strVIE}'").WaitForExit()
        ' Removing old output makes Pump wait for the file from this run.
        File.Delete(strOUT)
        Save("nas", strViewer:=strVIE)
        Dim objFRM As FrmDSS = Start()
        ' The right click readies the menu; whether OpenLogFile is enabled is decided there, which
        ' is why the click is repeated once strVWR is empty.
        CallPrivate(objFRM, "Tray_MouseClick", Nothing, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
        objFRM.MenuItem_OpenLogFile.PerformClick()
        Assert.True(Pump(Function() File.Exists(strOUT), 10))
        Assert.Equal(Logfile(), File.ReadAllText(strOUT).Trim())

        strVWR = ""
        CallPrivate(objFRM, "Tray_MouseClick", Nothing, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
        Assert.False(objFRM.MenuItem_OpenLogFile.Enabled)
    End Sub

    <Fact>
    Public Sub Menu_ReferenceEntryIsLogged_EraseEmptiesLog()
        Save("nas")
        Dim objFRM As FrmDSS = Start()
        objFRM.MenuItem_WriteLogFileEntryForReference.PerformClick()
        Assert.Contains("* * * Referen Log Entry * * *", Log())
        objFRM.MenuItem_EraseLogFile.PerformClick()
        Assert.Equal("", Log())
    End Sub

    <Fact>
    Public Sub Menu_AboutShowsTitleAndVersion_AndCloses()
        Save("nas")
        Start().MenuItem_About.PerformClick()
        Dim objABO As FrmABO = Global.DSS.My.MyProject.Forms.FrmABO
        Assert.True(objABO.Visible)
        Assert.Contains("Dynamic Suspend And Lock", objABO.Label1.Text)
        Assert.Contains("Version 1.0.0.0", objABO.Label1.Text)
        objABO.Button1.PerformClick()
        Assert.True(objABO.IsDisposed)
    End Sub

    <Fact>
    Public Sub Menu_ExitEndsLoopsReorganizesAndLogsTheEnd()
        Save("nas")
        Dim objFRM As FrmDSS = Start()
        objFRM.MenuItem_Exit.PerformClick()
        Assert.True(objFRM.IsDisposed)
        Assert.False(objFRM.LoopWait.Enabled)
        ' The two \S+ match the date and time WriteLog puts before each line, so "Program ended"
        ' must be the very next line after "Database reorganized.".
        Assert.Matches("Database reorganized\.\s+\S+ \S+ \* \* \* Program ended", Log())
    End Sub
End Class
