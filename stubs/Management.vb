' Stand-in for WMI (System.Management), linked into 004_Cyvinex off Windows: only the members
' NSys calls, each class answering from this machine when asked.
' - Win32_LogicalDisk: one disk, the root file system, as DeviceID "C:" (Linux has no drive
'   letters; an empty letter, as Mono's "" system folder gives, means this system drive).
'   VolumeSerialNumber is the file system id (f_fsid of statfs("/")) in upper-case hex, the
'   number `stat -f -c %i /` prints.
' - Win32_ComputerSystem: Domain from /proc/sys/kernel/domainname ("(none)" gives ""),
'   Manufacturer and Model from /sys/class/dmi/id/sys_vendor and product_name (Nothing if absent).
' - Win32_OperatingSystem: Caption and CSDVersion are NAME and VERSION of /etc/os-release,
'   TotalVisibleMemorySize is MemTotal of /proc/meminfo (kilobytes).
' - Win32_Processor: one instance per physical id of /proc/cpuinfo, Name its "model name".
' Queries are "SELECT ... FROM <class> [WHERE <property> = '<value>']"; a class path may carry a
' namespace before ":". A property the class lacks throws, as WMI's "Not found" does.

Namespace Global.System.Management

    Friend Class ObjectQuery
        Public Property QueryString As String = ""
    End Class

    Friend Class PropertyData
        Public Property Value As Object
    End Class

    Friend Class PropertyDataCollection
        Private ReadOnly _Values As Dictionary(Of String, Object)

        Public Sub New(ByVal values As Dictionary(Of String, Object))
            _Values = values
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As PropertyData
            Get
                Return New PropertyData With {.Value = _Values(propertyName)}
            End Get
        End Property
    End Class

    Friend Class ManagementObject
        Public ReadOnly Properties As PropertyDataCollection

        Public Sub New(ByVal values As Dictionary(Of String, Object))
            Properties = New PropertyDataCollection(values)
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return Properties(propertyName).Value
            End Get
        End Property
    End Class

    Friend Class ManagementObjectCollection
        Inherits List(Of ManagementObject)
    End Class

    Friend Class ManagementClass
        Private ReadOnly _ClassName As String

        Public Sub New(ByVal path As String)
            _ClassName = path.Substring(path.LastIndexOf(":"c) + 1)
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Dim result As New ManagementObjectCollection
            For Each values As Dictionary(Of String, Object) In Instances(_ClassName)
                result.Add(New ManagementObject(values))
            Next
            Return result
        End Function

        ' The instances of a class, read from this machine now.
        Friend Shared Function Instances(ByVal className As String) As List(Of Dictionary(Of String, Object))
            Dim list As New List(Of Dictionary(Of String, Object))
            Select Case className.ToLowerInvariant()
                Case "win32_logicaldisk"
                    Dim fs As Mono.Unix.Native.Statvfs
                    Dim serial As Object = Nothing
                    If Mono.Unix.Native.Syscall.statvfs("/", fs) = 0 Then
                        ' glibc packs statfs' f_fsid as val[1]:val[0]; stat prints val[0]:val[1]
                        serial = ((fs.f_fsid >> 32) Or (fs.f_fsid << 32)).ToString("X")
                    End If
                    list.Add(NewValues("DeviceID", "C:", "VolumeSerialNumber", serial))
                Case "win32_computersystem"
                    Dim domain As String = ReadLine("/proc/sys/kernel/domainname")
                    If domain = "(none)" Then domain = ""
                    list.Add(NewValues("Domain", domain,
                                       "Manufacturer", ReadLine("/sys/class/dmi/id/sys_vendor"),
                                       "Model", ReadLine("/sys/class/dmi/id/product_name")))
                Case "win32_operatingsystem"
                    Dim os As Dictionary(Of String, String) = ReadPairs("/etc/os-release", "="c)
                    Dim mem As Dictionary(Of String, String) = ReadPairs("/proc/meminfo", ":"c)
                    Dim kb As Object = Nothing
                    If mem.ContainsKey("MemTotal") Then kb = CULng(Split(mem("MemTotal"))(0))
                    list.Add(NewValues("Caption", Lookup(os, "NAME"), "CSDVersion", Lookup(os, "VERSION"),
                                       "TotalVisibleMemorySize", kb))
                Case "win32_processor"
                    ' /proc/cpuinfo lists each logical processor; WMI gives one per socket
                    Dim seen As New List(Of String)
                    For Each block As String In Regex.Split(File.ReadAllText("/proc/cpuinfo"), "\n\s*\n")
                        Dim cpu As Dictionary(Of String, String) = ParsePairs(block, ":"c)
                        If cpu.Count = 0 OrElse seen.Contains(Lookup(cpu, "physical id")) Then Continue For
                        seen.Add(Lookup(cpu, "physical id"))
                        list.Add(NewValues("Name", Lookup(cpu, "model name")))
                    Next
                Case Else
                    Throw New ManagementException("Invalid class " & className)
            End Select
            Return list
        End Function

        Private Shared Function NewValues(ByVal ParamArray pairs() As Object) As Dictionary(Of String, Object)
            Dim d As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To pairs.Length - 1 Step 2
                d(CStr(pairs(i))) = pairs(i + 1)
            Next
            Return d
        End Function

        Private Shared Function ReadLine(ByVal path As String) As String
            If Not File.Exists(path) Then Return Nothing
            Return File.ReadAllText(path).Trim()
        End Function

        Private Shared Function ReadPairs(ByVal path As String, ByVal sep As Char) As Dictionary(Of String, String)
            If Not File.Exists(path) Then Return New Dictionary(Of String, String)
            Return ParsePairs(File.ReadAllText(path), sep)
        End Function

        ' "key<sep>value" lines; the value is trimmed and loses its surrounding quotes.
        Private Shared Function ParsePairs(ByVal text As String, ByVal sep As Char) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)
            For Each line As String In text.Split(ChrW(10))
                Dim p As Integer = line.IndexOf(sep)
                If p > 0 Then d(line.Substring(0, p).Trim()) = line.Substring(p + 1).Trim().Trim(""""c)
            Next
            Return d
        End Function

        Private Shared Function Lookup(ByVal d As Dictionary(Of String, String), ByVal key As String) As String
            If d.ContainsKey(key) Then Return d(key)
            Return Nothing
        End Function
    End Class

    Friend Class ManagementObjectSearcher
        Public Property Query As New ObjectQuery

        Public Function [Get]() As ManagementObjectCollection
            Dim m As Match = Regex.Match(Query.QueryString,
                "^\s*SELECT\s+.+?\s+FROM\s+(\w+)(?:\s+WHERE\s+(\w+)\s*=\s*([""'])(.*)\3)?\s*$",
                RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ManagementException("Invalid query " & Query.QueryString)
            Dim result As New ManagementObjectCollection
            For Each values As Dictionary(Of String, Object) In ManagementClass.Instances(m.Groups(1).Value)
                If m.Groups(2).Success Then
                    Dim want As String = m.Groups(4).Value
                    ' No drive letter: the system drive
                    If String.Equals(m.Groups(2).Value, "DeviceID", StringComparison.OrdinalIgnoreCase) AndAlso want = ":" Then want = "C:"
                    If Not String.Equals(CStr(values(m.Groups(2).Value)), want, StringComparison.OrdinalIgnoreCase) Then Continue For
                End If
                result.Add(New ManagementObject(values))
            Next
            Return result
        End Function
    End Class

    Friend Class ManagementException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
