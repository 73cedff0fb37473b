Imports System.Reflection

''' <summary>The main screen (Hauptfenster) on an external system, with its hives through stubs/REG.</summary>
Public Class MainScreenTests

    ''' <summary>Types the external Windows folder into the main screen and clicks one of its buttons.</summary>
    Private Shared Sub ClickOnExternSystem(ByVal windows As String, ByVal button As Func(Of Hauptfenster, Button))
        ' The path is set and the button clicked inside one Ui.Run, so the click sees the new
        ' text. Callers check Ui.Answered after the run returns.
        Ui.Run(Sub()
                   Dim screen As Hauptfenster = Ui.MainScreen()
                   screen.copyquelle_txtbox.Text = windows
                   button(screen).PerformClick()
               End Sub)
    End Sub

    <Fact>
    Public Sub LocalAndExtern_SwitchPathAndRestore_AndADroppedFolderFillsThePath()
        Ui.Run(Sub()
                   Dim screen As Hauptfenster = Ui.MainScreen()
                   ' These four controls serve only the extern mode: the local radio button must
                   ' disable every one of them and the extern one enable them again.
                   Dim externOnly As Control() = {screen.copyquelle_txtbox, screen.drsquelle_btn, screen.restore_reg_btn, screen.restore2_btn}
                   screen.local_system_rb.PerformClick()
                   Assert.All(externOnly, Sub(c) Assert.False(c.Enabled))
                   screen.extern_system_rb.PerformClick()
                   Assert.All(externOnly, Sub(c) Assert.True(c.Enabled))
                   ' A FileDrop of one folder with Link as both allowed and chosen effect.
                   ' OnDragDrop is protected, so reflection calls it on the text box to raise
                   ' DragDrop as a real drop would.
                   Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {"/mnt/windows"}), 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link)
                   GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen.copyquelle_txtbox, {drop})
                   Assert.Equal("/mnt/windows", screen.copyquelle_txtbox.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub Analyse_ListsSupportedIdsOfTheDefaultControlSet_AndLeavesTheHiveAsItWas()
        Dim windows As String = ExternSystem.Create()
        ClickOnExternSystem(windows, Function(s) s.analyse_btn)
        ' A successful Analyse answers nothing; its result is the InListOutput list.
        Assert.Empty(Ui.Answered)
        Ui.Run(Sub()
                   Assert.True(Ui.Forms.InListOutput.Visible)
                   ' [Select] Default=dword:00000001 picks ControlSet001, so pci#ven_1022&dev_7801
                   ' of ControlSet002 and the unknown pci#ven_9999 are left out. Each entry is the
                   ' service in capitals (pciide with atapi in brackets) and the id in upper case
                   ' with # turned into \.
                   Assert.Equal({"IASTOR = PCI\VEN_8086&DEV_2922&CC_0106", "PCIIDE (ATAPI) = PCI\VEN_1106&DEV_0571"}, Ui.Forms.InListOutput.ListBox1.Items.Cast(Of String)())
               End Sub)
        ' The hive must come back line for line, which holds because SystemHive is written in the
        ' sorted order that the REG stub's UNLOAD writes. No DP_SYSTEM_TEMP key may remain in
        ' HKLM.
        Assert.Equal(ExternSystem.SystemHive, File.ReadAllLines(ExternSystem.Config(windows, "system")))
        Assert.Null(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("DP_SYSTEM_TEMP"))
    End Sub

    <Fact>
    Public Sub BackupRegOnTheLocalSystem_CreatesARestorePoint()
        Ui.Run(Sub()
                   Dim screen As Hauptfenster = Ui.MainScreen()
                   screen.local_system_rb.PerformClick()
                   ' With the local system chosen, the expected answer is the restore-point
                   ' message. The SystemRestore stub appends a line to SystemRestorePoints.txt and
                   ' answers 0.
                   screen.backup_reg_btn.PerformClick()
               End Sub)
        Assert.Equal({"DRATEREX Hardware Migration - Backup Reg successfully!: Restore Point created successfully"}, Ui.Answered)
    End Sub

    <Fact>
    Public Sub BackupReg_CopiesTheFiveHivesToDP_REG_BACKUP()
        Dim windows As String = ExternSystem.Create()
        ClickOnExternSystem(windows, Function(s) s.backup_reg_btn)
        Assert.Equal({"DRATEREX Hardware Migration - REG backup complete: Registry backup finished with success."}, Ui.Answered)
        For Each hive As String In ExternSystem.Hives
            ' Each of the five hives is compared as text with its copy in
            ' system32/config/DP_REG_BACKUP. The slash in the name passes through Path.Combine as
            ' part of the last segment.
            Assert.Equal(File.ReadAllText(ExternSystem.Config(windows, hive)), File.ReadAllText(ExternSystem.Config(windows, "DP_REG_BACKUP/" & hive)))
        Next
    End Sub

    <Fact>
    Public Sub RestoreRegAndRestoreOrig_CopyTheirBackupsBack()
        Dim windows As String = ExternSystem.Create()
        ' Every backup file holds its folder and hive name, for example "DP_REG_BACKUP_ORIG sam",
        ' so the check can tell which backup was copied back over the live hive.
        For Each backup As String In {"DP_REG_BACKUP", "DP_REG_BACKUP_ORIG"}
            Directory.CreateDirectory(ExternSystem.Config(windows, backup))
            For Each hive As String In ExternSystem.Hives
                File.WriteAllText(ExternSystem.Config(windows, backup & "/" & hive), backup & " " & hive)
            Next
        Next
        Dim screens As New Dictionary(Of String, Func(Of Hauptfenster, Button)) From {
            {"DP_REG_BACKUP", Function(s) s.restore_reg_btn}, {"DP_REG_BACKUP_ORIG", Function(s) s.restore2_btn}}
        ' restore_reg_btn runs first and restore2_btn second, and each is checked right after its
        ' own click, before the next restore overwrites the hives.
        For Each restore In screens
            ClickOnExternSystem(windows, restore.Value)
            Assert.Equal("DRATEREX Hardware Migration - REG restore complete: Registry restore finished with success.", Ui.Answered.Last())
            For Each hive As String In ExternSystem.Hives
                Assert.Equal(restore.Key & " " & hive, File.ReadAllText(ExternSystem.Config(windows, hive)))
            Next
        Next
    End Sub

    ''' <summary>The path checks that Analyse and Backup REG make before they touch a hive.</summary>
    <Fact>
    Public Sub AnalyseAndBackup_RefuseAMissingPathFolderOrHive()
        ' noConfig is an empty folder with no system32\config, and noSystem is a full external
        ' folder whose SYSTEM hive is deleted.
        Dim noConfig As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(noConfig)
        Dim noSystem As String = ExternSystem.Create()
        File.Delete(ExternSystem.Config(noSystem, "system"))
        ' Analyse is tried with all three faults, but Backup REG only with an empty path and a
        ' missing SYSTEM file. Each must answer once, with the expected text after the title's
        ' colon.
        Dim expected As New List(Of Tuple(Of String, Func(Of Hauptfenster, Button), String)) From {
            Tuple.Create("", New Func(Of Hauptfenster, Button)(Function(s) s.analyse_btn), "Extern path is not specified!"),
            Tuple.Create(noConfig, New Func(Of Hauptfenster, Button)(Function(s) s.analyse_btn), "Couldn't find the folder "".\system32\config\"""),
            Tuple.Create(noSystem, New Func(Of Hauptfenster, Button)(Function(s) s.analyse_btn), "Couldn't find the file "".\system32\config\system"""),
            Tuple.Create("", New Func(Of Hauptfenster, Button)(Function(s) s.backup_reg_btn), "Extern path is not specified!"),
            Tuple.Create(noSystem, New Func(Of Hauptfenster, Button)(Function(s) s.backup_reg_btn), "Could not find SYSTEM file")}
        For Each check In expected
            ClickOnExternSystem(check.Item1, check.Item2)
            Assert.Single(Ui.Answered)
            Assert.Contains(": " & check.Item3, Ui.Answered(0))
            ' No refused Analyse may show InListOutput.
            Ui.Run(Sub() Assert.False(Ui.Forms.InListOutput.Visible))
        Next
        ' The refused Backup REG must not have created the backup folder.
        Assert.False(Directory.Exists(ExternSystem.Config(noSystem, "DP_REG_BACKUP")))
    End Sub

    <Fact>
    Public Sub RestoreWithoutBackup_ReportsTheMissingBackupFolder()
        Dim windows As String = ExternSystem.Create()
        For Each restore As Func(Of Hauptfenster, Button) In {Function(s As Hauptfenster) s.restore_reg_btn, Function(s As Hauptfenster) s.restore2_btn}
            ClickOnExternSystem(windows, restore)
            ' Neither restore may go ahead without its backup folder, and the SYSTEM hive must
            ' stay as it was written.
            Assert.StartsWith("DRATEREX Hardware Migration - Could not find data: Could not find backupfolder", Ui.Answered.Last())
        Next
        Assert.Equal(ExternSystem.SystemHive, File.ReadAllLines(ExternSystem.Config(windows, "system")))
    End Sub

End Class
