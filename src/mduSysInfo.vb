Imports System.Management

Module mduSysInfo
    ''' <summary>
    ''' Builds a machine fingerprint with sections C (CPU), B (board), D (disk) and N (network),
    ''' joined by commas. Each section letter is followed by "$" and its entries, as in
    ''' "C$f:s:n,B$m:p:v:s,D$serial,N$mac1:mac2". Extra CPUs or boards add further comma-separated
    ''' entries.
    ''' </summary>
    Public Function GetSysInfo() As String
        Dim sDat As String = "C"
        Dim sSep As String = "$"
        Using searcher As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_Processor")
            For Each instance As ManagementObject In searcher.Get()
                sDat &= sSep

                ' Records the CPU family, maximum clock speed and core count.
                sDat &= String.Format("{0}:{1}:{2}", instance("Family"), instance("MaxClockSpeed"), instance("NumberOfCores"))

                sSep = ","
            Next
        End Using
        sDat &= ",B"
        sSep = "$"
        Using searcher As New ManagementObjectSearcher("SELECT * FROM Win32_BaseBoard")
            For Each instance As ManagementObject In searcher.Get()
                sDat &= sSep

                sDat &= String.Format("{0}:{1}:{2}:{3}", queryObj2(instance, "Manufacturer"), queryObj2(instance, "Product"), queryObj2(instance, "Version"), queryObj2(instance, "SerialNumber"))

                sSep = ","
            Next
        End Using

        ' Finds the physical disk number behind drive C:, or D: as a fallback. Only the single
        ' character after "Disk #" is taken, so "Disk #0, Partition #1" gives "0".
        Dim sDskId As String() = {"", ""}  'C=0, D=1
        Using searcher As New ManagementObjectSearcher("SELECT * FROM Win32_LogicalDiskToPartition")
            For Each instance As ManagementObject In searcher.Get()
                Dim idx As Integer = -1
                If instance("Dependent").indexof("Win32_LogicalDisk.DeviceID=""C:""") > 0 Then
                    idx = 0
                ElseIf instance("Dependent").indexof("Win32_LogicalDisk.DeviceID=""D:""") > 0 Then
                    idx = 1
                Else
                    Continue For
                End If

                Dim ant As String = instance("Antecedent")
                Dim si As Integer = ant.IndexOf("=""Disk #")
                If si > 0 Then
                    si += "=""Disk #".Length
                    sDskId(idx) = ant.Substring(si, 1)
                End If
            Next
        End Using

        Dim sTag As String = sDskId(0)
        If sDskId(0) = "" Then sTag = sDskId(1)
        ' If neither drive was found, the tag has no number and matches no media, so the section
        ' is just "D" with no "$".
        sTag = "\\.\PHYSICALDRIVE" & sTag
        sDat &= ",D"
        sSep = "$"
        Using searcher As New ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia")
            For Each instance As ManagementObject In searcher.Get()
                If instance("Tag") = sTag Then
                    sDat &= sSep
                    sDat &= String.Format("{0}", queryObj2(instance, "SerialNumber"))
                    sSep = ":"
                End If
            Next
        End Using

        Dim sMac As String = ""
        Dim n = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        sDat &= ",N"
        sSep = "$"
        For Each netInterface As System.Net.NetworkInformation.NetworkInterface In n
            ' "Virtual" is skipped only when it is not at the very start of the description, while
            ' "Bluetooth" is skipped anywhere. Loopback and tunnel adapters are also excluded.
            If netInterface.Description.IndexOf("Virtual") > 0 Then Continue For
            If netInterface.Description.IndexOf("Bluetooth") >= 0 Then Continue For
            If netInterface.NetworkInterfaceType = System.Net.NetworkInformation.NetworkInterfaceType.Loopback Then Continue For
            If netInterface.NetworkInterfaceType = System.Net.NetworkInformation.NetworkInterfaceType.Tunnel Then Continue For
            Dim mac As System.Net.NetworkInformation.PhysicalAddress = netInterface.GetPhysicalAddress()
            If sMac <> "" Then sMac &= ":"
            sMac &= mac.ToString()
        Next
        ' The MAC addresses are joined by ":" after a single "$". PhysicalAddress.ToString gives
        ' hex digits without separators.
        sDat &= sSep
        sDat &= String.Format("{0}", sMac)

        Return sDat
    End Function

    Public Function queryObj2(obj As ManagementObject, path As String) As String
        ' URL-escaping keeps ":", "," and "$" inside values from colliding with the fingerprint
        ' separators.
        Return Uri.EscapeDataString(CStr(obj.Item(path)))
    End Function

    Public Function GetSysInfoAry(sPcCode) As String()
        ' Assumes exactly one CPU entry and one board entry, so that fields 0 and 1 are the C and
        ' B sections, 2 is D and 3 is N. More entries shift the fields, and fewer than four fields
        ' throws.
        Dim info() As String = sPcCode.Split(","c)
        Dim ary As String() = {info(0) & "," & info(1), info(2), info(3)}
        Return ary
    End Function
    ''' <summary>
    ''' The CPU and board part must match exactly. After that, a match on either the disk part or
    ''' the network part is enough, so a change to just one of them still counts as the same PC.
    ''' </summary>
    Public Function IsEqualPc(pcCode As String, pcCodeD As String, pcCodeN As String, info As String()) As Boolean
        If pcCode <> info(0) Then Return False
        If pcCodeD <> info(1) AndAlso pcCodeN <> info(2) Then Return False
        Return True
    End Function
End Module
