Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms on one UI thread, answers its message boxes (Yes, else OK) and input boxes, and sets up the
''' screens as the program itself joins them.
''' </summary>
Friend Module Ui

    Private host As Form
    Private uiThread As Thread
    Private ReadOnly ready As New ManualResetEvent(False)
    ''' <summary>"title: text" of each message or input box answered during the last Run.</summary>
    Friend ReadOnly Answered As New List(Of String)
    ''' <summary>What the next input boxes get typed in.</summary>
    Friend InputText As String = ""

    Friend Sub Run(ByVal action As Action)
        If host Is Nothing Then
            uiThread = New Thread(AddressOf UiLoop)
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.IsBackground = True
            uiThread.Start()
            ready.WaitOne()
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf EndUiLoop
        End If
        Answered.Clear()
        Dim failure As Exception = Nothing
        host.Invoke(Sub()
                        Try
                            action()
                        Catch ex As Exception
                            failure = ex
                        End Try
                    End Sub)
        InputText = ""
        If failure IsNot Nothing Then Throw New TargetInvocationException(failure)
    End Sub

    Private Sub UiLoop()
        host = New Form
        Dim handle As IntPtr = host.Handle
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, AddressOf AnswerBoxes
        timer.Start()
        ready.Set()
        Application.Run()
    End Sub

    ''' <summary>Ends the message loop before the runner exits, which would abort the thread.</summary>
    Private Sub EndUiLoop(ByVal sender As Object, ByVal e As EventArgs)
        host.BeginInvoke(New Action(AddressOf Application.ExitThread))
        uiThread.Join(5000)
    End Sub

    Friend ReadOnly Property Forms As DP_HwMig.My.MyProject.MyForms
        Get
            Return DP_HwMig.My.MyProject.Forms
        End Get
    End Property

    Private Sub AnswerBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim kind As Type = box.GetType()
            If Not box.Visible OrElse (kind.Assembly IsNot GetType(Form).Assembly AndAlso kind.Assembly IsNot GetType(Interaction).Assembly) Then Continue For
            Dim text As FieldInfo = kind.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Answered.Add(box.Text & ": " & If(text Is Nothing, "", CStr(text.GetValue(box))))
            For Each input As TextBox In AllControls(box).OfType(Of TextBox)()
                input.Text = InputText
            Next
            Dim buttons As List(Of Button) = AllControls(box).OfType(Of Button)().ToList()
            Dim button As Button = If(buttons.Find(Function(b) b.Text.Replace("&", "") = "Yes"), buttons.Find(Function(b) b.Text.Replace("&", "") = "OK"))
            button.PerformClick()
        Next
    End Sub

    Private Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' Hauptform shown behind its load (the integrity and licence checks, which end a process that
    ''' is not the program), with the supported-id lists as the server's table fills them.
    ''' </summary>
    Friend Function ShownHauptform() As Hauptform
        Dim form As Hauptform = Forms.Hauptform
        If Not form.Visible Then
            GetType(Form).GetEvent("Load").RemoveEventHandler(form, [Delegate].CreateDelegate(GetType(EventHandler), form, "Hauptform_Load"))
            ' Application.Exit (select_os_ok's last line) must not end the test runner.
            AddHandler form.FormClosing, Sub(sender, e) e.Cancel = e.CloseReason = CloseReason.ApplicationExitCall
            form.Show()
            Dim lists As New Dictionary(Of String, List(Of String)) From {
                {"iastor", form.AHCI_PCI_list}, {"intelide", form.INTELIDE_PCI_list}, {"pciide", form.PCIIDE_PCI_list},
                {"mvs91xx", form.MARVELL_PCI_list}, {"viamraid", form.VIAMRAID_PCI_list}, {"ahcix", form.AHCIX_PCI_list},
                {"amd_sata", form.AMD_SATA_PCI_list}}
            For Each row In New MySqlLib3.MySqlLib(Constanten.DB_DP, False).Query("SELECT * FROM `EASYMIG_PCIENUM`").Row
                lists(CStr(row.Columns("DRIVER"))).Add(CStr(row.Columns("VENDEV")))
            Next
        End If
        Return form
    End Function

    ''' <summary>The activation screen, as Hauptform_Load shows it when the server has no licence.</summary>
    Friend Function ActivationScreen() As Vorladen
        Dim screen As New Vorladen
        Dim form As Hauptform = ShownHauptform()
        form.Panel1.Controls.Clear()
        form.Panel1.Controls.Add(screen)
        Return screen
    End Function

    ''' <summary>The main screen, where the program goes after an accepted activation.</summary>
    Friend Function MainScreen() As Hauptfenster
        Dim form As Hauptform = ShownHauptform()
        form.hauptfenster()
        Return form.usrCntl
    End Function

End Module
