' The program as a whole: its start, its close button and its web link.
Public Class ProgramTests

    <Fact>
    Public Sub Start_opens_Form1_and_keeps_it_open()
        Prepare()
        ' The built program runs under mono with the tests' registry folder, so it reads the same
        ' registry, and install.ini is already beside it.
        Dim start As New ProcessStartInfo("mono", Path.Combine(Application.StartupPath, "WindowsApplication1.exe")) With {.UseShellExecute = False}
        start.EnvironmentVariables("MONO_REGISTRY_PATH") = RegistryFolder
        Using program As Process = Process.Start(start)
            ' The test passes if the program stays open for five seconds; an earlier end fails and
            ' reports its exit code.
            Dim ended As Boolean = program.WaitForExit(5000)
            If Not ended Then program.Kill()
            Assert.False(ended, "the program ended with exit code " & If(ended, program.ExitCode.ToString(), ""))
        End Using
    End Sub

    ' End ends the whole process, so Close_ends_the_program runs this in a process of its own.
    <Fact(Explicit:=True)>
    Public Sub Close_in_a_process_of_its_own()
        Prepare()
        Dim form = ShowForm()
        Find(Of Button)(form, "Button2").Text = "Закрыть"
        Find(Of Button)(form, "Button2").PerformClick()
        ' This line is reached only if the click did not end the process, and exit code 3 then
        ' fails Close_ends_the_program.
        Environment.Exit(3)
    End Sub

    <Fact>
    Public Sub Close_ends_the_program()
        ' Runs only that explicit test through the test assembly's own runner in a separate
        ' process, so End cannot stop this run.
        Dim start As New ProcessStartInfo("mono", Path.Combine(Application.StartupPath, "WindowsApplication1.Tests.exe") &
            " -method WindowsApplication1.Tests.ProgramTests.Close_in_a_process_of_its_own -explicit only") With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using program As Process = Process.Start(start)
            ' Output is read to its end before waiting, so a full output pipe cannot stall the
            ' child.
            Dim output As String = program.StandardOutput.ReadToEnd()
            Assert.True(program.WaitForExit(30000))
            Assert.Equal(0, program.ExitCode)
            ' Ended by End inside the test, before the runner could report it.
            Assert.Contains("Starting:", output)
            Assert.DoesNotContain("Finished:", output)
        End Using
    End Sub

    <Fact>
    Public Sub Web_link_hands_its_address_to_Process_Start()
        Dim browser As String = MakeRecordingProgram("browser")
        Prepare("web=" & browser)
        Using form = ShowForm()
            Dim link = Find(Of LinkLabel)(form, "LinkLabel1")
            ' OnLinkClicked is protected, so it is invoked by reflection with the first link to
            ' raise LinkClicked as a click would.
            link.GetType().GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
            ' The browser ran with no arguments, because the address itself was started as a
            ' program.
            Assert.Equal("", ArgumentsOf(browser))
        End Using
    End Sub

End Class
