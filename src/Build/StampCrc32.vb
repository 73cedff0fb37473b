' Build tool (see DPHwMig.vbproj): appends the integrity stamp that Hauptform_Load checks, the text
' of Hex of the CRC-32 of every byte before it. Hex writes no leading zero, so filler bytes go first
' until the CRC has 8 hex digits. A file that is already stamped is left as it is.
Imports System.IO
Imports System.Text

Module StampCrc32

    Sub Main(ByVal args As String())
        Dim bytes As New List(Of Byte)(File.ReadAllBytes(args(0)))
        If bytes.Count > 8 AndAlso Crc32Hex(bytes, bytes.Count - 8) = Encoding.ASCII.GetString(bytes.ToArray(), bytes.Count - 8, 8) Then
            Return
        End If
        Dim stamp As String = Crc32Hex(bytes, bytes.Count)
        While stamp.Length < 8
            bytes.Add(0)
            stamp = Crc32Hex(bytes, bytes.Count)
        End While
        bytes.AddRange(Encoding.ASCII.GetBytes(stamp))
        File.WriteAllBytes(args(0), bytes.ToArray())
    End Sub

    Private Function Crc32Hex(ByVal bytes As List(Of Byte), ByVal count As Integer) As String
        Dim crc As UInteger = &HFFFFFFFFUI
        For i As Integer = 0 To count - 1
            crc = crc Xor bytes(i)
            For bit As Integer = 1 To 8
                If (crc And 1UI) = 1UI Then
                    crc = (crc >> 1) Xor &HEDB88320UI
                Else
                    crc >>= 1
                End If
            Next
        Next
        Return Hex(Not crc)
    End Function

End Module
