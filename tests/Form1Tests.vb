' The jobs of UDPClient2, each through Form1 as the program shows it, with the stand-in servers
' (stubs/StandInServer) as its peer where the job needs one, at the addresses in the tests' settings.
Imports System.Configuration
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests
    Implements IDisposable

    Dim form As New Form1()
    ''' <summary>
    ''' Filled on the process's output-reading thread and read on the test thread, hence every
    ''' access takes SyncLock said.
    ''' </summary>
    ReadOnly said As New List(Of String)       'what the stand-in printed
    Dim standIn As Process

    Sub StartStandIn()
        ' Runs StandInServer.exe from the test output folder under mono, the path quoted so spaces
        ' in it survive.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StandInServer.exe") & """")
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        standIn = Process.Start(info)
        AddHandler standIn.OutputDataReceived, Sub(sender, e)
                                                   SyncLock said
                                                       If e.Data IsNot Nothing Then said.Add(e.Data)
                                                   End SyncLock
                                               End Sub
        standIn.BeginOutputReadLine()
        WaitFor(Function() StandInSaid("Stand-in servers on"))
    End Sub

    'A line typed on the stand-in's standard input
    Sub Say(ByVal line As String)
        standIn.StandardInput.WriteLine(line)
    End Sub

    Function StandInSaid(ByVal text As String, Optional ByVal times As Integer = 1) As Boolean
        SyncLock said
            ' Counts matching lines, so times = 2 waits for a second occurrence of the same line.
            Return said.FindAll(Function(line) line.Contains(text)).Count >= times
        End SyncLock
    End Function

    'The last map the program asked for
    Function LastMap() As String
        SyncLock said
            ' The newest request, or Nothing before the program has asked for any map.
            Return said.FindLast(Function(line) line.StartsWith("HTTP GET /staticmap"))
        End SyncLock
    End Function

    Sub WaitForMap(ByVal text As String)
        WaitFor(Function() LastMap() IsNot Nothing AndAlso LastMap().Contains(text))
    End Sub

    'Lets the window's thread work until the condition holds
    Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10)
        Dim timeout As DateTime = DateTime.Now.AddSeconds(seconds)
        ' DoEvents pumps the window's messages on this thread, so Form1's timers, posted calls and
        ' handlers run while the test waits.
        Do Until condition() OrElse DateTime.Now > timeout
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        SyncLock said
            Assert.True(condition(), "timed out; the stand-in said:" & vbLf & String.Join(vbLf, said))
        End SyncLock
    End Sub

    Function Find(Of T As Control)(ByVal name As String) As T
        ' Searches child controls too, so controls inside group boxes are found; an unknown name
        ' throws on the (0) index.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Function Text(ByVal name As String) As String
        Return Find(Of Control)(name).Text
    End Function

    Sub Connect()
        form.Show()
        Find(Of Button)("Button1").PerformClick()
        ' A connect counts as done once a map with markers has been requested, which needs the UDP
        ' answer and both repeater-info fetches.
        WaitForMap("markers=")
    End Sub

    'A click of the mouse on a label or a picture
    Sub Click(ByVal name As String)
        ' Labels and picture boxes have no PerformClick, so the protected OnClick is called by
        ' reflection to raise Click.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Find(Of Control)(name), New Object() {EventArgs.Empty})
    End Sub

    Function Timer(ByVal name As String) As Windows.Forms.Timer
        ' Read through a non-public instance property of that name, so a test can shorten the
        ' timer's Interval.
        Return CType(GetType(Form1).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), Windows.Forms.Timer)
    End Function

    Sub SetShared(ByVal name As String, ByVal value As Object)
        ' Shared fields outlive each form, so every test that sets one resets it in Dispose or a
        ' Finally block.
        GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, value)
    End Sub

    'Does what shows a message box, and gives the box's text once it is closed
    Function MessageBoxText(ByVal show As Action) As String
        Dim boxText As String = Nothing
        Using closer As New Windows.Forms.Timer()
            AddHandler closer.Tick, Sub()
                                        For Each box As Form In Application.OpenForms
                                            If box IsNot form Then
                                                ' Reads the private msgbox_text field of the box's
                                                ' form class, then closes the box through its own
                                                ' message queue.
                                                boxText = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                                box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
                                            End If
                                        Next
                                    End Sub
            closer.Interval = 100
            closer.Start()
            ' A modal box keeps show() from returning, but the timer still ticks inside the box's
            ' message loop and closes it; a box posted later is caught by the WaitFor pumping
            ' below.
            show()
            WaitFor(Function() boxText IsNot Nothing)
        End Using
        Return boxText
    End Function

    'Whether a socket holds UDP port 5902 on every address, as the program's does (Mono lets every
    'socket reuse an address, so a second bind would not tell)
    Function PortTaken() As Boolean
        Return File.ReadAllText("/proc/net/udp").Contains(" 00000000:170E ")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not form.IsDisposed Then form.Close()
        If standIn IsNot Nothing Then
            standIn.Kill()
            standIn.WaitForExit()
        End If
        ' The port test changes this shared field, so it goes back to 0 for the tests that follow.
        SetShared("NewPort", 0)
    End Sub

    <Fact>
    Public Sub StartShowsTheEmptyWindowAndListensOnPort5902()
        form.Show()
        Assert.Equal("Version: 1.0.0.3", Text("VersionLabel"))
        Assert.Equal("", Text("ErrorLabel"))
        Assert.False(Find(Of GroupBox)("MapTypeGroupBox").Visible)
        Assert.False(Find(Of GroupBox)("AudioGroupBox").Visible)
        Assert.NotNull(Find(Of PictureBox)("PictureBox1").Image)
        ' The port is taken as soon as the window shows, before any connect.
        Assert.True(PortTaken())
    End Sub

    <Fact>
    Public Sub ConnectSendsAAShowsTheBoxesAndHandsTheStreamToThePlayer()
        StartStandIn()
        Connect()
        ' The AA comes from the program's own port 5902, the socket it also receives on.
        Assert.True(StandInSaid("UDP 5902 from 127.0.0.1:5902: AA"))
        Assert.Equal("Disconnect", Text("Button1"))
        Assert.True(Find(Of GroupBox)("MapTypeGroupBox").Visible)
        Assert.True(Find(Of GroupBox)("AudioGroupBox").Visible)
        Dim stream As String = "http://" & ConfigurationManager.AppSettings("StatusServer") & ":9744/broadwave.mp3?src=1&kbps=32"
        Assert.Equal(stream, Find(Of AxWMPLib.AxWindowsMediaPlayer)("AxWindowsMediaPlayer1").URL)
        WaitFor(Function() StandInSaid("HTTP GET /broadwave.mp3"))
        Assert.Equal("", Text("ErrorLabel"))
    End Sub

    <Fact>
    Public Sub UPacketFetchesTheRepeatersNamesAndPositionsForTheMarkers()
        StartStandIn()
        Connect()
        Assert.True(StandInSaid("HTTP GET /viewer/repeaters.asp"))
        Assert.True(StandInSaid("HTTP GET /viewer/gps.asp"))
        ' Right after connect every repeater is at state 0, which the map draws as black markers
        ' at the positions from gps.asp.
        Assert.Contains("markers=color:black|label:A|52.7312,6.0214", LastMap())
        Assert.Contains("markers=color:black|label:Z|52.5689,6.4477", LastMap())
    End Sub

    <Fact>
    Public Sub StatePacketsColourTheMarkersAndNameTheLastRepeaters()
        StartStandIn()
        Connect()
        Dim picture As PictureBox = Find(Of PictureBox)("PictureBox1")
        Dim shown As Drawing.Image = picture.Image
        Say("3 1")
        Say("20 4")
        ' State 1 draws green and state 4 blue; repeater 3 is labelled D and repeater 20 U.
        WaitForMap("color:blue|label:U")
        Assert.Contains("color:green|label:D", LastMap())
        WaitFor(Function() picture.Image IsNot shown)
        WaitFor(Function() Text("LastRXActiveLabel") = "Last RX active: Dunhove")

        'Repeater 13 is the sixth of group 1: its state 2 sets the byte 128 in the QSO packet
        Say("13 2")
        ' Group 1 with only repeater 13 at 2 gives bits 2 × 8² = 128, so the packet is 65, 0, 0,
        ' 128 padded to 260 bytes; D keeps the green of the earlier packet.
        WaitForMap("color:0x00ff00|label:N")
        Assert.Contains("color:green|label:D", LastMap())
        Assert.Equal("App: QSO in progress", Text("AppStatusLabel"))
        Assert.Equal("Audio delay: >10s", Text("AudioDelayLabel"))
        WaitFor(Function() Text("LastinUseLabel") = "Last in use: Noordhaar")

        'The map API down: its error shows, from the map timer and from the packet of a new QSO
        Say("map off")
        Say("13 0")
        WaitFor(Function() Text("ErrorLabel") = "Error: Google API not available")
        ' Clearing the label makes the next wait prove that the packet for repeater 14 set the
        ' error again.
        Find(Of Label)("ErrorLabel").Text = ""
        Say("14 2")
        WaitFor(Function() Text("ErrorLabel") = "Error: Google API not available")
    End Sub

    <Fact>
    Public Sub PortPacketMovesTheProgramToTheNewPort()
        StartStandIn()
        Connect()
        Say("port 6001")
        Say("3 1")
        WaitForMap("color:green|label:D")
        Say("port 5950")
        WaitFor(Function() StandInSaid("UDP 5950 from 127.0.0.1:5950: AA", 2))
        Say("4 1")
        WaitForMap("color:green|label:E")
    End Sub

    <Fact>
    Public Sub SquelchCloseAfter25SecondsKeepsOnlyBlue()
        StartStandIn()
        Connect()
        Say("3 1")
        Say("4 4")
        WaitForMap("color:blue|label:E")
        ' A 10 ms interval lets the program's 25-second squelch limit pass within the one-second
        ' wait below.
        Timer("AATimer").Interval = 10
        Dim later As DateTime = DateTime.Now.AddSeconds(1)
        WaitFor(Function() DateTime.Now > later)
        Say("20 1")
        WaitForMap("color:green|label:U")
        ' The packet for repeater 20 carries group 2 only, so D's state 1 is not sent again and
        ' its black comes from the program's own time limit.
        Assert.Contains("color:black|label:D", LastMap())
        Assert.Contains("color:blue|label:E", LastMap())
    End Sub

    <Fact>
    Public Sub MapTypeFetchesTheMapAgainWithThatType()
        StartStandIn()
        Connect()
        Say("13 2")
        WaitForMap("color:0x00ff00|label:N")
        ' RadioButton2 chooses terrain, and the map is requested again with the same markers.
        Find(Of RadioButton)("RadioButton2").PerformClick()
        WaitForMap("maptype=terrain")
        Assert.Contains("color:0x00ff00|label:N", LastMap())
    End Sub

    <Fact>
    Public Sub DisconnectAndTheTimeLimitResetTheWindow()
        StartStandIn()
        Connect()
        Say("3 1")
        WaitFor(Function() Text("LastRXActiveLabel") = "Last RX active: Dunhove")
        Find(Of Button)("Button1").PerformClick()
        Assert.Equal("App: Disconnected", Text("AppStatusLabel"))
        Assert.Equal("Last RX Active: --", Text("LastRXActiveLabel"))
        Assert.Equal("Connect", Text("Button1"))
        Assert.False(Find(Of GroupBox)("MapTypeGroupBox").Visible)
        ' After a disconnect the map is requested without markers.
        Assert.DoesNotContain("markers=", LastMap())

        Connect()
        ' A 50 ms interval makes the program's connection time limit run out almost at once.
        Timer("DisconnectTimer").Interval = 50
        WaitFor(Function() Text("AppStatusLabel") = "App: Time limit disconnected")
        Assert.Equal("Connect", Text("Button1"))
        Assert.Equal("Last in use: --", Text("LastinUseLabel"))
        Assert.False(Find(Of GroupBox)("AudioGroupBox").Visible)
        Assert.DoesNotContain("markers=", LastMap())
    End Sub

    <Fact>
    Public Sub LogoShowsTheCopyrightAndVersionTogglesTheCounter()
        form.Show()
        ' The year in the expected text comes from today's date.
        Assert.Equal("(c) " & DateTime.Today.Year & " Solbeto - Meer info via: info@viewer.example", MessageBoxText(Sub() Click("MIBENOPictureBox")))
        Click("VersionLabel")
        Assert.True(Find(Of Label)("GoogleApiCounter").Visible)
        ' The counter reads 0 because no map has been requested without a connect.
        Assert.Equal("GoogleApiCounter: 0", Text("GoogleApiCounter"))
        Click("VersionLabel")
        Assert.False(Find(Of Label)("GoogleApiCounter").Visible)
    End Sub

    <Fact>
    Public Sub CloseEndsTheReceiveThreadAndTheSocket()
        form.Show()
        ' The receive thread is read from the private readThread field, as the form has no public
        ' handle to it.
        Dim receiveThread As Thread = CType(GetType(Form1).GetField("readThread", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), Thread)
        Assert.True(receiveThread.IsAlive)
        form.Close()
        WaitFor(Function() Not receiveThread.IsAlive)
        Assert.False(PortTaken())
    End Sub

    <Fact>
    Public Sub ServersDownShowTheirErrors()
        ' The field initializer's form is disposed and the shared server changed before a new
        ' Form1 is built, so the new form uses a host name that never resolves.
        form.Dispose()
        SetShared("server", "nohost.invalid")
        Try
            form = New Form1()
            form.Show()
            Dim box As String = MessageBoxText(Sub() Find(Of Button)("Button1").PerformClick())
            Assert.Equal("Error: Solbeto server not available", Text("ErrorLabel"))
            ' The hex code is the failing request's HResult, as the stub player reports it.
            Assert.Matches("^Media error [0-9A-F]+ in http://nohost.invalid:9744/broadwave.mp3\?src=1&kbps=32$", box)
            Find(Of Button)("Button1").PerformClick()
            Assert.Equal("Error: Google API not available", Text("ErrorLabel"))

            'The status server's host up, nothing on its port
            SetShared("server", ConfigurationManager.AppSettings("StatusServer"))
            MessageBoxText(Sub() Find(Of Button)("Button1").PerformClick())
            WaitFor(Function() Text("ErrorLabel") = "Error: Solbeto server not available")
        Finally
            SetShared("server", ConfigurationManager.AppSettings("StatusServer"))
        End Try
    End Sub

    <Fact>
    Public Sub RepeaterInfoSiteDownShowsItsError()
        SetShared("repeaterInfoUrl", ConfigurationManager.AppSettings("RepeaterInfoUrl") & "missing/")
        Try
            StartStandIn()
            form.Show()
            Find(Of Button)("Button1").PerformClick()
            WaitFor(Function() StandInSaid("HTTP GET /viewer/missing/gps.asp"))
            WaitFor(Function() Text("ErrorLabel") = "Error: GPS data not available")
            ' The names were requested as well, before the error showed.
            Assert.True(StandInSaid("HTTP GET /viewer/missing/repeaters.asp"))
        Finally
            SetShared("repeaterInfoUrl", ConfigurationManager.AppSettings("RepeaterInfoUrl"))
        End Try
    End Sub

End Class
