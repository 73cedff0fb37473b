Public Class StartTests

    ''' <summary>
    ''' The built, stamped exe with the stand-ins passes its integrity and server checks and shows
    ''' the activation screen. Hauptform_Load ends its process on a failed check: a child process on
    ''' a display of its own.
    ''' </summary>
    <Fact>
    Public Sub Start_ShowsActivationScreenWithoutErrorBox()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DPHwMig.exe")
        Dim script As String = "mono '" & exe & "' & for i in $(seq 60); do sleep 1; xdotool search --name 'Activate now!' > /dev/null && break; done; sleep 2; xdotool search --name . getwindowname %@; kill $!"
        Dim info As New ProcessStartInfo("xvfb-run", "-a sh -c """ & script & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using child As Process = Process.Start(info)
            Dim windows As String() = child.StandardOutput.ReadToEnd().Split(ChrW(10))
            child.WaitForExit()
            Assert.Contains("DRATEREX Hardware Migration", windows)
            Assert.Contains("Activate now!", windows)
            Assert.DoesNotContain("OK", windows)
        End Using
    End Sub

    <Fact>
    Public Sub GetCRC32minus8_IsTheCrc32OfAllButTheLast8Bytes()
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, "123456789" & "CBF43926")
        Ui.Run(Sub() Assert.Equal("CBF43926", Ui.Forms.Hauptform.GetCRC32minus8(file)))
    End Sub

End Class
