''' <summary>
''' External Windows folders for the tests: system32\config holds the five hives as .reg text, the
''' form that stubs/REG loads.
''' </summary>
Friend Module ExternSystem

    Friend Const Header As String = "Windows Registry Editor Version 5.00"

    ''' <summary>The five hive files of system32\config that Backup REG and the restores copy.</summary>
    Friend ReadOnly Hives As String() = {"system", "software", "security", "default", "sam"}

    ''' <summary>
    ''' SYSTEM hive written in the order that REG UNLOAD writes: control set 1 is the default and holds
    ''' a supported id of iastor, one of pciide served by atapi and an unknown id; control set 2 holds
    ''' another supported id.
    ''' </summary>
    Friend ReadOnly SystemHive As String() = {
        Header, "",
        "[ControlSet001]", "",
        "[ControlSet001\Control]", "",
        "[ControlSet001\Control\CriticalDeviceDatabase]", "",
        "[ControlSet001\Control\CriticalDeviceDatabase\pci#ven_1106&dev_0571]", """Service""=""atapi""", "",
        "[ControlSet001\Control\CriticalDeviceDatabase\pci#ven_8086&dev_2922&cc_0106]", """Service""=""iastor""", "",
        "[ControlSet001\Control\CriticalDeviceDatabase\pci#ven_9999&dev_0001]", """Service""=""other""", "",
        "[ControlSet001\Services]", "",
        "[ControlSet002]", "",
        "[ControlSet002\Control]", "",
        "[ControlSet002\Control\CriticalDeviceDatabase]", "",
        "[ControlSet002\Control\CriticalDeviceDatabase\pci#ven_1022&dev_7801]", """Service""=""amd_sata""", "",
        "[Select]", """Default""=dword:00000001", """LastKnownGood""=dword:00000002", ""}

    ''' <summary>A new external Windows folder (no trailing separator, as a user types it).</summary>
    Friend Function Create(Optional ByVal systemLines As String() = Nothing) As String
        Dim windows As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(windows, "system32", "config"))
        Directory.CreateDirectory(Path.Combine(windows, "system32", "drivers"))
        File.WriteAllLines(Config(windows, "system"), If(systemLines, SystemHive))
        For Each hive As String In Hives.Except({"system"})
            File.WriteAllLines(Config(windows, hive), {Header, "", "[" & hive & "]", ""})
        Next
        Return windows
    End Function

    Friend Function Config(ByVal windows As String, ByVal name As String) As String
        Return Path.Combine(windows, "system32", "config", name)
    End Function

    ''' <summary>The lines of section [key] of a hive file, or Nothing where it has no such key.</summary>
    Friend Function Section(ByVal hiveFile As String, ByVal key As String) As List(Of String)
        Dim lines As String() = File.ReadAllLines(hiveFile)
        Dim start As Integer = Array.IndexOf(lines, "[" & key & "]")
        If start < 0 Then Return Nothing
        Return lines.Skip(start + 1).TakeWhile(Function(line) line <> "").ToList()
    End Function

End Module
