Imports System.IO
Imports System.Management
Imports System.Text
Imports MySqlLib3.MySqlLib.ResultCollection


''' <summary>
''' All startup logic lives in the Load handler, and the public lists and flags are left for other
''' code to read after Load has filled them.
''' </summary>
Public Class Hauptform

    ''' <summary>
    ''' Each list holds vendor/device ID strings from the server's PCI table for one driver, sorted
    ''' by the DRIVER column in Load.
    ''' </summary>
    Public AHCI_PCI_list As New List(Of String)
    Public PCIIDE_PCI_list As New List(Of String)
    Public INTELIDE_PCI_list As New List(Of String)
    Public VIAMRAID_PCI_list As New List(Of String)
    Public MARVELL_PCI_list As New List(Of String)
    Public JRAID_PCI_list As New List(Of String)
    Public AHCIX_PCI_list As New List(Of String)
    Public AMD_SATA_PCI_list As New List(Of String)
    Public copyquelletextbox_str As String = Nothing
    Private reg_root_key As String = Nothing
    Private startpfad As String = Application.StartupPath
    ''' <summary>
    ''' Control shown in Panel1 when the license is valid; hauptfenster() replaces it with a new
    ''' instance.
    ''' </summary>
    Public usrCntl As New Hauptfenster
    Private objMOS As ManagementObjectSearcher
    Private objMOC As ManagementObjectCollection
    Private objMO As ManagementObject
    ''' <summary>
    ''' Operating system serial number read through WMI, used as the license lookup key.
    ''' </summary>
    Dim srnnr As String
    Dim db As MySqlLib3.MySqlLib = New MySqlLib3.MySqlLib("http://www.vendor.example/php/DPCOPY/EASYMIGRATION/ScriptFiles/query.php", False)

    Public load_iastor As Boolean = True
    Public load_intelide As Boolean = True
    Public load_pciide As Boolean = True
    Public load_viamraid As Boolean = True
    Public load_marvell As Boolean = True
    Public load_jraid As Boolean = True
    Public load_ahcix As Boolean = True
    Public load_amd_sata As Boolean = True

    'Variables to Store Hauptfenster
    Public hauptfenster_standard As Boolean = False
    Public hauptfenster_extern As Boolean = True

    Public is_server As Boolean = False

#Region "Functions"

    'Functions from KERNEL32.dll needed for read connection to INI File
    Public Declare Function FUN_lngGetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

#End Region

#Region "Forms"

    Private Sub Hauptform_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Darauf prüfen, dass die ausführbare Datei unversehrt ist.
        Try
            ' The last 8 bytes of the executable hold the expected CRC as text, and the CRC is
            ' computed over every byte before them.
            Dim FS As New FileStream(Application.ExecutablePath, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
            Dim Prüfsumme(0 To 7) As Byte
            ' CRCs vor und nach Prüfsumme
            Dim CRCBefore As String = Nothing
            FS.Seek(FS.Length - 8, SeekOrigin.Begin)
            FS.Read(Prüfsumme, 0, 8)
            FS.Close()
            Dim CRCAfter As String = GetCRC32minus8(Application.ExecutablePath)
            ' The bytes are decoded with the system default encoding so they compare directly with
            ' the hex string from GetCRC32minus8.
            CRCBefore = ByteArrayToTextString(Prüfsumme)
            If (CRCAfter <> CRCBefore) Then
                MsgBox("Incorrect checksum! File '" & Application.ExecutablePath.Split("\")(Application.ExecutablePath.Split("\").Length - 1) & "' is corrupted. Scan your system" & vbNewLine & "for viruses!!! Obtain a new copy of DRATEREX Hardware Migration at http://www.vendor.example/")
                End
            End If

            objMOS = New ManagementObjectSearcher("Select * From Win32_OperatingSystem")
            objMOC = objMOS.Get()
            ' If several OS objects are returned, the last SerialNumber read wins.
            For Each objMO In objMOC
                srnnr = objMO("SerialNumber")
            Next
            objMOS.Dispose()
            objMOS = Nothing
            objMO.Dispose()
            objMO = Nothing

            'check if internet is available
            If My.Computer.Network.IsAvailable Then
                If My.Computer.Network.Ping("www.vendor.example", 500) = False Then
                    MsgBox("Access to the vendor license server failed, please enable internet connectivity!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration access to license server failed!")
                    End
                End If
            Else
                MsgBox("Access to the vendor license server failed, please enable internet connectivity!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration access to license server failed!")
                End
            End If

            Dim result As MySqlLib3.MySqlLib.ResultCollection = Nothing
            '################### TRY SECTION
            Try
                ' Backslashes and single quotes in the serial are escaped so it stays inside the
                ' SQL string literal.
                result = db.Query("SELECT * FROM `EASYMIG_LIZENZIERUNG` WHERE `GUI`='" & Replace(Replace(srnnr, "\", "\\"), "'", "''") & "'")
            Catch ex As Exception
                ' The error message picks the path: a key mismatch offers the installer and exits,
                ' a corrupted encoded string shows the Vorladen control and jumps straight to
                ' loading PCI lists, and anything else is only shown.
                If ex.Message = "Key does not match" Then
                    If MsgBox("Please download the new version of DRATEREX Hardware Migration!" & vbNewLine & vbNewLine & "Download new version?", MsgBoxStyle.YesNo, "DRATEREX Hardware Migration Update available") = MsgBoxResult.Yes Then
                        Call System.Diagnostics.Process.Start("http://www.vendor.example/download/DPHWMIG/dp-hardware-migration-setup.exe")
                    End If
                    End
                ElseIf ex.Message.ToLower = "encoded string corrupted" Then
                    Panel1.Controls.Clear()
                    Dim usrCntl_ = New Vorladen()
                    Panel1.Controls.Add(usrCntl_)
                    GoTo load_pci_lists
                Else
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration - EX-0")
                End If
            End Try
            '################### TRY SECTION

            If result.Row.Count = 1 Then
                Dim ende As Date = result.Row(0).Column("TIMESTAMP")
                result = db.Query("SELECT NOW()")
                If result.Row.Count = 1 Then
                    Dim jetzt As Date = result.Row(0).Column("NOW()")
                    Dim timeleft As TimeSpan = ende - jetzt
                    ' A negative span prints with a leading minus, e.g. ende two hours before
                    ' jetzt gives -02:00:00, so the license counts as expired and Vorladen is
                    ' shown instead of usrCntl.
                    If timeleft.ToString.Contains("-") Then
                        Panel1.Controls.Clear()
                        Dim usrCntl_ = New Vorladen()
                        Panel1.Controls.Add(usrCntl_)
                    Else
                        Panel1.Controls.Clear()
                        Panel1.Controls.Add(usrCntl)
                    End If
                End If
            End If
        Catch ex As Exception
            If ex.Message = "Key does not match" Then
                If MsgBox("Please download the new version of DRATEREX Hardware Migration!" & vbNewLine & vbNewLine & "Download new version?", MsgBoxStyle.YesNo, "DRATEREX Hardware Migration Update available") = MsgBoxResult.Yes Then
                    Call System.Diagnostics.Process.Start("http://www.vendor.example/download/DPHWMIG/dp-hardware-migration-setup.exe")
                End If
                End
            Else
                MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration - EX-0")
            End If
        End Try

' Reached after the license section finishes or is skipped by GoTo, and a failure loading the PCI
' table leaves every list empty and returns.
load_pci_lists:
        Dim PCI_ID_LISTEN As MySqlLib3.MySqlLib.ResultCollection
        Try
            PCI_ID_LISTEN = db.Query("SELECT * FROM `EASYMIG_PCIENUM`")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration - EX-0")
            Exit Sub
        End Try
        ' Rows whose DRIVER matches none of the cases are ignored, and duplicate IDs are added as
        ' they come.
        For Each itm In PCI_ID_LISTEN.Row
            Select Case itm.Columns("DRIVER")
                Case "iastor"
                    AHCI_PCI_list.Add(itm.Columns("VENDEV")) 'Add the AHCI vendor & device code to the AHCI list
                Case "intelide"
                    INTELIDE_PCI_list.Add(itm.Columns("VENDEV")) 'Add the ATA40 PCI IDE controller IDs to the  list
                Case "pciide"
                    PCIIDE_PCI_list.Add(itm.Columns("VENDEV")) 'Add the VIA PCI IDE Controller to the VIA pciide list
                Case "mvs91xx"
                    MARVELL_PCI_list.Add(itm.Columns("VENDEV")) 'Add the marvell PCI IDE Controller to the MARVELL list
                Case "viamraid"
                    VIAMRAID_PCI_list.Add(itm.Columns("VENDEV"))
                Case "ahcix"
                    AHCIX_PCI_list.Add(itm.Columns("VENDEV"))
                Case "amd_sata"
                    AMD_SATA_PCI_list.Add(itm.Columns("VENDEV"))
            End Select
        Next


    End Sub

    ''' <summary>
    ''' Discards the current panel content and shows a fresh Hauptfenster, so any state in the
    ''' previous instance is lost.
    ''' </summary>
    Public Sub hauptfenster()
        Panel1.Controls.Clear()
        usrCntl = New Hauptfenster
        Panel1.Controls.Add(usrCntl)
    End Sub

    ''' <summary>
    ''' Reflected CRC-32 with polynomial EDB88320, start value -1 and final inversion over the file
    ''' minus its last 8 bytes, returned as uppercase hex without leading zeros, or an empty string
    ''' on any error.
    ''' </summary>
    Public Function GetCRC32minus8(ByVal sFileName As String) As String
        Dim CRC32Table(256) As Integer
        Dim lngValue As Integer
        Dim lngByte As Integer
        Dim dblCRC_StartValue As Integer
        Dim lngBufferSize As Integer
        Dim bytBuffer() As Byte
        Dim lngCount As Integer
        Dim FS As FileStream = Nothing
        Try
            FS = New FileStream(sFileName, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
            ' Initialisieren
            dblCRC_StartValue = -1
            ' For a 1000-byte file the buffer spans indices 0 to 991, so the first read takes the
            ' 992 bytes that precede the stored checksum.
            ReDim bytBuffer(0 To (FS.Length - 9))
            lngBufferSize = FS.Length - 8
            lngCount = FS.Read(bytBuffer, 0, lngBufferSize)
            ' CRC-Tabelle erzeugen
            For lngValue = 0 To 255
                lngByte = lngValue
                For i As Integer = 8 To 1 Step -1
                    If lngByte And 1 Then
                        ' Clearing bit 0 makes the division by 2 exact, and masking off the sign
                        ' bit turns it into a logical right shift on a signed Integer.
                        lngByte = (lngByte And &HFFFFFFFE) \ &H2& And &H7FFFFFFF& ' Kein Überlauf
                        lngByte = lngByte Xor &HEDB88320 ' x^32+x^26+x^23+x^22+x^16+x^12+x^11+x^10+x^8+x^7+x^5+x^4+x^2+x+1
                    Else
                        lngByte = (lngByte And &HFFFFFFFE) \ &H2& And &H7FFFFFFF& ' Kein Überlauf
                    End If
                Next i
                CRC32Table(lngValue) = lngByte
            Next lngValue
            ' Datei lesen
            Do While lngCount > 0
                ' CRC-Wert berechnen
                For lngValue = 0 To lngCount - 1
                    ' And binds tighter than Xor, so this is the low CRC byte xored with the data
                    ' byte, always an index from 0 to 255.
                    lngByte = dblCRC_StartValue And &HFF Xor bytBuffer(lngValue)
                    ' The same trick as in the table, here giving a logical right shift by 8 bits.
                    dblCRC_StartValue = (dblCRC_StartValue And &HFFFFFF00) \ &H100 And &HFFFFFF
                    dblCRC_StartValue = dblCRC_StartValue Xor CRC32Table(lngByte)
                Next lngValue
                ' The next read returns only the 8 trailing checksum bytes or none, so the loop
                ' stops there and they never enter the CRC.
                lngCount = FS.Read(bytBuffer, 0, lngBufferSize)
                If lngCount <= 8 Then Exit Do
            Loop
            GetCRC32minus8 = Hex(Not (dblCRC_StartValue))
        Catch ex As Exception
            GetCRC32minus8 = ""
        Finally
            If Not FS Is Nothing Then FS.Close()
        End Try
    End Function

    Public Function ByteArrayToTextString(ByRef Barr() As Byte) As String
        ' Encoding.Default is the system ANSI code page, and Barr is only read despite being
        ' passed ByRef.
        Dim encoder As Encoding = Encoding.Default
        Return encoder.GetString(Barr)
    End Function

    ''' <summary>
    ''' Opens the German help page in the default browser, while ToolStripMenuItem1 opens the
    ''' English one.
    ''' </summary>
    Private Sub OnlineHelpToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OnlineHelpToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://www.vendor.example/Help/DP_Hardware_Migration_Tool/DE/DP_Hardware_Migration.html")
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        System.Diagnostics.Process.Start("http://www.vendor.example/Help/DP_Hardware_Migration_Tool/EN/DP_Hardware_Migration.html")
    End Sub

#End Region

End Class
