<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Each test runs the program through its start (Program.Main), works the window it opens, then
' closes it. The connection tests need the stand-ins in stubs/ running at the App.config addresses.
Public Class ProgramTests

    Private Shared ReadOnly Green As Color = Color.FromArgb(34, 177, 76)
    Private Shared ReadOnly Red As Color = Color.FromArgb(237, 28, 36)
    ''' <summary>
    ''' Port 18089 is not among the four ports, 18081 to 18084, that the listener in
    ''' stubs/StandIns.vb opens, so a request sent here gets no answer.
    ''' </summary>
    Private Const Unreachable As String = "http://localhost:18089/"

    ' Runs the program, hands its window to job once it is open, and gives back the titles of the
    ' message boxes that were shown (each is closed as it appears).
    Private Shared Function RunProgram(job As Action(Of RendaLia.HMRCPostTest)) As List(Of String)
        ' Both timers raise Tick on the thread running the message loop that Program.Main starts,
        ' so the handlers can read and close forms directly.
        Dim titles As New List(Of String)
        Dim failure As Exception = Nothing
        Dim boxWatcher As New Timer With {.Interval = 100}
        AddHandler boxWatcher.Tick,
            Sub()
                ' Every 100 ms, each open form other than the main window has its title recorded
                ' and is then closed; ToList takes a copy first because closing a form changes
                ' OpenForms during the loop.
                For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) TypeOf f IsNot RendaLia.HMRCPostTest).ToList()
                    titles.Add(box.Text)
                    box.Close()
                Next
            End Sub
        Dim starter As New Timer With {.Interval = 100}
        AddHandler starter.Tick,
            Sub()
                ' The starter stops itself before running the job, so it fires only once even
                ' while the job is still pumping messages through button clicks; Single throws
                ' unless exactly one HMRCPostTest is open.
                starter.Stop()
                Dim window = Application.OpenForms.OfType(Of RendaLia.HMRCPostTest).Single()
                Try
                    job(window)
                Catch ex As Exception
                    ' An exception raised inside Tick would surface in the message loop rather
                    ' than in the test, so it is kept here and rethrown once Main has returned.
                    failure = ex
                End Try
                ' The job may already have closed the window. Ticking NoProxyChk first means the
                ' application proxy checks that can hold a close back (see
                ' CloseChecksTheApplicationProxyNameAndPort) do not block this final close.
                If Not window.IsDisposed Then
                    window.NoProxyChk.Checked = True
                    window.Close()
                End If
            End Sub
        boxWatcher.Start()
        starter.Start()
        ' Main blocks in Application.Run until the window closes, so the timers are disposed and
        ' the failure checked only after the program has ended.
        RendaLia.Program.Main()
        boxWatcher.Dispose()
        starter.Dispose()
        If failure IsNot Nothing Then Throw failure
        Return titles
    End Function

    <Fact>
    Public Sub StartOpensTheWindowWithNoProxyTickedAndTheLicensingServersFromSettings()
        RunProgram(Sub(window)
                       Assert.True(window.Visible)
                       Assert.True(window.NoProxyChk.Checked)
                       Assert.False(window.AppProxyChk.Checked)
                       Assert.False(window.AppProxyTxt.Enabled)
                       Assert.False(window.AppProxyPortTxt.Enabled)
                       ' Main copies these two settings onto the window before showing it, so they
                       ' must match App.config exactly.
                       Assert.Equal(ConfigurationManager.AppSettings("LicServer"), window.LicServer)
                       Assert.Equal(ConfigurationManager.AppSettings("AltLicServer"), window.AltLicServer)
                   End Sub)
    End Sub

    <Fact>
    Public Sub TickingAProxyChoiceUnticksTheOthersAndEnablesOnlyItsOwnFields()
        RunProgram(Sub(window)
                       window.AppProxyChk.Checked = True
                       Assert.False(window.NoProxyChk.Checked)
                       Assert.True(window.AppProxyTxt.Enabled And window.AppProxyPortTxt.Enabled)
                       Assert.False(window.PCProxyTxt.Enabled Or window.PCProxyPortTxt.Enabled)

                       window.PCProxyChk.Checked = True
                       Assert.False(window.AppProxyChk.Checked Or window.NoProxyChk.Checked)
                       Assert.False(window.AppProxyTxt.Enabled Or window.AppProxyPortTxt.Enabled)
                       Assert.True(window.PCProxyTxt.Enabled And window.PCProxyPortTxt.Enabled)

                       ' Unticking the last chosen option falls back to NoProxyChk, which leaves
                       ' both proxy fields disabled.
                       window.PCProxyChk.Checked = False
                       Assert.True(window.NoProxyChk.Checked)
                       Assert.False(window.PCProxyTxt.Enabled Or window.AppProxyTxt.Enabled)
                   End Sub)
    End Sub

    <Fact>
    Public Sub PCProxyLookupShowsThePCsProxyOrDisablesTheOption()
        ' The proxy is set in the process environment before Main runs. The test expects the
        ' window's PC proxy fields to show this host and port, as read through DefaultProxys.
        Environment.SetEnvironmentVariable("http_proxy", "http://pcproxy.example:3128")
        Try
            RunProgram(Sub(window)
                           Assert.Equal("pcproxy.example", window.PCProxyTxt.Text)
                           Assert.Equal("3128", window.PCProxyPortTxt.Text)
                           Assert.True(window.PCProxyChk.Enabled)
                       End Sub)
        Finally
            ' Clearing the variable in Finally means the second run sees no proxy. DefaultProxys
            ' then returns "No Proxy Specified" and "None", and the option is expected to be
            ' disabled.
            Environment.SetEnvironmentVariable("http_proxy", Nothing)
        End Try
        RunProgram(Sub(window)
                       Assert.Equal("No Proxy Specified", window.PCProxyTxt.Text)
                       Assert.Equal("None", window.PCProxyPortTxt.Text)
                       Assert.False(window.PCProxyChk.Enabled)
                   End Sub)
    End Sub

    <Fact>
    Public Sub CloseChecksTheApplicationProxyNameAndPort()
        Dim stillOpen As New List(Of Boolean)
        Dim titles = RunProgram(Sub(window)
                                    window.AppProxyChk.Checked = True
                                    ' An empty name gives "Missing Value", and ports 0 and 65536
                                    ' each give "Invalid Value". Only the last pair lets the
                                    ' window close, which yields the True, True, True, False and
                                    ' three titles asserted below.
                                    For Each entry In {({"", "8080"}), ({"proxy.example", "0"}), ({"proxy.example", "65536"}), ({"proxy.example", "8080"})}
                                        window.AppProxyTxt.Text = entry(0)
                                        window.AppProxyPortTxt.Text = entry(1)
                                        window.ExitBtn.PerformClick()
                                        ' AndAlso stops Visible from being read once the accepted
                                        ' close has disposed the window.
                                        stillOpen.Add(Not window.IsDisposed AndAlso window.Visible)
                                    Next
                                End Sub)
        Assert.Equal({True, True, True, False}, stillOpen)
        Assert.Equal({"Missing Value", "Invalid Value", "Invalid Value"}, titles)
    End Sub

    ''' <summary>
    ''' The licensing server in stubs/ answers 200 with XML whose Error element refuses the serial.
    ''' The window still counts this as success, and the second log line carries the echoed XML.
    ''' </summary>
    <Fact>
    Public Sub LicensingServerPassesOnTheStandInsRefusal()
        Dim log As String() = Nothing
        RunProgram(Sub(window)
                       window.VELROLIXPrimaryBtn.PerformClick()
                       Assert.Equal(Green, window.VELROLIXPrimaryBtn.BackColor)
                       Assert.True(window.LicSuc)
                       log = window.ResultsLst.Items.Cast(Of String).ToArray()
                   End Sub)
        Assert.Equal(2, log.Length)
        Assert.StartsWith("Success: <Root><App><Serial>", log(1))
    End Sub

    <Fact>
    Public Sub LicensingTriesTheAlternateWhenThePrimaryCannotBeReached()
        Dim log As String() = Nothing
        RunProgram(Sub(window)
                       window.LicServer = Unreachable
                       window.VELROLIXPrimaryBtn.PerformClick()
                       Assert.Equal(Green, window.VELROLIXPrimaryBtn.BackColor)
                       log = window.ResultsLst.Items.Cast(Of String).ToArray()
                   End Sub)
        Assert.StartsWith("Failed: ", log(1))
        Assert.EndsWith(ConfigurationManager.AppSettings("AltLicServer"), log(2))
        Assert.StartsWith("Success: ", log(3))
    End Sub

    ''' <summary>
    ''' The transaction engine builds ResponseEndPoint as New Uri(request URL, "poll"). The live
    ''' address therefore resolves to /poll and the test address, under /test/, to /test/poll. Each
    ''' click adds two log lines, so the endpoints sit at indexes 1 and 3.
    ''' </summary>
    <Fact>
    Public Sub HMRCServersPassOnAuthenticationFailureAndLogTheResponseEndPoint()
        Dim log As String() = Nothing
        Dim titles = RunProgram(Sub(window)
                                    window.HMRCLiveBtn.PerformClick()
                                    window.HMRCTestBtn.PerformClick()
                                    Assert.Equal(Green, window.HMRCLiveBtn.BackColor)
                                    Assert.Equal(Green, window.HMRCTestBtn.BackColor)
                                    log = window.ResultsLst.Items.Cast(Of String).ToArray()
                                End Sub)
        Assert.Empty(titles)
        Assert.Equal("Success: http://localhost:18083/poll", log(1))
        Assert.Equal("Success: http://localhost:18083/test/poll", log(3))
    End Sub

    <Fact>
    Public Sub MakingTaxDigitalPassesOnResourceNotFound()
        ' The MTD server always answers 404 with a JSON body, and the window logs that as plain
        ' "Success".
        RunProgram(Sub(window)
                       window.MTDBtn.PerformClick()
                       Assert.Equal(Green, window.MTDBtn.BackColor)
                       Assert.Equal("Success", window.ResultsLst.Items(1))
                   End Sub)
    End Sub

    <Fact>
    Public Sub WrongAnswersAndUnreachableServersTurnTheButtonRed()
        Dim log As String() = Nothing
        ' Pointing the primary at MTDServer returns the 404 JSON, which the licensing test logs as
        ' "Failure" with the body. The unreachable alternate then adds "Failed" at index 3, so the
        ' button turns red and LicSuc is False.
        RunProgram(Sub(window)
                       window.LicServer = ConfigurationManager.AppSettings("MTDServer")
                       window.AltLicServer = Unreachable
                       window.VELROLIXPrimaryBtn.PerformClick()
                       Assert.Equal(Red, window.VELROLIXPrimaryBtn.BackColor)
                       Assert.False(window.LicSuc)
                       log = window.ResultsLst.Items.Cast(Of String).ToArray()
                   End Sub)
        Assert.StartsWith("Failure: {""code"":""MATCHING_RESOURCE_NOT_FOUND""", log(1))
        Assert.StartsWith("Failed: ", log(3))
    End Sub

End Class
