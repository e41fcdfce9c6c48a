' Settings form that sweeps the gateway's local subnet with pings and lists each host that answers
' with its name, IP, MAC and vendor, the vendor looked up in a SQLite vendors table. The form then
' saves the chosen host along with the other options. InitForm runs on load and on rescans: it
' copies the shared values into the controls, makes sure the vendors table exists, compares the
' published vendor-database date with the stored UpdateDB setting, and starts the sweep. Each ping
' runs through Task.Run and SendAsync, and PingCompleted adds rows on the UI thread. Any edit sets
' Button2 back to the check prompt, so saving takes two valid clicks: one to reach "Ok" and one to
' commit and close.
Imports System.IO
Imports System.Net.NetworkInformation
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SQLite

Public Class FrmSET

    ''' <summary>
    ''' Caption that marks Button2 as unconfirmed. IsValid paints Button2 red while it shows this
    ''' text, and Button2_Click commits only when the caption is "Ok".
    ''' </summary>
    Const cntChk As String = "Check data input"

    ''' <summary>
    ''' Date read from the download page by CheckVendorDatabaseDate. UpDateDb stores it as UpdateDB,
    ''' so an update relies on a check having run earlier in the same form instance.
    ''' </summary>
    Dim dtmWRK As Date
    ''' <summary>
    ''' Sorter attached to ListView1 in InitControls; column clicks change its column and direction.
    ''' </summary>
    Dim objLVS As New ListViewColumnSorter
    ''' <summary>
    ''' Receives each Task that PingHost starts, one per address and attempt.
    ''' </summary>
    Dim taskList As New List(Of Task)

    ''' <summary>
    ''' Cancelling the dialog clears the path as well, not just the choice. Either branch changes
    ''' Label5.Text, which fires Label5_TextChanged and returns Button2 to the check prompt.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        With New System.Windows.Forms.OpenFileDialog
            .InitialDirectory = Label5.Text
            .Filter = "Executable Files (*.exe)|*.exe"

            Select Case .ShowDialog
                Case DialogResult.OK
                    Label5.Text = .FileName
                    Label5.Visible = True
                    LinkLabel1.Visible = False
                    strVWR = Label5.Text
                Case DialogResult.Cancel
                    Label5.Text = ""
                    Label5.Visible = False
                    LinkLabel1.Visible = True
                    strVWR = ""
            End Select
        End With

        IsValid()

    End Sub

    ''' <summary>
    ''' An invalid form sends an "Ok" caption back to the prompt. A valid form with the prompt
    ''' showing is only promoted to "Ok", so the user has to click a second time to save.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If IsValid() Then
            If Button2.Text = "Ok" Then
                Try
                    ' The ComboBox holds only "1" to "300", and IsValid requires a selection, so
                    ' this text always converts to an Integer.
                    intATT = ComboBox1.Text
                    ' With no radio button checked, intCHC keeps its earlier value.
                    If RadioButton1.Checked Then intCHC = 1
                    If RadioButton2.Checked Then intCHC = 2
                    If RadioButton3.Checked Then intCHC = 3
                    If RadioButton4.Checked Then intCHC = 4
                    If RadioButton5.Checked Then intCHC = 5
                    intHIB = CheckBox1.Checked
                    ' IsValid has confirmed a selection, so SelectedItems(0) exists. Sub-items 0,
                    ' 1 and 2 are the host name, IP and MAC, in the order PingCompleted builds
                    ' them.
                    strHST = ListView1.SelectedItems(0).SubItems(0).Text
                    strIPA = ListView1.SelectedItems(0).SubItems(1).Text
                    strMAC = ListView1.SelectedItems(0).SubItems(2).Text
                    strVWR = Label5.Text
                    SaveReg()
                Catch
                End Try

                ' Close raises FrmSET_Closing. Because strHST has just been set, that handler goes
                ' on to BeginLoopWait unless strARG is "?".
                Close()
            End If

            Button2.Text = "Ok"
            IsValid()
        Else
            If Button2.Text = "Ok" Then Button2.Text = cntChk
        End If

    End Sub

    ''' <summary>
    ''' Rescan: the form stays disabled while InitForm clears the list and reloads every control
    ''' from the shared values, which drops unsaved edits.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Enabled = False
        Button2.Text = cntChk
        InitForm()
        Enabled = True
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Close()
    End Sub

    ''' <summary>
    ''' Replaces the vendor rows, then runs the full InitForm. Its date check now finds UpdateDB
    ''' equal to the published date and keeps Button5 hidden.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Enabled = False
        UpDateDb()
        InitForm()
        Button5.Visible = False
        Button2.Text = cntChk
        Enabled = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        Button2.Text = cntChk
        IsValid()
    End Sub

    Private Sub FrmSET_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' With no saved host, or with strARG "?", closing ends the whole application instead of
        ' continuing to BeginLoopWait.
        If strHST = "" Or strARG = "?" Then Application.Exit() : Exit Sub
        BeginLoopWait()
    End Sub

    Private Sub FrmSET_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The link spans the whole label text, and its target travels as LinkData, which
        ' LinkLabel1_LinkClicked reads back.
        LinkLabel1.Links.Add(0, LinkLabel1.Text.Length, "https://github.com/zarunbal/LogExpert/")
        InitForm()
    End Sub

    ''' <summary>
    ''' Opens its own connection on each call, because it runs inside PingCompleted for every host
    ''' that answers. It matches the first 8 characters of the MAC against `Mac Prefix`, which
    ''' UpDateDb stores in the form "AA-BB-CC", so only MACs written with dashes find a vendor. Only
    ''' the first matching row is read, and no match gives "(unknown)".
    ''' </summary>
    Private Function GetMacVendor(MAC As String) As String
        Dim FoundMatch As String = ""
        Dim SQLCon As SQLiteConnection = New SQLiteConnection
        Dim SQLCmd As SQLiteCommand = New SQLiteCommand
        Dim reader As SQLiteDataReader

        SQLCon.ConnectionString = DbPrdConnectionString
        SQLCon.Open()
        SQLCmd.Connection = SQLCon
        SQLCmd.CommandText = "SELECT `Vendor Name` FROM `vendors` WHERE `Mac Prefix` = SUBSTR(@mac, 1, 8);"
        SQLCmd.Parameters.AddWithValue("@mac", MAC)
        reader = SQLCmd.ExecuteReader
        If reader.HasRows Then
            While reader.Read
                FoundMatch = reader.Item("Vendor Name").ToString
                Exit While
            End While
        End If
        If FoundMatch = "" Then FoundMatch = "(unknown)"

        reader.Close()
        SQLCon.Close()

        Return FoundMatch
    End Function

    ''' <summary>
    ''' InitControls loads the stored settings first, and InitVendorTable creates the vendors table
    ''' before CheckVendorDatabaseDate reads the update date and ScanNetwork triggers vendor lookups.
    ''' </summary>
    Private Sub InitForm()
        InitControls()
        InitVendorTable()
        CheckVendorDatabaseDate()
        ScanNetwork()
    End Sub

    Private Sub InitControls()
        ' Loads the shared values before anything below copies them into the controls.
        InitProgram("DSS", False, False, True)
        Icon = My.Resources.Source.Pdd86_2
        Label2.Text = ""
        ListView1.ListViewItemSorter = objLVS
        ListView1.Items.Clear()
        ListView1.GridLines = True

        ' Without a stored path, the link label is shown in place of the path label.
        If strVWR = "" Then
            Label5.Visible = False
            LinkLabel1.Visible = True
        Else
            Label5.Visible = True
            LinkLabel1.Visible = False
        End If

        ' A value outside 1 to 5 leaves the radio buttons as they are.
        Select Case intCHC
            Case 1
                RadioButton1.Checked = True
            Case 2
                RadioButton2.Checked = True
            Case 3
                RadioButton3.Checked = True
            Case 4
                RadioButton4.Checked = True
            Case 5
                RadioButton5.Checked = True
        End Select

        CheckBox1.Checked = intHIB

        ' FindStringExact returns -1 when intATT is outside 1 to 300, which leaves no selection,
        ' and IsValid then flags Label3.
        ComboBox1.Items.Clear()
        For intISP As Integer = 1 To 300 Step 1
            ComboBox1.Items.Add(intISP.ToString)
        Next
        ComboBox1.SelectedIndex = ComboBox1.FindStringExact(intATT.ToString)
        Label5.Text = strVWR

        ' Each fresh scan starts sorted ascending by host name.
        objLVS.SortColumn = 0
        objLVS.Order = SortOrder.Ascending
    End Sub

    ''' <summary>
    ''' Runs only when the table is missing. `Mac Prefix` is the primary key that GetMacVendor
    ''' searches.
    ''' </summary>
    Private Sub InitVendorTable()
        If Not IsTable("vendors") Then
            Call DbSQLExecuteSingle(
                "CREATE TABLE `vendors` (" & vbCrLf &
                vbTab & "`Mac Prefix` VARCHAR(255) PRIMARY KEY, " & vbCrLf &
                vbTab & "`Vendor Name` VARCHAR(255)" & vbCrLf &
                ");")
            Call SetSetting("UpdateDB", "1979-12-31")
        End If
    End Sub

    Private Sub CheckVendorDatabaseDate()
        ' The page is saved to a temporary text file, parsed, and then deleted whether or not a
        ' date was found.
        DownloadFile("https://maclookup.app/downloads/csv-database", $"{Path}\database import.txt")
        If My.Computer.FileSystem.FileExists($"{Path}\database import.txt") Then
            Dim strTXT As String = File.ReadAllText($"{Path}\database import.txt")
            ' "<span>Updated:" is 14 characters, so IntSta points just past the colon, and intEnd
            ' is the length of the text up to the next "</span>". A page without them, or without
            ' a date between them, is treated like a failed download.
            Dim IntSta As Integer = InStr(strTXT, "<span>Updated:") + 14
            Dim intEnd As Integer = InStr(IntSta, strTXT, "</span>") - IntSta
            ' Worked case: with "<span>Updated:" at position 100, IntSta is 114; with the next
            ' "</span>" at 126, intEnd is 12, so Mid reads the 12 characters from 114. A missing
            ' marker makes InStr return 0, giving IntSta 14, which fails the first test.
            Dim blnDAT As Boolean = IntSta > 14 AndAlso intEnd >= 0 AndAlso IsDate(Trim(Mid(strTXT, IntSta, intEnd)))
            If blnDAT Then dtmWRK = Trim(Mid(strTXT, IntSta, intEnd))
            My.Computer.FileSystem.DeleteFile($"{Path}\database import.txt")
            If Not blnDAT Then WriteLog($"Problems downloading 'database import.txt'.") : Exit Sub
        Else
            WriteLog($"Problems downloading 'database import.txt'.")
            Exit Sub
        End If

        ' InitVendorTable seeds "1979-12-31" for a new table, so a fresh database never equals
        ' the published date and the update button is offered.
        If GetSetting("UpdateDB", "1980-01-01") = dtmWRK Then
            ' The stored date matches the published one, so no update is offered.
            WriteLog($"The MAC vendor database is up to date.")
            Button5.Visible = False
            Exit Sub
        End If

        ' Otherwise Button5 is shown with the published date in its caption, and clicking it runs
        ' UpDateDb.
        WriteLog($"The MAC vendor database is from {dtmWRK:yyyy-MM-dd} and could be downloaded.")
        Button5.Text = $"Update MAC Vendor Database to date {dtmWRK:yyyy-MM-dd}"
        Button5.Visible = True

    End Sub

    Private Sub ScanNetwork()
        ' An empty gateway skips the sweep, but IsValid still runs so the controls get their
        ' colours.
        Dim NetGW As String = NetworkGateway()

        If NetGW <> "" Then
            Dim IpAddress As String() = NetGW.Split("."c)
            ' Only the first three octets of the gateway are kept, so the scan covers that /24
            ' range, hosts .1 to .254, matching the "out of 254" text in PingCompleted.
            For i = 1 To 254
                ' One attempt per address, with intPNG as the timeout; results arrive later in
                ' PingCompleted.
                PingHost($"{IpAddress(0)}.{IpAddress(1)}.{IpAddress(2)}.{i}", 1, intPNG)
            Next
        End If

        IsValid()
    End Sub

    ''' <summary>
    ''' Resets every highlight, then fails only on a missing host selection or a missing ComboBox1
    ''' value. An empty path and the check prompt change colours but not the result.
    ''' </summary>
    Private Function IsValid() As Boolean
        IsValid = True

        Label1.BackColor = SystemColors.Control
        Label1.ForeColor = SystemColors.ControlText
        Label3.BackColor = SystemColors.Control
        Label3.ForeColor = SystemColors.ControlText
        Button1.BackColor = Button4.BackColor
        Button1.ForeColor = Button4.ForeColor
        Button1.UseVisualStyleBackColor = True
        Button2.ForeColor = Button4.ForeColor
        Button2.UseVisualStyleBackColor = True

        Try
            ' Reading SelectedItems(0) throws when nothing is selected, and that exception is the
            ' test itself.
            Dim strHST As String = ListView1.SelectedItems(0).Text
        Catch
            Label1.BackColor = Color.Red
            Label1.ForeColor = Color.White
            ' Moves focus to the list so the user can pick a host.
            ListView1.Select()
            IsValid = False
        End Try

        ' No value is selected when the stored number is outside 1 to 300 (see InitControls).
        If ComboBox1.SelectedIndex = -1 Then
            Label3.BackColor = Color.Red
            Label3.ForeColor = Color.White
            IsValid = False
        End If

        ' An empty path only colours Button1; it does not make the form invalid.
        If Label5.Text = "" Then
            Button1.BackColor = Color.Red
            Button1.ForeColor = Color.White
        End If

        If Button2.Text = cntChk Then
            Button2.BackColor = Color.Red
            Button2.ForeColor = Color.White
        End If

    End Function
    Private Sub Label5_TextChanged(sender As Object, e As EventArgs) Handles Label5.TextChanged
        Button2.Text = cntChk
        IsValid()
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Process.Start(New ProcessStartInfo With {.FileName = e.Link.LinkData.ToString, .UseShellExecute = True})
    End Sub

    ''' <summary>
    ''' Clicking the current column again flips the direction; a different column always starts
    ''' ascending.
    ''' </summary>
    Private Sub ListView1_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView1.ColumnClick
        If e.Column = objLVS.SortColumn Then
            If objLVS.Order = SortOrder.Ascending Then
                objLVS.Order = SortOrder.Descending
            Else
                objLVS.Order = SortOrder.Ascending
            End If
        Else
            objLVS.SortColumn = e.Column
            objLVS.Order = SortOrder.Ascending
        End If

        ListView1.Sort()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        Button2.Text = cntChk
        IsValid()
    End Sub

    ''' <summary>
    ''' Each Task only creates a Ping and starts SendAsync, so it finishes at once. The reply is
    ''' handled in PingCompleted, and a failure to start means that address never appears.
    ''' </summary>
    Private Sub PingHost(host As String, attempts As Integer, timeout As Integer)
        For I As Integer = 0 To attempts - 1
            taskList.Add(Task.Run(
            Sub()
                Try
                    Dim objPing As Ping = New Ping
                    AddHandler objPing.PingCompleted, AddressOf PingCompleted
                    ' The host string is passed as UserState so PingCompleted knows which
                    ' address answered.
                    objPing.SendAsync(host, timeout, host)
                Catch
                End Try
            End Sub))
        Next
    End Sub

    ''' <summary>
    ''' Only successful replies are handled. Name, MAC and vendor are looked up off the UI thread,
    ''' and only the list and label changes go through Invoke.
    ''' </summary>
    Private Sub PingCompleted(sender As Object, e As PingCompletedEventArgs)
        Try
            If e.Reply IsNot Nothing AndAlso
                e.Reply.Status = IPStatus.Success Then
                Dim lvi As ListViewItem
                Dim sa As String() = {"", "", "", ""}

                sa(0) = GetHostName(e.UserState.ToString)
                sa(1) = e.UserState.ToString
                sa(2) = NativeMethods.GetMacAddress(e.UserState.ToString)
                sa(3) = GetMacVendor(sa(2))

                Application.DoEvents()

                ' Hosts without a resolved name show their IP, so column 0 is never empty when
                ' compared with strHST.
                If sa(0) = "" Then sa(0) = sa(1)

                If InvokeRequired Then
                    Invoke(Sub()
                               lvi = New ListViewItem(sa)
                               ' Reselecting the saved host fires ListView1_SelectedIndexChanged,
                               ' so Button2 returns to the check prompt even on an unchanged form.
                               If sa(0) = strHST Then
                                   ListView1.Items.Add(lvi).Selected = True
                               Else
                                   ListView1.Items.Add(lvi)
                               End If

                               ' The count is the number of rows now in the list, set against the
                               ' 254 addresses the sweep covers.
                               Label2.Text = $"{IIf(strHST = "", "No host", strHST)} was previously selected.{vbCrLf}{vbCrLf}{ListView1.Items.Count} hosts found out of 254."
                               ListView1.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
                           End Sub)
                End If
            End If

        Catch
        Finally
            ' Each scan creates one Ping per address; it is done once its reply is handled.
            DirectCast(sender, Ping).Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Each radio handler, like the other change handlers, resets the caption and revalidates.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        Button2.Text = cntChk
        IsValid()
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        Button2.Text = cntChk
        IsValid()
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        Button2.Text = cntChk
        IsValid()
    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        Button2.Text = cntChk
        IsValid()
    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton5.CheckedChanged
        Button2.Text = cntChk
        IsValid()
    End Sub

    ''' <summary>
    ''' Without the downloaded CSV, the table and UpdateDB are left as they were, so Button5 stays
    ''' on offer.
    ''' </summary>
    Private Sub UpDateDb()
        WriteLog($"Begin update MAC database.")
        DownloadFile($"https://maclookup.app/downloads/csv-database/get-db?t={Date.Now:yy-MM-dd}", $"{Path}\database import.csv")

        If My.Computer.FileSystem.FileExists($"{Path}\database import.csv") Then
            Call DbSQLExecuteSingle("DELETE FROM `vendors`;")

            Using MyReader = New TextFieldParser($"{Path}\database import.csv") With {.TextFieldType = FieldType.Delimited}
                MyReader.SetDelimiters(",")
                ' The first ReadFields call consumes the header row before the loop starts.
                Dim CurrentRecord As String() = MyReader.ReadFields()
                Dim SqlConInput As New SQLiteConnection With {.ConnectionString = DbPrdConnectionString}
                SqlConInput.Open()
                Do While MyReader.EndOfData = False
                    CurrentRecord = MyReader.ReadFields()
                    ' Doubling single quotes keeps the values intact inside the quoted SQL
                    ' literals built below.
                    CurrentRecord = CurrentRecord.Select(Function(s) s.Replace("'", "''")).ToArray

                    ' Only rows with an 8-character prefix such as "AA:BB:CC" and a vendor name
                    ' are kept. The colons become dashes, giving "AA-BB-CC", the form GetMacVendor
                    ' matches.
                    If Len(Trim(CurrentRecord(0))) = 8 And
                        Trim(CurrentRecord(1)) <> "" Then

                        Dim sqlCdm As New SQLiteCommand With {
                            .Connection = SqlConInput,
                            .CommandText = $"INSERT INTO `vendors` VALUES('{Strings.Replace(CurrentRecord(0), ":", "-")}', '{CurrentRecord(1)}');"
                        }
                        sqlCdm.ExecuteNonQuery()
                    End If

                Loop
                SqlConInput.Close()
            End Using

            Dim strOld As String = $"{Path}\database import.csv"
            ' The imported file is kept under a timestamped name, and DeleteIdenticalFiles then
            ' runs over every file matching the import pattern.
            Dim strNew As String = $"database import {Format(Now, "yyyyMMdd HHmmss")}.csv"

            My.Computer.FileSystem.RenameFile(strOld, strNew)
            Call DeleteIdenticalFiles(Path, "database import*.csv")
            ' Storing the published date makes the next CheckVendorDatabaseDate report the database as
            ' up to date.
            SetSetting("UpdateDB", dtmWRK.ToString("yyyy-MM-dd"))
        Else
            WriteLog($"Problems downloading 'database import.csv'.")
        End If

        WriteLog($"End update MAC database.")
    End Sub

End Class
