''' <summary>The activation screen (Vorladen), which the stand-in licence server never passes.</summary>
Public Class ActivationTests

    <Fact>
    Public Sub ActivateNow_IsRefusedForATypedAndAnEmptyNumber()
        ' Each reference gets its own Ui.Run, and the count check on the second pass holds only if
        ' the answers start empty for each run.
        For Each reference As String In {"4711-0815-REF", ""}
            Ui.Run(Sub()
                       Dim screen As Vorladen = Ui.ActivationScreen()
                       screen.TextBox1.Text = reference
                       screen.activate_btn.PerformClick()
                   End Sub)
            Assert.Equal(1, Ui.Answered.Count)
            Assert.StartsWith("DRATEREX Hardware Migration Incorrect reference number: Reference number is either used", Ui.Answered(0))
        Next
    End Sub

    ''' <summary>Check on the activation screen and on the main screen, with ids typed as the user does.</summary>
    <Fact>
    Public Sub Check_AnswersFromTheSupportedIds()
        ' Each entry is a function rather than a button, so the screen is fetched inside Check's
        ' Ui.Run when the click happens, not when the array is built.
        Dim checkButtons As Func(Of Button)() = {Function() Ui.ActivationScreen().Button2, Function() Ui.MainScreen().check_btn}
        For Each checkButton As Func(Of Button) In checkButtons
            ' VEN_1B4B&DEV_9123 is expected to be compatible and VEN_8086&DEV_0001 not. An id with
            ' no DEV part is expected to be a syntax error.
            Assert.Equal("DRATEREX Hardware Migration Driver is compatible: Driver is compatible!", Check(checkButton, "PCI\VEN_1B4B&DEV_9123"))
            Assert.StartsWith("DRATEREX Hardware Migration Driver is not compatible!: Driver is not compatible!", Check(checkButton, "PCI\VEN_8086&DEV_0001"))
            Assert.StartsWith("DRATEREX Hardware Migration input syntax error: Please check your input!", Check(checkButton, "PCI\VEN_8086"))
        Next
    End Sub

    Private Function Check(ByVal checkButton As Func(Of Button), ByVal typed As String) As String
        ' The typed id is set before the run that clicks, and only the last answer of that run is
        ' returned.
        Ui.InputText = typed
        Ui.Run(Sub() checkButton().PerformClick())
        Return Ui.Answered.Last()
    End Function

    <Fact>
    Public Sub BuyKey_ContinueWithoutTickStaysOpenAndAbortCloses()
        Ui.Run(Sub()
                   Ui.ActivationScreen().Button1.PerformClick()
                   Dim buy As backtopriletrainfo = Ui.Forms.backtopriletrainfo
                   Assert.True(buy.Visible)
                   ' ok_btn is clicked with nothing ticked, so the form must stay visible. Button1
                   ' must then hide it.
                   buy.ok_btn.PerformClick()
                   Assert.True(buy.Visible)
                   buy.Button1.PerformClick()
                   Assert.False(buy.Visible)
               End Sub)
    End Sub

End Class
