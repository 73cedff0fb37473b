' Stand-in for Windows' System Restore service (the WMI class SystemRestore in root\default, part of
' the Windows host). Mono's GetObject binds a moniker through COM, which is not here. The program's
' unqualified GetObject(...) binds to this module of its root namespace first; it answers the moniker
' "winmgmts:\\.\root\default:Systemrestore" and hands any other one on to Visual Basic's GetObject.
' CreateRestorePoint records each restore point as one line (description, type, event type, time,
' tab-separated) in SystemRestorePoints.txt in the user's local application-data folder.
Imports System.IO

Namespace DP_HwMig

    Public Module SystemRestoreMoniker

        Public Function GetObject(ByVal PathName As String) As Object
            If String.Equals(PathName, "winmgmts:\\.\root\default:Systemrestore", StringComparison.OrdinalIgnoreCase) Then
                Return New SystemRestore
            End If
            Return Microsoft.VisualBasic.Interaction.GetObject(PathName)
        End Function

    End Module

    Public Class SystemRestore

        ''' <summary>Records the restore point and answers 0, Windows' answer for a restore point made.</summary>
        Public Function CreateRestorePoint(ByVal Description As String, ByVal RestorePointType As Integer, ByVal EventType As Integer) As Integer
            Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Directory.CreateDirectory(folder)
            File.AppendAllText(Path.Combine(folder, "SystemRestorePoints.txt"), String.Join(vbTab, Description, RestorePointType, EventType, DateTime.Now.ToString("s")) & vbLf)
            Return 0
        End Function

    End Class

End Namespace
