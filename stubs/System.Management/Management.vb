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
                Case "win32_processor" : Return Processors()
                Case "win32_baseboard"
                    Dim dmi = "/sys/class/dmi/id/"
                    Return New List(Of ManagementObject) From {New ManagementObject(
                        "Manufacturer", Read(dmi & "board_vendor"), "Product", Read(dmi & "board_name"),
                        "Version", Read(dmi & "board_version"), "SerialNumber", Read(dmi & "board_serial"))}
                Case "win32_logicaldisktopartition" : Return RootPartition()
                Case "win32_physicalmedia"
                    Dim list As New List(Of ManagementObject)
                    Dim disks = PhysicalDisks()
                    For n = 0 To disks.Count - 1
                        Dim serial = Read(disks(n) & "/serial")
                        If serial = "" Then serial = Read(disks(n) & "/device/serial")
                        list.Add(New ManagementObject("Tag", "\\.\PHYSICALDRIVE" & n, "SerialNumber", serial))
                    Next
                    Return list
            End Select
            Throw New NotImplementedException("WMI class " & mClass)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>One instance per processor package; the values of its first logical processor.</summary>
        Private Shared Function Processors() As List(Of ManagementObject)
            Dim list As New List(Of ManagementObject)
            Dim cpuinfo = File.ReadAllText("/proc/cpuinfo").Split({vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim cpus = Directory.GetDirectories("/sys/devices/system/cpu", "cpu*").Where(Function(d) Regex.IsMatch(d, "cpu\d+$")).
                OrderBy(Function(d) CInt(d.Substring(d.LastIndexOf("cpu") + 3))).ToList()
            For Each pkg In cpus.GroupBy(Function(d) Read(d & "/topology/physical_package_id"))
                Dim first = pkg.First()
                Dim no = CInt(first.Substring(first.LastIndexOf("cpu") + 3))
                Dim block = If(cpuinfo.FirstOrDefault(Function(b) Field(b, "processor") = CStr(no)), "")
                Dim mhz = Read(first & "/cpufreq/cpuinfo_max_freq")
                mhz = If(mhz <> "", CStr(CLng(mhz) \ 1000), CStr(CLng(Val(Field(block, "cpu MHz")))))
                Dim cores = pkg.Select(Function(d) Read(d & "/topology/core_id")).Distinct().Count()
                list.Add(New ManagementObject("Family", Field(block, "cpu family"), "MaxClockSpeed", mhz, "NumberOfCores", cores))
            Next
            Return list
        End Function

        ''' <summary>The partition (or whole disk) mounted on / as drive C:, in WMI's reference layout.</summary>
        Private Shared Function RootPartition() As List(Of ManagementObject)
            Dim list As New List(Of ManagementObject)
            Dim root = File.ReadAllLines("/proc/self/mountinfo").Select(Function(l) l.Split(" "c)).Last(Function(f) f(4) = "/")(2)
            Dim disks = PhysicalDisks()
            For n = 0 To disks.Count - 1
                ' The whole disk counts as partition #0; a partition is numbered from 0 as Windows does.
                Dim part = If(Read(disks(n) & "/dev") = root, 0, -1)
                For Each p In Directory.GetDirectories(disks(n)).Where(Function(d) Read(d & "/dev") = root AndAlso File.Exists(d & "/partition"))
                    part = CInt(Read(p & "/partition")) - 1
                Next
                If part < 0 Then Continue For
                list.Add(New ManagementObject(
                    "Antecedent", String.Format("\\{0}\root\cimv2:Win32_DiskPartition.DeviceID=""Disk #{1}, Partition #{2}""", Environment.MachineName, n, part),
                    "Dependent", String.Format("\\{0}\root\cimv2:Win32_LogicalDisk.DeviceID=""C:""", Environment.MachineName)))
            Next
            Return list
        End Function

        Private Shared Function PhysicalDisks() As List(Of String)
            Return Directory.GetDirectories("/sys/block").Where(Function(d) Directory.Exists(d & "/device")).OrderBy(Function(d) d, StringComparer.Ordinal).ToList()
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
            For i = 0 To nameValues.Length - 1 Step 2
                mProps(CStr(nameValues(i))) = nameValues(i + 1)
            Next
        End Sub

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return mProps(name)
            End Get
        End Property
    End Class
End Namespace
