Imports MySqlLib3
Imports System.Management
''' <summary>
''' Handles a form that activates a time-limited license for this machine and checks whether a PCI
''' storage controller is supported. Activation first confirms the license host answers a ping. It
''' then reads the Windows serial number over WMI into srnnr and uses the database server's clock to
''' compute an expiry ten days ahead. Next it validates the entered reference against the remote
''' tables through the shared db object. The driver check normalises a typed hardware ID and
''' prefix-matches it against the controller lists held on Hauptform.
''' </summary>
Public Class Vorladen
    Dim objMOS As ManagementObjectSearcher
    Dim objMOC As ManagementObjectCollection
    Dim objMO As ManagementObject
    ''' <summary>
    ''' Holds the operating system serial number read during activation; it is the GUI key for the
    ''' licensing row, so it must be set before any licensing query runs.
    ''' </summary>
    Dim srnnr As String
    ''' <summary>
    ''' Every query in the form goes through this one remote client, including the server time
    ''' lookup and all inserts and updates.
    ''' </summary>
    Dim db As New MySqlLib3.MySqlLib("http://www.license-server.example/php/DPCOPY/EASYMIGRATION/ScriptFiles/query.php", False)
    Private Sub activate_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles activate_btn.Click
        Dim reply As Boolean
        ' Both a missing network and a failed 500 ms ping show the same message and leave before
        ' any WMI or database work is done.
        If My.Computer.Network.IsAvailable = True Then
            reply = My.Computer.Network.Ping("www.license-server.example", 500)
            If reply = False Then
                MsgBox("Access to the priletra license server failed, please enable internet connectivity!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration access to license server failed!")
                Exit Sub
            End If
        Else
            MsgBox("Access to the priletra license server failed, please enable internet connectivity!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration access to license server failed!")
            Exit Sub
        End If
        objMOS = New ManagementObjectSearcher("Select * From Win32_OperatingSystem")
        objMOC = objMOS.Get
        ' If WMI returns several objects, the serial number of the last one wins.
        For Each objMO In objMOC
            srnnr = SqlText(objMO("SerialNumber"))
        Next
        objMOS.Dispose()
        objMOS = Nothing
        objMO.Dispose()
        objMO = Nothing

        Dim result As MySqlLib3.MySqlLib.ResultCollection
        ' The server's NOW() is used rather than the local clock, so changing the PC's time does
        ' not move the expiry.
        result = db.Query("SELECT NOW()")
        Dim start As Date = result.Row(0).Column("NOW()")
        ' Ten days in ticks is 10 × 86,400 s × 10,000,000 = 8,640,000,000,000, so a server time of
        ' 13:05:09 gives an expiry at 13:05:09 ten days later.
        Dim ende As Date = New System.DateTime(start.Ticks + (10 * 24 * 60 * 60 * 10000000L))


        Try
            ' The reference must match exactly one row that is still ALIVE; zero or several rows
            ' fall through to the incorrect-reference message.
            result = db.Query("SELECT * FROM `EASYMIG_REFERENZ` WHERE `REF`='" & SqlText(TextBox1.Text) & "' AND `ALIVE` ='1'")
            Dim tx As String = Nothing
            If result.Row.Count = 1 Then
                result = db.Query("SELECT * FROM `EASYMIG_REFERENZ` WHERE `REF`='" & SqlText(TextBox1.Text) & "' AND `ALIVE`='1'")
                ' TX links the reference row to the licensing row and is used below to retire the
                ' reference.
                tx = SqlText(result.Row(0).Columns("TX"))
                Try
                    result = db.Query("SELECT * FROM `EASYMIG_LIZENZIERUNG` WHERE `GUI`='" & srnnr & "'")
                    ' With no licensing row for this serial a new one is inserted; otherwise only
                    ' its expiry is pushed forward. In both cases the reference is then set to
                    ' ALIVE=0, so it can't activate again.
                    If result.Row.Count = 0 Then
                        ' The timestamp is built from unpadded parts, so 9:05:00 is written as
                        ' "9:5:0".
                        result = db.Query("INSERT INTO `EASYMIG_LIZENZIERUNG` (`GUI`,`TX`,`TIMESTAMP`) VALUES ('" & srnnr & "','" & tx & "','" & ende.Year & "-" & ende.Month & "-" & ende.Day & " " & ende.Hour & ":" & ende.Minute & ":" & ende.Second & "')")
                        result = db.Query("UPDATE `EASYMIG_REFERENZ` SET `ALIVE`=0 WHERE `TX`='" & tx & "'")
                    Else
                        result = db.Query("UPDATE `EASYMIG_LIZENZIERUNG` SET `TIMESTAMP`='" & ende.Year & "-" & ende.Month & "-" & ende.Day & " " & ende.Hour & ":" & ende.Minute & ":" & ende.Second & "' WHERE `GUI`='" & srnnr & "'")
                        result = db.Query("UPDATE `EASYMIG_REFERENZ` SET `ALIVE`=0 WHERE `TX`='" & tx & "'")
                    End If
                    Hauptform.hauptfenster()
                Catch ex As Exception
                    ' When the library raises "encoded string corrupted" (compared in lower case),
                    ' this branch still inserts the licensing row, retires the reference and opens
                    ' Hauptform.hauptfenster, as in the success path.
                    If ex.Message.ToLower = "encoded string corrupted" Then
                        result = db.Query("INSERT INTO `EASYMIG_LIZENZIERUNG` (`GUI`,`TX`,`TIMESTAMP`) VALUES ('" & srnnr & "','" & tx & "','" & ende.Year & "-" & ende.Month & "-" & ende.Day & " " & ende.Hour & ":" & ende.Minute & ":" & ende.Second & "')")
                        result = db.Query("UPDATE `EASYMIG_REFERENZ` SET `ALIVE`=0 WHERE `TX`='" & tx & "'")
                        Hauptform.hauptfenster()
                    Else
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration - EX-01")
                    End If
                End Try
            Else
                MsgBox("Reference number is either used on a different computer, not jet set active on Priletra reference-key server or simply incorrect spelling! Please verify the reference number!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration Incorrect reference number")
            End If
        Catch ex As Exception
            ' At this outer level the same message is read as an unknown or used reference, not as
            ' a general error.
            If ex.Message.ToLower = "encoded string corrupted" Then
                MsgBox("Reference number is either used on a different computer, not jet set active on Priletra reference-key server or simply incorrect spelling! Please verify the reference number!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration Incorrect reference number")
            Else
                MsgBox(ex.Message, MsgBoxStyle.Critical, "DRATEREX Hardware Migration - EX-02")
            End If
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        backtopriletrainfo.Visible = True
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim idnr As String = InputBox("Please enter the ""PCI\VEN_XXXX&&DEV_XXXX"" here, to check whether driver is already supported!", "DRATEREX Hardware Migration Check driver compatibillity", "PCI\VEN_????&DEV_????")
        ' "PCI\VEN_XXXX&DEV_XXXX" is exactly 21 characters; the check uses the trimmed length, but
        ' the untrimmed text is what gets matched.
        If idnr.TrimEnd.TrimStart.Length <> 21 Then
            MsgBox("Please check your input! The syntax for the input must be exactly like this ""PCI\VEN_XXXX&DEV_XXXX""!", MsgBoxStyle.Critical, "DRATEREX Hardware Migration input syntax error")
            Exit Sub
        End If
        ' The input is turned into the stored form, so "PCI\VEN_8086&DEV_2922" becomes
        ' "pci#ven_8086&dev_2922". A list entry matches when it begins with that text.
        idnr = idnr.Replace("\", "#")
        idnr = idnr.ToLower
        ' The seven lists are searched in order and the first prefix match ends the check; only a
        ' miss in all of them reaches the final message.
        For Each x As String In Hauptform.AHCI_PCI_list
            If x.StartsWith(idnr) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each x As String In Hauptform.PCIIDE_PCI_list
            If x.StartsWith(idnr) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each x As String In Hauptform.INTELIDE_PCI_list
            If x.StartsWith(idnr) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each x As String In Hauptform.VIAMRAID_PCI_list
            If x.StartsWith(idnr) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each x As String In Hauptform.MARVELL_PCI_list
            If x.StartsWith(idnr) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each x As String In Hauptform.AHCIX_PCI_list
            If x.StartsWith(idnr) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        For Each x As String In Hauptform.AMD_SATA_PCI_list
            If x.StartsWith(idnr) Then
                MsgBox("Driver is compatible!", MsgBoxStyle.Information, "DRATEREX Hardware Migration Driver is compatible")
                Exit Sub
            End If
        Next
        ' The not-supported message appends Constanten.DP_Driver_List so the user sees which
        ' drivers exist.
        MsgBox("Driver is not compatible! Please contact us via email: ""support@license-server.example"" " & vbNewLine & "Currently not supported vendor and device id's could be implemented by Priletra in about 24 hours for already supported drivers." & vbNewLine & vbNewLine & "Actual supported drivers are:" & vbNewLine & vbNewLine & Constanten.DP_Driver_List, MsgBoxStyle.Critical, "DRATEREX Hardware Migration Driver is not compatible!")
    End Sub

    ''' <summary>
    ''' Escapes text for single-quoted SQL literals and passes Nothing through unchanged.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        ' Backslashes are doubled before quotes are escaped, so the backslash added for a quote is
        ' not doubled again. For example, O'Neil becomes O\'Neil.
        Return value.Replace("\", "\\").Replace("'", "\'")
    End Function
End Class
