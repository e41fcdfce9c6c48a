Imports System.Net
Imports System.Runtime.InteropServices

''' <summary>
''' Windows' own API, as the program calls it.
''' </summary>
Friend NotInheritable Class NativeMethods

    <Flags>
    Public Enum EXECUTION_STATE As UInteger
        ES_SYSTEM_REQUIRED = &H1
        ES_DISPLAY_REQUIRED = &H2
    End Enum

    <DllImport("user32.dll", SetLastError:=True)>
    Public Shared Function LockWorkStation() As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("kernel32.dll", SetLastError:=True)>
    Public Shared Function SetThreadExecutionState(esFlags As EXECUTION_STATE) As EXECUTION_STATE
    End Function

    <DllImport("iphlpapi.dll", ExactSpelling:=True)>
    Private Shared Function SendARP(DestIP As Integer, SrcIP As Integer, pMacAddr As Byte(), ByRef PhyAddrLen As Integer) As Integer
    End Function

    ''' <summary>
    ''' The MAC address of an IPv4 address of the local network, e.g. "00-1A-2B-3C-4D-5E", or ""
    ''' when it is unknown.
    ''' </summary>
    Public Shared Function GetMacAddress(strIP As String) As String
        Dim bytMAC(5) As Byte
        Dim intLEN As Integer = bytMAC.Length
        Dim intDST As Integer = BitConverter.ToInt32(IPAddress.Parse(strIP).GetAddressBytes(), 0)
        If SendARP(intDST, 0, bytMAC, intLEN) <> 0 Then Return ""
        Return BitConverter.ToString(bytMAC, 0, intLEN)
    End Function
End Class
