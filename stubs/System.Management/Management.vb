' Stand-in for System.Management on Mono, whose WMI searcher throws NotImplementedException.
' It holds only what IconTray's sGetMachineID calls, and answers the Win32_Processor class from
' this machine itself: one object for each physical processor listed in /proc/cpuinfo.

Public Class ManagementObjectSearcher
    Private ReadOnly sQuery As String

    Public Sub New(ByVal queryString As String)
        sQuery = queryString
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        ' Unlike WMI, which runs any WQL query, this answers only a query ending in " from
        ' Win32_Processor" and ignores its select list. Any other query throws
        ' NotSupportedException.
        If Not sQuery.Trim().EndsWith(" from Win32_Processor", StringComparison.OrdinalIgnoreCase) Then
            Throw New NotSupportedException(sQuery)
        End If
        Dim oResults As New ManagementObjectCollection
        Dim oSockets As New HashSet(Of String)
        For Each sBlock As String In File.ReadAllText("/proc/cpuinfo").Split(New String() {vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim oInfo As New Dictionary(Of String, String)
            For Each sLine As String In sBlock.Split(CChar(vbLf))
                Dim nColon As Integer = sLine.IndexOf(":")
                If nColon > 0 Then oInfo(sLine.Substring(0, nColon).Trim()) = sLine.Substring(nColon + 1).Trim()
            Next
            Dim sSocket As String = Info(oInfo, "physical id")
            If oSockets.Add(sSocket) Then
                Dim oProcessor As New ManagementObject
                oProcessor.Properties("SystemName") = Environment.MachineName
                oProcessor.Properties("Name") = Info(oInfo, "model name")
                oProcessor.Properties("DeviceID") = "CPU" & sSocket
                ' cpuinfo does not carry the CPUID registers that WMI's ProcessorID is made of.
                oProcessor.Properties("ProcessorID") = ""
                oProcessor.Properties("Manufacturer") = Info(oInfo, "vendor_id")
                oProcessor.Properties("Caption") = "Family " & Info(oInfo, "cpu family") & " Model " & Info(oInfo, "model") & " Stepping " & Info(oInfo, "stepping")
                oResults.Add(oProcessor)
            End If
        Next
        Return oResults
    End Function

    Private Shared Function Info(ByVal oInfo As Dictionary(Of String, String), ByVal sKey As String) As String
        Dim sValue As String = ""
        oInfo.TryGetValue(sKey, sValue)
        Return If(sValue, "")
    End Function
End Class

Public Class ManagementObjectCollection
    Inherits List(Of ManagementObject)
End Class

Public Class ManagementObject
    Friend ReadOnly Properties As New Dictionary(Of String, Object)

    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            ' An unknown name throws KeyNotFoundException here, where the real class throws
            ' ManagementException.
            Return Properties(propertyName)
        End Get
    End Property
End Class
