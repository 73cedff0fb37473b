''' <summary>
''' Dialog that lists each PCI string given to add_to_box, uppercased with every # turned into a
''' backslash, and closes on OK.
''' </summary>
Public Class InListOutput

    Private Sub InListOutput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub add_to_box(pci As String)
        ListBox1.Items.Add(pci.ToUpper.Replace("#", "\"))
    End Sub

    Private Sub ok_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ok_btn.Click
        Me.Close()
    End Sub

End Class
