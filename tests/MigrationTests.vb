''' <summary>
''' OS selection and migration of an external system: selectosbox as start_Click leaves it after its
''' licence re-check (which restarts an unlicensed program, so no test clicks Continue).
''' </summary>
Public Class MigrationTests

    ''' <summary>
    ''' Copied driver files are compared against this folder of the test output. The missing-file
    ''' test moves a file out of it and back again.
    ''' </summary>
    Private Shared ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "7", "x32")

    ''' <summary>Opens selectosbox for a 32-bit Windows (7 unless os says) over the main screen, as start_Click does.</summary>
    Private Shared Function SelectOs(ByVal windows As String, ByVal standard As Boolean, Optional ByVal os As String = "7") As selectosbox
        Dim screen As Hauptfenster = Ui.MainScreen()
        screen.copyquelle_txtbox.Text = windows
        If standard Then screen.Standard_rb.PerformClick() Else screen.aggressiv_rb.PerformClick()
        ' Both flags are read after the radio click, so hauptfenster_standard is False when
        ' aggressiv_rb was clicked.
        Ui.Forms.Hauptform.hauptfenster_standard = screen.Standard_rb.Checked
        Ui.Forms.Hauptform.hauptfenster_extern = screen.extern_system_rb.Checked
        ' The path gets its trailing backslash here, since ExternSystem.Create returns the folder
        ' without one.
        Ui.Forms.Hauptform.copyquelletextbox_str = windows & "\"
        Dim box As selectosbox = Ui.Forms.selectosbox
        box.Visible = True
        box.Selectos(os, False)
        ' Hauptform stays disabled while the box is open. Other tests expect a finished migration
        ' or an abort to enable it again.
        Ui.Forms.Hauptform.Enabled = False
        Return box
    End Function

    Private Shared Sub Migrate(ByVal windows As String, ByVal standard As Boolean, ByVal os As String, ByVal ParamArray drivers As String())
        Ui.Run(Sub()
                   Dim box As selectosbox = SelectOs(windows, standard, os)
                   For Each driver As String In drivers
                       ' The check box is found by the name driver & "_cb" among all nested
                       ' controls. A driver with no such box makes the index 0 throw.
                       CType(box.Controls.Find(driver & "_cb", True)(0), CheckBox).Checked = True
                   Next
                   box.ok_btn.PerformClick()
               End Sub)
    End Sub

    <Fact>
    Public Sub Migration_CopiesDriversAndWritesServicesAndCriticalDevicesOfTheDefaultControlSet()
        Dim windows As String = ExternSystem.Create()
        Migrate(windows, True, "7", "iastor", "amd_sata", "pciide")
        Assert.Equal({"DRATEREX Hardware Migration - Finished with success: Migration of drivers finished with success! " & vbCrLf & "The tool will exit now!"}, Ui.Answered)
        ' The SYSTEM hive must have been kept, unchanged, in DP_REG_BACKUP_ORIG.
        Assert.Equal(ExternSystem.SystemHive, File.ReadAllLines(ExternSystem.Config(windows, "DP_REG_BACKUP_ORIG/system")))
        ' Three boxes give four files: amd_sata brings amd_xata.sys as well, and jraid.sys must
        ' not be copied.
        For Each driver As String In {"iastor.sys", "amd_sata.sys", "amd_xata.sys", "pciide.sys"}
            Assert.Equal(File.ReadAllText(Path.Combine(Data, driver)), File.ReadAllText(Path.Combine(windows, "system32", "drivers", driver)))
        Next
        Assert.False(File.Exists(Path.Combine(windows, "system32", "drivers", "jraid.sys")))
        Dim hive As String = ExternSystem.Config(windows, "system")
        ' Services are written only under ControlSet001, the default control set, with Start 0 and
        ' ErrorControl 1. None appears under ControlSet002.
        For Each service As String In {"iastor", "amd_sata", "pciide"}
            Dim values As List(Of String) = ExternSystem.Section(hive, "ControlSet001\Services\" & service)
            Assert.Contains("""Start""=dword:00000000", values)
            Assert.Contains("""ErrorControl""=dword:00000001", values)
            Assert.Null(ExternSystem.Section(hive, "ControlSet002\Services\" & service))
        Next
        ' iastor gets a critical-device key for each of these ids, including the one the hive
        ' already had.
        For Each id As String In {"pci#ven_8086&dev_2922&cc_0106", "pci#ven_8086&dev_3a22&cc_0106", "pci#ven_8086&dev_1c02&cc_0106"}
            Assert.Contains("""Service""=""iastor""", ExternSystem.Section(hive, "ControlSet001\Control\CriticalDeviceDatabase\" & id))
        Next
        Assert.Contains("""Service""=""amd_sata""", ExternSystem.Section(hive, "ControlSet001\Control\CriticalDeviceDatabase\pci#ven_1002&dev_4391"))
        ' The pciide id already served by atapi must keep its single value untouched.
        Assert.Equal({"""Service""=""atapi"""}, ExternSystem.Section(hive, "ControlSet001\Control\CriticalDeviceDatabase\pci#ven_1106&dev_0571"))
        Assert.Null(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("DP_SYSTEM_TEMP"))
        Ui.Run(Sub() Assert.True(Ui.Forms.Hauptform.Enabled))
    End Sub

    ''' <summary>Standard keeps an existing service and driver file and only starts it at boot; Aggressive rewrites both.</summary>
    <Fact>
    Public Sub ExistingService_StandardOnlySetsStart_AggressiveRewrites()
        Dim hive As New List(Of String)(ExternSystem.SystemHive)
        ' An existing iastor service (ErrorControl 0, its own group, Start 3) goes in just before
        ' [ControlSet002]. The file then stays in the sorted order that UNLOAD writes.
        hive.InsertRange(hive.IndexOf("[ControlSet002]"), {"[ControlSet001\Services\iastor]", """ErrorControl""=dword:00000000", """Group""=""Own group""", """Start""=dword:00000003", ""})
        Dim windows As String = ExternSystem.Create(hive.ToArray())
        Dim driverFile As String = Path.Combine(windows, "system32", "drivers", "iastor.sys")
        File.WriteAllText(driverFile, "installed driver")
        Migrate(windows, True, "7", "iastor")
        ' Standard changes only Start, from 3 to 0, and keeps the installed driver file.
        Assert.Equal({"""ErrorControl""=dword:00000000", """Group""=""Own group""", """Start""=dword:00000000"}, ExternSystem.Section(ExternSystem.Config(windows, "system"), "ControlSet001\Services\iastor"))
        Assert.Equal("installed driver", File.ReadAllText(driverFile))
        ' Aggressive on the same folder rewrites ErrorControl to 1, Group to SCSI miniport, and
        ' the driver file with the data copy.
        Migrate(windows, False, "7", "iastor")
        Dim values As List(Of String) = ExternSystem.Section(ExternSystem.Config(windows, "system"), "ControlSet001\Services\iastor")
        Assert.Contains("""ErrorControl""=dword:00000001", values)
        Assert.Contains("""Group""=""SCSI miniport""", values)
        Assert.Equal(File.ReadAllText(Path.Combine(Data, "iastor.sys")), File.ReadAllText(driverFile))
    End Sub

    ''' <summary>32-bit XP gets ahcix86 only for an AMD driver; a server gets Marvell's server driver.</summary>
    <Fact>
    Public Sub DriverVariants_FollowTheOsAndServer()
        Dim windows As String = ExternSystem.Create()
        Dim hive As String = ExternSystem.Config(windows, "system")
        ' On XP, iastor alone must add no ahcix86 service and no critical-device entry for it
        ' anywhere in the file.
        Migrate(windows, True, "XP", "iastor")
        Assert.Null(ExternSystem.Section(hive, "ControlSet001\Services\ahcix86"))
        Assert.DoesNotContain("""Service""=""ahcix86""", File.ReadAllLines(hive))
        ' amd_sata on XP must add the ahcix86 service with Start 0 and copy ahcix86.sys.
        Migrate(windows, True, "XP", "amd_sata")
        Assert.Contains("""Start""=dword:00000000", ExternSystem.Section(hive, "ControlSet001\Services\ahcix86"))
        Assert.True(File.Exists(Path.Combine(windows, "system32", "drivers", "ahcix86.sys")))
        ' is_server is set on the UI thread and reset in Finally, so a failing migration cannot
        ' leave later tests on a server.
        Ui.Run(Sub() Ui.Forms.Hauptform.is_server = True)
        Try
            Migrate(windows, True, "7", "marvell")
        Finally
            Ui.Run(Sub() Ui.Forms.Hauptform.is_server = False)
        End Try
        Assert.Equal(File.ReadAllText(Path.Combine(Data, "mv91xx.sys")), File.ReadAllText(Path.Combine(windows, "system32", "drivers", "mv91xx.sys")))
    End Sub

    ''' <summary>A driver file missing from the data folder, or one that can't be copied, stops before the hive is written.</summary>
    <Fact>
    Public Sub MissingOrUncopiableDriverFile_StopsTheMigrationAndUnloadsTheHive()
        Dim windows As String = ExternSystem.Create()
        ' The data file is put back in Finally because every test in this class shares the Data
        ' folder.
        File.Move(Path.Combine(Data, "iastor.sys"), Path.Combine(Data, "iastor.sys.away"))
        Try
            Migrate(windows, True, "7", "iastor")
        Finally
            File.Move(Path.Combine(Data, "iastor.sys.away"), Path.Combine(Data, "iastor.sys"))
        End Try
        ' The only answer names the missing file. No DP_SYSTEM_TEMP key may remain, the hive must
        ' be unchanged and no driver file may have been copied.
        Assert.Equal({"DRATEREX Hardware Migration missing file!: Missing file iastor.sys"}, Ui.Answered)
        Assert.Null(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("DP_SYSTEM_TEMP"))
        Assert.Equal(ExternSystem.SystemHive, File.ReadAllLines(ExternSystem.Config(windows, "system")))
        Assert.Empty(Directory.GetFiles(Path.Combine(windows, "system32", "drivers")))
        ' A folder with the driver's file name makes the copy fail. One answer with the plain
        ' title is expected, and again the hive must be unloaded and unchanged.
        Directory.CreateDirectory(Path.Combine(windows, "system32", "drivers", "iastor.sys"))
        Migrate(windows, True, "7", "iastor")
        Assert.StartsWith("DRATEREX Hardware Migration: ", Ui.Answered.Single())
        Assert.Null(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("DP_SYSTEM_TEMP"))
        Assert.Equal(ExternSystem.SystemHive, File.ReadAllLines(ExternSystem.Config(windows, "system")))
    End Sub

    <Fact>
    Public Sub UnreachableServer_StopsTheMigrationAndGivesTheMainScreenBack()
        Dim windows As String = ExternSystem.Create()
        Dim connection As String = Environment.GetEnvironmentVariable("MYSQLLIB3_CONNECTION")
        Environment.SetEnvironmentVariable("MYSQLLIB3_CONNECTION", "Server=localhost;Port=1")
        Try
            Migrate(windows, True, "7", "iastor")
        Finally
            Environment.SetEnvironmentVariable("MYSQLLIB3_CONNECTION", connection)
        End Try
        ' The failure answer carries EX-0, no DP_REG_BACKUP_ORIG may exist, and Hauptform must be
        ' enabled again.
        Assert.StartsWith("DRATEREX Hardware Migration - EX-0: ", Ui.Answered.Single())
        Assert.False(Directory.Exists(ExternSystem.Config(windows, "DP_REG_BACKUP_ORIG")))
        Ui.Run(Sub() Assert.True(Ui.Forms.Hauptform.Enabled))
    End Sub

    <Fact>
    Public Sub SelectOsBox_OkWithoutDriverStaysOpen_AbortReenablesTheMainScreen()
        Dim windows As String = ExternSystem.Create()
        Ui.Run(Sub()
                   Dim box As selectosbox = SelectOs(windows, True)
                   ' Panel1 is disabled first, so the test can see the abort enable it again.
                   Ui.Forms.Hauptform.usrCntl.Panel1.Enabled = False
                   ' OK with no driver ticked must answer once, leave the box open and keep
                   ' Hauptform disabled.
                   box.ok_btn.PerformClick()
                   Assert.True(box.Visible)
                   Assert.False(Ui.Forms.Hauptform.Enabled)
                   box.abort_btn.PerformClick()
                   Assert.False(box.Visible)
                   Assert.True(Ui.Forms.Hauptform.Enabled)
                   Assert.True(Ui.Forms.Hauptform.usrCntl.Panel1.Enabled)
               End Sub)
        Assert.StartsWith("DRATEREX Hardware Migration - Please select driver: No driver was selected", Ui.Answered.Single())
        Assert.False(Directory.Exists(ExternSystem.Config(windows, "DP_REG_BACKUP_ORIG")))
    End Sub

End Class
