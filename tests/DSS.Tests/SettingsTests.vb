Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' FrmSET, the settings window, opened as FrmDSS opens it (its default instance) in the stub
''' LAN, whose hosts gw, nas, printer and pc answer and whose gateway serves maclookup.app.
''' </summary>
Public Class SettingsTests
    Inherits DssTest

    ''' <summary>
    ''' The date the tests expect the window to give the vendor database: the stub csv's last write
    ''' time as yyyy-MM-dd, which is also the format the UpdateDB setting holds.
    ''' </summary>
    Private Shared ReadOnly CsvDate As String = File.GetLastWriteTime(IO.Path.Combine(Top, "stubs", "maclookup.csv")).ToString("yyyy-MM-dd")

    ''' <summary>
    ''' Opens the window and waits for the scan to list the four stub hosts. Mono's Ping now and
    ''' then misses a reply in a scan of the whole /24; "Refresh information" scans again.
    ''' </summary>
    Private Shared Function Open() As FrmSET
        ' The default instance, as FrmDSS uses it; DssTest.Dispose sets it back to Nothing, so
        ' each test gets a new window.
        Dim objFRM As FrmSET = Global.DSS.My.MyProject.Forms.FrmSET
        objFRM.Show()
        Return Scanned(objFRM)
    End Function

    Private Shared Function Scanned(objFRM As FrmSET) As FrmSET
        ' Up to three waits of 5 seconds, each miss followed by a rescan via Button3; after the
        ' third miss the form is returned anyway, and a missing host then fails in Row.
        For intTRY As Integer = 1 To 3
            If Pump(Function() objFRM.ListView1.Items.Count >= 4, 5) Then Exit For
            objFRM.Button3.PerformClick()
        Next
        Return objFRM
    End Function

    Private Shared Function Row(objFRM As FrmSET, strHost As String) As String()
        ' All subitem texts of the first row named strHost; from the asserts, column 1 is the IP,
        ' 2 the MAC and 3 the vendor. First throws when the host is absent.
        Return objFRM.ListView1.Items.Cast(Of ListViewItem).First(Function(i) i.Text = strHost).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()
    End Function

    <Fact>
    Public Sub Scan_ListsTheHostsAndSelectsTheSavedOne()
        Save("nas")
        Dim objFRM As FrmSET = Open()
        ' Take(3) leaves the vendor column out of the comparison.
        Assert.Equal({"nas", "10.77.77.20", "00-50-C2-77-77-20"}, Row(objFRM, "nas").Take(3))
        Assert.Equal("10.77.77.1", Row(objFRM, "gw")(1))
        Assert.Equal("(unknown)", Row(objFRM, "printer")(3))
        Assert.Equal("nas", objFRM.ListView1.SelectedItems(0).Text)
        ' 254 is the number of host addresses scanned in the /24.
        Assert.Matches("nas was previously selected\.\s+\d hosts found out of 254\.", objFRM.Label2.Text)
    End Sub

    <Fact>
    Public Sub DateCheck_OffersUpdate_UpToDate_DownloadProblem()
        Save("nas")
        ' A stored date far older than CsvDate makes the date check offer the download.
        SetSetting("UpdateDB", "1979-12-31")
        Dim objFRM As FrmSET = Open()
        Assert.True(objFRM.Button5.Visible)
        Assert.Equal($"Update MAC Vendor Database to date {CsvDate}", objFRM.Button5.Text)
        Assert.Contains($"The MAC vendor database is from {CsvDate} and could be downloaded.", Log())

        ' Storing the csv's own date makes the same check report up to date on the next refresh.
        SetSetting("UpdateDB", CsvDate)
        objFRM.Button3.PerformClick()
        Assert.False(objFRM.Button5.Visible)
        Assert.Contains("The MAC vendor database is up to date.", Log())

        ' With the gateway down the download site cannot be reached.
        Link("gw", "down")
        Try
            objFRM.Button3.PerformClick()
            Assert.Contains("Problems downloading 'database import.txt'.", Log())
        Finally
            Link("gw", "up")
        End Try

        ' Emptying the log keeps the message of the gateway-down run from satisfying the assert
        ' below.
        File.WriteAllText(Logfile(), "")
        ' A page without the expected content must count as a download problem too and leave
        ' Button5 hidden; Finally deletes it so later tests get the normal page.
        File.WriteAllText(IO.Path.Combine(Top, "stubs", "cert", "page.html"), "<html><body><span>Service unavailable</span></body></html>")
        Try
            objFRM.Button3.PerformClick()
            Assert.Contains("Problems downloading 'database import.txt'.", Log())
            Assert.False(objFRM.Button5.Visible)
        Finally
            File.Delete(IO.Path.Combine(Top, "stubs", "cert", "page.html"))
        End Try
    End Sub

    <Fact>
    Public Sub Update_ImportsVendorsAndDeletesIdenticalArchives()
        Save("nas")
        SetSetting("UpdateDB", "1979-12-31")
        Dim strCSV As String = File.ReadAllText(IO.Path.Combine(Top, "stubs", "maclookup.csv"))
        ' Only the two archives written below exist before the update.
        For Each strOld As String In Directory.GetFiles(Path, "database import*.csv")
            File.Delete(strOld)
        Next
        ' Same content as the csv the update downloads, and a header-only file with different
        ' content; afterwards just these two names are expected, so the archive from the update
        ' must be deleted as identical to the 20000101 file.
        File.WriteAllText(IO.Path.Combine(Path, "database import 20000101 000000.csv"), strCSV)
        File.WriteAllText(IO.Path.Combine(Path, "database import 19990101 000000.csv"), "Mac Prefix,Vendor Name")
        Dim objFRM As FrmSET = Open()
        objFRM.Button5.PerformClick()
        ' The update scans again, so Scanned waits for the four hosts before the rows are read.
        Scanned(objFRM)
        Assert.Equal("Gateway Networks Inc.", Row(objFRM, "gw")(3))
        ' The apostrophe in the vendor name must survive the import.
        Assert.Equal("O'Neill Storage Ltd.", Row(objFRM, "nas")(3))
        Assert.Equal("(unknown)", Row(objFRM, "printer")(3))
        Assert.Equal(CsvDate, GetSetting("UpdateDB", ""))
        Assert.Equal({"database import 19990101 000000.csv", "database import 20000101 000000.csv"},
                     Directory.GetFiles(Path, "database import*.csv").Select(Function(s) IO.Path.GetFileName(s)).OrderBy(Function(s) s))
        Assert.Contains("The MAC vendor database is up to date.", Log())
    End Sub

    <Fact>
    Public Sub Viewer_CancelClearsIt()
        Save("nas", strViewer:="/bin/true")
        Dim objFRM As FrmSET = Open()
        Assert.True(objFRM.Label5.Visible)
        ' Button1's click blocks while its modal dialog is open; this timer ticks inside that
        ' dialog's message loop and closes any modal form other than objFRM, which counts as
        ' cancelling.
        Dim objTMR As New Timer With {.Interval = 500, .Enabled = True}
        AddHandler objTMR.Tick, Sub()
                                    For Each objDLG As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot objFRM AndAlso f.Modal).ToList()
                                        objTMR.Enabled = False
                                        objDLG.Close()
                                    Next
                                End Sub
        objFRM.Button1.PerformClick()
        Assert.Equal("", strVWR)
        Assert.False(objFRM.Label5.Visible)
        Assert.True(objFRM.LinkLabel1.Visible)
        Assert.Equal(Drawing.Color.Red, objFRM.Button1.BackColor)
    End Sub

    <Fact>
    Public Sub Save_ChecksInputThenStoresAndStartsWaitLoop()
        ' An empty host, 500 attempts and no viewer, so the first Save click finds faults.
        Save("", intAttempts:=500, strViewer:="")
        Dim objFRM As FrmSET = Open()
        objFRM.Button2.PerformClick()
        Assert.Equal(Drawing.Color.Red, objFRM.Label1.BackColor)
        Assert.Equal(Drawing.Color.Red, objFRM.Button1.BackColor)
        Assert.Equal("Check data input", objFRM.Button2.Text)

        objFRM.ListView1.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "gw").Selected = True
        objFRM.Label5.Text = "/bin/true"
        objFRM.RadioButton5.Checked = True
        objFRM.Button2.PerformClick()
        ' With a host, viewer and choice set, Label3 stays red until ComboBox1 has a valid index.
        Assert.Equal(Drawing.Color.Red, objFRM.Label3.BackColor)
        Assert.Equal("Check data input", objFRM.Button2.Text)
        ' Index 19 is stored as Attempts "20", as the registry check below shows.
        objFRM.ComboBox1.SelectedIndex = 19
        objFRM.Button2.PerformClick()
        ' A valid click only turns the caption to "Ok"; the next click saves and closes.
        Assert.Equal("Ok", objFRM.Button2.Text)
        Assert.NotEqual(Drawing.Color.Red, objFRM.Label1.BackColor)
        objFRM.Button2.PerformClick()
        Assert.True(objFRM.IsDisposed)
        Using objKEY As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\DSS")
            ' Choice 5 comes from RadioButton5; IP and MAC come from the selected gw row.
            Assert.Equal({"gw", "10.77.77.1", "00-1A-2B-77-77-01", "/bin/true", "20", "5"},
                         {"Host", "IP", "MAC", "Viewer", "Attempts", "Choice"}.Select(Function(s) objKEY.GetValue(s).ToString))
        End Using
        ' Saving hands control to FrmDSS's LoopWait.
        Assert.True(Global.DSS.My.MyProject.Forms.FrmDSS.LoopWait.Enabled)
    End Sub

    <Fact>
    Public Sub ExitThisForm_ClosesAndStartsWaitLoop()
        Save("nas")
        Dim objFRM As FrmSET = Open()
        objFRM.Button4.PerformClick()
        Assert.True(objFRM.IsDisposed)
        Assert.True(Global.DSS.My.MyProject.Forms.FrmDSS.LoopWait.Enabled)
    End Sub

    <Fact>
    Public Sub ColumnClick_SortsByColumn_SameColumnReverses()
        Save("nas")
        Dim objFRM As FrmSET = Open()
        ' The handler is private, so it is called by reflection with the clicked column's index.
        Dim objCLK = Sub(intCol As Integer) CallPrivate(objFRM, "ListView1_ColumnClick", objFRM.ListView1, New ColumnClickEventArgs(intCol))
        Dim objIPS = Function() objFRM.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToArray()
        objCLK(1)
        Assert.Equal(objIPS().OrderBy(Function(s) s).ToArray(), objIPS())
        ' A second click on the same column reverses the order.
        objCLK(1)
        Assert.Equal(objIPS().OrderByDescending(Function(s) s).ToArray(), objIPS())
        objCLK(0)
        ' Another column starts ascending again, so gw comes first among gw, nas, pc and printer.
        Assert.Equal("gw", objFRM.ListView1.Items(0).Text)
    End Sub
End Class
