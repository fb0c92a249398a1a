' Stands in for System.Management (WMI, a Windows service) under Mono, where its queries throw
' NotImplementedException. It answers the four queries mduSysInfo makes from this machine:
' Win32_Processor (/proc/cpuinfo, /sys/devices/system/cpu), Win32_BaseBoard (/sys/class/dmi/id),
' Win32_LogicalDiskToPartition (the disk that holds / as drive C:) and Win32_PhysicalMedia
' (/sys/block/*/serial). Disks are the entries of /sys/block with a device, numbered in name order
' as PHYSICALDRIVE0, 1, ... Values that cannot be read are empty strings. Family is the CPU family
' of /proc/cpuinfo (Windows gives the SMBIOS family code), so the C part differs from Windows'.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace System.Management
    Public Class ManagementObjectSearcher
        Implements IDisposable
        Private ReadOnly mClass As String

        Public Sub New(query As String)
            mClass = Regex.Match(query, "FROM\s+(\w+)", RegexOptions.IgnoreCase).Groups(1).Value
        End Sub

        Public Sub New(scope As String, query As String)
            Me.New(query)
        End Sub

        Public Function [Get]() As List(Of ManagementObject)
            Select Case mClass.ToLowerInvariant()
                Case "win32_processor"
                    Return Processors()
                Case "win32_baseboard"
                    Dim sDmiDir As String = "/sys/class/dmi/id/"
                    Return New List(Of ManagementObject) From {New ManagementObject(
                        "Manufacturer", Read(sDmiDir & "board_vendor"), "Product", Read(sDmiDir & "board_name"),
                        "Version", Read(sDmiDir & "board_version"), "SerialNumber", Read(sDmiDir & "board_serial"))}
                Case "win32_logicaldisktopartition"
                    Return RootPartition()
                Case Else
                    ' win32_physicalmedia, the last of the four queries mduSysInfo makes.
                    Dim lstOut As New List(Of ManagementObject)
                    Dim lstDisk As List(Of String) = PhysicalDisks()
                    For iDisk As Integer = 0 To lstDisk.Count - 1
                        Dim sSerial As String = Read(lstDisk(iDisk) & "/serial")
                        If sSerial = "" Then sSerial = Read(lstDisk(iDisk) & "/device/serial")
                        lstOut.Add(New ManagementObject("Tag", "\\.\PHYSICALDRIVE" & iDisk, "SerialNumber", sSerial))
                    Next
                    Return lstOut
            End Select
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>One instance per processor package; the values of its first logical processor.</summary>
        Private Shared Function Processors() As List(Of ManagementObject)
            Dim lstOut As New List(Of ManagementObject)
            Dim aryBlock As String() = File.ReadAllText("/proc/cpuinfo").Split({vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim lstCpuDir As List(Of String) = Directory.GetDirectories("/sys/devices/system/cpu", "cpu*").Where(Function(sDir) Regex.IsMatch(sDir, "cpu\d+$")).
                OrderBy(Function(sDir) CInt(sDir.Substring(sDir.LastIndexOf("cpu") + 3))).ToList()
            For Each grpPackage As IGrouping(Of String, String) In lstCpuDir.GroupBy(Function(sDir) Read(sDir & "/topology/physical_package_id"))
                Dim sFirstDir As String = grpPackage.First()
                Dim iCpuNo As Integer = CInt(sFirstDir.Substring(sFirstDir.LastIndexOf("cpu") + 3))
                Dim sBlock As String = If(aryBlock.FirstOrDefault(Function(sEntry) Field(sEntry, "processor") = CStr(iCpuNo)), "")
                Dim sMhz As String = Read(sFirstDir & "/cpufreq/cpuinfo_max_freq")
                sMhz = If(sMhz <> "", CStr(CLng(sMhz) \ 1000), CStr(CLng(Val(Field(sBlock, "cpu MHz")))))
                Dim iCores As Integer = grpPackage.Select(Function(sDir) Read(sDir & "/topology/core_id")).Distinct().Count()
                lstOut.Add(New ManagementObject("Family", Field(sBlock, "cpu family"), "MaxClockSpeed", sMhz, "NumberOfCores", iCores))
            Next
            Return lstOut
        End Function

        ''' <summary>The partition (or whole disk) mounted on / as drive C:, in WMI's reference layout.</summary>
        Private Shared Function RootPartition() As List(Of ManagementObject)
            Dim lstOut As New List(Of ManagementObject)
            Dim sRootDev As String = File.ReadAllLines("/proc/self/mountinfo").Select(Function(sLine) sLine.Split(" "c)).Last(Function(aryField) aryField(4) = "/")(2)
            Dim lstDisk As List(Of String) = PhysicalDisks()
            For iDisk As Integer = 0 To lstDisk.Count - 1
                ' The whole disk counts as partition #0; a partition is numbered from 0 as Windows does.
                Dim iPart As Integer = If(Read(lstDisk(iDisk) & "/dev") = sRootDev, 0, -1)
                For Each sPartDir As String In Directory.GetDirectories(lstDisk(iDisk)).Where(Function(sDir) Read(sDir & "/dev") = sRootDev AndAlso File.Exists(sDir & "/partition"))
                    iPart = CInt(Read(sPartDir & "/partition")) - 1
                Next
                If iPart < 0 Then Continue For
                lstOut.Add(New ManagementObject(
                    "Antecedent", String.Format("\\{0}\root\cimv2:Win32_DiskPartition.DeviceID=""Disk #{1}, Partition #{2}""", Environment.MachineName, iDisk, iPart),
                    "Dependent", String.Format("\\{0}\root\cimv2:Win32_LogicalDisk.DeviceID=""C:""", Environment.MachineName)))
            Next
            Return lstOut
        End Function

        Private Shared Function PhysicalDisks() As List(Of String)
            Return Directory.GetDirectories("/sys/block").Where(Function(sDir) Directory.Exists(sDir & "/device")).OrderBy(Function(sDir) sDir, StringComparer.Ordinal).ToList()
        End Function

        Private Shared Function Field(block As String, name As String) As String
            Return Regex.Match(block, "^" & name & "\s*:\s*(.*)$", RegexOptions.Multiline).Groups(1).Value.Trim()
        End Function

        Private Shared Function Read(path As String) As String
            Try
                Return File.ReadAllText(path).Trim()
            Catch ex As Exception
                Return ""
            End Try
        End Function
    End Class

    Public Class ManagementObject
        Private ReadOnly mProps As New Dictionary(Of String, Object)

        Friend Sub New(ParamArray nameValues As Object())
            For iPair As Integer = 0 To nameValues.Length - 1 Step 2
                mProps(CStr(nameValues(iPair))) = nameValues(iPair + 1)
            Next
        End Sub

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return mProps(name)
            End Get
        End Property
    End Class
End Namespace
