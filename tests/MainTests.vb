' The form Main as My.Forms makes it and the program starts it.
<Collection("Tester")>
Public Class MainTests
    Implements IClassFixture(Of MainTests.ShownMain)

    ' Shown once over fresh folders, where DataPath holds one earlier download, with three tests
    ' stored in the tester.
    Public Class ShownMain
        ''' <summary>
        ''' This is the My.Forms default instance, the same one the program starts, so the tests see
        ''' the form as it runs.
        ''' </summary>
        Public ReadOnly Form As Main = Global.MemoryPAT_Download_Utility.My.MyProject.Forms.Main

        ''' <summary>
        ''' Deleting both folders makes the form's load create the csv and xls folders itself, which
        ''' the start test checks.
        ''' </summary>
        Public Sub New()
            For Each folder As String In {UserPath, DataPath}
                If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Next
            Directory.CreateDirectory(DataPath & "\datafiles\")
            File.WriteAllBytes(DataPath & "\datafiles\earlier.dat", TesterFixture.Records(2))
            File.WriteAllBytes(TesterFixture.RecordsFile, TesterFixture.Records(3))
            Form.Show()
        End Sub
    End Class

    Private ReadOnly form As Main

    ''' <summary>
    ''' xUnit builds ShownMain once for the class, so every test works on the same shown form and
    ''' sees what earlier tests clicked.
    ''' </summary>
    Public Sub New(shown As ShownMain)
        form = shown.Form
    End Sub

    <Fact>
    Public Sub Start_ShowsCountStartListAndDownloads()
        Assert.Equal("MemoryPAT Download Utility v1.0.12", form.Text)
        Assert.True(Directory.Exists(UserPath & "\csv\") AndAlso Directory.Exists(UserPath & "\xls\"))
        Assert.Equal("Your MemoryPAT currently has 3 tests stored in memory.", form.lblRecords.Text)
        Assert.Equal({1, 2, 3}, form.cbRange.Items.Cast(Of Integer)())
        Assert.Equal({"earlier.dat"}, form.listDownloads.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ShowPreviouslyDownloaded_EnlargesWindowAndHidesButton()
        form.cmdShowArchived.PerformClick()
        Assert.Equal(Main.FINAL_H, form.Height)
        Assert.False(form.cmdShowArchived.Visible)
    End Sub

    <Fact>
    Public Sub OpenFolders_KeepProgramRunning()
        form.openCSV.PerformClick()
        form.openXLS.PerformClick()
    End Sub

    ' The program itself, with no tester plugged in: it says so, and its window closing ends it.
    <Fact>
    Public Sub NoTester_ClosesAndEndsProgram()
        Dim info As New ProcessStartInfo("mono", Path.Combine(TesterFixture.Bin, "MemoryPATDownloadUtility.exe"))
        info.UseShellExecute = False
        info.EnvironmentVariables.Remove("WMI_SERIAL_CONTROLLERS")
        Using program As Process = Process.Start(info)
            ' Waits for a window named exactly MemoryPATDownloadUtility and gets its window ID; an
            ' empty answer means none appeared within 30 seconds.
            Dim message As String = Xdotool("search --sync --name ^MemoryPATDownloadUtility$")
            Assert.NotEqual("", message)
            ' Return dismisses the window, after which the program must end by itself with exit
            ' code 0.
            Xdotool("key --window " & message & " Return")
            Assert.True(program.WaitForExit(30000))
            Assert.Equal(0, program.ExitCode)
        End Using
    End Sub

    ''' <summary>
    ''' timeout stops xdotool after 30 seconds, so a search that never matches cannot hang the test.
    ''' The first whitespace-separated word of its output is returned, or an empty string when it
    ''' printed nothing.
    ''' </summary>
    Private Shared Function Xdotool(arguments As String) As String
        Dim info As New ProcessStartInfo("timeout", "30 xdotool " & arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using tool As Process = Process.Start(info)
            ' Reading all output before waiting keeps a full pipe from blocking the tool's exit.
            Dim output As String = tool.StandardOutput.ReadToEnd()
            tool.WaitForExit()
            Return output.Split()(0)
        End Using
    End Function
End Class
