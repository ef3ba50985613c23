' Stand-in for the two timetable sites the program queries, reiseauskunft.bahn.de (Deutsche Bahn)
' and www.vrr.de (VRR.de), which can't be reached here. It listens on 127.0.0.1 only, works as the
' HTTP proxy the program is pointed at (CONNECT host:port, then the tunnelled request) and also
' takes a POST sent to it directly. It searches the small timetable in timetable.txt beside it and
' writes its answer in the markup that the program's parser reads.
' Start: mono TimetableServer.exe PORT
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program
    Sub Main(ByVal args() As String)
        Dim port As Integer = 8080
        If args.Length > 0 Then port = CInt(args(0))
        Dim server As New StandInServer(port, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "timetable.txt"), Console.Out)
        server.Start()
        Console.WriteLine("Timetable stand-in listening on 127.0.0.1:" & server.Port)
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module

Public Class StandInServer
    Private ReadOnly m_Timetable As Timetable
    Private ReadOnly m_Log As TextWriter
    Private m_Port As Integer
    Private m_Listener As TcpListener

    Public Sub New(ByVal port As Integer, ByVal timetableFile As String, ByVal log As TextWriter)
        m_Port = port
        m_Timetable = New Timetable(timetableFile)
        m_Log = log
    End Sub

    ''' <summary>The port it listens on; with 0 given, the one the system chose.</summary>
    Public ReadOnly Property Port() As Integer
        Get
            Return m_Port
        End Get
    End Property

    Public Sub Start()
        m_Listener = New TcpListener(IPAddress.Loopback, m_Port)
        m_Listener.Start()
        m_Port = CType(m_Listener.LocalEndpoint, IPEndPoint).Port
        Dim acceptThread As New Thread(AddressOf AcceptLoop)
        acceptThread.IsBackground = True
        acceptThread.Start()
    End Sub

    Public Sub [Stop]()
        m_Listener.Stop()
    End Sub

    Private Sub AcceptLoop()
        Try
            Do
                Dim client As TcpClient = m_Listener.AcceptTcpClient()
                ThreadPool.QueueUserWorkItem(AddressOf Serve, client)
            Loop
        Catch ex As SocketException
            ' The listener was stopped.
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Serve(ByVal state As Object)
        Dim client As TcpClient = CType(state, TcpClient)
        Try
            Dim stream As NetworkStream = client.GetStream()
            stream.ReadTimeout = 10000
            Dim head() As String = ReadHead(stream)
            Dim connectTarget As String = "-"
            Dim credentials As String = "none"
            If head.Length > 0 AndAlso head(0).StartsWith("CONNECT ") Then
                connectTarget = head(0).Split(" "c)(1)
                Dim auth As String = HeaderValue(head, "Proxy-Authorization")
                ' The credentials are decoded only for the log line, which keeps the user name
                ' before the first colon; nothing is checked, so any credentials or none get the
                ' tunnel, whereas a proxy that demands them answers 407 instead.
                If auth.StartsWith("Basic ") Then
                    credentials = Encoding.UTF8.GetString(Convert.FromBase64String(auth.Substring(6))).Split(":"c)(0)
                End If
                ' A proxy that grants CONNECT opens a connection to the named target and then
                ' relays bytes both ways; here the 200 is sent without any outbound connection,
                ' and the request read next through the tunnel is answered by this server itself.
                Send(stream, "HTTP/1.0 200 Connection established" & vbCrLf & vbCrLf)
                head = ReadHead(stream)
            End If
            If head.Length = 0 Then Return

            Dim requestParts() As String = head(0).Split(" "c)
            Dim requestPath As String = If(requestParts.Length > 1, requestParts(1), "")
            Dim length As Integer = 0
            Integer.TryParse(HeaderValue(head, "Content-Length"), length)
            Dim body(length - 1) As Byte
            Dim got As Integer = 0
            Do While got < length
                Dim n As Integer = stream.Read(body, got, length - got)
                If n = 0 Then Exit Do
                got += n
            Loop
            Dim form As String = Encoding.UTF8.GetString(body, 0, got)
            SyncLock m_Log
                m_Log.WriteLine("CONNECT " & connectTarget & " | " & requestParts(0) & " " & requestPath & " | proxy credentials: " & credentials & " | " & form)
                m_Log.Flush()
            End SyncLock

            Dim page As String = Answer(requestPath, ParseForm(form))
            Send(stream, "HTTP/1.0 200 OK" & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf & vbCrLf & page)
            ' The program reads to the end of the stream: close the sending side, then take in what
            ' the client still sends, so that the close resets nothing.
            client.Client.Shutdown(SocketShutdown.Send)
            Dim rest(1023) As Byte
            Do While stream.Read(rest, 0, rest.Length) > 0
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Finally
            client.Close()
        End Try
    End Sub

    Private Shared Sub Send(ByVal stream As NetworkStream, ByVal text As String)
        Dim data() As Byte = Encoding.UTF8.GetBytes(text)
        stream.Write(data, 0, data.Length)
    End Sub

    ''' <summary>Reads the request line and headers up to the blank line, byte by byte.</summary>
    Private Shared Function ReadHead(ByVal stream As NetworkStream) As String()
        Dim bytes As New List(Of Byte)
        Do
            Dim b As Integer = stream.ReadByte()
            If b = -1 Then Exit Do
            bytes.Add(CByte(b))
            Dim n As Integer = bytes.Count
            If n >= 4 AndAlso bytes(n - 4) = 13 AndAlso bytes(n - 3) = 10 AndAlso bytes(n - 2) = 13 AndAlso bytes(n - 1) = 10 Then Exit Do
        Loop
        Dim text As String = Encoding.UTF8.GetString(bytes.ToArray()).Trim()
        If text = "" Then Return New String() {}
        Return text.Split(New String() {vbCrLf}, StringSplitOptions.None)
    End Function

    Private Shared Function HeaderValue(ByVal head() As String, ByVal name As String) As String
        For Each line As String In head
            If line.StartsWith(name & ":", StringComparison.OrdinalIgnoreCase) Then Return line.Substring(name.Length + 1).Trim()
        Next
        Return ""
    End Function

    ''' <summary>Form fields; values may hold raw spaces and umlauts, "+" and %XX.</summary>
    Private Shared Function ParseForm(ByVal body As String) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each pair As String In body.Split("&"c)
            Dim eq As Integer = pair.IndexOf("="c)
            If eq <= 0 Then Continue For
            fields(Uri.UnescapeDataString(pair.Substring(0, eq))) = Uri.UnescapeDataString(pair.Substring(eq + 1).Replace("+", " ")).Trim()
        Next
        Return fields
    End Function

    Private Shared Function Field(ByVal fields As Dictionary(Of String, String), ByVal name As String) As String
        If fields.ContainsKey(name) Then Return fields(name)
        Return ""
    End Function

    Private Function Answer(ByVal requestPath As String, ByVal fields As Dictionary(Of String, String)) As String
        Dim isBahn As Boolean = requestPath.StartsWith("/bin/query.exe")
        If Not isBahn And Not requestPath.StartsWith("/de/fahrplanauskunft") Then
            Return "<html><body><h1>Seite nicht gefunden</h1></body></html>"
        End If

        Dim fromName, toName, dateText As String
        Dim hour, minute As Integer
        Dim departure As Boolean
        If isBahn Then
            fromName = Field(fields, "REQ0JourneyStopsS0G")
            toName = Field(fields, "REQ0JourneyStopsZ0G")
            dateText = Field(fields, "REQ0JourneyDate")
            Dim timeParts() As String = Field(fields, "REQ0JourneyTime").Split(":"c)
            Integer.TryParse(timeParts(0), hour)
            If timeParts.Length > 1 Then Integer.TryParse(timeParts(1), minute)
            departure = Field(fields, "REQ0HafasSearchForw") <> "0"
        Else
            fromName = Field(fields, "place_origin") & " " & Field(fields, "name_origin")
            toName = Field(fields, "place_destination") & " " & Field(fields, "name_destination")
            dateText = Field(fields, "itdDateDay") & "." & Field(fields, "itdDateMonth") & "." & Field(fields, "itdDateYear")
            Integer.TryParse(Field(fields, "itdTimeHour"), hour)
            Integer.TryParse(Field(fields, "itdTimeMinute"), minute)
            departure = Field(fields, "itdTripDateTimeDepArr") <> "arr"
        End If

        Dim origin As Station = m_Timetable.Find(fromName)
        Dim destination As Station = m_Timetable.Find(toName)
        If origin Is Nothing Or destination Is Nothing Or origin Is destination Then
            Dim unknown As String = If(origin Is Nothing, fromName, toName)
            If isBahn Then
                Return "<html><head><meta charset=""utf-8""></head><body><h1>Reiseauskunft</h1><p class=""error"">Zu """ & unknown & """ wurden mehrere mögliche Haltestellen gefunden. Bitte präzisieren Sie Ihre Eingabe.</p></body></html>"
            End If
            Return "<html><head><meta charset=""utf-8""></head><body><h2>Fahrplanauskunft</h2><p>Haltestelle """ & unknown & """: Bitte auswählen</p><select name=""name_origin""></select></body></html>"
        End If

        Dim day As Date
        If Not Date.TryParseExact(dateText, "d.M.yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, day) Or hour > 23 Or minute > 59 Then
            Return "<html><body><h1>Fehler</h1><p>Datum oder Uhrzeit ungültig.</p></body></html>"
        End If

        Dim journeys As List(Of Journey) = m_Timetable.Search(origin, destination, hour * 60 + minute, departure)
        If journeys.Count = 0 Then
            Return "<html><head><meta charset=""utf-8""></head><body><p>Keine Verbindung gefunden.</p></body></html>"
        End If
        If isBahn Then Return BahnPage(origin, destination, day, journeys)
        Return VrrPage(day, journeys)
    End Function

    Private Shared Function Clock(ByVal minutes As Integer) As String
        Return (minutes \ 60).ToString("00") & ":" & (minutes Mod 60).ToString("00")
    End Function

    Private Shared Function BahnPage(ByVal origin As Station, ByVal destination As Station, ByVal day As Date, ByVal journeys As List(Of Journey)) As String
        Dim weekdays() As String = {"So", "Mo", "Di", "Mi", "Do", "Fr", "Sa"}
        Dim shortDate As String = day.ToString("dd.MM.yy", CultureInfo.InvariantCulture)
        Dim longDate As String = weekdays(CInt(day.DayOfWeek)) & ", " & shortDate
        Dim page As New StringBuilder()
        page.AppendLine("<html><head><meta charset=""utf-8""><title>DB Reiseauskunft</title></head><body>")
        page.AppendLine("<h1>Ihre Hinfahrtmöglichkeiten</h1>")
        page.AppendLine("<p>" & origin.Name & " - " & destination.Name & ", " & longDate & "</p>")
        page.AppendLine("<table class=""result"">")
        For n As Integer = 0 To journeys.Count - 1
            Dim j As Journey = journeys(n)
            page.AppendLine("<tr class="" firstrow"">")
            page.AppendLine("<td class=""station"">" & origin.Name & "</td>")
            page.AppendLine("<td class=""date"">" & shortDate & "</td>")
            page.AppendLine("<td class=""time"">" & Clock(j.Departure) & "</td>")
            page.AppendLine("<td class=""duration lastrow"" rowspan=""2"">" & (j.Duration \ 60) & ":" & (j.Duration Mod 60).ToString("00") & "</td>")
            page.AppendLine("<td class=""changes lastrow"" rowspan=""2"">" & j.Changes & "</td>")
            page.AppendLine("</tr>")
            page.AppendLine("<tr class=""lastrow"">")
            page.AppendLine("<td class=""station"">" & destination.Name & "</td>")
            page.AppendLine("<td class=""time"">" & Clock(j.Arrival) & "</td>")
            page.AppendLine("</tr>")
            page.AppendLine("<tr id=""trOverviewC0-" & n & """><td colspan=""5""></td></tr>")
        Next
        page.AppendLine("</table>")
        For n As Integer = 0 To journeys.Count - 1
            page.AppendLine("<div id=""trC0-" & n & """ class=""details""><table>")
            For Each leg As Leg In journeys(n).Legs
                page.AppendLine("<tr class=""first"">")
                page.AppendLine("<td style=""width:190px; height: 16px; white-space: normal;"">" & leg.From.Station.Name & "</td>")
                page.AppendLine("<td class=""nowrap"" style=""width:70px;"">" & longDate & "</td>")
                page.AppendLine("<td class=""nowrap"" style=""width:45px;"">" & Clock(leg.From.Minute) & "</td>")
                page.AppendLine("<td class=""nowrap platform"" style=""width:50px;"">" & Platform(leg.From) & "</td>")
                page.AppendLine("<td rowspan=""2"" class=""nowrap lastrow"" style=""width:60px;""><span class=""bold""><a href=""#"">" & leg.Run.Line.BahnName & "</a></span></td>")
                page.AppendLine("</tr>")
                page.AppendLine("<tr class=""last"">")
                page.AppendLine("<td style=""white-space: normal;"">" & leg.To.Station.Name & "</td>")
                page.AppendLine("<td>" & longDate & "</td>")
                page.AppendLine("<td class=""nowrap"" >" & Clock(leg.To.Minute) & "</td>")
                page.AppendLine("<td class=""nowrap platform"">" & Platform(leg.To) & "</td>")
                page.AppendLine("</tr>")
            Next
            page.AppendLine("</table><div class=""moreDetailContainer""></div></div>")
        Next
        page.AppendLine("</body></html>")
        Return page.ToString()
    End Function

    Private Shared Function Platform(ByVal at As StopTime) As String
        If at.Platform = "" Then Return "&nbsp;"
        Return at.Platform
    End Function

    Private Shared Function VrrPage(ByVal day As Date, ByVal journeys As List(Of Journey)) As String
        Dim page As New StringBuilder()
        page.AppendLine("<html><head><meta charset=""utf-8""><title>VRR Fahrplanauskunft</title></head><body>")
        page.AppendLine("<h2>Ihre Verbindungen</h2>")
        page.AppendLine("<table>")
        page.AppendLine("<tr><th>Fahrt</th><th id=""datelabel"">Datum</th><th id=""ab"">ab</th><th id=""an"">an</th><th id=""dauer"">Dauer</th><th id=""umst"">Umstiege</th></tr>")
        For n As Integer = 1 To journeys.Count
            Dim j As Journey = journeys(n - 1)
            page.AppendLine("<tr><td><a href=""#fahrt" & n & """>" & n & ".Fahrt</a></td><td headers=""datelabel"">" & day.ToString("dd.MM.yyyy", CultureInfo.InvariantCulture) & "</td><td headers=""ab"" style=""text-align:right;"">" & Clock(j.Departure) & "</td><td headers=""an"">" & Clock(j.Arrival) & "</td><td headers=""dauer"">" & Clock(j.Duration) & "</td><td headers=""umst"" style=""padding-left:8px;"">" & j.Changes & "</td></tr>")
        Next
        page.AppendLine("</table>")
        For n As Integer = 1 To journeys.Count
            page.AppendLine("<h3><a name=""fahrt" & n & """></a>" & n & ". Fahrt</h3>")
            page.AppendLine("<table>")
            Dim k As Integer = 1
            For Each leg As Leg In journeys(n - 1).Legs
                page.AppendLine("<tr><th id=""aban" & k & """>Zeit</th><th id=""stop" & k & """>Haltestelle</th><th id=""verkehrsmittel" & k & """>Verkehrsmittel</th></tr>")
                page.AppendLine("<tr><td headers=""aban" & k & """>ab " & Clock(leg.From.Minute) & "</td><td headers=""stop" & k & """>" & leg.From.Station.Name & "</td><td headers=""verkehrsmittel" & k & """ rowspan=""2"">" & leg.Run.Line.VrrName & "<br />Richtung " & leg.Run.Calls(leg.Run.Calls.Count - 1).Station.Name & "</td></tr>")
                page.AppendLine("<tr><td headers=""aban" & k & """>an " & Clock(leg.To.Minute) & "</td><td headers=""stop" & k & """>" & leg.To.Station.Name & "</td></tr>")
                k += 1
            Next
            page.AppendLine("</table>")
        Next
        page.AppendLine("<span class=""gray"">Alle Angaben ohne Gewähr</span>")
        page.AppendLine("</body></html>")
        Return page.ToString()
    End Function
End Class

Public Class Station
    Public Place As String
    Public StopName As String

    Public ReadOnly Property Name() As String
        Get
            Return Place & " " & StopName
        End Get
    End Property
End Class

Public Class Line
    Public BahnName As String
    Public VrrName As String
End Class

Public Class StopTime
    Public Station As Station
    Public Minute As Integer
    Public Platform As String
End Class

''' <summary>One trip of a line in one direction, with the minute of the day at each stop.</summary>
Public Class Run
    Public Line As Line
    Public Calls As New List(Of StopTime)

    Public Function IndexOf(ByVal place As Station) As Integer
        Return Calls.FindIndex(Function(c) c.Station Is place)
    End Function
End Class

Public Class Leg
    Public Run As Run
    Public From As StopTime
    Public [To] As StopTime
End Class

Public Class Journey
    Public Legs As New List(Of Leg)

    Public ReadOnly Property Departure() As Integer
        Get
            Return Legs(0).From.Minute
        End Get
    End Property

    Public ReadOnly Property Arrival() As Integer
        Get
            Return Legs(Legs.Count - 1).To.Minute
        End Get
    End Property

    Public ReadOnly Property Duration() As Integer
        Get
            Return Arrival - Departure
        End Get
    End Property

    Public ReadOnly Property Changes() As Integer
        Get
            Return Legs.Count - 1
        End Get
    End Property
End Class

Public Class Timetable
    ''' <summary>Minutes a change between two lines takes at least.</summary>
    Private Const ChangeMinutes As Integer = 2
    Private ReadOnly m_Stations As New List(Of Station)
    Private ReadOnly m_Runs As New List(Of Run)

    Public Sub New(ByVal file As String)
        Dim line As Line = Nothing
        Dim first, last, every As Integer
        Dim stops As New List(Of String())
        For Each text As String In System.IO.File.ReadAllLines(file, Encoding.UTF8)
            If text.Trim() = "" Or text.StartsWith("#") Then Continue For
            Dim parts() As String = text.Split("|"c)
            If parts(0) = "Line" Then
                If line IsNot Nothing Then AddRuns(line, first, last, every, stops)
                line = New Line With {.BahnName = parts(1), .VrrName = parts(2)}
                first = ToMinutes(parts(3))
                last = ToMinutes(parts(4))
                every = CInt(parts(5))
                stops = New List(Of String())
            Else
                stops.Add(parts)
            End If
        Next
        If line IsNot Nothing Then AddRuns(line, first, last, every, stops)
    End Sub

    Private Shared Function ToMinutes(ByVal clock As String) As Integer
        Dim parts() As String = clock.Split(":"c)
        Return CInt(parts(0)) * 60 + CInt(parts(1))
    End Function

    Private Function StationFor(ByVal place As String, ByVal stopName As String) As Station
        For Each s As Station In m_Stations
            If s.Place = place And s.StopName = stopName Then Return s
        Next
        Dim added As New Station With {.Place = place, .StopName = stopName}
        m_Stations.Add(added)
        Return added
    End Function

    ''' <summary>Adds every trip of the line in both directions.</summary>
    Private Sub AddRuns(ByVal line As Line, ByVal first As Integer, ByVal last As Integer, ByVal every As Integer, ByVal stops As List(Of String()))
        Dim total As Integer = CInt(stops(stops.Count - 1)(2))
        Dim stations As List(Of Station) = stops.ConvertAll(Function(s) StationFor(s(0), s(1)))
        For start As Integer = first To last Step every
            Dim forward As New Run With {.Line = line}
            Dim backward As New Run With {.Line = line}
            For k As Integer = 0 To stops.Count - 1
                Dim s As String() = stops(k)
                forward.Calls.Add(New StopTime With {.Station = stations(k), .Minute = start + CInt(s(2)), .Platform = s(3)})
                backward.Calls.Insert(0, New StopTime With {.Station = stations(k), .Minute = start + total - CInt(s(2)), .Platform = s(3)})
            Next
            m_Runs.Add(forward)
            m_Runs.Add(backward)
        Next
    End Sub

    ''' <summary>The station whose "place stop" name matches, or Nothing.</summary>
    Public Function Find(ByVal name As String) As Station
        Dim wanted As String = String.Join(" ", name.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
        For Each s As Station In m_Stations
            If String.Equals(s.Name, wanted, StringComparison.OrdinalIgnoreCase) Then Return s
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Up to three connections, direct or with one change, leaving at or after the time for a
    ''' departure, or arriving at or before it for an arrival. Only connections that no other one
    ''' beats (leaving later and arriving earlier) are kept.
    ''' </summary>
    Public Function Search(ByVal origin As Station, ByVal destination As Station, ByVal minute As Integer, ByVal departure As Boolean) As List(Of Journey)
        Dim found As New List(Of Journey)
        For Each r1 As Run In m_Runs
            Dim i As Integer = r1.IndexOf(origin)
            If i < 0 Then Continue For
            For p As Integer = i + 1 To r1.Calls.Count - 1
                Dim leg1 As New Leg With {.Run = r1, .From = r1.Calls(i), .To = r1.Calls(p)}
                If r1.Calls(p).Station Is destination Then
                    found.Add(New Journey With {.Legs = New List(Of Leg) From {leg1}})
                    Continue For
                End If
                For Each r2 As Run In m_Runs
                    If r2.Line Is r1.Line Then Continue For
                    Dim q As Integer = r2.IndexOf(r1.Calls(p).Station)
                    Dim j As Integer = r2.IndexOf(destination)
                    If q < 0 Or j <= q Then Continue For
                    If r2.Calls(q).Minute < r1.Calls(p).Minute + ChangeMinutes Then Continue For
                    Dim leg2 As New Leg With {.Run = r2, .From = r2.Calls(q), .To = r2.Calls(j)}
                    found.Add(New Journey With {.Legs = New List(Of Leg) From {leg1, leg2}})
                Next
            Next
        Next
        found.RemoveAll(Function(c) If(departure, c.Departure < minute, c.Arrival > minute))

        ' Sorted by arrival, then latest departure, then fewest changes: a connection is kept only
        ' when it leaves later than every one kept before it.
        found.Sort(Function(a, b)
                       If a.Arrival <> b.Arrival Then Return a.Arrival.CompareTo(b.Arrival)
                       If a.Departure <> b.Departure Then Return b.Departure.CompareTo(a.Departure)
                       Return a.Changes.CompareTo(b.Changes)
                   End Function)
        Dim best As New List(Of Journey)
        For Each c As Journey In found
            If best.Count = 0 OrElse c.Departure > best(best.Count - 1).Departure Then best.Add(c)
        Next
        If departure Then Return best.GetRange(0, Math.Min(3, best.Count))
        Return best.GetRange(Math.Max(0, best.Count - 3), Math.Min(3, best.Count))
    End Function
End Class
