''' <summary>
''' Form asking the user to accept the business terms before payment: loading sets the label text
''' and its link area, and OK opens the payment page only when the checkbox is ticked. The link
''' label and Button1 work on their own and only open the terms page or close the form.
''' </summary>
Public Class backtopriletrainfo
    Public Const engagbs As String = "I confirm the General business conditions of Sample Software GbR."
    Public Const engAGBLINKTEXT As String = "General business conditions of Sample Software GbR"
    Public Const engAGBLINK As String = "http://www.vendor.example/english/terms.htm"
    Public Const engabbrechen As String = "Abort"
    Private paypallink As String = "https://www.paypal.com/cgi-bin/webscr?cmd=_s-xclick&hosted_button_id=YOUR_BUTTON_ID"


    Private Sub ok_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ok_btn.Click
        ' With the box unticked, clicking OK does nothing and the form stays open.
        If CheckBox1.Checked = True Then
            System.Diagnostics.Process.Start(paypallink)
            Me.Close()
        End If

    End Sub

    Private Sub backtopriletrainfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        LinkLabel1.Text = engagbs
        LinkLabel1.Links.Add(14, 27)
        LinkLabel1.Links(0).LinkData = engAGBLINK
        Button1.Text = engabbrechen

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Opens the terms page in the default browser whichever link area raised the event.
        System.Diagnostics.Process.Start(engAGBLINK)
    End Sub
End Class
