Imports System.Management
Public Class Hauptfenster
    ''' <summary>
    ''' Folder dialog kept as a field, but drsquelle_btn_Click replaces it with a fresh instance on
    ''' every click, so no earlier selection carries over. The path the user finally accepts is
    ''' copied into copyquelle_txtbox, and every other handler reads the path from that textbox
    ''' rather than from this dialog.
    ''' </summary>
    Public quellpfad As New FolderBrowserDialog()
    ''' <summary>
    ''' OS label. start_Click sets it from the CurrentVersion registry value: "XP" for 5.1 and 5.2,
    ''' "VISTA" for 6.0 and "7" for 6.1. select_os_ok then overwrites it with its os argument and
    ''' uses it as a folder name below the data directory, so it must match a folder that exists
    ''' there.
    ''' </summary>
    Public betriebssystem As String = Nothing
    ''' <summary>
    ''' Bitness flag. start_Click sets it only when the OS version is recognised, and only to True
    ''' when both the syswow64 folder and the WOW6432Node key exist. It is passed to
    ''' selectosbox.Selectos and is later replaced by the is64bit argument of select_os_ok.
    ''' </summary>
    Public system_is_64bit As Boolean = False
    ''' <summary>
    ''' Name of the HKLM subkey that every registry path in this class starts from. OS detection
    ''' uses "SOFTWARE" or the mount name "DP_SOFTWARE_TEMP". select_os_ok and analyse_btn_Click use
    ''' "SYSTEM" or "DP_SYSTEM_TEMP". A mounted hive's root matches the live hive's root, so the
    ''' same relative paths work for the local and the external system.
    ''' </summary>
    Private reg_root_key As String = Nothing
    ''' <summary>
    ''' Folder of the running executable. Driver files are read from its data subfolder, so the data
    ''' tree must be shipped next to the program.
    ''' </summary>
    Private startpfad As String = Application.StartupPath()
    ''' <summary>
    ''' Source folder for driver files, built in select_os_ok as startpfad\data\&lt;os&gt;\x64\ or
    ''' \x32\. It keeps its trailing backslash so file names such as "iastor.sys" can be appended
    ''' directly.
    ''' </summary>
    Private treiber_copy_quelle As String = Nothing
    ''' <summary>
    ''' Remote query client used by lizenzcheck and select_os_ok. db.Query returns a
    ''' ResultCollection or throws. lizenzcheck branches on the exact text of the exception message,
    ''' so those messages act as part of the contract with this client.
    ''' </summary>
    Dim db As New MySqlLib3.MySqlLib("http://www.vendor.example/php/hwmig/query.php", False)
    ''' <summary>
    ''' Management search objects shared by lizenzcheck and select_os_ok. Each method creates a new
    ''' searcher, enumerates it and disposes it again. objMO keeps the last object the loop
    ''' produced, and disposing it afterwards assumes the query returned at least one row.
    ''' </summary>
    Private objMOS As ManagementObjectSearcher
    Private objMOC As ManagementObjectCollection
    Private objMO As ManagementObject

    ''' <summary>
    ''' Makes a value usable between single quotes in query text. Backslashes are doubled first,
    ''' then each single quote is doubled, so "a\b'c" becomes "a\\b''c". Nothing is returned
    ''' unchanged as Nothing. Both callers concatenate the result straight into their SQL string.
    ''' </summary>
    Private Function sql_escape(ByVal value As String) As String
        If value Is Nothing Then
            Return Nothing
        End If
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Lets the user pick the Windows folder of another installation. The path gets a trailing
    ''' backslash and is accepted only if both system32\config and system32\drivers exist below it.
    ''' On success the path goes into copyquelle_txtbox. On cancel or failure the textbox keeps
    ''' whatever it held before.
    ''' </summary>
    Private Sub drsquelle_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles drsquelle_btn.Click
        quellpfad = New FolderBrowserDialog
        quellpfad.RootFolder = Environment.SpecialFolder.Desktop
        quellpfad.ShowNewFolderButton = False
        quellpfad.Description = "Please select the windows path of the external connected device: (e.g. g:\windows)!"
        quellpfad.ShowNewFolderButton = True
        ' When the dialog is cancelled nothing below runs, so copyquelle_txtbox stays as it was.
        If quellpfad.ShowDialog = Windows.Forms.DialogResult.OK Then
            If quellpfad.SelectedPath.Length > 0 Then
                ' The trailing backslash lets "system32\config" be appended without a separator.
                ' For example, "G:\Windows" becomes "G:\Windows\", and the next check tests
                ' "G:\Windows\system32\config".
                If Not quellpfad.SelectedPath.EndsWith("\") Then
                    quellpfad.SelectedPath = quellpfad.SelectedPath & "\"
                End If
            End If
            ' Both folder checks must pass before the textbox is updated. Either missing folder
            ' shows an error and leaves the previously stored path in place.
            If Not My.Computer.FileSystem.DirectoryExists(quellpfad.SelectedPath & "system32\config") Then
                MsgBox("Couldn't find the folder "".\system32\config\"" in your selected path!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Incorrect folder")
                Exit Sub
            End If
            If Not My.Computer.FileSystem.DirectoryExists(quellpfad.SelectedPath & "system32\drivers") Then
                MsgBox("Couldn't find the folder "".\system32\drivers\"" in your selected path!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration -Incorrect folder")
                Exit Sub
            End If
            copyquelle_txtbox.Text = quellpfad.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' The drag handlers are attached at load time, so a folder dragged from the shell onto
    ''' copyquelle_txtbox fills in the path without the browse dialog. The dropped path is validated
    ''' later by start_Click, analyse_btn_Click and the backup handlers, not here.
    ''' </summary>
    Private Sub Hauptfenster_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandler copyquelle_txtbox.DragEnter, AddressOf TextBox_DragEnter
        AddHandler copyquelle_txtbox.DragDrop, AddressOf TextBox_DragDrop
    End Sub

    ''' <summary>
    ''' Only the first entry of the dropped file list is used, and it is written as-is, without a
    ''' trailing backslash or any folder check. Drops that carry no file list are ignored because of
    ''' the GetDataPresent test.
    ''' </summary>
    Private Sub TextBox_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Get the name of the first file being dropped.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            CType(sender, TextBox).Text = CType(e.Data.GetData(DataFormats.FileDrop), Array).GetValue(0).ToString()
        End If
    End Sub
    ''' <summary>
    ''' Accepts any dragged data with the Link effect. Filtering of non-file drops happens in
    ''' TextBox_DragDrop, not here.
    ''' </summary>
    Private Sub TextBox_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Mark the event as a link event.
        e.Effect = DragDropEffects.Link
    End Sub

    ''' <summary>
    ''' Read-only compatibility lookup: the entered PCI id is normalised and prefix-matched against
    ''' seven Hauptform lists in turn. The first hit reports compatible. If nothing matches, the
    ''' text in Constanten.DP_Driver_List is shown instead. No registry or file is touched.
    ''' </summary>
    Private Sub check_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles check_btn.Click
        InListOutput.Close()
        ' InputBox returns an empty string on Cancel. That fails the length check below, so Cancel
        ' ends with the syntax error message.
        Dim pci_id As String = InputBox("Please enter the ""PCI\VEN_XXXX&&DEV_XXXX"" here, to check whether driver is already supported!", "DRATEREX Hardware Migration Check driver compatibillity", "PCI\VEN_????&DEV_????", -1, -1)
        ' 21 is the length of "PCI\VEN_XXXX&DEV_XXXX": 4 characters for "PCI\", 8 for "VEN_XXXX",
        ' 1 for "&" and 8 for "DEV_XXXX". Only the trimmed length is checked, not whether the
        ' characters are hex digits.
        If pci_id.TrimEnd.TrimStart.Length <> 21 Then
            MsgBox("Please check your input! The syntax for the input must be exactly like this ""PCI\VEN_XXXX&DEV_XXXX""!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration input syntax error")
            Exit Sub
        End If
        ' Brings the id into the form the lists use for CriticalDeviceDatabase key names:
        ' backslash becomes "#" and everything is lowercased. For example, "PCI\VEN_12AB&DEV_34CD"
        ' becomes "pci#ven_12ab&dev_34cd". StartsWith then also matches longer list entries that
        ' begin with this vendor/device pair.
        pci_id = pci_id.Replace("\", "#")
        pci_id = pci_id.ToLower
        Dim iastor_valuename As String
        Dim pciide_valuename As String
        Dim intelide_valuename As String
        Dim viamraid_valuename As String
        Dim mvs91xx_valuename As String
        Dim ahcix_valuename As String
        Dim amd_sata_valuename As String
        ' The lists are searched in a fixed order and the method leaves on the first match. Every
        ' success message is identical, so the order only decides how many lists are scanned, not
        ' the outcome.
        For Each iastor_valuename In Hauptform.AHCI_PCI_list
            If iastor_valuename.StartsWith(pci_id) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each pciide_valuename In Hauptform.PCIIDE_PCI_list
            If pciide_valuename.StartsWith(pci_id) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each intelide_valuename In Hauptform.INTELIDE_PCI_list
            If intelide_valuename.StartsWith(pci_id) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each viamraid_valuename In Hauptform.VIAMRAID_PCI_list
            If viamraid_valuename.StartsWith(pci_id) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each mvs91xx_valuename In Hauptform.MARVELL_PCI_list
            If mvs91xx_valuename.StartsWith(pci_id) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each ahcix_valuename In Hauptform.AHCIX_PCI_list
            If ahcix_valuename.StartsWith(pci_id) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each amd_sata_valuename In Hauptform.AMD_SATA_PCI_list
            If amd_sata_valuename.StartsWith(pci_id) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        ' Reached only when no list holds an entry starting with the id. The supported-driver text
        ' comes from Constanten.DP_Driver_List, so it is maintained apart from the lists actually
        ' searched.
        MsgBox("Driver is not compatible! Please contact us via email: ""support@vendor.example"" " & vbCrLf & "Currently not supported vendor and device id's could be implemented by Priletra in about 24 hours for already supported drivers." & vbCrLf & vbCrLf & "Actual supported drivers are:" & vbCrLf & vbCrLf & Constanten.DP_Driver_List, MsgBoxStyle.Critical, "DRATEREX Hardware Migration Driver is not compatible!")
    End Sub

    ''' <summary>
    ''' Enables the external-path controls and both restore buttons only while the external option
    ''' is selected. local_system_rb_CheckedChanged sets the restore buttons the opposite way, so
    ''' the two handlers must stay consistent.
    ''' </summary>
    Private Sub extern_system_rb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles extern_system_rb.CheckedChanged
        If extern_system_rb.Checked Then
            drsquelle_btn.Enabled = True
            copyquelle_txtbox.Enabled = True
            restore_reg_btn.Enabled = True
            restore2_btn.Enabled = True
        Else
            drsquelle_btn.Enabled = False
            copyquelle_txtbox.Enabled = False
            restore_reg_btn.Enabled = False
            restore2_btn.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Stage one of a migration. It records the mode flags, runs lizenzcheck and validates an
    ''' external path. It then mounts the external SOFTWARE hive, or for the local system creates a
    ''' restore point. After that it reads the OS version, warns about an old Storport.sys, detects
    ''' bitness, unmounts and hands off to selectosbox. Files and SYSTEM registry entries are
    ''' changed only later, in select_os_ok.
    ''' </summary>
    Private Sub start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles start_btn.Click
        InListOutput.Close()

        ' The radio states are copied into Hauptform first, because select_os_ok decides between
        ' external and local and between standard and overwrite from Hauptform.hauptfenster_extern
        ' and Hauptform.hauptfenster_standard, not from the radio buttons.
        Hauptform.hauptfenster_standard = Standard_rb.Checked
        Hauptform.hauptfenster_extern = extern_system_rb.Checked

        ' lizenzcheck returns no result. When it only shows an error message, execution carries on
        ' here. Its other outcomes end or restart the application instead.
        lizenzcheck()
        If extern_system_rb.Checked = True Then
            ' The path may have been typed or dropped instead of browsed, so the checks from
            ' drsquelle_btn_Click are repeated here.
            If copyquelle_txtbox.Text.Length = 0 Then
                MsgBox("Extern path is not specified!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Path error")
                Exit Sub
            End If
            ' The length test is already guaranteed by the check above. The net effect is that a
            ' backslash is appended when missing, and the textbox itself is updated.
            If Not copyquelle_txtbox.Text.EndsWith("\") And Not copyquelle_txtbox.Text.Length = 0 Then
                copyquelle_txtbox.Text = copyquelle_txtbox.Text & "\"
            End If
            ' Refuses the running system as an external source. With windir "C:\Windows" the
            ' comparison value is "c:\windows\", matched case-insensitively against the normalised
            ' textbox path. The user is told to use the local option for that case.
            If copyquelle_txtbox.Text.ToLower = Environment.GetEnvironmentVariable("windir").ToLower + "\" Then
                MsgBox("If you want to migrate your current system please check the local system button radio button", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Incorrect selection")
                Exit Sub
            End If
            ' Each failed check re-enables the panels and buttons and exits before any hive is
            ' mounted, so a failure here leaves no registry state to clean up.
            If Not My.Computer.FileSystem.DirectoryExists(copyquelle_txtbox.Text & "system32\config") Then
                MsgBox("Couldn't find the folder "".\system32\config\"" in your selected path!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Incorrect folder")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                Exit Sub
            End If
            If Not My.Computer.FileSystem.DirectoryExists(copyquelle_txtbox.Text & "system32\drivers") Then
                MsgBox("Couldn't find the folder "".\system32\drivers\"" in your selected path!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Incorrect folder")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                Exit Sub
            End If
            ' Both the SYSTEM and SOFTWARE hive files must exist: SOFTWARE is mounted further down
            ' in this method, and SYSTEM later in select_os_ok.
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\system") Then
                MsgBox("Couldn't find the file "".\system32\config\system"" in your selected path!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Incorrect folder")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                Exit Sub
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\software") Then
                MsgBox("Couldn't find the file "".\system32\config\software"" in your selected path!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Incorrect folder")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                Exit Sub
            End If
            ' The normalised path is stored in Hauptform.copyquelletextbox_str. From here on,
            ' every hive and driver path is built from that string, not from the textbox.
            Hauptform.copyquelletextbox_str = copyquelle_txtbox.Text
        End If


        ' REG LOAD mounts the external SOFTWARE hive file as HKLM\DP_SOFTWARE_TEMP. WaitForExit
        ' makes sure the mount is finished before OpenSubKey reads from it. A non-zero exit code
        ' aborts with nothing mounted.
        If extern_system_rb.Checked = True Then
            Dim proc As New Process
            proc.StartInfo.FileName = "REG"
            ' The hive path is wrapped in quotes so folders with spaces survive. With
            ' "G:\Windows\" the argument becomes LOAD HKLM\DP_SOFTWARE_TEMP
            ' "G:\Windows\system32\config\software".
            proc.StartInfo.Arguments = "LOAD HKLM\DP_SOFTWARE_TEMP """ + Hauptform.copyquelletextbox_str + "system32\config\software"""
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc.Start()
            proc.WaitForExit()
            If Not proc.ExitCode = 0 Then
                MsgBox("Access to external registry failed!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Registry access error")
                Exit Sub
            Else
                proc.Close()
            End If
            ' From here the same relative path "\Microsoft\Windows NT\CurrentVersion" reaches the
            ' external hive's contents under the mount name.
            reg_root_key = "DP_SOFTWARE_TEMP"
        Else
            ' Backup Point erstellen
            Dim objService As Object = GetObject("winmgmts:\\.\root\default:Systemrestore")
            If Not objService Is Nothing Then
                If objService.CreateRestorePoint("DRATEREX Hardware Migration Backup", 0, 100) = 0 Then
                    MsgBox("A restore point was created. If migration should fail you can restore this point by use of the Windows system restore feature!", MsgBoxStyle.Information, "DRATEREX Hardware Migration - Restore point created")
                Else
                    Dim antwort As MsgBoxResult
                    ' Only an explicit No stops the migration. Any other answer falls through and
                    ' continues without a restore point.
                    antwort = MsgBox("Could not create a restore point! There was a problem to create a system restore point! If you still want to continue, you should be informed, that may be no other system restore point will be availableto set your system registry to an previous state!!!" & vbCrLf & "Continue anyway?", 16 & 4, "DRATEREX Hardware Migration - Continue anyway?")
                    If antwort = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
                ' For the local system the root is the live SOFTWARE key, and
                ' copyquelletextbox_str becomes windir plus a backslash. The Storport checks below
                ' and the file copies in select_os_ok then use the same concatenations as for an
                ' external folder. Both assignments happen only when the restore-point object was
                ' obtained.
                reg_root_key = "SOFTWARE"
                Hauptform.copyquelletextbox_str = Environment.GetEnvironmentVariable("windir") & "\"
            End If
        End If
        Dim os_reg_key As Microsoft.Win32.RegistryKey
        Dim progversion As String
        Dim prog_ProductName As String
        ' When the CurrentVersion key can't be opened, the error branch at the end of the If shows
        ' a message and stops.
        os_reg_key = My.Computer.Registry.LocalMachine.OpenSubKey(reg_root_key + "\Microsoft\Windows NT\CurrentVersion")
        If Not os_reg_key Is Nothing Then
            ' GetValue returns an Object. The assignments rely on implicit conversion to String,
            ' so a missing value arrives as Nothing.
            progversion = os_reg_key.GetValue("CurrentVersion")
            prog_ProductName = os_reg_key.GetValue("ProductName")
            Dim sp4_datum As Date
            Dim vista_sp1_datum As Date
            Dim win7_datum As Date
            os_reg_key.Close()

            ' Each recognised version sets betriebssystem and compares the last-write date of
            ' Storport.sys in the target drivers folder against a fixed cut-off date. A file older
            ' than the cut-off only triggers a warning and the migration continues. A missing file
            ' skips the check.
            Select Case progversion
                Case "5.1"
                    ' OS Windows XP SP3
                    sp4_datum = #2/12/2007#
                    betriebssystem = "XP"
                    ' übergebe 5.1 an nächstes Fenster

                    ' prüfen ob Storport.sys aktuell

                    If My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\Storport.sys") Then
                        If My.Computer.FileSystem.GetFileInfo(Hauptform.copyquelletextbox_str & "system32\drivers\Storport.sys").LastWriteTime.Date < sp4_datum Then
                            MsgBox("ATTENTION: ' DRATEREX Hardware Migration' detected an old storport.sys driver file, which may cause a lot of problems during boot. Please see documentation of DRATEREX Hardware Migration Tool regarding this issue.", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Probably boot failure warning")
                        End If
                    End If
                ' Version 5.2 also gets the label "XP", so it reads its drivers from the same
                ' data\XP folder as 5.1.
                Case "5.2"
                    ' OS Windows XP SP2 (XP Pro x64 Editon)

                    ' Storport prüfen
                    sp4_datum = #2/12/2007#
                    betriebssystem = "XP"
                    If My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\Storport.sys") Then
                        If My.Computer.FileSystem.GetFileInfo(Hauptform.copyquelletextbox_str & "system32\drivers\Storport.sys").LastWriteTime.Date < sp4_datum Then
                            MsgBox("ATTENTION: ' DRATEREX Hardware Migration' detected an old storport.sys driver file, which may cause a lot of problems during boot. Please see documentation of DRATEREX Hardware Migration Tool regarding this issue.", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Probably boot failure warning")
                        End If
                    End If
                ' For 6.0, betriebssystem is assigned after the Storport check, unlike the XP
                ' branches. The order doesn't matter because the check uses only the path and the
                ' cut-off date.
                Case "6.0"
                    ' OS Windows Vista
                    ' prüfen ab Vista SP1 für SATA treiber
                    vista_sp1_datum = #5/4/2009#
                    If My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\Storport.sys") Then
                        If My.Computer.FileSystem.GetFileInfo(Hauptform.copyquelletextbox_str & "system32\drivers\Storport.sys").LastWriteTime.Date < vista_sp1_datum Then
                            MsgBox("ATTENTION: ' DRATEREX Hardware Migration' detected an old storport.sys driver file, which may cause a lot of problems during boot. Please see documentation of DRATEREX Hardware Migration Tool regarding this issue.", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Probably boot failure warning")
                        End If
                    End If
                    betriebssystem = "VISTA"
                    ' Server detection is a case-insensitive search for "server" in ProductName.
                    ' Only the 6.0 and 6.1 branches set Hauptform.is_server; the XP branches leave
                    ' it as it was. select_os_ok uses it to choose between the mvs91xx and mv91xx
                    ' Marvell files and services.
                    If prog_ProductName.ToLower.Contains("server") Then
                        Hauptform.is_server = True
                    Else
                        Hauptform.is_server = False
                    End If


                ' Windows 7 uses its own cut-off date, held in win7_datum.
                Case "6.1"
                    ' Windows 7
                    win7_datum = #1/30/2010#
                    betriebssystem = "7"

                    ' prüfen ab Win 7 für SATA treiber
                    If My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\Storport.sys") Then
                        If My.Computer.FileSystem.GetFileInfo(Hauptform.copyquelletextbox_str & "system32\drivers\Storport.sys").LastWriteTime.Date < win7_datum Then
                            MsgBox("ATTENTION: ' DRATEREX Hardware Migration' detected an old storport.sys driver file, which may cause a lot of problems during boot. Please see documentation of DRATEREX Hardware Migration Tool regarding this issue.", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Probably boot failure warning")
                        End If
                    End If

                    ' Übergebe 6.1 an nächstes Fenster
                    ' Server Prüfen
                    If prog_ProductName.ToLower.Contains("server") Then
                        Hauptform.is_server = True
                    Else
                        Hauptform.is_server = False
                    End If
                ' For an unrecognised version the external SOFTWARE hive is unmounted first.
                ' selectosbox is then opened anyway, with the current betriebssystem and
                ' system_is_64bit, so the user can choose manually. The bitness detection below is
                ' skipped on this path.
                Case Else
                    MsgBox("Unsupported OS!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Unsupported operating system")
                    os_reg_key.Close()
                    'abbruch, OS nicht unterstützt
                    ' UNLOAD REG
                    If extern_system_rb.Checked = True Then
                        ' The unload must run before the method exits, otherwise DP_SOFTWARE_TEMP
                        ' would stay mounted. A non-zero exit code is only reported.
                        Dim proc As New Process
                        proc.StartInfo.FileName = "REG"
                        proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SOFTWARE_TEMP"
                        proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                        proc.Start()
                        proc.WaitForExit()
                        If Not proc.ExitCode = 0 Then
                            MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                        End If
                        proc.Close()
                    End If

                    ' Same hand-off as at the normal end of the method. Hauptform is disabled
                    ' here, and both select_os_ok and select_os_abort set Hauptform.Enabled back
                    ' to True.
                    selectosbox.Visible = True
                    selectosbox.Selectos(betriebssystem, system_is_64bit)
                    Hauptform.Enabled = False
                    selectosbox.TopLevel = True
                    Exit Sub
            End Select
        Else
            MsgBox("Error on detecting current OS", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - OS detect error")
            ' error abbruch da OS nicht gefunden
            Exit Sub
        End If
        ' The system counts as 64-bit only when both the syswow64 folder and the WOW6432Node key
        ' below the SOFTWARE root exist; either one missing gives 32-bit. The local branch looks
        ' for syswow64 under SystemRoot. The external branch builds the folder path from the
        ' textbox.
        If reg_root_key = "SOFTWARE" Then
            Dim reg_key_64bit As Microsoft.Win32.RegistryKey
            ' The key handle is closed on every path, so no handle into the mounted hive is still
            ' open when REG UNLOAD runs below.
            reg_key_64bit = My.Computer.Registry.LocalMachine.OpenSubKey(reg_root_key + "\WOW6432Node")
            If My.Computer.FileSystem.DirectoryExists(Environment.GetEnvironmentVariable("SystemRoot") + "\syswow64") And Not reg_key_64bit Is Nothing Then
                system_is_64bit = True
                reg_key_64bit.Close()
            Else
                If Not reg_key_64bit Is Nothing Then
                    reg_key_64bit.Close()
                End If
                system_is_64bit = False
                '32 bit
            End If
        Else
            Dim reg_key_64bit As Microsoft.Win32.RegistryKey
            reg_key_64bit = My.Computer.Registry.LocalMachine.OpenSubKey(reg_root_key + "\WOW6432Node")
            If My.Computer.FileSystem.DirectoryExists(copyquelle_txtbox.Text + "\syswow64") And Not reg_key_64bit Is Nothing Then
                system_is_64bit = True
                reg_key_64bit.Close()
            Else
                If Not reg_key_64bit Is Nothing Then
                    reg_key_64bit.Close()
                End If
                system_is_64bit = False
                '32 bit
            End If
        End If
        ' Unmounts the external SOFTWARE hive once all reading is done. A failed unload shows
        ' "Error ULE Registry!" but doesn't stop the hand-off.
        If extern_system_rb.Checked = True Then
            Dim proc As New Process
            proc.StartInfo.FileName = "REG"
            proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SOFTWARE_TEMP"
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc.Start()
            proc.WaitForExit()
            If Not proc.ExitCode = 0 Then
                MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
            End If
            proc.Close()
        End If
        ' Makes selectosbox visible, passes it the detected label and bitness, and disables
        ' Hauptform. The migration itself continues in select_os_ok.
        selectosbox.Visible = True
        selectosbox.Selectos(betriebssystem, system_is_64bit)
        Hauptform.Enabled = False
        selectosbox.TopLevel = True

    End Sub
    ''' <summary>
    ''' Puts the controls back into their usable state and re-enables Hauptform. select_os_ok calls
    ''' it when the log insert or the SYSTEM hive mount fails.
    ''' </summary>
    Public Sub select_os_abort()
        Panel1.Enabled = True
        Panel2.Enabled = True
        copyquelle_txtbox.Enabled = True
        drsquelle_btn.Enabled = True
        start_btn.Enabled = True
        Hauptform.Enabled = True
    End Sub
    ''' <summary>
    ''' Stage two of a migration. It logs the OS serial remotely, then copies the driver files
    ''' selected by the Hauptform.load_* flags into the target's system32\drivers. It then writes
    ''' the Services and CriticalDeviceDatabase entries into the target SYSTEM hive, unmounts and
    ''' ends the application. In standard mode existing files and keys are kept and only Start is
    ''' forced to 0; otherwise everything is overwritten.
    ''' </summary>
    Public Sub select_os_ok(ByVal os As String, ByVal is64bit As Boolean)
        Dim GUI As String
        ' The serial number comes from Win32_OperatingSystem. The loop keeps the value of the last
        ' object enumerated.
        objMOS = New ManagementObjectSearcher("Select * From Win32_OperatingSystem")
        objMOC = objMOS.Get
        For Each objMO In objMOC
            GUI = objMO("SerialNumber")
        Next

        objMOS.Dispose()
        objMOS = Nothing
        objMO.Dispose()
        objMO = Nothing
        Dim result_collection As MySqlLib3.MySqlLib.ResultCollection
        Try
            ' The serial is escaped by sql_escape and inserted. Any exception aborts through
            ' select_os_abort before any file or registry change.
            result_collection = db.Query("INSERT INTO `EASYMIG_TEST` (`GUI`) VALUES ('" + sql_escape(GUI) + "')")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration - EX-0")
            select_os_abort()
            Exit Sub
        End Try

        ' The work controls stay disabled while files are copied and the registry is written. Each
        ' failure branch below re-enables them, as does the success path.
        Hauptform.Enabled = True
        betriebssystem = os
        system_is_64bit = is64bit
        selectosbox.Visible = False
        Panel1.Enabled = False
        Panel2.Enabled = False
        copyquelle_txtbox.Enabled = False
        drsquelle_btn.Enabled = False
        start_btn.Enabled = False

        ' Builds the driver source folder from the confirmed choices. For example, startpfad
        ' "D:\Tool", os "VISTA" and is64bit False give "D:\Tool\data\VISTA\x32\".
        treiber_copy_quelle = startpfad + "\data\" + betriebssystem
        If system_is_64bit = True Then
            treiber_copy_quelle = treiber_copy_quelle + "\x64\"
        Else
            treiber_copy_quelle = treiber_copy_quelle + "\x32\"
        End If


        ' Before the first external migration, the five hive files are copied into
        ' DP_REG_BACKUP_ORIG. The copy is skipped whenever that folder already exists, so repeated
        ' runs keep the earliest copy, which restore2_Click writes back. The copy happens before
        ' the SYSTEM hive is mounted.
        If Hauptform.hauptfenster_extern Then
            If Not My.Computer.FileSystem.DirectoryExists(Hauptform.copyquelletextbox_str & "system32\config\DP_REG_BACKUP_ORIG") Then
                My.Computer.FileSystem.CopyFile(Hauptform.copyquelletextbox_str & "system32\config\system", Hauptform.copyquelletextbox_str & "system32\config\DP_REG_BACKUP_ORIG\system", True)
                My.Computer.FileSystem.CopyFile(Hauptform.copyquelletextbox_str & "system32\config\software", Hauptform.copyquelletextbox_str & "system32\config\DP_REG_BACKUP_ORIG\software", True)
                My.Computer.FileSystem.CopyFile(Hauptform.copyquelletextbox_str & "system32\config\security", Hauptform.copyquelletextbox_str & "system32\config\DP_REG_BACKUP_ORIG\security", True)
                My.Computer.FileSystem.CopyFile(Hauptform.copyquelletextbox_str & "system32\config\default", Hauptform.copyquelletextbox_str & "system32\config\DP_REG_BACKUP_ORIG\default", True)
                My.Computer.FileSystem.CopyFile(Hauptform.copyquelletextbox_str & "system32\config\sam", Hauptform.copyquelletextbox_str & "system32\config\DP_REG_BACKUP_ORIG\sam", True)
            End If

            ' Mounts the external SYSTEM hive as HKLM\DP_SYSTEM_TEMP. A non-zero exit code aborts
            ' through select_os_abort with nothing mounted.
            Dim proc As New Process
            proc.StartInfo.FileName = "REG"
            proc.StartInfo.Arguments = "LOAD HKLM\DP_SYSTEM_TEMP """ + Hauptform.copyquelletextbox_str + "system32\config\system"""
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc.Start()
            proc.WaitForExit()
            If Not proc.ExitCode = 0 Then
                MsgBox("Access to external registry failed!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Registry access error")
                select_os_abort()
                Exit Sub
            Else
                proc.Close()
            End If

            reg_root_key = "DP_SYSTEM_TEMP"
        Else
            reg_root_key = "SYSTEM"
        End If
        Dim system_reg_key As Microsoft.Win32.RegistryKey
        ' The Select key holds the Default control-set number. The filter in the control-set loop
        ' below relies on it.
        system_reg_key = My.Computer.Registry.LocalMachine.OpenSubKey(reg_root_key & "\Select")

        ' An Integer initialised to Nothing is 0. A missing value also comes back as Nothing and
        ' converts to 0.
        Dim last_known_good As Integer = Nothing
        Dim standard_boot As Integer = Nothing

        If Not system_reg_key Is Nothing Then
            last_known_good = system_reg_key.GetValue("LastKnownGood")
            standard_boot = system_reg_key.GetValue("Default")
        Else
            ' Without a Select key nothing is copied or written. The controls are re-enabled, the
            ' external hive is unmounted and the method exits.
            MsgBox("Couldn't detect an required value (RS)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - RS missing")
            Panel1.Enabled = True
            Panel2.Enabled = True
            copyquelle_txtbox.Enabled = True
            drsquelle_btn.Enabled = True
            start_btn.Enabled = True
            If Hauptform.hauptfenster_extern = True Then
                Dim proc As New Process
                proc.StartInfo.FileName = "REG"
                proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                proc.Start()
                proc.WaitForExit()
                If Not proc.ExitCode = 0 Then
                    MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                End If
                proc.Close()
            End If

            Exit Sub
        End If
        '''' IAStor Treiber installation
        system_reg_key.Close()
        ' Every driver block below follows the same rule: a missing source file aborts; otherwise
        ' the file is copied unless standard mode is on and the target already exists. With
        ' iastor.sys already present in the target, standard mode skips the copy and overwrite
        ' mode replaces the file. Files copied by earlier blocks stay in place when a later block
        ' aborts.
        If Hauptform.load_iastor Then
            If My.Computer.FileSystem.FileExists(treiber_copy_quelle + "iastor.sys") Then
                If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\iastor.sys") Or Hauptform.hauptfenster_standard = False Then
                    Try
                        My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "iastor.sys", Hauptform.copyquelletextbox_str & "system32\drivers\iastor.sys", True)

                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                        Panel1.Enabled = True
                        Panel2.Enabled = True
                        copyquelle_txtbox.Enabled = True
                        drsquelle_btn.Enabled = True
                        start_btn.Enabled = True
                        ' copy_error only unmounts the hive, so the controls are re-enabled here
                        ' first.
                        GoTo copy_error
                    End Try
                End If
            Else
                ' A missing source file also stops before any registry change: the hive is
                ' unmounted in place and the method exits.
                MsgBox("Missing file iastor.sys", MsgBoxStyle.Critical, "DRATEREX Hardware Migration missing file!")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                If Hauptform.hauptfenster_extern = True Then
                    Dim proc As New Process
                    proc.StartInfo.FileName = "REG"
                    proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                    proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    proc.Start()
                    proc.WaitForExit()
                    If Not proc.ExitCode = 0 Then
                        MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                    End If
                    proc.Close()
                End If
                Exit Sub
            End If
        End If

        ' Same pattern for intelide.sys. By this point iastor.sys may already have been copied and
        ' is not undone if this block aborts.
        If Hauptform.load_intelide Then
            If My.Computer.FileSystem.FileExists(treiber_copy_quelle + "intelide.sys") Then
                If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\intelide.sys") Or Hauptform.hauptfenster_standard = False Then
                    Try
                        My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "intelide.sys", Hauptform.copyquelletextbox_str & "system32\drivers\intelide.sys", True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                        Panel1.Enabled = True
                        Panel2.Enabled = True
                        copyquelle_txtbox.Enabled = True
                        drsquelle_btn.Enabled = True
                        start_btn.Enabled = True
                        GoTo copy_error
                    End Try
                End If
            Else
                MsgBox("Missing file intelide.sys", MsgBoxStyle.Critical, "DRATEREX Hardware Migration missing file!")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                If Hauptform.hauptfenster_extern = True Then
                    Dim proc As New Process
                    proc.StartInfo.FileName = "REG"
                    proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                    proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    proc.Start()
                    proc.WaitForExit()
                    If Not proc.ExitCode = 0 Then
                        MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                    End If
                    proc.Close()
                End If
                Exit Sub
            End If
        End If

        '''' PCI_IDE Treiber installation
        If Hauptform.load_pciide Then
            ' Same pattern for pciide.sys. The CriticalDeviceDatabase entries written later for
            ' this driver name the service "pciide".
            If My.Computer.FileSystem.FileExists(treiber_copy_quelle + "pciide.sys") Then
                If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\pciide.sys") Or Hauptform.hauptfenster_standard = False Then
                    Try
                        My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "pciide.sys", Hauptform.copyquelletextbox_str & "system32\drivers\pciide.sys", True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                        Panel1.Enabled = True
                        Panel2.Enabled = True
                        copyquelle_txtbox.Enabled = True
                        drsquelle_btn.Enabled = True
                        start_btn.Enabled = True
                        GoTo copy_error
                    End Try
                End If
            Else
                MsgBox("Missing file pciide.sys", MsgBoxStyle.Critical, "DRATEREX Hardware Migration missing file!")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                If Hauptform.hauptfenster_extern = True Then
                    Dim proc As New Process
                    proc.StartInfo.FileName = "REG"
                    proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                    proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    proc.Start()
                    proc.WaitForExit()
                    If Not proc.ExitCode = 0 Then
                        MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                    End If
                    proc.Close()
                End If
                Exit Sub
            End If
        End If

        '''' VIAMRAID Treiber installation
        If Hauptform.load_viamraid Then
            ' The file name depends on bitness: viamraid.sys for 32-bit and viamrx64.sys for
            ' 64-bit. The registry section uses the same split, so the service name always matches
            ' the copied file.
            If Not is64bit Then
                If My.Computer.FileSystem.FileExists(treiber_copy_quelle + "viamraid.sys") Then
                    If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\viamraid.sys") Or Hauptform.hauptfenster_standard = False Then
                        Try
                            My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "viamraid.sys", Hauptform.copyquelletextbox_str & "system32\drivers\viamraid.sys", True)
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                            Panel1.Enabled = True
                            Panel2.Enabled = True
                            copyquelle_txtbox.Enabled = True
                            drsquelle_btn.Enabled = True
                            start_btn.Enabled = True
                            GoTo copy_error
                        End Try
                    End If
                Else
                    MsgBox("Missing file viamraid.sys", MsgBoxStyle.Critical, "DRATEREX Hardware Migration missing file!")
                    Panel1.Enabled = True
                    Panel2.Enabled = True
                    copyquelle_txtbox.Enabled = True
                    drsquelle_btn.Enabled = True
                    start_btn.Enabled = True
                    If Hauptform.hauptfenster_extern = True Then
                        Dim proc As New Process
                        proc.StartInfo.FileName = "REG"
                        proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                        proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                        proc.Start()
                        proc.WaitForExit()
                        If Not proc.ExitCode = 0 Then
                            MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                        End If
                        proc.Close()
                    End If
                    Exit Sub
                End If
            Else '64bit
                ' 64-bit branch. The presence check and the copy both use viamrx64.sys, matching
                ' the "viamrx64" service written later.
                If My.Computer.FileSystem.FileExists(treiber_copy_quelle + "viamrx64.sys") Then
                    If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\viamrx64.sys") Or Hauptform.hauptfenster_standard = False Then
                        Try
                            My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "viamrx64.sys", Hauptform.copyquelletextbox_str & "system32\drivers\viamrx64.sys", True)
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                            Panel1.Enabled = True
                            Panel2.Enabled = True
                            copyquelle_txtbox.Enabled = True
                            drsquelle_btn.Enabled = True
                            start_btn.Enabled = True
                            GoTo copy_error
                        End Try
                    End If
                Else
                    MsgBox("Missing file viamrx64.sys", MsgBoxStyle.Critical, "DRATEREX Hardware Migration missing file!")
                    Panel1.Enabled = True
                    Panel2.Enabled = True
                    copyquelle_txtbox.Enabled = True
                    drsquelle_btn.Enabled = True
                    start_btn.Enabled = True
                    If Hauptform.hauptfenster_extern = True Then
                        Dim proc As New Process
                        proc.StartInfo.FileName = "REG"
                        proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                        proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                        proc.Start()
                        proc.WaitForExit()
                        If Not proc.ExitCode = 0 Then
                            MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                        End If
                        proc.Close()
                    End If
                    Exit Sub
                End If
            End If
        End If

        '''' Marvell Treiber installation
        If Hauptform.load_marvell Then
            ' Non-server systems need mvs91xx.sys and server systems need mv91xx.sys; both also
            ' need mv91xxm.dll and mvxxmm.sys. All three source files must exist before any is
            ' copied. Only the main .sys decides the standard-mode skip, so in that mode the two
            ' helper files are not refreshed either.
            If Not Hauptform.is_server Then
                If My.Computer.FileSystem.FileExists(treiber_copy_quelle + "mvs91xx.sys") And My.Computer.FileSystem.FileExists(treiber_copy_quelle + "mv91xxm.dll") And My.Computer.FileSystem.FileExists(treiber_copy_quelle + "mvxxmm.sys") Then
                    If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\mvs91xx.sys") Or Hauptform.hauptfenster_standard = False Then
                        Try
                            My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "mvs91xx.sys", Hauptform.copyquelletextbox_str & "system32\drivers\mvs91xx.sys", True)
                            My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "mv91xxm.dll", Hauptform.copyquelletextbox_str & "system32\drivers\mv91xxm.dll", True)
                            My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "mvxxmm.sys", Hauptform.copyquelletextbox_str & "system32\drivers\mvxxmm.sys", True)
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                            Panel1.Enabled = True
                            Panel2.Enabled = True
                            copyquelle_txtbox.Enabled = True
                            drsquelle_btn.Enabled = True
                            start_btn.Enabled = True
                            GoTo copy_error
                        End Try
                    End If
                Else
                    MsgBox("Missing file mvs91xx.sys or mvxxmm.sys or mv91xxm.dll ", MsgBoxStyle.Critical, "DRATEREX Hardware Migration missing file!")
                    Panel1.Enabled = True
                    Panel2.Enabled = True
                    copyquelle_txtbox.Enabled = True
                    drsquelle_btn.Enabled = True
                    start_btn.Enabled = True
                    If Hauptform.hauptfenster_extern = True Then
                        Dim proc As New Process
                        proc.StartInfo.FileName = "REG"
                        proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                        proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                        proc.Start()
                        proc.WaitForExit()
                        If Not proc.ExitCode = 0 Then
                            MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                        End If
                        proc.Close()
                    End If
                    Exit Sub
                End If
            Else
                ' Server branch, chosen by Hauptform.is_server as set during OS detection. The
                ' files are copied under the mv91xx name that the "mv91xx" service written later
                ' refers to.
                If My.Computer.FileSystem.FileExists(treiber_copy_quelle + "mv91xx.sys") And My.Computer.FileSystem.FileExists(treiber_copy_quelle + "mv91xxm.dll") And My.Computer.FileSystem.FileExists(treiber_copy_quelle + "mvxxmm.sys") Then
                    If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\mv91xx.sys") Or Hauptform.hauptfenster_standard = False Then
                        Try
                            My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "mv91xx.sys", Hauptform.copyquelletextbox_str & "system32\drivers\mv91xx.sys", True)
                            My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "mv91xxm.dll", Hauptform.copyquelletextbox_str & "system32\drivers\mv91xxm.dll", True)
                            My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "mvxxmm.sys", Hauptform.copyquelletextbox_str & "system32\drivers\mvxxmm.sys", True)
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                            Panel1.Enabled = True
                            Panel2.Enabled = True
                            copyquelle_txtbox.Enabled = True
                            drsquelle_btn.Enabled = True
                            start_btn.Enabled = True
                            GoTo copy_error
                        End Try
                    End If
                Else
                    MsgBox("Missing file mv91xx.sys or mvxxmm.sys or mv91xxm.dll ", MsgBoxStyle.Critical, "DRATEREX Hardware Migration missing file!")
                    Panel1.Enabled = True
                    Panel2.Enabled = True
                    copyquelle_txtbox.Enabled = True
                    drsquelle_btn.Enabled = True
                    start_btn.Enabled = True
                    If Hauptform.hauptfenster_extern = True Then
                        Dim proc As New Process
                        proc.StartInfo.FileName = "REG"
                        proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                        proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                        proc.Start()
                        proc.WaitForExit()
                        If Not proc.ExitCode = 0 Then
                            MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                        End If
                        proc.Close()
                    End If
                    Exit Sub
                End If
            End If
        End If

        '''' Jmicron Treiber installation
        If Hauptform.load_jraid Then
            ' Same pattern for jraid.sys. Its CriticalDeviceDatabase entries come from
            ' Hauptform.JRAID_PCI_list.
            If My.Computer.FileSystem.FileExists(treiber_copy_quelle + "jraid.sys") Then
                If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\jraid.sys") Or Hauptform.hauptfenster_standard = False Then
                    Try
                        My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "jraid.sys", Hauptform.copyquelletextbox_str & "system32\drivers\jraid.sys", True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                        Panel1.Enabled = True
                        Panel2.Enabled = True
                        copyquelle_txtbox.Enabled = True
                        drsquelle_btn.Enabled = True
                        start_btn.Enabled = True
                        GoTo copy_error
                    End Try
                End If
            Else
                MsgBox("Missing file jraid.sys!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration missing file!")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                If Hauptform.hauptfenster_extern = True Then
                    Dim proc As New Process
                    proc.StartInfo.FileName = "REG"
                    proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                    proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    proc.Start()
                    proc.WaitForExit()
                    If Not proc.ExitCode = 0 Then
                        MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                    End If
                    proc.Close()
                End If
                Exit Sub
            End If
        End If


        '''' AMD_AHCIX Treiber installation
        If (Not is64bit And os = "XP" And Hauptform.load_amd_sata) Or (Not is64bit And os = "XP" And Hauptform.load_ahcix) Or (Not os = "XP" And Hauptform.load_ahcix) Then
            ' The condition above selects ahcix86.sys for 32-bit XP with load_amd_sata or
            ' load_ahcix, and for any non-XP system with load_ahcix. For example, 32-bit XP with
            ' only load_amd_sata copies ahcix86.sys, while the amd_sata block below is skipped
            ' because it needs 64-bit XP or a non-XP system.
            If My.Computer.FileSystem.FileExists(treiber_copy_quelle + "ahcix86.sys") Then
                If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\ahcix86.sys") Or Hauptform.hauptfenster_standard = False Then
                    Try
                        My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "ahcix86.sys", Hauptform.copyquelletextbox_str & "system32\drivers\ahcix86.sys", True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                        Panel1.Enabled = True
                        Panel2.Enabled = True
                        copyquelle_txtbox.Enabled = True
                        drsquelle_btn.Enabled = True
                        start_btn.Enabled = True
                        GoTo copy_error
                    End Try
                End If
            Else
                MsgBox("Missing file ahcix86.sys!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration missing file!")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                If Hauptform.hauptfenster_extern = True Then
                    Dim proc As New Process
                    proc.StartInfo.FileName = "REG"
                    proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                    proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    proc.Start()
                    proc.WaitForExit()
                    If Not proc.ExitCode = 0 Then
                        MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                    End If
                    proc.Close()
                End If
                Exit Sub
            End If
        End If
        ' Reached for 64-bit XP or any non-XP system when load_amd_sata is set. The guard passes
        ' if either amd_sata.sys or amd_xata.sys exists in the source folder. Each of the two
        ' files then gets its own standard-mode skip and copy.
        If (is64bit And os = "XP" And Hauptform.load_amd_sata) Or (Not os = "XP" And Hauptform.load_amd_sata) Then
            If My.Computer.FileSystem.FileExists(treiber_copy_quelle + "amd_sata.sys") Or My.Computer.FileSystem.FileExists(treiber_copy_quelle + "amd_xata.sys") Then
                If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\amd_sata.sys") Or Hauptform.hauptfenster_standard = False Then
                    Try
                        My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "amd_sata.sys", Hauptform.copyquelletextbox_str & "system32\drivers\amd_sata.sys", True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                        Panel1.Enabled = True
                        Panel2.Enabled = True
                        copyquelle_txtbox.Enabled = True
                        drsquelle_btn.Enabled = True
                        start_btn.Enabled = True
                        GoTo copy_error
                    End Try
                End If
                If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\amd_xata.sys") Or Hauptform.hauptfenster_standard = False Then
                    Try
                        My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "amd_xata.sys", Hauptform.copyquelletextbox_str & "system32\drivers\amd_xata.sys", True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                        Panel1.Enabled = True
                        Panel2.Enabled = True
                        copyquelle_txtbox.Enabled = True
                        drsquelle_btn.Enabled = True
                        start_btn.Enabled = True
                        GoTo copy_error
                    End Try
                End If
            Else
                MsgBox("Missing file amd_sata.sys or amd_xata.sys!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration missing file!")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                If Hauptform.hauptfenster_extern = True Then
                    Dim proc As New Process
                    proc.StartInfo.FileName = "REG"
                    proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                    proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    proc.Start()
                    proc.WaitForExit()
                    If Not proc.ExitCode = 0 Then
                        MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                    End If
                    proc.Close()
                End If
                Exit Sub
            End If
        End If
        ' ahcix64.sys is copied whenever load_ahcix is set on a 64-bit system, XP or not.
        If (is64bit And os = "XP" And Hauptform.load_ahcix) Or (Not os = "XP" And Hauptform.load_ahcix And is64bit) Then
            If My.Computer.FileSystem.FileExists(treiber_copy_quelle + "ahcix64.sys") Then
                If Not My.Computer.FileSystem.FileExists(Hauptform.copyquelletextbox_str & "system32\drivers\ahcix64.sys") Or Hauptform.hauptfenster_standard = False Then
                    Try
                        My.Computer.FileSystem.CopyFile(treiber_copy_quelle + "ahcix64.sys", Hauptform.copyquelletextbox_str & "system32\drivers\ahcix64.sys", True)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration")
                        Panel1.Enabled = True
                        Panel2.Enabled = True
                        copyquelle_txtbox.Enabled = True
                        drsquelle_btn.Enabled = True
                        start_btn.Enabled = True
                        GoTo copy_error
                    End Try
                End If
            Else
                MsgBox("Missing file ahcix64.sys!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration missing file!")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                If Hauptform.hauptfenster_extern = True Then
                    Dim proc As New Process
                    proc.StartInfo.FileName = "REG"
                    proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
                    proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    proc.Start()
                    proc.WaitForExit()
                    If Not proc.ExitCode = 0 Then
                        MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
                    End If
                    proc.Close()
                End If
                Exit Sub
            End If
        End If
        ' Reopens the hive root with write access, because service and CriticalDeviceDatabase keys
        ' are created below each control set. All paths from here are relative to the control-set
        ' names enumerated next.
        system_reg_key = My.Computer.Registry.LocalMachine.OpenSubKey(reg_root_key, True)
        Dim regkey_write As Microsoft.Win32.RegistryKey = Nothing
        Dim enum_ControlSet As String
        Dim pciidedriver_valuename As String
        Dim intelidedriver_valuename As String
        Dim iastordriver_valuename As String
        Dim viamraid_valuename As String
        Dim mvs91xx_valuename As String
        Dim ahcix_valuename As String
        Dim jraid_valuename As String
        Dim amd_sata_valuename As String
        For Each enum_ControlSet In system_reg_key.GetSubKeyNames

            ' ControlSets Prüfen

            If (Not enum_ControlSet.Contains("ControlSet") Or Not enum_ControlSet.EndsWith(CStr(standard_boot))) AndAlso (extern_system_rb.Checked And Not enum_ControlSet.Contains("Current")) Then
                Continue For
            End If


            ' Only subkeys that contain a Services key are processed. The probe handle is closed
            ' at once; each step below opens its own keys.
            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet & "\Services")
            If Not regkey_write Is Nothing Then
                regkey_write.Close()
                ' Service key rule: a missing key is created, closed and reopened writable, then
                ' gets the full set of values. In overwrite mode an existing key is rewritten
                ' completely. In standard mode an existing key only gets Start set to 0, the
                ' boot-start value. The ImagePath string holds no %-variables, so
                ' ExpandEnvironmentVariables returns it unchanged and a relative path is stored.
                If Hauptform.load_iastor Then
                    ' überschreiben oder neu schreiben oder nicht anfassen. bereits jetzt Standart prüfen!
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\iastor", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\iastor")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\iastor", True)
                        End If
                        regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Group", "SCSI miniport", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Tag", 19, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("DisplayName", "Intel AHCI Controller", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\iastor.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    Else
                        regkey_write.Close()
                    End If


                    ' iastorv is never created. In standard mode an existing key only gets Start
                    ' set to 0; in overwrite mode it is opened and closed untouched.
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\iastorv", True)
                    If Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing Then
                        regkey_write.Close()
                    End If
                End If
                ' Writes the PCIIde service key by the same rule. In standard mode, existing
                ' viaide and aliide keys also get Start set to 0; those two are never created.
                If Hauptform.load_pciide Then
                    ' pciide service prüfen

                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\PCIIde", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\PCIIde")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\PCIIde", True)
                        End If
                        regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Group", "System Bus Extender", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Tag", 3, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("DisplayName", "Intel AHCI Controller", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\pciide.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    Else
                        regkey_write.Close()
                    End If
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\PCIIde", True)
                    If Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing Then
                        regkey_write.Close()
                    End If
                    ' viaide and aliide are only opened if present. In overwrite mode they are
                    ' closed without changes.
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\viaide", True)
                    If Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing Then
                        regkey_write.Close()
                    End If
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\aliide", True)
                    If Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing Then
                        regkey_write.Close()
                    End If
                End If
                ' intelide service key by the same create-or-overwrite rule, with ImagePath
                ' pointing at intelide.sys.
                If Hauptform.load_intelide Then
                    ' intelide service prüfen

                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\IntelIde", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\IntelIde")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\IntelIde", True)
                        End If
                        regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Group", "System Bus Extender", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Tag", 4, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("DisplayName", "Intel AHCI Controller", Microsoft.Win32.RegistryValueKind.String)
                        'intelide.sys
                        regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\intelide.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    Else
                        regkey_write.Close()
                    End If
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\IntelIde", True)
                    If Not regkey_write Is Nothing Or Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing Then
                        regkey_write.Close()
                    End If
                End If
                ' Service name follows bitness, as in the file copy: viamraid for 32-bit, viamrx64
                ' for 64-bit. In standard mode an existing vsmraid key also gets Start set to 0 in
                ' both branches.
                If Hauptform.load_viamraid Then
                    If Not is64bit Then
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\viamraid", True)
                        If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                            If regkey_write Is Nothing Then
                                regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\viamraid")
                                regkey_write.Close()
                                regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\viamraid", True)
                            End If
                            regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Group", "SCSI miniport", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Tag", 3, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("DisplayName", "VIA RAID Controller", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\viamraid.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                            regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.Close()
                        Else
                            regkey_write.Close()
                        End If
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\vsmraid", True)
                        If Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                            regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing Then
                            regkey_write.Close()
                        End If
                    Else
                        ' In the 64-bit branch, standard mode only closes an existing viamrx64 key
                        ' and leaves its Start value as it is, unlike the 32-bit branch above.
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\viamrx64", True)
                        If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                            If regkey_write Is Nothing Then
                                regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\viamrx64")
                                regkey_write.Close()
                                regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\viamrx64", True)
                            End If
                            regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Group", "SCSI miniport", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Tag", 3, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("DisplayName", "VIA RAID Controller", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\viamrx64.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing Then
                            regkey_write.Close()
                        End If


                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\vsmraid", True)
                        If Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                            regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing Then
                            regkey_write.Close()
                        End If
                    End If
                End If
                ' Non-server systems get the mvs91xx service and server systems the mv91xx
                ' service, matching the files copied earlier. Both use the same values apart from
                ' the name and ImagePath.
                If Hauptform.load_marvell Then
                    If Not Hauptform.is_server Then
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\mvs91xx", True)
                        If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                            If regkey_write Is Nothing Then
                                regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\mvs91xx")
                                regkey_write.Close()
                                regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\mvs91xx", True)
                            End If
                            regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Group", "SCSI Miniport", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Tag", 3, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("DisplayName", "Marvell 91xx SATA 6G Controller", Microsoft.Win32.RegistryValueKind.String)
                            'mvs91xx.sys
                            regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\mvs91xx.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                            regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.Close()
                        Else
                            regkey_write.Close()
                        End If
                    Else
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\mv91xx", True)
                        If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                            If regkey_write Is Nothing Then
                                regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\mv91xx")
                                regkey_write.Close()
                                regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\mv91xx", True)
                            End If
                            regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Group", "SCSI Miniport", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Tag", 3, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.SetValue("DisplayName", "Marvell 91xx SATA 6G Controller", Microsoft.Win32.RegistryValueKind.String)
                            'mv91xx.sys
                            regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\mv91xx.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                            regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                            regkey_write.Close()
                        Else
                            regkey_write.Close()
                        End If
                    End If
                End If
                ' jraid service key by the same create-or-overwrite rule.
                If Hauptform.load_jraid Then
                    ' überschreiben oder neu schreiben oder nicht anfassen. bereits jetzt Standart prüfen!
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\jraid", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\jraid")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\jraid", True)
                        End If
                        regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Group", "SCSI Miniport", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Tag", 3, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("DisplayName", "JMicron JMB36X Controller", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\jraid.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    Else
                        regkey_write.Close()
                    End If

                End If
                ' And binds tighter than Or in VB, so this reads (load_ahcix And Not is64bit) Or
                ' (os = "XP" And Not is64bit And load_amd_sata). For example, 32-bit XP with only
                ' load_amd_sata writes the ahcix86 service, matching the ahcix86.sys copy made for
                ' that case.
                If Hauptform.load_ahcix And Not is64bit Or os = "XP" And Not is64bit And Hauptform.load_amd_sata Then
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\ahcix86", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\ahcix86")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\ahcix86", True)
                        End If
                        regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Group", "SCSI Miniport", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Tag", 3, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("DisplayName", "AMD AHCI RAID", Microsoft.Win32.RegistryValueKind.String)
                        'ahcix86.sys
                        regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\ahcix86.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    Else
                        regkey_write.Close()
                    End If
                End If

                ' ahcix64 service for any 64-bit system with load_ahcix, matching the ahcix64.sys
                ' copy condition.
                If Hauptform.load_ahcix And is64bit Then
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\ahcix64", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\ahcix64")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\ahcix64", True)
                        End If
                        regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Group", "SCSI Miniport", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Tag", 3, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("DisplayName", "AMD AHCI RAID", Microsoft.Win32.RegistryValueKind.String)
                        'ahcix64.sys
                        regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\ahcix64.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    Else
                        regkey_write.Close()
                    End If

                End If

                ' Reads as (load_amd_sata And XP And 64-bit) Or (load_amd_sata And not XP), the
                ' same cases in which amd_sata.sys was copied.
                If Hauptform.load_amd_sata And os = "XP" And is64bit Or Hauptform.load_amd_sata And Not os = "XP" Then
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\amd_sata", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\amd_sata")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\amd_sata", True)
                        End If
                        regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Group", "SCSI Miniport", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Tag", 3, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("DisplayName", "AMD AHCI RAID", Microsoft.Win32.RegistryValueKind.String)
                        'amd_sata.sys
                        regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\amd_sata.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    Else
                        regkey_write.Close()
                    End If

                End If

                ''''''''''''''''''''' CriticalDeviceDatenbanken schreiben
                If Hauptform.load_iastor Then
                    ' Adds one CriticalDeviceDatabase key per hardware id in
                    ' Hauptform.AHCI_PCI_list, naming the iastor service and a fixed ClassGUID.
                    ' Standard mode only adds missing ids and leaves existing ones as they are.
                    ' Overwrite mode replaces Service, so an id already bound to another driver is
                    ' rebound to iastor.
                    For Each iastordriver_valuename In Hauptform.AHCI_PCI_list
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + iastordriver_valuename, True)
                        If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                            If regkey_write Is Nothing Then
                                regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + iastordriver_valuename)
                                regkey_write.Close()
                                regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + iastordriver_valuename, True)
                            End If
                            ' The Service value must equal the service key name written above,
                            ' otherwise the entry points at a service that was never created.
                            regkey_write.SetValue("Service", "iastor", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("ClassGUID", "{4D36E96A-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing Then 'Standart=True
                            regkey_write.Close()
                        End If
                    Next
                End If
                If Hauptform.load_pciide Then
                    ' pciide entries come from Hauptform.PCIIDE_PCI_list, using the same ClassGUID
                    ' as the iastor entries.
                    For Each pciidedriver_valuename In Hauptform.PCIIDE_PCI_list
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + pciidedriver_valuename, True)
                        If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                            If regkey_write Is Nothing Then
                                regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + pciidedriver_valuename)
                                regkey_write.Close()
                                regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + pciidedriver_valuename, True)
                            End If
                            regkey_write.SetValue("Service", "pciide", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("ClassGUID", "{4D36E96A-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing Then 'Standart=True
                            regkey_write.Close()
                        End If
                    Next
                    ' Besides the listed ids, the fixed pci#cc_0101 entry is also bound to pciide,
                    ' by the same standard/overwrite rule.
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\pci#cc_0101", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\pci#cc_0101")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\pci#cc_0101", True)
                        End If
                        regkey_write.SetValue("Service", "pciide", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("ClassGUID", "{4D36E96A-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing Then 'Standart=True
                        regkey_write.Close()
                    End If
                End If
                If Hauptform.load_intelide Then
                    ' intelide entries come from Hauptform.INTELIDE_PCI_list.
                    For Each intelidedriver_valuename In Hauptform.INTELIDE_PCI_list
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + intelidedriver_valuename, True)
                        If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                            If regkey_write Is Nothing Then
                                regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + intelidedriver_valuename)
                                regkey_write.Close()
                                regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + intelidedriver_valuename, True)
                            End If
                            regkey_write.SetValue("Service", "intelide", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("ClassGUID", "{4D36E96A-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing Then 'Standart=True
                            regkey_write.Close()
                        End If
                    Next
                End If
                ' Both bitness branches iterate Hauptform.VIAMRAID_PCI_list and differ only in the
                ' Service name, viamraid or viamrx64, and they use a different ClassGUID than the
                ' IDE-type entries above.
                If Hauptform.load_viamraid Then
                    If Not is64bit Then
                        For Each viamraid_valuename In Hauptform.VIAMRAID_PCI_list
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + viamraid_valuename, True)
                            If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                                If regkey_write Is Nothing Then
                                    regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + viamraid_valuename)
                                    regkey_write.Close()
                                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + viamraid_valuename, True)
                                End If
                                regkey_write.SetValue("Service", "viamraid", Microsoft.Win32.RegistryValueKind.String)
                                regkey_write.SetValue("ClassGUID", "{4D36E97B-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                                regkey_write.Close()
                            ElseIf Not regkey_write Is Nothing Then 'Standart=True
                                regkey_write.Close()
                            End If
                        Next
                    Else
                        For Each viamraid_valuename In Hauptform.VIAMRAID_PCI_list
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + viamraid_valuename, True)
                            If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                                If regkey_write Is Nothing Then
                                    regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + viamraid_valuename)
                                    regkey_write.Close()
                                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + viamraid_valuename, True)
                                End If
                                regkey_write.SetValue("Service", "viamrx64", Microsoft.Win32.RegistryValueKind.String)
                                regkey_write.SetValue("ClassGUID", "{4D36E97B-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                                regkey_write.Close()
                            ElseIf Not regkey_write Is Nothing Then 'Standart=True
                                regkey_write.Close()
                            End If
                        Next
                    End If
                End If
                If Hauptform.load_marvell Then
                    If Not Hauptform.is_server Then
                        ' Non-server systems bind Hauptform.MARVELL_PCI_list ids to mvs91xx,
                        ' server systems to mv91xx, so the entries match the service key created
                        ' for the same system.
                        For Each mvs91xx_valuename In Hauptform.MARVELL_PCI_list
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + mvs91xx_valuename, True)
                            If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                                If regkey_write Is Nothing Then
                                    regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + mvs91xx_valuename)
                                    regkey_write.Close()
                                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + mvs91xx_valuename, True)
                                End If
                                regkey_write.SetValue("Service", "mvs91xx", Microsoft.Win32.RegistryValueKind.String)
                                regkey_write.SetValue("ClassGUID", "{4D36E97B-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                                regkey_write.Close()
                            ElseIf Not regkey_write Is Nothing Then 'Standart=True
                                regkey_write.Close()
                            End If
                        Next
                    Else
                        For Each mvs91xx_valuename In Hauptform.MARVELL_PCI_list
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + mvs91xx_valuename, True)
                            If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                                If regkey_write Is Nothing Then
                                    regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + mvs91xx_valuename)
                                    regkey_write.Close()
                                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + mvs91xx_valuename, True)
                                End If
                                regkey_write.SetValue("Service", "mv91xx", Microsoft.Win32.RegistryValueKind.String)
                                regkey_write.SetValue("ClassGUID", "{4D36E97B-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                                regkey_write.Close()
                            ElseIf Not regkey_write Is Nothing Then 'Standart=True
                                regkey_write.Close()
                            End If
                        Next
                    End If
                End If
                If Hauptform.load_jraid Then
                    ' jraid entries come from Hauptform.JRAID_PCI_list, which check_Click does not
                    ' search.
                    For Each jraid_valuename In Hauptform.JRAID_PCI_list
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + jraid_valuename, True)
                        If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                            If regkey_write Is Nothing Then
                                regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + jraid_valuename)
                                regkey_write.Close()
                                regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + jraid_valuename, True)
                            End If
                            regkey_write.SetValue("Service", "jraid", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("ClassGUID", "{4D36E97B-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing Then 'Standart=True
                            regkey_write.Close()
                        End If
                    Next
                End If

                ' Same condition as the ahcix86 service key above, so Hauptform.AHCIX_PCI_list ids
                ' are bound to ahcix86 exactly when that service was written.
                If Hauptform.load_ahcix And Not is64bit Or os = "XP" And Not is64bit And Hauptform.load_amd_sata Then
                    For Each ahcix_valuename In Hauptform.AHCIX_PCI_list
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + ahcix_valuename, True)
                        If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                            If regkey_write Is Nothing Then
                                regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + ahcix_valuename)
                                regkey_write.Close()
                                regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + ahcix_valuename, True)
                            End If
                            regkey_write.SetValue("Service", "ahcix86", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("ClassGUID", "{4D36E97B-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing Then 'Standart=True
                            regkey_write.Close()
                        End If
                    Next

                End If
                ' The same Hauptform.AHCIX_PCI_list ids, bound to ahcix64 on 64-bit systems with
                ' load_ahcix. When both conditions hold, the ahcix64 pass runs second; in
                ' overwrite mode that leaves the ids pointing at ahcix64.
                If Hauptform.load_ahcix And is64bit Then
                    For Each ahcix_valuename In Hauptform.AHCIX_PCI_list
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + ahcix_valuename, True)
                        If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                            If regkey_write Is Nothing Then
                                regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + ahcix_valuename)
                                regkey_write.Close()
                                regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + ahcix_valuename, True)
                            End If
                            regkey_write.SetValue("Service", "ahcix64", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("ClassGUID", "{4D36E97B-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing Then 'Standart=True
                            regkey_write.Close()
                        End If
                    Next
                End If
                If Hauptform.load_amd_sata And os = "XP" And is64bit Or Hauptform.load_amd_sata And Not os = "XP" Then
                    ' Hauptform.AMD_SATA_PCI_list ids are bound to amd_sata under the same
                    ' condition as the amd_sata service key.
                    For Each amd_sata_valuename In Hauptform.AMD_SATA_PCI_list
                        regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + amd_sata_valuename, True)
                        If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                            If regkey_write Is Nothing Then
                                regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + amd_sata_valuename)
                                regkey_write.Close()
                                regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + amd_sata_valuename, True)
                            End If
                            regkey_write.SetValue("Service", "amd_sata", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.SetValue("ClassGUID", "{4D36E97B-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                            regkey_write.Close()
                        ElseIf Not regkey_write Is Nothing Then 'Standart=True
                            regkey_write.Close()
                        End If
                    Next
                End If
                '''''''' PCI bus

                If Hauptform.load_intelide Or Hauptform.load_pciide Or Hauptform.load_viamraid Or Hauptform.load_marvell Then
                    ' When any of the intelide, pciide, viamraid or marvell flags is set, five
                    ' fixed CriticalDeviceDatabase keys are bound to the atapi service:
                    ' primary_ide_channel, secondary_ide_channel, *pnp0600, *azt0502 and gendisk.
                    ' The same standard/overwrite rule applies.
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\primary_ide_channel", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\primary_ide_channel")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\primary_ide_channel", True)
                        End If
                        regkey_write.SetValue("Service", "atapi", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("ClassGUID", "{4D36E96A-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing Then 'Standart=True
                        regkey_write.Close()
                    End If
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\secondary_ide_channel", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\secondary_ide_channel")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\secondary_ide_channel", True)
                        End If
                        regkey_write.SetValue("Service", "atapi", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("ClassGUID", "{4D36E96A-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing Then 'Standart=True
                        regkey_write.Close()
                    End If
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\*pnp0600", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\*pnp0600")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\*pnp0600", True)
                        End If
                        regkey_write.SetValue("Service", "atapi", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("ClassGUID", "{4D36E96A-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing Then 'Standart=True
                        regkey_write.Close()
                    End If
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\*azt0502", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\*azt0502")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\*azt0502", True)
                        End If
                        regkey_write.SetValue("Service", "atapi", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("ClassGUID", "{4D36E96A-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing Then 'Standart=True
                        regkey_write.Close()
                    End If
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\gendisk", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\gendisk")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\gendisk", True)
                        End If
                        regkey_write.SetValue("Service", "atapi", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("ClassGUID", "{4D36E96A-E325-11CE-BFC1-08002BE10318}", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing Then 'Standart=True
                        regkey_write.Close()
                    End If


                    ' Writes the atapi service key that those five entries point to, using the
                    ' same create-or-overwrite rule and ImagePath atapi.sys.
                    regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\atapi", True)
                    If regkey_write Is Nothing Or Hauptform.hauptfenster_standard = False Then
                        If regkey_write Is Nothing Then
                            regkey_write = system_reg_key.CreateSubKey(enum_ControlSet + "\Services\atapi")
                            regkey_write.Close()
                            regkey_write = system_reg_key.OpenSubKey(enum_ControlSet + "\Services\atapi", True)
                        End If
                        regkey_write.SetValue("ErrorControl", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Group", "SCSI Miniport", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Tag", 19, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("Type", 1, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.SetValue("DisplayName", "Standard IDE/ESDI Hard Disk Controller", Microsoft.Win32.RegistryValueKind.String)
                        regkey_write.SetValue("ImagePath", Environment.ExpandEnvironmentVariables("System32\DRIVERS\atapi.sys"), Microsoft.Win32.RegistryValueKind.ExpandString)
                        regkey_write.Close()
                    ElseIf Not regkey_write Is Nothing And Hauptform.hauptfenster_standard = True Then
                        regkey_write.SetValue("Start", 0, Microsoft.Win32.RegistryValueKind.DWord)
                        regkey_write.Close()
                    Else
                        regkey_write.Close()
                    End If
                End If
            End If

        Next
        ' Flush commits the writes before the handle is closed. Every handle into DP_SYSTEM_TEMP
        ' must be closed before REG UNLOAD, or the unload fails.
        system_reg_key.Flush()
        system_reg_key.Close()
        ' Unmounts the external SYSTEM hive. A non-zero exit code is reported, but the success
        ' message still follows.
        If Hauptform.hauptfenster_extern Then
            Dim proc As New Process
            proc.StartInfo.FileName = "REG"
            proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc.Start()
            proc.WaitForExit()
            If Not proc.ExitCode = 0 Then
                MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
            End If
            proc.Close()
        End If

        ' After a successful run the controls are re-enabled, the success message is shown and the
        ' application exits, so each start performs at most one migration.
        Panel1.Enabled = True
        Panel2.Enabled = True
        copyquelle_txtbox.Enabled = True
        drsquelle_btn.Enabled = True
        start_btn.Enabled = True
        MsgBox("Migration of drivers finished with success! " + vbCrLf + "The tool will exit now!", MsgBoxStyle.Information, "DRATEREX Hardware Migration - Finished with success")
        Application.Exit()
        Exit Sub
' Reached only by GoTo from a failed copy. Every such branch has already re-enabled the controls,
' so only the external hive still needs unmounting here.
copy_error:
        If Hauptform.hauptfenster_extern Then
            Dim proc As New Process
            proc.StartInfo.FileName = "REG"
            proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc.Start()
            proc.WaitForExit()
            If Not proc.ExitCode = 0 Then
                MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
            End If
            proc.Close()
        End If
    End Sub

    ''' <summary>
    ''' Read-only report. It mounts the SYSTEM hive directly for external folders and visits control
    ''' sets with the same filter as select_os_ok. For each known hardware id found in
    ''' CriticalDeviceDatabase, it writes one line to InListOutput, and names the actual service
    ''' when it differs from the expected one.
    ''' </summary>
    Private Sub analyse_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles analyse_btn.Click
        InListOutput.Close()

        If extern_system_rb.Checked Then
            If copyquelle_txtbox.Text.Length = 0 Then
                MsgBox("Extern path is not specified!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration Start Error")
                Exit Sub
            End If

            ' The textbox is checked and normalised as in start_Click. Unlike start_Click, this
            ' handler doesn't copy the radio states into Hauptform; it reads extern_system_rb
            ' directly.
            If Not copyquelle_txtbox.Text.EndsWith("\") And Not copyquelle_txtbox.Text.Length = 0 Then
                copyquelle_txtbox.Text = copyquelle_txtbox.Text & "\"
            End If
            If Not My.Computer.FileSystem.DirectoryExists(copyquelle_txtbox.Text & "system32\config") Then
                MsgBox("Couldn't find the folder "".\system32\config\"" in your selected path!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Incorrect folder")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                Exit Sub
            End If
            If Not My.Computer.FileSystem.DirectoryExists(copyquelle_txtbox.Text & "system32\drivers") Then
                MsgBox("Couldn't find the folder "".\system32\drivers\"" in your selected path!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Incorrect folder")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                Exit Sub
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\system") Then
                MsgBox("Couldn't find the file "".\system32\config\system"" in your selected path!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Incorrect folder")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                Exit Sub
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\software") Then
                MsgBox("Couldn't find the file "".\system32\config\software"" in your selected path!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Incorrect folder")
                Panel1.Enabled = True
                Panel2.Enabled = True
                copyquelle_txtbox.Enabled = True
                drsquelle_btn.Enabled = True
                start_btn.Enabled = True
                Exit Sub
            End If
            ' The normalised path is stored here too, because the REG LOAD below builds its
            ' argument from Hauptform.copyquelletextbox_str.
            Hauptform.copyquelletextbox_str = copyquelle_txtbox.Text
        End If


        ' This report mounts SYSTEM, not SOFTWARE, and uses the same mount name as select_os_ok. A
        ' non-zero exit code stops the handler with nothing mounted.
        If extern_system_rb.Checked = True Then
            Dim proc As New Process
            proc.StartInfo.FileName = "REG"
            proc.StartInfo.Arguments = "LOAD HKLM\DP_SYSTEM_TEMP """ + Hauptform.copyquelletextbox_str + "system32\config\system"""
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc.Start()
            proc.WaitForExit()
            If Not proc.ExitCode = 0 Then
                MsgBox("Access to external registry failed!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Registry access error")
                Exit Sub
            Else
                proc.Close()
            End If
            reg_root_key = "DP_SYSTEM_TEMP"
        Else
            reg_root_key = "SYSTEM"
        End If
        Dim system_reg_key As Microsoft.Win32.RegistryKey
        ' Only the Default control-set number is needed here, for the filter in the loop below.
        system_reg_key = My.Computer.Registry.LocalMachine.OpenSubKey(reg_root_key & "\Select")
        Dim current_reg_key As Microsoft.Win32.RegistryKey = Nothing

        Dim standard_boot As Integer = Nothing

        If Not system_reg_key Is Nothing Then
            standard_boot = system_reg_key.GetValue("Default")
        Else
            MsgBox("Couldn't detect an required value (RS)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - RS missing")
            Panel1.Enabled = True
            Panel2.Enabled = True
            copyquelle_txtbox.Enabled = True
            drsquelle_btn.Enabled = True
            start_btn.Enabled = True
            ' Jumps to the unload step so a mounted external hive is not left behind.
            GoTo unload_system_temp
        End If
        system_reg_key.Close()
        Dim enum_ControlSet As String
        Dim pciidedriver_valuename As String
        Dim intelidedriver_valuename As String
        Dim iastordriver_valuename As String
        Dim viamraid_valuename As String
        Dim mvs91xx_valuename As String
        Dim ahcix_valuename As String
        Dim jraid_valuename As String
        Dim amd_sata_valuename As String
        ' The root is opened writable, although this handler only reads.
        system_reg_key = My.Computer.Registry.LocalMachine.OpenSubKey(reg_root_key, True)
        ' Same filter as in select_os_ok. For the local system every subkey is visited, and names
        ' without matching CriticalDeviceDatabase keys add nothing to the report.
        For Each enum_ControlSet In system_reg_key.GetSubKeyNames
            ' ControlSets
            If (Not enum_ControlSet.Contains("ControlSet") Or Not enum_ControlSet.EndsWith(CStr(standard_boot))) AndAlso (extern_system_rb.Checked And Not enum_ControlSet.Contains("Current")) Then
                Continue For
            End If

            ' For each id found, the line is "iastor = id" when Service is iastor, otherwise the
            ' actual service appears in brackets: an id bound to pciide gives "iastor (pciide) =
            ' pci#ven_...". The comparison uses the lowercased value, while the output shows the
            ' stored spelling. Ids without a key are not listed.
            For Each iastordriver_valuename In Hauptform.AHCI_PCI_list
                current_reg_key = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + iastordriver_valuename, True)
                If Not current_reg_key Is Nothing Then
                    If Not current_reg_key.GetValue("Service").ToString.ToLower = "iastor" Then
                        InListOutput.add_to_box("iastor (" + current_reg_key.GetValue("Service").ToString + ") = " + iastordriver_valuename)
                    Else
                        InListOutput.add_to_box("iastor = " + iastordriver_valuename)
                    End If
                    current_reg_key.Close()
                End If
            Next
            For Each pciidedriver_valuename In Hauptform.PCIIDE_PCI_list
                current_reg_key = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + pciidedriver_valuename, True)
                If Not current_reg_key Is Nothing Then
                    If Not current_reg_key.GetValue("Service").ToString.ToLower = "pciide" Then
                        InListOutput.add_to_box("pciide (" + current_reg_key.GetValue("Service").ToString + ") = " + pciidedriver_valuename)
                    Else
                        InListOutput.add_to_box("pciide = " + pciidedriver_valuename)
                    End If
                    current_reg_key.Close()
                End If
            Next
            For Each intelidedriver_valuename In Hauptform.INTELIDE_PCI_list
                current_reg_key = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + intelidedriver_valuename, True)
                If Not current_reg_key Is Nothing Then
                    If Not current_reg_key.GetValue("Service").ToString.ToLower = "intelide" Then
                        InListOutput.add_to_box("intelide (" + current_reg_key.GetValue("Service").ToString + ") = " + intelidedriver_valuename)
                    Else
                        InListOutput.add_to_box("intelide = " + intelidedriver_valuename)
                    End If
                    current_reg_key.Close()
                End If
            Next
            For Each viamraid_valuename In Hauptform.VIAMRAID_PCI_list
                current_reg_key = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + viamraid_valuename, True)
                If Not current_reg_key Is Nothing Then
                    If Not current_reg_key.GetValue("Service").ToString.ToLower = "viamraid" Then
                        InListOutput.add_to_box("viamraid (" + current_reg_key.GetValue("Service").ToString + ") = " + viamraid_valuename)
                    Else
                        InListOutput.add_to_box("viamraid = " + viamraid_valuename)
                    End If
                    current_reg_key.Close()
                End If
            Next
            For Each mvs91xx_valuename In Hauptform.MARVELL_PCI_list
                current_reg_key = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + mvs91xx_valuename, True)
                If Not current_reg_key Is Nothing Then
                    If Not current_reg_key.GetValue("Service").ToString.ToLower = "mvs91xx" Then
                        InListOutput.add_to_box("mvs91xx (" + current_reg_key.GetValue("Service").ToString + ") = " + mvs91xx_valuename)
                    Else
                        InListOutput.add_to_box("mvs91xx = " + mvs91xx_valuename)
                    End If
                    current_reg_key.Close()
                End If
            Next
            For Each jraid_valuename In Hauptform.JRAID_PCI_list
                current_reg_key = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + jraid_valuename, True)
                If Not current_reg_key Is Nothing Then
                    If Not current_reg_key.GetValue("Service").ToString.ToLower = "jraid" Then
                        InListOutput.add_to_box("jraid (" + current_reg_key.GetValue("Service").ToString + ") = " + jraid_valuename)
                    Else
                        InListOutput.add_to_box("jraid = " + jraid_valuename)
                    End If
                    current_reg_key.Close()
                End If
            Next
            For Each ahcix_valuename In Hauptform.AHCIX_PCI_list
                current_reg_key = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + ahcix_valuename, True)
                If Not current_reg_key Is Nothing Then
                    ' Both ahcix64 and ahcix86 count as expected for AHCIX ids, because
                    ' select_os_ok binds this list to either one depending on bitness.
                    If Not current_reg_key.GetValue("Service").ToString.ToLower = "ahcix64" And Not current_reg_key.GetValue("Service").ToString.ToLower = "ahcix86" Then
                        InListOutput.add_to_box("ahcix (" + current_reg_key.GetValue("Service").ToString + ") = " + ahcix_valuename)
                    Else
                        InListOutput.add_to_box("ahcix = " + ahcix_valuename)
                    End If
                    current_reg_key.Close()

                End If
            Next
            For Each amd_sata_valuename In Hauptform.AMD_SATA_PCI_list
                current_reg_key = system_reg_key.OpenSubKey(enum_ControlSet + "\Control\CriticalDeviceDatabase\" + amd_sata_valuename, True)
                If Not current_reg_key Is Nothing Then
                    If Not current_reg_key.GetValue("Service").ToString.ToLower = "amd_sata" Then
                        InListOutput.add_to_box("amd_sata (" + current_reg_key.GetValue("Service").ToString + ") = " + amd_sata_valuename)
                    Else
                        InListOutput.add_to_box("amd_sata = " + amd_sata_valuename)
                    End If
                    current_reg_key.Close()
                End If
            Next
        Next
        ' The report window is shown only after every visited control set has been scanned. Each
        ' control set adds its own lines, so one id can appear once per visited control set.
        InListOutput.Visible = True
        system_reg_key.Close()
' Shared exit point for the success path and the missing-Select branch, so an external mount is
' always undone. A failed unload is only reported.
unload_system_temp:
        If extern_system_rb.Checked = True Then
            Dim proc As New Process
            proc.StartInfo.FileName = "REG"
            proc.StartInfo.Arguments = "UNLOAD HKLM\DP_SYSTEM_TEMP"
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc.Start()
            proc.WaitForExit()
            If Not proc.ExitCode = 0 Then
                MsgBox("Error ULE Registry!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - ULE error")
            End If
            proc.Close()
        End If
    End Sub

    ''' <summary>
    ''' For the local system this creates a restore point. For an external folder it copies the five
    ''' hive files into system32\config\DP_REG_BACKUP, which restore_reg_btn_Click later copies
    ''' back.
    ''' </summary>
    Private Sub backup_reg_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backup_reg_btn.Click
        ' When the SystemRestore object can't be obtained, nothing happens and no message is
        ' shown.
        If local_system_rb.Checked = True Then
            Dim objService As Object = GetObject("winmgmts:\\.\root\default:Systemrestore")
            If Not objService Is Nothing Then
                If objService.CreateRestorePoint("DRATEREX Hardware Migration Backup", 0, 100) = 0 Then
                    MsgBox("Restore Point created successfully", MsgBoxStyle.Information, "DRATEREX Hardware Migration - Backup Reg successfully!")
                Else
                    MsgBox("Could not create restore point!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Backup Reg error!")
                End If
                Exit Sub
            End If
        Else
            Try

                If copyquelle_txtbox.Text.Length = 0 Then
                    MsgBox("Extern path is not specified!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration Start Error")
                    Exit Sub
                End If
                If Not copyquelle_txtbox.Text.EndsWith("\") And Not copyquelle_txtbox.Text.Length = 0 Then
                    copyquelle_txtbox.Text = copyquelle_txtbox.Text & "\"
                End If
                ' An existing DP_REG_BACKUP folder asks before overwriting. Only an explicit No
                ' cancels.
                If My.Computer.FileSystem.DirectoryExists(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\") Then
                    Dim antwort As MsgBoxResult
                    antwort = MsgBox("Do you really want to overwrite the existing backup?", 32 & 4, "DRATEREX Hardware Migration - Overwrite backup?")
                    If antwort = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
                ' All five hive files are checked before the first copy, so a missing file stops
                ' the backup before the old backup is touched.
                If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\system") Then
                    MsgBox("Could not find SYSTEM file in folder," + vbCrLf + copyquelle_txtbox.Text & "system32\config\!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                    Exit Sub
                End If
                If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\software") Then
                    MsgBox("Could not find SOFTWARE file in folder," + vbCrLf + copyquelle_txtbox.Text & "system32\config\!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                    Exit Sub
                End If
                If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\security") Then
                    MsgBox("Could not find SECURITY file in folder," + vbCrLf + copyquelle_txtbox.Text & "system32\config\!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                    Exit Sub
                End If
                If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\default") Then
                    MsgBox("Could not find DEFAULT file in folder," + vbCrLf + copyquelle_txtbox.Text & "system32\config\!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                    Exit Sub
                End If
                If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\sam") Then
                    MsgBox("Could not find SAM file in folder," + vbCrLf + copyquelle_txtbox.Text & "system32\config\!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                    Exit Sub
                End If
                ' Each copy overwrites the matching file of an earlier backup. An exception on a
                ' later file leaves the earlier ones already replaced, and the catch below reports
                ' it.
                My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\system", copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\system", True)
                My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\software", copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\software", True)
                My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\security", copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\security", True)
                My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\default", copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\default", True)
                My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\sam", copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\sam", True)

                MsgBox("Registry backup finished with success.", MsgBoxStyle.Information, "DRATEREX Hardware Migration - REG backup complete")

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration - REG backup error")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies the five files from DP_REG_BACKUP over the external folder's hive files after a
    ''' confirmation. All five backup files must exist before any is copied.
    ''' </summary>
    Private Sub restore_reg_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles restore_reg_btn.Click
        Dim antwort As MsgBoxResult
        antwort = MsgBox("Are you sure you like to restore your last registry backup?", 32 & 4, "DRATEREX Hardware Migration - Restore REG?")
        If antwort = MsgBoxResult.No Then
            Exit Sub
        End If
        Try
            If copyquelle_txtbox.Text.Length = 0 Then
                MsgBox("Extern path is not specified!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration Start Error")
                Exit Sub
            End If
            If Not copyquelle_txtbox.Text.EndsWith("\") And Not copyquelle_txtbox.Text.Length = 0 Then
                copyquelle_txtbox.Text = copyquelle_txtbox.Text & "\"
            End If
            ' The five checks run in the same order as the copies below, and a single missing file
            ' stops the restore before anything is overwritten.
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\system") Then
                MsgBox("Could not find backupfolder " + vbCrLf + "(" + copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                Exit Sub
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\software") Then
                MsgBox("Could not find backupfolder " + vbCrLf + "(" + copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                Exit Sub
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\security") Then
                MsgBox("Could not find backupfolder " + vbCrLf + "(" + copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                Exit Sub
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\default") Then
                MsgBox("Could not find backupfolder " + vbCrLf + "(" + copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                Exit Sub
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\sam") Then
                MsgBox("Could not find backupfolder " + vbCrLf + "(" + copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                Exit Sub
            End If
            ' The copies run in the order system, software, security, default, sam. An exception
            ' partway leaves the earlier hives already restored, and the catch only shows the
            ' message.
            My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\system", copyquelle_txtbox.Text & "system32\config\system", True)
            My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\software", copyquelle_txtbox.Text & "system32\config\software", True)
            My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\security", copyquelle_txtbox.Text & "system32\config\security", True)
            My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\default", copyquelle_txtbox.Text & "system32\config\default", True)
            My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP\sam", copyquelle_txtbox.Text & "system32\config\sam", True)
            MsgBox("Registry restore finished with success.", MsgBoxStyle.Information, "DRATEREX Hardware Migration - REG restore complete")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration - REG restore error")
        End Try


    End Sub

    ''' <summary>
    ''' Mirrors extern_system_rb_CheckedChanged for the restore buttons. Both restore handlers work
    ''' only on the path in copyquelle_txtbox, so they are disabled for the local system.
    ''' </summary>
    Private Sub local_system_rb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles local_system_rb.CheckedChanged
        If local_system_rb.Checked Then

            restore_reg_btn.Enabled = False
            restore2_btn.Enabled = False
        Else
            restore_reg_btn.Enabled = True
            restore2_btn.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Same procedure as restore_reg_btn_Click, but the source is DP_REG_BACKUP_ORIG. That folder
    ''' is the copy select_os_ok makes before the first external migration, and reruns never
    ''' overwrite it.
    ''' </summary>
    Private Sub restore2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles restore2_btn.Click
        Dim antwort As MsgBoxResult
        antwort = MsgBox("Are you sure you like to restore youre original reg backup?", 32 & 4, "DRATEREX Hardware Migration - Restore REG?")
        If antwort = MsgBoxResult.No Then
            Exit Sub
        End If
        Try

            If copyquelle_txtbox.Text.Length = 0 Then
                MsgBox("Extern path is not specified!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Start Error")
                Exit Sub
            End If
            If Not copyquelle_txtbox.Text.EndsWith("\") And Not copyquelle_txtbox.Text.Length = 0 Then
                copyquelle_txtbox.Text = copyquelle_txtbox.Text & "\"
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG\system") Then
                MsgBox("Could not find backupfolder " + vbCrLf + "(" + copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                Exit Sub
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG\software") Then
                MsgBox("Could not find backupfolder " + vbCrLf + "(" + copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                Exit Sub
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG\security") Then
                MsgBox("Could not find backupfolder " + vbCrLf + "(" + copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                Exit Sub
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG\default") Then
                MsgBox("Could not find backupfolder " + vbCrLf + "(" + copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                Exit Sub
            End If
            If Not My.Computer.FileSystem.FileExists(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG\sam") Then
                MsgBox("Could not find backupfolder " + vbCrLf + "(" + copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG)!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Could not find data")
                Exit Sub
            End If
            My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG\system", copyquelle_txtbox.Text & "system32\config\system", True)
            My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG\software", copyquelle_txtbox.Text & "system32\config\software", True)
            My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG\security", copyquelle_txtbox.Text & "system32\config\security", True)
            My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG\default", copyquelle_txtbox.Text & "system32\config\default", True)
            My.Computer.FileSystem.CopyFile(copyquelle_txtbox.Text & "system32\config\DP_REG_BACKUP_ORIG\sam", copyquelle_txtbox.Text & "system32\config\sam", True)
            MsgBox("Registry restore finished with success.", MsgBoxStyle.Information, "DRATEREX Hardware Migration - REG restore complete")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration - REG restore error")
        End Try
    End Sub
    ''' <summary>
    ''' Reads the OS serial number and looks it up in the licence table. Specific exception messages
    ''' from db.Query end or restart the application. A single matching row triggers a comparison of
    ''' its TIMESTAMP with the server's NOW(), which may restart the application.
    ''' </summary>
    Public Sub lizenzcheck()
        objMOS = New ManagementObjectSearcher("Select * From Win32_OperatingSystem")
        objMOC = objMOS.Get
        Dim GUI As String
        ' The loop keeps the serial of the last object enumerated, and objMO keeps that object for
        ' the Dispose call below.
        For Each objMO In objMOC
            GUI = objMO("SerialNumber")
        Next

        objMOS.Dispose()
        objMOS = Nothing
        objMO.Dispose()
        objMO = Nothing
        Dim result_collection As MySqlLib3.MySqlLib.ResultCollection
        Try
            ' The escaped serial is placed between single quotes in the WHERE clause.
            result_collection = db.Query("SELECT * FROM `EASYMIG_LIZENZIERUNG` WHERE `GUI`='" + sql_escape(GUI) + "'")
        Catch ex As Exception
            ' This exact message offers a download. The End statement then terminates the process
            ' whether the user answers Yes or No.
            If ex.Message = "Key does not match" Then

                If MsgBox("Please download the new version of DRATEREX Hardware Migration!" + vbCrLf + vbCrLf + "Download new version?", MsgBoxStyle.YesNo, "DRATEREX Hardware Migration Update available") = MsgBoxResult.Yes Then
                    Process.Start("http://www.vendor.example/download/hwmig/hardware-migration-setup.exe")
                End If
                End
            End If
            ' This message, compared in lower case, restarts the application instead of returning.
            If ex.Message.ToLower = "encoded string corrupted" Then
                Application.Restart()
                Exit Sub
            End If
            ' Any other exception is only shown. lizenzcheck then returns, and its caller carries
            ' on.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration - EX-0")
            Exit Sub
        End Try
        ' The time check runs only when exactly one row matches. Zero rows or several rows skip
        ' it, and the method returns normally.
        If result_collection.Row.Count = 1 Then
            Dim licence_time As Date
            Dim actual_time As Date
            Dim delta As TimeSpan
            licence_time = result_collection.Row(0).Column("TIMESTAMP")
            result_collection = db.Query("SELECT NOW()")
            If result_collection.Row.Count = 1 Then
                actual_time = result_collection.Row(0).Column("NOW()")
                ' delta is the licence timestamp minus the server's current time. It is negative
                ' when the timestamp lies in the past, and TimeSpan.ToString then contains "-".
                ' For example, a timestamp three days before NOW() gives "-3.00:00:00", and
                ' Application.Restart is called.
                delta = licence_time - actual_time
                If delta.ToString.Contains("-") Then
                    Application.Restart()
                End If
            End If
        End If
    End Sub

End Class
