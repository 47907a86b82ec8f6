' Stand-in for the three servers UDPClient2 talks to, which can't be had here: the repeater-status server
' (UDP port 5902, the port it moves the program to, and the audio stream on HTTP port 9744), the
' repeater-info site (repeaters.asp, gps.asp) and the static-map API (a PNG with a coloured marker per repeater).
' It listens on 127.0.0.2, takes 24 made-up repeaters from repeaters.txt and the states from lines typed
' on its standard input: "<repeater 0-23> <state 0-4>", "port <n>" (it moves along within 5950-5999, where the
' program moves) or "map off"/"map on" (the map API answers 503 while off). It prints what it receives.
Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module StandInServer

    Const Host As String = "127.0.0.2"

    Dim names(23) As String
    Dim positions(23) As String
    Dim states(23) As Integer
    Dim sockets As New Dictionary(Of Integer, UdpClient)
    Dim program As IPEndPoint          'where the program's last 0xAA came from
    Dim programSocket As UdpClient     'and the socket it came in on
    Dim mapOff As Boolean

    Sub Main()
        Dim lines As String() = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "repeaters.txt"))
        For x = 0 To 23
            names(x) = lines(x).Split(";"c)(0)
            positions(x) = lines(x).Split(";"c)(1)
        Next

        Listen(5902)
        Dim http As New HttpListener()
        http.Prefixes.Add("http://" & Host & ":9744/")
        http.Start()
        StartThread(Sub() ServeHttp(http))
        Console.WriteLine("Stand-in servers on " & Host & ": UDP 5902, HTTP 9744. Type ""<repeater 0-23> <state 0-4>"", ""port <n>"" or ""map off|on"".")

        Dim line As String = Console.ReadLine()
        Do While line IsNot Nothing
            SyncLock states
                Command(line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
            End SyncLock
            line = Console.ReadLine()
        Loop
    End Sub

    Sub StartThread(ByVal work As ThreadStart)
        Dim thread As New Thread(work)
        thread.IsBackground = True
        thread.Start()
    End Sub

    Sub Command(ByVal words As String())
        Dim repeater, value As Integer
        If words.Length = 2 AndAlso words(0) = "map" Then
            mapOff = (words(1) = "off")
        ElseIf words.Length <> 2 OrElse Not Integer.TryParse(words(1), value) Then
            Console.WriteLine("? Type ""<repeater 0-23> <state 0-4>"", ""port <n>"" or ""map off|on"".")
        ElseIf words(0) = "port" Then
            Send(Encoding.ASCII.GetBytes(CStr(value)))
            If value < 5950 OrElse value > 5999 Then Return
            Listen(value)
            If program IsNot Nothing Then program = New IPEndPoint(program.Address, value)
            programSocket = sockets(value)
        ElseIf Integer.TryParse(words(0), repeater) AndAlso repeater >= 0 AndAlso repeater <= 23 AndAlso value >= 0 AndAlso value <= 4 Then
            states(repeater) = value
            Send(GroupPacket(repeater \ 8))
        Else
            Console.WriteLine("? Repeaters are 0-23, states 0-4.")
        End If
    End Sub

    Sub Listen(ByVal port As Integer)
        If sockets.ContainsKey(port) Then Return
        Dim socket As New UdpClient()
        socket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        socket.Client.Bind(New IPEndPoint(IPAddress.Parse(Host), port))
        sockets(port) = socket
        StartThread(Sub() Receive(socket, port))
    End Sub

    Sub Receive(ByVal socket As UdpClient, ByVal port As Integer)
        Do
            Dim from As New IPEndPoint(IPAddress.Any, 0)
            Dim data As Byte() = socket.Receive(from)
            Console.WriteLine("UDP " & port & " from " & from.ToString() & ": " & BitConverter.ToString(data))
            If data.Length = 1 AndAlso data(0) = &HAA Then
                SyncLock states
                    program = from
                    programSocket = socket
                    'A connect (on 5902) is answered with the positions and every group's states
                    If port = 5902 Then
                        Dim packet As New StringBuilder("U")
                        For Each position In positions
                            packet.Append(position.PadRight(24))
                        Next
                        Send(Encoding.ASCII.GetBytes(packet.ToString()))
                        For group = 0 To 2
                            Send(GroupPacket(group))
                        Next
                    End If
                End SyncLock
            End If
        Loop
    End Sub

    'First byte the group ("0"-"2"), or 64 + the group while one of its repeaters is in use;
    'then 3 bits a repeater, the group's first repeater highest. An in-use packet is 260 bytes long.
    Function GroupPacket(ByVal group As Integer) As Byte()
        Dim bits As Integer = 0
        Dim inUse As Boolean = False
        For x = group * 8 To group * 8 + 7
            bits = bits * 8 + states(x)
            If states(x) = 2 Then inUse = True
        Next
        Dim packet(If(inUse, 259, 3)) As Byte
        packet(0) = CByte(If(inUse, 64, Asc("0"c)) + group)
        packet(1) = CByte(bits \ 65536)
        packet(2) = CByte((bits \ 256) And 255)
        packet(3) = CByte(bits And 255)
        Return packet
    End Function

    Sub Send(ByVal packet As Byte())
        If program Is Nothing Then
            Console.WriteLine("(no program connected yet: nothing sent)")
        Else
            programSocket.Send(packet, packet.Length, program)
        End If
    End Sub

    Sub ServeHttp(ByVal http As HttpListener)
        Do
            Dim context As HttpListenerContext = http.GetContext()
            Dim request As HttpListenerRequest = context.Request
            Console.WriteLine("HTTP " & request.HttpMethod & " " & Uri.UnescapeDataString(request.Url.PathAndQuery))
            Dim body As Byte()
            Select Case request.Url.AbsolutePath
                Case "/viewer/repeaters.asp"
                    body = Encoding.ASCII.GetBytes(String.Join(",", names))
                Case "/viewer/gps.asp"
                    body = Encoding.ASCII.GetBytes(String.Join(";", positions))
                Case "/staticmap"
                    If mapOff Then
                        body = New Byte() {}
                        context.Response.StatusCode = 503
                    Else
                        body = Map(request.QueryString)
                        context.Response.ContentType = "image/png"
                    End If
                Case "/broadwave.mp3"
                    body = New Byte(4095) {}
                    context.Response.ContentType = "audio/mpeg"
                Case Else
                    body = New Byte() {}
                    context.Response.StatusCode = 404
            End Select
            context.Response.ContentLength64 = body.Length
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub

    'A PNG of the asked size, its background by maptype, each "markers=color:C|label:L|lat,lng" drawn in
    'its colour with its label, placed by lat,lng within the markers' bounding box.
    Function Map(ByVal query As NameValueCollection) As Byte()
        Dim size As String() = If(query("size"), "640x640").Split("x"c)
        Dim width As Integer = CInt(size(0))
        Dim height As Integer = CInt(size(1))
        Dim markers As New List(Of String())
        For Each marker In If(query.GetValues("markers"), New String() {})
            Dim parts As String() = marker.Split("|"c)
            If parts.Length = 3 AndAlso parts(2).Contains(",") Then markers.Add(parts)
        Next
        Dim lats = markers.Select(Function(m) Double.Parse(m(2).Split(","c)(0), Globalization.CultureInfo.InvariantCulture)).ToList()
        Dim lngs = markers.Select(Function(m) Double.Parse(m(2).Split(","c)(1), Globalization.CultureInfo.InvariantCulture)).ToList()

        Using image As New Bitmap(width, height), graphics As Graphics = Graphics.FromImage(image), stream As New MemoryStream()
            Select Case query("maptype")
                Case "terrain" : graphics.Clear(Color.FromArgb(214, 227, 195))
                Case "hybrid" : graphics.Clear(Color.FromArgb(74, 90, 58))
                Case Else : graphics.Clear(Color.FromArgb(229, 227, 223))
            End Select
            For x = 0 To markers.Count - 1
                Dim colour As String = markers(x)(0).Replace("color:", "")
                Dim fill As Color = If(colour.StartsWith("0x"), Color.FromArgb(&HFF000000 Or Convert.ToInt32(colour.Substring(2), 16)), Color.FromName(colour))
                Dim left As Single = 20 + CSng((lngs(x) - lngs.Min()) / Math.Max(lngs.Max() - lngs.Min(), 0.000001) * (width - 40))
                Dim top As Single = 20 + CSng((lats.Max() - lats(x)) / Math.Max(lats.Max() - lats.Min(), 0.000001) * (height - 40))
                Using brush As New SolidBrush(fill), font As New Font(FontFamily.GenericSansSerif, 9, FontStyle.Bold)
                    graphics.FillEllipse(brush, left - 9, top - 9, 18, 18)
                    graphics.DrawString(markers(x)(1).Replace("label:", ""), font, If(fill.GetBrightness() > 0.4, Brushes.Black, Brushes.White), left - 5, top - 7)
                End Using
            Next
            image.Save(stream, ImageFormat.Png)
            Return stream.ToArray()
        End Using
    End Function

End Module
