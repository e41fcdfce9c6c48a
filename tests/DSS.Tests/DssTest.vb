Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Base of the tests: the program's data folder readied as FrmDSS_Load does, an empty log, and
''' the forms disposed after each test. The tests run in the stub LAN (stubs/test).
''' </summary>
Public MustInherit Class DssTest
    Implements IDisposable

    Protected Shared ReadOnly Top As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))

    Protected Sub New()
        InitProgram("DSS", False, True, True)
        File.WriteAllText(Logfile(), "")
    End Sub

    ''' <summary>Saves the settings as FrmSET's Save does.</summary>
    Protected Shared Sub Save(strHost As String, Optional intAttempts As Integer = 15, Optional intChoice As Integer = 1, Optional strViewer As String = "")
        strHST = strHost : intATT = intAttempts : intCHC = intChoice : intHIB = 0 : strVWR = strViewer
        SaveReg()
    End Sub

    ''' <summary>Keeps the user interface running until blnDone or the time is up.</summary>
    Protected Shared Function Pump(blnDone As Func(Of Boolean), Optional intSeconds As Integer = 30) As Boolean
        Dim objSTW As Stopwatch = Stopwatch.StartNew()
        Do Until blnDone() OrElse objSTW.Elapsed.TotalSeconds > intSeconds
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return blnDone()
    End Function

    Protected Shared Function Log() As String
        Return File.ReadAllText(Logfile())
    End Function

    Protected Shared Function Color(objIcon As Drawing.Icon) As Drawing.Color
        Return objIcon.ToBitmap().GetPixel(8, 8)
    End Function

    ''' <summary>Calls a private member of a form, as its event would.</summary>
    Protected Shared Function CallPrivate(objForm As Object, strName As String, ParamArray objArgs As Object()) As Object
        Return objForm.GetType().GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objForm, objArgs)
    End Function

    ''' <summary>Takes a host of the stub LAN down or brings it back (stubs/lan), and lets this
    ''' computer forget the MAC addresses it knows, so that a host that is down fails at once.</summary>
    Protected Shared Sub Link(strHost As String, strState As String)
        Using objPRC As Process = Process.Start("sh", $"-c ""'{Top}/stubs/lan' {strHost} {strState} && ip neigh flush all""")
            objPRC.WaitForExit()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each objFRM As Form In Application.OpenForms.Cast(Of Form).ToList()
            objFRM.Dispose()
        Next
        Global.DSS.My.MyProject.Forms.FrmDSS = Nothing
        Global.DSS.My.MyProject.Forms.FrmSET = Nothing
        Global.DSS.My.MyProject.Forms.FrmABO = Nothing
    End Sub
End Class
