Public Class selectosbox
    ''' <summary>
    ''' Preselects one radio button from an OS name and bitness, using the same names that
    ''' ok_btn_Click passes on: for example ("7", True) checks w7_64_rb. Any name other than "XP",
    ''' "VISTA", "7" or "8" matches no case and changes nothing.
    ''' </summary>
    Sub Selectos(ByVal os As String, ByVal is64bit As Boolean)
        Select Case os
            Case "XP"
                If is64bit Then
                    xp_64_rb.Checked = True
                Else
                    xp_32_rb.Checked = True
                End If
            Case "VISTA"
                If is64bit Then
                    vista_64_rb.Checked = True
                Else
                    vista_32_rb.Checked = True
                End If
            Case "7"
                If is64bit Then
                    w7_64_rb.Checked = True
                Else
                    w7_32_rb.Checked = True
                End If
            Case "8"
                If is64bit Then
                    w8_64_rb.Checked = True
                Else
                    w8_32_rb.Checked = True
                End If
        End Select
    End Sub

    Private Sub ok_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ok_btn.Click
        ' All eight driver checkboxes must be checked off for this guard to fire. The message box
        ' then returns without closing the form, so the user can pick a driver or abort.
        If iastor_cb.Checked = False And intelide_cb.Checked = False And pciide_cb.Checked = False And viamraid_cb.Checked = False And marvell_cb.Checked = False And jraid_cb.Checked = False And ahcix_cb.Checked = False And amd_sata_cb.Checked = False Then
            MsgBox("No driver was selected for integration into selected system (migration)! Please select at least one driver or click on the abort button.", MsgBoxStyle.Critical, "DRATEREX Hardware Migration - Please select driver")
            Exit Sub
        End If

        ' Each driver checkbox state is copied onto Hauptform before any select_os_ok call, so the
        ' flags are already set when that call runs. Unchecked boxes overwrite earlier values with
        ' False.
        Hauptform.load_iastor = iastor_cb.Checked
        Hauptform.load_intelide = intelide_cb.Checked
        Hauptform.load_pciide = pciide_cb.Checked
        Hauptform.load_viamraid = viamraid_cb.Checked
        Hauptform.load_marvell = marvell_cb.Checked
        Hauptform.load_jraid = jraid_cb.Checked
        Hauptform.load_ahcix = ahcix_cb.Checked
        Hauptform.load_amd_sata = amd_sata_cb.Checked

        ' Only the first checked radio button in this order is reported. If none is checked,
        ' select_os_ok is never called, yet the form still closes.
        If xp_64_rb.Checked = True Then
            Hauptform.usrCntl.select_os_ok("XP", True)
        ElseIf xp_32_rb.Checked = True Then
            Hauptform.usrCntl.select_os_ok("XP", False)
        ElseIf vista_64_rb.Checked = True Then
            Hauptform.usrCntl.select_os_ok("VISTA", True)
        ElseIf vista_32_rb.Checked = True Then
            Hauptform.usrCntl.select_os_ok("VISTA", False)
        ElseIf w7_64_rb.Checked = True Then
            Hauptform.usrCntl.select_os_ok("7", True)
        ElseIf w7_32_rb.Checked = True Then
            Hauptform.usrCntl.select_os_ok("7", False)
        ElseIf w8_64_rb.Checked = True Then
            Hauptform.usrCntl.select_os_ok("8", True)
        ElseIf w8_32_rb.Checked = True Then
            Hauptform.usrCntl.select_os_ok("8", False)
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancelling calls select_os_abort instead of select_os_ok and leaves the Hauptform driver
    ''' flags as they were.
    ''' </summary>
    Private Sub abort_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles abort_btn.Click
        Hauptform.usrCntl.select_os_abort()
        Me.Close()
    End Sub

    Private Sub selectosbox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
