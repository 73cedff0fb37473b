' Stand-in for Windows' reg.exe, a Windows host program. It mounts an external system's hive file
' in Mono's registry: REG LOAD HKLM\<name> <file> and REG UNLOAD HKLM\<name>, no other command.
' A hive file here is the hive's registry export as .reg text: the line "Windows Registry Editor
' Version 5.00", [key] sections with paths below the hive's root, and values "name"="text",
' "name"=dword:xxxxxxxx and "name"=hex(2):... (expand strings).
' Mono keeps every key in lower case; as in Windows, a key keeps its case here: a symbolic link
' with the original name beside Mono's folder lists it under that name.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32

Module Reg

    Private Const HiveFileMarker As String = "hive-file"

    <DllImport("libc", SetLastError:=True)>
    Private Function symlink(ByVal target As String, ByVal linkPath As String) As Integer
    End Function

    Function Main(ByVal args As String()) As Integer
        ' Mono hands "HKLM\<name>" over without its backslash.
        If args.Length < 2 OrElse Not args(1).ToUpperInvariant().StartsWith("HKLM") Then Return 1
        Dim name As String = args(1).Substring(4).TrimStart("\"c)
        If args(0).ToUpperInvariant() = "LOAD" AndAlso args.Length = 3 Then Return LoadHive(name, args(2).Replace("\"c, "/"c))
        If args(0).ToUpperInvariant() = "UNLOAD" AndAlso args.Length = 2 Then Return UnloadHive(name)
        Return 1
    End Function

    ''' <summary>Mono's folder of HKLM\name.</summary>
    Private Function KeyFolder(ByVal name As String) As String
        Dim store As String = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")
        If String.IsNullOrEmpty(store) Then
            store = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(RuntimeEnvironment.SystemConfigurationFile)), "registry")
        End If
        Return Path.Combine(store, "LocalMachine", name.ToLowerInvariant().Replace("\"c, "/"c))
    End Function

    Private Function LoadHive(ByVal name As String, ByVal file As String) As Integer
        If Registry.LocalMachine.OpenSubKey(name) IsNot Nothing OrElse Not IO.File.Exists(file) Then Return 1
        Dim lines As String() = IO.File.ReadAllLines(file)
        Dim hive As RegistryKey = Registry.LocalMachine.CreateSubKey(name)
        Dim key As RegistryKey = Nothing
        For i As Integer = 0 To lines.Length - 1
            Dim line As String = lines(i).Trim()
            While line.EndsWith("\") AndAlso i + 1 < lines.Length
                i += 1
                line = line.Substring(0, line.Length - 1) & lines(i).Trim()
            End While
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                Dim keyPath As String = line.Substring(1, line.Length - 2)
                If key IsNot Nothing Then key.Close()
                key = hive.CreateSubKey(keyPath)
                KeepCase(name, keyPath)
            ElseIf line.StartsWith("""") AndAlso key IsNot Nothing Then
                Dim nameEnd As Integer = line.IndexOf("""=", 1)
                Dim valueName As String = Unescape(line.Substring(1, nameEnd - 1))
                Dim data As String = line.Substring(nameEnd + 2)
                If data.StartsWith("dword:") Then
                    key.SetValue(valueName, Convert.ToInt32(data.Substring(6), 16), RegistryValueKind.DWord)
                ElseIf data.StartsWith("hex(2):") Then
                    Dim bytes As Byte() = Array.ConvertAll(data.Substring(7).Split(","c), Function(b) Convert.ToByte(b, 16))
                    key.SetValue(valueName, Encoding.Unicode.GetString(bytes).TrimEnd(ChrW(0)), RegistryValueKind.ExpandString)
                Else
                    ' Any data form other than dword: and hex(2): lands here, such as hex:,
                    ' hex(7): or qword:. It is stored as a string of its text with the first and
                    ' last character cut off, while reg.exe keeps each value's kind.
                    key.SetValue(valueName, Unescape(data.Substring(1, data.Length - 2)), RegistryValueKind.String)
                End If
            End If
        Next
        If key IsNot Nothing Then key.Close()
        hive.Close()
        IO.File.WriteAllText(Path.Combine(KeyFolder(name), HiveFileMarker), Path.GetFullPath(file))
        Return 0
    End Function

    ''' <summary>Links each part of keyPath that has capitals, under its name, to Mono's folder.</summary>
    Private Sub KeepCase(ByVal name As String, ByVal keyPath As String)
        Dim parent As String = name
        For Each part As String In keyPath.Split("\"c)
            Dim link As String = Path.Combine(KeyFolder(parent), part)
            If part <> part.ToLowerInvariant() AndAlso Not Directory.Exists(link) Then
                symlink(part.ToLowerInvariant(), link)
            End If
            parent = parent & "\" & part
        Next
    End Sub

    Private Function UnloadHive(ByVal name As String) As Integer
        Dim marker As String = Path.Combine(KeyFolder(name), HiveFileMarker)
        If Not IO.File.Exists(marker) Then Return 1
        Dim text As New StringBuilder("Windows Registry Editor Version 5.00" & vbCrLf & vbCrLf)
        Using hive As RegistryKey = Registry.LocalMachine.OpenSubKey(name)
            For Each subKeyName As String In SubKeyNames(hive)
                Export(hive, subKeyName, text)
            Next
        End Using
        ' UNLOAD writes the whole mounted tree back over the file named at LOAD as .reg text, keys
        ' and values sorted without regard to case, even when nothing changed. reg.exe keeps the
        ' hive file in its binary form.
        IO.File.WriteAllText(IO.File.ReadAllText(marker), text.ToString())
        DeleteLinks(KeyFolder(name))
        Registry.LocalMachine.DeleteSubKeyTree(name)
        Return 0
    End Function

    ''' <summary>Deletes the links below folder first, so that deleting the tree follows none.</summary>
    Private Sub DeleteLinks(ByVal folder As String)
        For Each subFolder As String In Directory.GetDirectories(folder)
            If (IO.File.GetAttributes(subFolder) And FileAttributes.ReparsePoint) <> 0 Then
                IO.File.Delete(subFolder)
            Else
                DeleteLinks(subFolder)
            End If
        Next
    End Sub

    ''' <summary>The subkeys once each, under their original names where a link keeps one, sorted.</summary>
    Private Function SubKeyNames(ByVal key As RegistryKey) As List(Of String)
        Dim names As New Dictionary(Of String, String)
        For Each subKeyName As String In key.GetSubKeyNames()
            Dim folder As String = subKeyName.ToLowerInvariant()
            If Not names.ContainsKey(folder) OrElse subKeyName <> folder Then names(folder) = subKeyName
        Next
        Dim sorted As New List(Of String)(names.Values)
        sorted.Sort(StringComparer.OrdinalIgnoreCase)
        Return sorted
    End Function

    Private Sub Export(ByVal parent As RegistryKey, ByVal keyPath As String, ByVal text As StringBuilder)
        Using key As RegistryKey = parent.OpenSubKey(keyPath)
            text.Append("[" & keyPath & "]" & vbCrLf)
            Dim valueNames As String() = key.GetValueNames()
            Array.Sort(valueNames, StringComparer.OrdinalIgnoreCase)
            For Each valueName As String In valueNames
                Dim value As Object = key.GetValue(valueName, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames)
                text.Append("""" & Escape(valueName) & """=")
                Select Case key.GetValueKind(valueName)
                    Case RegistryValueKind.DWord
                        text.Append("dword:" & CInt(value).ToString("x8"))
                    Case RegistryValueKind.ExpandString
                        Dim bytes As Byte() = Encoding.Unicode.GetBytes(CStr(value) & ChrW(0))
                        text.Append("hex(2):" & String.Join(",", Array.ConvertAll(bytes, Function(b) b.ToString("x2"))))
                    Case Else
                        text.Append("""" & Escape(CStr(value)) & """")
                End Select
                text.Append(vbCrLf)
            Next
            text.Append(vbCrLf)
            For Each subKeyName As String In SubKeyNames(key)
                Export(parent, keyPath & "\" & subKeyName, text)
            Next
        End Using
    End Sub

    Private Function Escape(ByVal text As String) As String
        Return text.Replace("\", "\\").Replace("""", "\""")
    End Function

    Private Function Unescape(ByVal text As String) As String
        Return text.Replace("\""", """").Replace("\\", "\")
    End Function

End Module
