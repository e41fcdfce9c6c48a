Imports System.IO
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports Microsoft.Win32

''' <summary>
''' The program's globals and helpers, used by FrmDSS and FrmSET.
''' </summary>
Module ModDSS

    Public strPGM As String = ""
    Public strARG As String = ""
    Public strHST As String = ""
    Public strIPA As String = ""
    Public strMAC As String = ""
    Public strVWR As String = ""
    Public strMSG As String = ""
    Public strPRV As String = ""
    Public intATT As Integer = 15
    Public intCHC As Integer = -1
    Public intHIB As Integer = 0
    ' Ping interval of the loops in ms; LoopWait pings at twice this interval.
    Public intITV As Integer = 1000
    Public intNUM As Integer = 0
    Public intLFT As Integer = 0
    ' Ping timeout of the network scan in ms.
    Public intPNG As Integer = 1000
    ' The program's data folder: log file, database and downloads.
    Public Path As String = ""

    ''' <summary>
    ''' Sets the program name and its data folder. blnDBG asks for nothing that the program does,
    ''' blnDIR creates the data folder when it is missing, blnDBS readies the database.
    ''' </summary>
    Public Sub InitProgram(strName As String, blnDBG As Boolean, blnDIR As Boolean, blnDBS As Boolean)
        strPGM = strName
        Path = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), strPGM)
        If blnDIR Then Directory.CreateDirectory(Path)
        If blnDBS Then InitDataBase()
    End Sub

    ''' <summary>
    ''' Another process of this program runs. Under Mono other instances bear the name of mono
    ''' itself; they are found by the program file on their command line.
    ''' </summary>
    Public Function IsApplicationAlreadyRunning() As Boolean
        Dim objCUR As Process = Process.GetCurrentProcess()
        Dim strEXE As String = IO.Path.GetFileName(Application.ExecutablePath)
        For Each objPRC As Process In Process.GetProcesses()
            Try
                If objPRC.Id = objCUR.Id Then Continue For
                If objPRC.ProcessName = objCUR.ProcessName OrElse
                    File.ReadAllText($"/proc/{objPRC.Id}/cmdline").Split(ChrW(0)).Any(Function(s) IO.Path.GetFileName(s) = strEXE) Then Return True
            Catch
            End Try
        Next
        Return False
    End Function

    Public Function Logfile() As String
        Return IO.Path.Combine(Path, strPGM & ".log")
    End Function

    Public Sub WriteLog(strTXT As String)
        File.AppendAllText(Logfile(), $"{Now:yyyy-MM-dd HH:mm:ss} {strTXT}{Environment.NewLine}")
    End Sub

    Public Sub LoadReg()
        Using objKEY As RegistryKey = Registry.CurrentUser.CreateSubKey($"Software\{strPGM}")
            strHST = objKEY.GetValue("Host", "")
            strIPA = objKEY.GetValue("IP", "")
            strMAC = objKEY.GetValue("MAC", "")
            strVWR = objKEY.GetValue("Viewer", "")
            intATT = objKEY.GetValue("Attempts", 15)
            intCHC = objKEY.GetValue("Choice", -1)
            intHIB = objKEY.GetValue("Hibernate", 0)
        End Using
    End Sub

    Public Sub SaveReg()
        Using objKEY As RegistryKey = Registry.CurrentUser.CreateSubKey($"Software\{strPGM}")
            objKEY.SetValue("Host", strHST)
            objKEY.SetValue("IP", strIPA)
            objKEY.SetValue("MAC", strMAC)
            objKEY.SetValue("Viewer", strVWR)
            objKEY.SetValue("Attempts", intATT)
            objKEY.SetValue("Choice", intCHC)
            objKEY.SetValue("Hibernate", intHIB)
        End Using
    End Sub

    Public Sub BeginLoopWait()
        FrmDSS.LoopMain.Enabled = False
        FrmDSS.LoopWait.Enabled = True
    End Sub

    Public Sub BeginLoopMain()
        ' Failures are counted from the start of each watch.
        intNUM = 0
        FrmDSS.LoopWait.Enabled = False
        FrmDSS.LoopMain.Enabled = True
    End Sub

    Public Sub EndLoops()
        FrmDSS.LoopWait.Enabled = False
        FrmDSS.LoopMain.Enabled = False
    End Sub

    ''' <summary>
    ''' Waits for intMS milliseconds while the user interface stays responsive.
    ''' </summary>
    Public Sub Suspend(intMS As Integer)
        Dim objSTW As Stopwatch = Stopwatch.StartNew()
        Do While objSTW.ElapsedMilliseconds < intMS
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Starts the program again with its argument once this instance has ended, so that the new
    ''' instance does not find this one still running.
    ''' </summary>
    Public Sub RestartProgram()
        AddHandler AppDomain.CurrentDomain.ProcessExit,
            Sub() Process.Start(Application.ExecutablePath, strARG)
    End Sub

    ''' <summary>
    ''' Saves the body of strURL to strFile; on failure it logs the error and leaves no file.
    ''' </summary>
    Public Sub DownloadFile(strURL As String, strFile As String)
        Try
            Using objWEB As New WebClient
                objWEB.DownloadFile(strURL, strFile)
            End Using
        Catch ex As Exception
            WriteLog($"Download of '{strURL}' failed: {ex.Message}")
            If File.Exists(strFile) Then File.Delete(strFile)
        End Try
    End Sub

    ''' <summary>
    ''' Of the files in strFolder that match strPattern, deletes those with the same content as an
    ''' earlier one (by name), so one of each content is kept.
    ''' </summary>
    Public Sub DeleteIdenticalFiles(strFolder As String, strPattern As String)
        Dim lstKEP As New List(Of Byte())
        For Each strFile As String In Directory.GetFiles(strFolder, strPattern).OrderBy(Function(s) s)
            Dim bytFIL As Byte() = File.ReadAllBytes(strFile)
            If lstKEP.Any(Function(b) b.SequenceEqual(bytFIL)) Then
                File.Delete(strFile)
                WriteLog($"Deleted identical file '{strFile}'.")
            Else
                lstKEP.Add(bytFIL)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The IPv4 default gateway, "" when there is none.
    ''' </summary>
    Public Function NetworkGateway() As String
        For Each objNIC As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If objNIC.OperationalStatus <> OperationalStatus.Up Then Continue For
            For Each objGWA As GatewayIPAddressInformation In objNIC.GetIPProperties().GatewayAddresses
                If objGWA.Address.AddressFamily = AddressFamily.InterNetwork AndAlso
                    Not objGWA.Address.Equals(IPAddress.Any) Then Return objGWA.Address.ToString
            Next
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The host name that strIP resolves to, "" when none.
    ''' </summary>
    Public Function GetHostName(strIP As String) As String
        Try
            Dim strNAM As String = Dns.GetHostEntry(strIP).HostName
            If strNAM <> strIP Then Return strNAM
        Catch
        End Try
        Return ""
    End Function
End Module
