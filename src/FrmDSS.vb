' Runs as a hidden tray application that pings a configured host and, after a set number of
' consecutive failed pings, suspends, hibernates or locks the workstation. Control starts in
' FrmDSS_Load, which either opens the settings form or starts LoopWait. LoopWait polls at twice
' the interval until the host answers, then hands over to LoopMain, which counts failures in
' intNUM and calls MainRoutine once intNUM reaches intATT. MainRoutine stops both timers, acts
' according to intCHC, pauses 15 seconds and returns to LoopWait, so monitoring resumes only after
' the host is seen online again. The loops share strMSG and strPRV so that tray text and log
' change only when the message changes, and the power-mode handler stops the loops on suspend and
' restarts LoopWait on resume.
Imports System.ComponentModel
Imports System.Net.NetworkInformation
Imports Microsoft.Win32

Public Class FrmDSS

#Region "Program"
    ''' <summary>
    ''' Hides the form whenever it is activated, so only the tray icon and its menu remain visible.
    ''' </summary>
    Private Sub FrmDSS_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        'hide form
        If Me.Visible Then Me.Visible = False
    End Sub

    Private Sub FrmDSS_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        'End Loops 
        EndLoops()
        'reorganize
        DataBase.Reorganize()
        WriteLog("Database reorganized.")
        ' SystemEvents is static and holds a reference to this handler, so removing it stops power
        ' events from calling into the closed form.
        RemoveHandler SystemEvents.PowerModeChanged, AddressOf SystemEvents_PowerModeChanged
        WriteLog("* * * Program ended")
    End Sub

    Private Sub FrmDSS_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call InitProgram("DSS", False, True, True)
        'Check applicationInstance
        If IsApplicationAlreadyRunning() Then
            'Close down this application instance.
            'it's not necessary to warn user, because it's permissible to run more than one instance of this application.
            WriteLog("* * * Program was already started")
            ' Closing and exiting here ends the second instance before the power handler is
            ' registered or any timer starts; Exit Sub skips the rest of Load.
            Me.Close()
            Application.Exit()
            Exit Sub
        End If

        ' Registered only after the instance check, so an instance that closes itself never
        ' receives power events.
        AddHandler SystemEvents.PowerModeChanged, AddressOf SystemEvents_PowerModeChanged
        'write in log
        WriteLog("* * * Program started")

        LoadReg()
        'no entry
        If intCHC = -1 Then intCHC = 1
        'Get Argument
        If UBound(Environment.GetCommandLineArgs) > 0 Then
            ' Index 0 of GetCommandLineArgs is the program path, so UBound > 0 means at least one
            ' argument was given; only the first is used.
            strARG = Environment.GetCommandLineArgs()(1)
        Else
            strARG = ""
        End If

        'Host, if empty and not set via parameter, start the configuration dialogue
        If strHST = "" Or strARG = "?" Then
            ' An empty host or the argument "?" opens the settings dialog instead, and no timer is
            ' started here.
            FrmSET.Show()
        Else
            BeginLoopWait()
        End If

    End Sub
#End Region

#Region "Loops"

    ''' <summary>
    ''' Each tick sends one ping with a 4-second timeout; a success resets the failure counter, a
    ''' failure increments it and derives the attempts left, which picks the tray colour.
    ''' </summary>
    Private Sub LoopMain_Tick(sender As Object, e As EventArgs) Handles LoopMain.Tick
        Dim objPing As New Ping()
        ' The interval is reapplied on every tick, so a changed intITV takes effect from the next
        ' tick.
        If LoopMain.Interval <> intITV Then LoopMain.Interval = intITV

        ' Without a network the ping is skipped and intNUM is left unchanged, so a network outage
        ' alone never reaches MainRoutine.
        If Not My.Computer.Network.IsAvailable Then
            Tray.Icon = My.Resources.Source.White
            strMSG = "Network is NOT available."
            If strMSG <> strPRV Then
                Tray.Text = strMSG
                'write LOG
                WriteLog(strMSG)
                strPRV = strMSG
            End If
            objPing.Dispose()
            Exit Sub
        End If

        Try
            Dim objReply As PingReply = objPing.Send(strHST, 4000)
            Dim intTRY As Integer
            If objReply.Status = System.Net.NetworkInformation.IPStatus.Success Then
                intNUM = 0
                intTRY = 1 ' green 
                strMSG = String.Format("Host '{0}' is online.", strHST)
            Else
                intNUM += 1
                intLFT = intATT - intNUM
                strMSG = String.Format("Host '{0}' is NOT online.", strHST)
                intTRY = 2 ' yellow
                ' Example with intATT = 12: the first failure gives intLFT = 11, which matches no
                ' case, so the icon stays yellow and no count is shown. With 10, 8 or 6 left it is
                ' yellow, and with 9, 7 or 5 down to 0 it is red, with the count appended in both
                ' cases.
                Select Case intLFT
                    Case 0, 1, 2, 3, 4, 5, 7, 9
                        strMSG &= String.Format(" Attempt left {0}.", intLFT)
                        intTRY = 3 ' red
                    Case 6, 8, 10
                        strMSG &= String.Format(" Attempt left {0}.", intLFT)
                        intTRY = 2  ' yellow
                End Select
            End If

            Select Case intTRY
                Case 1 ' green 
                    Tray.Icon = My.Resources.Source.Green
                Case 2 ' yellow
                    Tray.Icon = My.Resources.Source.Yellow
                Case 3 ' red
                    Tray.Icon = My.Resources.Source.Red
            End Select

        Catch ex As Exception
            'write LOG
            WriteLog(String.Format("Exception: {0}", ex.Message))
            ' On any ping error both timers stop, the icon turns white, and after 15 seconds the
            ' program restarts and this instance closes.
            EndLoops()
            Tray.Icon = My.Resources.Source.White
            Suspend(15000)
            WriteLog("Restart program")
            RestartProgram()
            Me.Close()
        Finally
            If strMSG <> strPRV Then
                ' A tray text may hold at most 63 characters; a long host name would exceed it.
                Tray.Text = Strings.Left(strMSG, 63)
                'write LOG
                WriteLog(strMSG)
                strPRV = strMSG
            End If
            ' Runs in Finally, so it is checked after every ping result; with intATT = 3 the third
            ' consecutive failure starts MainRoutine, which stops this timer.
            If intNUM >= intATT Then MainRoutine()
        End Try
        objPing.Dispose()

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Failures here are never counted, so a host that is already off when monitoring starts does
    ''' not lead to suspension.
    ''' </summary>
    Private Sub LoopWait_Tick(sender As Object, e As EventArgs) Handles LoopWait.Tick
        Dim objPing As New Ping()
        If LoopWait.Interval <> intITV * 2 Then LoopWait.Interval = intITV * 2

        If Not My.Computer.Network.IsAvailable Then
            strMSG = "Network is NOT available."
            If strMSG <> strPRV Then
                Tray.Text = strMSG
                'write LOG
                WriteLog(strMSG)
                strPRV = strMSG
            End If
            objPing.Dispose()
            Exit Sub
        End If

        Try
            Dim objReply As PingReply = objPing.Send(strHST, 4000)

            If objReply.Status = System.Net.NetworkInformation.IPStatus.Success Then
                Tray.Icon = My.Resources.Source.Green
                ' This timer is switched off before LoopMain starts. strMSG is not changed on
                ' success, so the tray text keeps its last message until LoopMain's first tick
                ' reports the host online.
                LoopWait.Enabled = False
                BeginLoopMain()
            Else
                Tray.Icon = My.Resources.Source.White
                strMSG = String.Format("Host '{0}' is NOT online. Waiting.", strHST)
            End If

        Catch ex As Exception
            'write LOG
            WriteLog(String.Format("Exception: {0}", ex.Message))
            EndLoops()
            Tray.Icon = My.Resources.Source.White
            Suspend(15000)
            WriteLog("Restart program")
            RestartProgram()
            Me.Close()
        End Try
        objPing.Dispose()

        If strMSG <> strPRV Then
            Tray.Text = Strings.Left(strMSG, 63)
            'write LOG
            WriteLog(strMSG)
            strPRV = strMSG
        End If
        Application.DoEvents()
    End Sub
#End Region

#Region "Routinen"
    ''' <summary>
    ''' Stops both timers, then maps intCHC to SetSuspendState flags: 1 sets neither, 2 disables
    ''' wake events, 3 forces, 4 does both, and 5 only locks the workstation. Any other value sets
    ''' nothing, so blnOKY stays False and only the flag reset and restart run.
    ''' </summary>
    Private Sub MainRoutine()
        EndLoops()
        Dim blnRUN As Boolean
        Dim blnLOK As Boolean
        Dim blnFRC As Boolean
        Dim blnOKY As Boolean
        Try
            Select Case intCHC
                Case 1
                    blnLOK = False
                    blnFRC = False
                    blnOKY = True
                Case 2
                    blnLOK = True
                    blnFRC = False
                    blnOKY = True
                Case 3
                    blnLOK = False
                    blnFRC = True
                    blnOKY = True
                Case 4
                    blnLOK = True
                    blnFRC = True
                    blnOKY = True
                Case 5
                    WriteLog("Workstation locked.")
                    NativeMethods.LockWorkStation()
                    blnOKY = False
            End Select

            If blnOKY Then
                'Variable to code... since DONT want to suspend twice
                blnRUN = CBool(GetSetting("DynamicSuspendAndLock", "0"))
                If Not blnRUN Then
                    blnRUN = True
                    SetSetting("DynamicSuspendAndLock", blnRUN.ToString)

                    ' An intHIB of -1 selects hibernation; any other value suspends.
                    If intHIB = -1 Then
                        'hibernate
                        WriteLog($"Try to apply SetSuspendState PowerState.Hibernate, Force = {blnFRC}, DisableWakeEvent = {blnLOK}.")
                        blnOKY = Application.SetSuspendState(PowerState.Hibernate, blnFRC, blnLOK)
                    Else
                        'suspend
                        WriteLog($"Try to apply SetSuspendState PowerState.Suspend, Force = {blnFRC}, DisableWakeEvent = {blnLOK}.")
                        blnOKY = Application.SetSuspendState(PowerState.Suspend, blnFRC, blnLOK)
                    End If
                    If blnOKY Then
                        WriteLog("Idle timers have been reset and the system should be active again.")
                        ' Without ES_CONTINUOUS this call resets the display and system idle
                        ' timers only once.
                        NativeMethods.SetThreadExecutionState(NativeMethods.EXECUTION_STATE.ES_DISPLAY_REQUIRED Or NativeMethods.EXECUTION_STATE.ES_SYSTEM_REQUIRED)
                    Else
                        WriteLog("SetSuspendState didn't work, LockWorkStation instead.")
                        ' A False result from SetSuspendState falls back to locking, so the
                        ' workstation is at least locked.
                        NativeMethods.LockWorkStation()
                    End If

                Else
                    'if variable blnRUN is true, then something went wrong in the past...
                    WriteLog("Error SetSuspendState seems still to be active, reset applied .")
                End If
            End If

            ' Cleared after any outcome that does not throw, including a skipped or failed
            ' suspend, so the next MainRoutine call can suspend again.
            blnRUN = False
            Call SetSetting("DynamicSuspendAndLock", blnRUN.ToString)

        Catch ex As Exception
            WriteLog(String.Format("Exception: {0}", ex.Message))
        End Try

        'Reset
        Suspend(15000)
        ' After the pause control goes back to LoopWait, so the host must answer again before
        ' failures are counted.
        BeginLoopWait()
    End Sub

    ''' <summary>
    ''' Suspend stops the timers so that no ping runs while the machine sleeps. Resume waits 15
    ''' seconds and restarts LoopWait rather than LoopMain, so failures are counted only once the
    ''' host answers again.
    ''' </summary>
    Private Sub SystemEvents_PowerModeChanged(sender As Object,
                                              e As PowerModeChangedEventArgs)
        Select Case e.Mode
            Case PowerModes.Resume
                WriteLog("PowerModes.Resume.")
                WriteLog("Waiting for 15 Seconds")
                Suspend(15000)
                BeginLoopWait()
            Case PowerModes.StatusChange
                WriteLog("PowerModes.StatusChange.")
            Case PowerModes.Suspend
                WriteLog("PowerModes.Suspend.")
                If LoopWait.Enabled Or LoopMain.Enabled Then EndLoops()
                WriteLog("Waiting for 15 Seconds")
                Suspend(15000)
        End Select
    End Sub
#End Region

#Region "Menu"
    ''' <summary>
    ''' Timers are stopped before the settings form opens; nothing in this handler restarts them.
    ''' </summary>
    Private Sub MenuItem_Settings_Click(sender As Object, e As EventArgs) Handles MenuItem_Settings.Click
        'End Loops
        EndLoops()
        'Open Settings
        FrmSET.Show()
    End Sub

    Private Sub MenuItem_Exit_Click(sender As Object, e As EventArgs) Handles MenuItem_Exit.Click
        Me.Close()
    End Sub

    Private Sub MenuItem_OpenLogFile_Click(sender As Object, e As EventArgs) Handles MenuItem_OpenLogFile.Click

        ' A running viewer is asked to close its main window and is killed if it has not exited
        ' after the short wait. strVWR is then started with the log path in quotes, so a path with
        ' spaces stays one argument.
        Dim objProcess As Process = Process.GetProcessesByName("LogExpert.exe").FirstOrDefault()

        If objProcess IsNot Nothing AndAlso Not objProcess.HasExited Then
            objProcess.CloseMainWindow()
            objProcess.WaitForExit(5) ' Wartet bis zu 5 Millisekunden.
            If Not objProcess.HasExited Then
                objProcess.Kill()
            End If
        End If
        'log expert
        Dim psi As New ProcessStartInfo() With {
            .FileName = strVWR,
            .Arguments = String.Format("""{0}""", Logfile()),
            .WindowStyle = ProcessWindowStyle.Normal
        }
        Process.Start(psi)

    End Sub

    Private Sub MenuItem_EraseLogFile_Click(sender As Object, e As EventArgs) Handles MenuItem_EraseLogFile.Click
        ' Empties the log file rather than deleting it, so the path stays valid for WriteLog and
        ' the viewer.
        System.IO.File.WriteAllText(Logfile(), String.Empty)
    End Sub

    Private Sub MenuItem_WriteLogFileEntryForReference_Click(sender As Object, e As EventArgs) Handles MenuItem_WriteLogFileEntryForReference.Click
        WriteLog("* * * Referen Log Entry * * *")
    End Sub

    ''' <summary>
    ''' On each click of the tray icon, the open-log menu entry is enabled only when a viewer path
    ''' is set.
    ''' </summary>
    Private Sub Tray_MouseClick(sender As Object, e As MouseEventArgs) Handles Tray.MouseClick
        If strVWR = "" Then
            MenuItem_OpenLogFile.Enabled = False
        Else
            MenuItem_OpenLogFile.Enabled = True
        End If
    End Sub

    Private Sub MenuItem_About_Click(sender As Object, e As EventArgs) Handles MenuItem_About.Click
        FrmABO.Show()
    End Sub
#End Region

End Class
