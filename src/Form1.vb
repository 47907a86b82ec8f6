Imports System
Imports System.Text
Imports System.Data
Imports System.Net
Imports System.Net.Sockets
Imports System.Drawing
Imports System.Threading
Imports System.IO

Public Class Form1

    ''' <summary>
    ''' Server host read once from the application config; it feeds the UDP connect, the MP3 stream
    ''' URL and the tooltip texts.
    ''' </summary>
    Shared server As String = ConfigurationManager.AppSettings("StatusServer")
    Shared repeaterInfoUrl As String = ConfigurationManager.AppSettings("RepeaterInfoUrl")

#Region "Variables"

    ''' <summary>
    ''' receivePoint is overwritten by each Receive call with the sender's endpoint; client is the
    ''' single shared UDP socket, replaced when the server announces a new port.
    ''' </summary>
    Shared receivePoint As IPEndPoint
    Shared client As UdpClient

    ''' <summary>
    ''' Built when the form instance is created, from the shared server value: stream port 9744,
    ''' source 1, 32 kbps.
    ''' </summary>
    Dim Mp3Url As String = "http://" & server & ":9744/broadwave.mp3?src=1&kbps=32"

    ''' <summary>
    ''' One status per repeater slot 0–23; each is filled from a 3-bit field, so it can hold 0–7,
    ''' while newGetMap only colours 0–4.
    ''' </summary>
    Dim RepStatus(23) As Integer  '00=0  01=1  10=2  11=3
    Dim repNames(23) As String
    Dim gpsRepeater(23) As String
    Dim GPSCoordinates(23) As String
    ''' <summary>
    ''' Counts AATimer ticks since the last QSO packet; a 260-character packet resets it to 0.
    ''' </summary>
    Dim SquelchClose As Int64
    Dim newGPS(23) As String
    Shared AudioDelay As Int32
    Shared NewPort As Int32
    ''' <summary>
    ''' Gate read by the receive thread: while False, received packets are discarded.
    ''' </summary>
    Shared ConnectToServer As Boolean
    Dim strMapURL As String
    ''' <summary>
    ''' strMapURL is the newest marker URL built; strMAPURLold is the URL last downloaded, and
    ''' clearing it forces the next download.
    ''' </summary>
    Dim strMAPURLold As String
    Dim strMapType As String
    ''' <summary>
    ''' Name of the last repeater seen with status 2; seeing the same name again makes newGetMap
    ''' stop early and defer to the timer.
    ''' </summary>
    Dim strOldrepName As String
    Dim mColor(23) As String
    Dim objImg As Image

    Dim btn1Text As String
    Dim btn2Text As String
    Dim readThread As System.Threading.Thread
    Dim Color As Integer
    Dim GoogleApiCalls As Integer
    Dim toolTip1 As New ToolTip()
    Dim toolTip2 As New ToolTip()
    Dim toolTip3 As New ToolTip()

    ''' <summary>
    ''' True once names and coordinates have been fetched for this connection; every disconnect path
    ''' resets it so they are fetched again.
    ''' </summary>
    Dim RanThis As Boolean = False

    Dim RXStatus As String = "--"
    Dim InUseStatus As String = "--"

    'HIERONDER 2 APIkeys
    Dim GoogleAPI As String = "YOUR_GOOGLE_API_KEY_1"
    Dim GoogleAPI2 As String = "YOUR_GOOGLE_API_KEY_2"
    Dim ApiRnd As Integer = 1

    Dim Jaartal As Integer = System.DateTime.Today.Year
    ''' <summary>
    ''' Deferred-redraw flag: MapUpdateTimer downloads strMapURL on its next tick only if this is
    ''' True, then clears it.
    ''' </summary>
    Dim tt3 As Boolean           'Voor TT3, Map update

#End Region

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The upper bound of Random.Next is exclusive, so this returns 1 or 2 and about half of
        ' the starts switch to the second key.
        If GetRandom(1, 3) = 2 Then
            GoogleAPI = GoogleAPI2
            ApiRnd = 2
        End If
        toolTip1.AutoPopDelay = 1500
        toolTip1.InitialDelay = 750
        toolTip1.ReshowDelay = 5000
        toolTip1.SetToolTip(Button1, "Connect to " & server)

        toolTip2.AutoPopDelay = 1500
        toolTip2.InitialDelay = 750
        toolTip2.ReshowDelay = 5000
        toolTip2.SetToolTip(MapTypeGroupBox, "Choose Map Type")

        toolTip3.AutoPopDelay = 1500
        toolTip3.InitialDelay = 750
        toolTip3.ReshowDelay = 5000
        toolTip3.SetToolTip(MIBENOPictureBox, "Click for more info")
        ConnectToServer = False
        SquelchClose = 0

        AudioGroupBox.Visible = False
        strMapType = "roadmap"
        ' Shows a plain base map without markers until a connection supplies repeater data.
        emptyMap(strMapType)

        VersionLabel.Text = "Version: 1.0.0.3"

        ErrorLabel.Text = ""

        Dim x As Integer

        For x = 0 To 23
            RepStatus(x) = 0
            ' Each slot is reset to 24 NUL characters, the same width as the fields cut from a
            ' 577-character U packet.
            newGPS(x) = New String(vbNullChar, 24)
        Next

        ' Lets the receive thread and timers touch controls without WinForms raising a
        ' cross-thread exception.
        Control.CheckForIllegalCrossThreadCalls = False

        ' Binds the shared socket to local UDP port 5902, the same port number used later by
        ' Button1_Click when it connects to the server.
        client = New UdpClient(5902)
        receivePoint = New IPEndPoint(IPAddress.Any, 0)

        ' Marked as background so the receive loop does not keep the process alive after the form
        ' closes.
        readThread = New System.Threading.Thread(AddressOf WaitForPackets)
        readThread.IsBackground = True
        readThread.Start()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim SendBytesU As Byte()
        Dim x As Integer
        btn1Text = Button1.Text
        ErrorLabel.Text = ""

        ' The button caption doubles as connection state: "Connect" means the form is currently
        ' disconnected.
        If btn1Text = "Connect" Then
            ConnectToServer = True
            Button1.Text = "Disconnect"
            toolTip1.SetToolTip(Button1, "Disconnect from " & server)

            Try
                ' A failed connect only sets the error label; the code still sends the 0xAA byte
                ' and starts all timers.
                client.Connect(server, 5902)
            Catch
                ErrorLabel.Text = "Error: Solbeto server not available"
            End Try

            SendBytesU = Encoding.ASCII.GetBytes("0")
            ' The one-byte buffer is overwritten with 0xAA, the same byte AATimer sends after a
            ' port switch.
            SendBytesU(0) = &HAA

            Try
                client.Send(SendBytesU, SendBytesU.Length)
            Catch
                ErrorLabel.Text = "Error: Solbeto server not available"
            End Try

            AATimer.Enabled = True
            StatusUpdateTimer.Enabled = True
            MapUpdateTimer.Enabled = True
            DisconnectTimer.Enabled = True

            MapTypeGroupBox.Visible = True
            AudioGroupBox.Visible = True
            AxWindowsMediaPlayer1.URL = Mp3Url
            ' Setting URL starts loading the stream; stopping right away leaves playback to the
            ' user's controls.
            AxWindowsMediaPlayer1.Ctlcontrols.stop()

        Else
            Button1.Text = "Connect"
            toolTip1.SetToolTip(Button1, "Connect To " & server)
            ConnectToServer = False

            AATimer.Enabled = False
            StatusUpdateTimer.Enabled = False
            MapUpdateTimer.Enabled = False
            DisconnectTimer.Enabled = False

            ' Clearing these forces the names, coordinates and map to be fetched again on the next
            ' connect.
            RanThis = False
            strMAPURLold = ""

            For x = 0 To 23
                RepStatus(x) = 0
                newGPS(x) = New String(vbNullChar, 24)
            Next

            AudioDelayLabel.Text = "Audio delay: --"
            AppStatusLabel.Text = "App: Disconnected"
            LastinUseLabel.Text = "Last in use: --"
            LastRXActiveLabel.Text = "Last RX Active: --"

            MapTypeGroupBox.Visible = False
            AudioGroupBox.Visible = False
            AxWindowsMediaPlayer1.Ctlcontrols.stop()

            emptyMap(strMapType)

        End If

    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' Swaps only the maptype parameter in the current marker URL; clearing the old URL and
        ' setting tt3 lets the next MapUpdateTimer tick download the new style.
        strMapURL = Replace(strMapURL, "maptype=" & strMapType, "maptype=roadmap")
        strMapType = "roadmap"
        strMAPURLold = ""
        tt3 = True
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        strMapURL = Replace(strMapURL, "maptype=" & strMapType, "maptype=terrain")
        strMapType = "terrain"
        strMAPURLold = ""
        tt3 = True
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        strMapURL = Replace(strMapURL, "maptype=" & strMapType, "maptype=hybrid")
        strMapType = "hybrid"
        strMAPURLold = ""
        tt3 = True
    End Sub

    'receiving repeater status from server
    Private Sub WaitForPackets()
        client.DontFragment = True
        Dim y, x As Integer
        Dim changes As String
        Dim sC As Int32
        Dim changes32 As Long
        Dim RX_data As Byte() = {}

        Do
            Try
                RX_data = client.Receive(receivePoint)
            Catch ex As SocketException
                ' A socket error only shows a message; the loop keeps waiting for the next
                ' datagram.
                Me.Invoke(New MethodInvoker(Sub() ErrorLabel.Text = "Error: Solbeto server not available"))
                Continue Do
            End Try

            ' Decoded with the system default code page; the length checks below count characters
            ' of this string.
            changes = System.Text.Encoding.Default.GetString(RX_data)

            If ConnectToServer = True Then
                ' The packet is handled on the UI thread through Invoke, so this thread waits
                ' until that work, including any map download, finishes.
                Me.Invoke(New MethodInvoker(Sub()
                If Strings.Left(changes, 1) = "U" Then

                    ' 577 = 1 prefix character + 24 slots × 24 characters; slot y starts at
                    ' character 2 + y*24, so slot 1 covers characters 26–49.
                    If Len(changes) = 577 Then

                        For y = 0 To 23
                            newGPS(y) = Mid(changes, 2 + (y * 24), 24)
                            If repNames(y) = "" Then newGPS(y) = ""
                        Next
                        ' The first U packet after connecting triggers the name and coordinate
                        ' downloads.
                        If RanThis = False Then
                            getRepeaterNames()
                            getGPSCoordinates()
                        End If

                    End If
                Else

                    ' The character code of the first character selects the packet's meaning and
                    ' its repeater group.
                    sC = Asc(Strings.Left(changes, 1))

                    If Len(changes) = 260 Then
                        AppStatusLabel.Text = "App: QSO in progress"


                        ' Codes of 64 and above carry the audio delay in their low part: code 70
                        ' gives AudioDelay 6, and the reduced value also picks the group below.
                        If sC >= 64 Then
                            sC = sC - 64
                            AudioDelay = sC
                        End If
                        AudioDelayLabel.Text = "Audio delay: >10s"

                        ' Characters 2–4 form a 24-bit big-endian value: codes 1, 2, 3 give 65536
                        ' + 512 + 3 = 66051.
                        changes32 = Asc(Mid(changes, 2, 1)) * 65536.0     '000000	65535 0
                        changes32 = changes32 + (Asc(Mid(changes, 3, 1)) * 256.0)     '000000	65280 255
                        changes32 = changes32 + (Asc(Mid(changes, 4, 1)))        '011111  0255 127

                        ' The 24 bits are split into eight 3-bit fields, lowest field first into x
                        ' = 7; sC Mod 3 picks the group, so 0 maps to slots 0–7, 1 to 8–15 and 2
                        ' to 16–23.
                        For x = 7 To 0 Step -1
                            RepStatus(x + ((sC Mod 3) * 8)) = changes32 And &H7  'And &H7 is maybe more efficiënt
                            changes32 = changes32 \ 8               '3bits shift
                        Next
                        newGetMap()
                        ' Restarts the 25-tick countdown in AATimer_Tick that masks the statuses.
                        SquelchClose = 0

                    ElseIf Len(changes) > 3 Then
                        ' Shorter packets with a selector code below 53 are status updates without
                        ' a QSO; the rest are treated as port announcements.
                        If sC < 53 Then
                            AppStatusLabel.Text = "App: Listening..."

                            changes32 = Asc(Mid(changes, 2, 1)) * 65536.0     '000000	65535 0
                            changes32 = changes32 + (Asc(Mid(changes, 3, 1)) * 256.0)     '000000	65280 255
                            changes32 = changes32 + (Asc(Mid(changes, 4, 1)))        '011111  0255 127

                            For x = 7 To 0 Step -1
                                RepStatus(x + ((sC Mod 3) * 8)) = changes32 And &H7  'And &H7 is maybe more efficiënt
                                changes32 = changes32 \ 8               '3bits shift
                            Next
                            newGetMap()


                        Else
                            ' Val reads the leading digits of the text, so a packet starting
                            ' "5960" yields 5960.
                            NewPort = Val(changes)

                            ' Only ports 5950–5999 are accepted; because client is shared, the
                            ' next Receive in this loop uses the new socket.
                            If NewPort > 5949 And NewPort < 6000 Then
                                client.Close()
                                client = New UdpClient(NewPort)
                                client.Connect(server, NewPort)
                            End If

                        End If
                    End If
                End If
                End Sub))
            Else
                ' While disconnected, each packet read is dropped and the loop pauses 500 ms.
                Thread.Sleep(500)
            End If

        Loop While Len(RX_data.ToString) > 0


    End Sub

    Private Sub AATimer_Tick(sender As Object, e As EventArgs) Handles AATimer.Tick
        Dim x As Integer

        ' The 0xAA keep-alive is sent on each tick only after a port switch has been accepted.
        If NewPort > 5949 And NewPort < 6000 Then
            Dim SendBytesU As Byte() = Encoding.ASCII.GetBytes("0")
            SendBytesU(0) = &HAA
            client.Send(SendBytesU, SendBytesU.Length)
        End If

        ' The counter stops at 25; on reaching it each status is ANDed with 12, which with 3-bit
        ' values keeps only bit 4, so 6 becomes 4 and 1, 2 or 3 become 0.
        If SquelchClose < 25 Then
            SquelchClose = SquelchClose + 1
            If SquelchClose = 25 Then
                For x = 0 To 23
                    RepStatus(x) = RepStatus(x) And 12
                Next
            End If
        End If
    End Sub


    Private Sub emptyMap(objMapType As Object)
        ' The local strMapURL shadows the field, so the marker URL kept for MapUpdateTimer is left
        ' intact; this uses the key chosen at load.
        Dim strMapURL As String = ConfigurationManager.AppSettings("StaticMapUrl") & "?center=Meppel,NL&zoom=8&scale=2&size=640x640&maptype=" & objMapType & "&format=png&key=" & GoogleAPI

        Try
            ' The whole PNG is downloaded into memory and decoded into a Bitmap.
            objImg = New Bitmap(New MemoryStream(New System.Net.WebClient().DownloadData(strMapURL)))
            PictureBox1.Image = objImg
        Catch
            ErrorLabel.Text = "Error: Google API not available"
        End Try
    End Sub

    'Getting repeater names for GMap
    Private Sub getRepeaterNames()
        Dim str As String

        AppStatusLabel.Text = "App: Getting Repeater names"
        RanThis = True

        ' This local WebClient shadows the shared UDP client inside this method.
        Dim client As New System.Net.WebClient()

        Try

            ErrorLabel.Text = ""
            str = client.DownloadString(repeaterInfoUrl & "repeaters.asp")
            ' The reply is split on commas and replaces the whole array, so repNames takes the
            ' length of the reply.
            repNames = Split(str, ",")

        Catch
            ErrorLabel.Text = "Error: Repeaterdata not available"
        End Try

    End Sub

    Private Sub getGPSCoordinates()
        Dim str As String
        AppStatusLabel.Text = "App: Getting GPS Coordinates"
        RanThis = True
        Dim client As New System.Net.WebClient()

        Try

            ErrorLabel.Text = ""
            str = client.DownloadString(repeaterInfoUrl & "gps.asp")
            ' Split on semicolons; each entry is inserted unchanged as a marker location in
            ' newGetMap.
            GPSCoordinates = Split(str, ";")

        Catch
            ErrorLabel.Text = "Error: GPS data not available"

        End Try

    End Sub

    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        ConnectToServer = False
        AATimer.Enabled = False
        ' Stops the receive thread before its socket is closed.
        readThread.Abort()
        client.Close()
    End Sub

    Private Sub player_MediaError(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_MediaErrorEvent) Handles AxWindowsMediaPlayer1.MediaError

        Try

            ' Cast the media object to IWMPMedia2 and get the error information
            ' through its Error property.
            Dim pMedia As WMPLib.IWMPMedia2 = CType(e.pMediaObject, WMPLib.IWMPMedia2)
            Dim MediaErrorItem As WMPLib.IWMPErrorItem = pMedia.Error

            MessageBox.Show("Media error " & _
                MediaErrorItem.errorCode.ToString("X") & " in " & _
                pMedia.sourceURL)

        Catch ex As InvalidCastException
            MessageBox.Show("Player error.")
        End Try

    End Sub

    Private Sub newGetMap()
        Dim strNewGPS(23) As String

        ' The label is set only between connecting and the first name download.
        If RanThis = False Then
            If ConnectToServer = True Then
                AppStatusLabel.Text = "App: Plotting map"
            End If
        End If

        Dim x As Integer
        If ConnectToServer = True Then
            For x = 0 To 23
                ' Status values 5–7 match no case, so that slot keeps its previous colour.
                Select Case RepStatus(x)
                    Case 0
                        mColor(x) = "black"
                    Case 1
                        mColor(x) = "green"
                        RXStatus = repNames(x)
                    Case 2
                        mColor(x) = "0x00ff00"
                        InUseStatus = repNames(x)
                        ' The same repeater reported in use again sets tt3 and exits before the
                        ' URL is rebuilt, so MapUpdateTimer works with the previous strMapURL.
                        If repNames(x) = strOldrepName Then
                            tt3 = True
                            Exit Sub
                        End If
                        strOldrepName = repNames(x)

                    Case 3
                        mColor(x) = "red"
                    Case 4
                        mColor(x) = "blue"
                End Select
            Next

            'New Url style, same URL with multipath extention with repeater GPS coordinates Let's start
            Dim strURL As String
            Dim y As Integer
            ' The marker map always uses the second key, while emptyMap uses the one chosen at
            ' load.
            strURL = ConfigurationManager.AppSettings("StaticMapUrl") & "?center=Meppel,NL&zoom=8&scale=2&size=640x640&maptype=" & strMapType & "&format=png&key=" & GoogleAPI2
            Dim objStringBuilder As New System.Text.StringBuilder()
            objStringBuilder.Append(strURL)

            'For loop to add extra parts to existing URL
            For y = 0 To 23
                'Generate New MapURL
                gpsRepeater(y) = "&markers=color:" & mColor(y) & "%7Clabel:" & Strings.Left(repNames(y), 1) & "%7C" & GPSCoordinates(y)
                'Add multipath extention to URL
                objStringBuilder.Append(gpsRepeater(y))
            Next
            'Create New MapURL as you go
            strMapURL = objStringBuilder.ToString()

            ' Downloads only when the URL changed and no deferred redraw is already pending.
            If strMapURL <> strMAPURLold And tt3 = False Then

                'Only grab HTTPS map from Google If one input is RX Active (green) -directly or by TT3-
                If InStr(strMapURL, "0x00ff00") <> 0 Then
                    Try
                        objImg = New Bitmap(New MemoryStream(New System.Net.WebClient().DownloadData(strMapURL)))
                        GoogleApiCalls = GoogleApiCalls + 1
                        GoogleApiCounter.Text = "GoogleApiCounter: " & GoogleApiCalls
                        Console.WriteLine(strMapURL)
                        'Only plot Map once connected to server ==>> Otherwise a map may be shown blacked when a "Disconnect > Connect"
                        If ConnectToServer = True Then
                            PictureBox1.Image = objImg
                        End If
                        strMAPURLold = strMapURL
                    Catch
                        ErrorLabel.Text = "Error: Google API not available"
                    End Try
                Else
                    'If no input is RX Active (green) -not directly, not by TT3- ignore URL
                    tt3 = True
                    Exit Sub
                End If
            End If
        End If

    End Sub

    Private Sub MIBENOPictureBox_Click(sender As Object, e As EventArgs) Handles MIBENOPictureBox.Click
        MsgBox("(c) " & Jaartal & " Solbeto - Meer info via: info@viewer.example", MsgBoxStyle.Information)
    End Sub

    Private Sub VersionLabel_Click(sender As Object, e As EventArgs) Handles VersionLabel.Click
        ' Clicking the version label toggles the visibility of the API call counter.
        If GoogleApiCounter.Visible = False Then
            GoogleApiCounter.Visible = True
        Else
            GoogleApiCounter.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The first tick ends the session with the same reset as the Disconnect branch of
    ''' Button1_Click, so the timer's interval sets the maximum session length.
    ''' </summary>
    Private Sub DisconnectTimer_Tick(sender As Object, e As EventArgs) Handles DisconnectTimer.Tick
        Dim x As Integer
        Button1.Text = "Connect"
        toolTip1.SetToolTip(Button1, "Connect To " & server)
        ConnectToServer = False

        AATimer.Enabled = False
        StatusUpdateTimer.Enabled = False
        MapUpdateTimer.Enabled = False
        DisconnectTimer.Enabled = False

        RanThis = False
        strMAPURLold = ""

        For x = 0 To 23
            RepStatus(x) = 0
            newGPS(x) = New String(vbNullChar, 24)
        Next

        AudioDelayLabel.Text = "Audio delay: --s"
        AppStatusLabel.Text = "App: Time limit disconnected"
        LastinUseLabel.Text = "Last in use: --"
        LastRXActiveLabel.Text = "Last RX Active: --"

        MapTypeGroupBox.Visible = False
        AudioGroupBox.Visible = False
        AxWindowsMediaPlayer1.Ctlcontrols.stop()

        emptyMap(strMapType)

    End Sub

    ''' <summary>
    ''' Shows the names last recorded by newGetMap for statuses 1 and 2.
    ''' </summary>
    Private Sub StatusUpdateTimer_Tick(sender As Object, e As EventArgs) Handles StatusUpdateTimer.Tick
        LastinUseLabel.Text = "Last in use: " & InUseStatus
        LastRXActiveLabel.Text = "Last RX active: " & RXStatus
    End Sub

    Private Sub MapUpdateTimer_Tick(sender As Object, e As EventArgs) Handles MapUpdateTimer.Tick

        ' Downloads only when a redraw was requested and the URL differs from the last one shown;
        ' tt3 is cleared on every tick, so each request gets one attempt.
        If tt3 = True Then
            If strMapURL <> strMAPURLold Then
                AppStatusLabel.Text = "App: Plotting map"
                Try
                    objImg = New Bitmap(New MemoryStream(New System.Net.WebClient().DownloadData(strMapURL)))

                    'Only plot Map once connected to server ==>> Otherwise a map may be shown blacked when a "Disconnect > Connect"
                    If ConnectToServer = True Then
                        PictureBox1.Image = objImg
                    End If
                    strMAPURLold = strMapURL
                    GoogleApiCalls = GoogleApiCalls + 1
                    GoogleApiCounter.Text = "GoogleApiCounter: " & GoogleApiCalls
                Catch
                    ErrorLabel.Text = "Error: Google API not available"
                End Try
            End If
        End If
        tt3 = False
    End Sub

    Public Function GetRandom(ByVal Min As Integer, ByVal Max As Integer) As Integer
        ' Static keeps one Random across calls so repeated calls don't reseed it.
        Static Generator As System.Random = New System.Random()
        Return Generator.Next(Min, Max)
    End Function

End Class
