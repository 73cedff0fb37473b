Public Class StartTests

    ''' <summary>
    ''' The built, stamped exe with the stand-ins passes its integrity and server checks and shows
    ''' the activation screen. Hauptform_Load ends its process on a failed check: a child process on
    ''' a display of its own.
    ''' </summary>
    <Fact>
    Public Sub Start_ShowsActivationScreenWithoutErrorBox()
        Dim windows As String() = WindowNamesAfterStart("", "xdotool search --name 'Activate now!' > /dev/null && break")
        Assert.Contains("DRATEREX Hardware Migration", windows)
        Assert.Contains("Activate now!", windows)
        Assert.DoesNotContain("OK", windows)
    End Sub

    ''' <summary>With the server unreachable, each failed query is reported (OK pressed) and the window stays open.</summary>
    <Fact>
    Public Sub Start_WithTheServerUnreachable_ReportsAndKeepsTheWindowOpen()
        Dim windows As String() = WindowNamesAfterStart("MYSQLLIB3_CONNECTION='Server=localhost;Port=1' ", "xdotool search --name 'EX-0' windowfocus --sync key Return; xdotool search --onlyvisible --name '^DRATEREX Hardware Migration$' > /dev/null && break")
        Assert.Contains("DRATEREX Hardware Migration", windows)
        Assert.DoesNotContain("DRATEREX Hardware Migration - EX-0", windows)
    End Sub

    ''' <summary>Starts the exe under Xvfb, runs step once a second for up to a minute, and lists the window names.</summary>
    Private Shared Function WindowNamesAfterStart(ByVal variables As String, ByVal [step] As String) As String()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DPHwMig.exe")
        Dim script As String = variables & "mono '" & exe & "' & for i in $(seq 60); do sleep 1; " & [step] & "; done; sleep 2; xdotool search --name . getwindowname %@; kill $!"
        Dim info As New ProcessStartInfo("xvfb-run", "-a sh -c """ & script & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using child As Process = Process.Start(info)
            Dim windows As String() = child.StandardOutput.ReadToEnd().Split(ChrW(10))
            child.WaitForExit()
            Return windows
        End Using
    End Function

    <Fact>
    Public Sub GetCRC32minus8_IsTheCrc32OfAllButTheLast8Bytes()
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, "123456789" & "CBF43926")
        Ui.Run(Sub() Assert.Equal("CBF43926", Ui.Forms.Hauptform.GetCRC32minus8(file)))
    End Sub

End Class
