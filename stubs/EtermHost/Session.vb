Imports System.Text.RegularExpressions

''' <summary>
''' One terminal connection to the stand-in host: the sign-in, then each frame answered in turn.
''' Frames as the terminal's Socket class writes them (see Socket.vb of RalleRex): 01 00, total length
''' (two bytes, big-endian), payload, 03. Terminal payload: 00 00 00 01, pid, rid, type, data; types
''' l sign-in, c command, s receipt statement, p key, q sign-off; answered with o (signed in),
''' e (refused or ended; the host then closes) or r (reply). Web payload (first byte 29) is answered
''' by WebTunnel in frames 29 00 00 01 aa 2a, m (more follows) or r (last), data.
''' Text in the system code page; lines end with CR; a terminal reply ends with CR and the prompt 10h.
''' </summary>
Public Class Session
    Private ReadOnly _stream As IO.Stream
    Private ReadOnly _address As String
    Private ReadOnly _pid As Byte
    Private _user As String
    Private _ends As Date
    Private _work As Booking                              ' the booking being entered
    Private _pages As New List(Of String)                 ' the pages of the last AV, for PN and PB
    Private _pageflights As New List(Of List(Of Flight))  ' the flights of each page, for SD
    Private _page As Integer
    Private _avday As Date
    Private Shared _sessions As Integer

    Public Sub New(ByVal stream As IO.Stream, ByVal address As String)
        _stream = stream
        _address = address
        _sessions += 1
        _pid = CByte(_sessions Mod 255 + 1)
    End Sub

    Public Sub Run()
        Try
            Dim f As Byte() = ReadFrame()
            If f Is Nothing OrElse f(10) <> AscW("l"c) OrElse Not SignIn(Text(f)) Then Return
            Do
                f = ReadFrame()
                If f Is Nothing OrElse f(10) = AscW("q"c) Then Exit Do
                If f(4) = &H29 Then
                    Dim answer As Byte() = WebTunnel.Answer(f.Skip(4).Take(f.Length - 5).ToArray())
                    For i As Integer = 0 To Math.Max(answer.Length - 1, 0) Step 60000
                        Dim part As Byte() = answer.Skip(i).Take(60000).ToArray()
                        Send({&H29, 0, 0, 1, &HAA, &H2A, If(i + 60000 < answer.Length, AscW("m"c), AscW("r"c))}, part)
                    Next
                ElseIf Now > _ends Then
                    Send(AscW("e"c), "时间已到!")
                    Exit Do
                ElseIf f(10) = AscW("s"c) Then
                    Send(AscW("r"c), Statements.Answer(Text(f)))
                ElseIf f(10) = AscW("p"c) Then
                    Send(AscW("r"c), RefundForm(ChrW(f(11))) & vbCr & ChrW(16))
                Else
                    Send(AscW("r"c), Command(Text(f)) & vbCr & ChrW(16))
                End If
            Loop
        Catch ex As IO.IOException
        Finally
            _stream.Close()
        End Try
    End Sub

    ' ---- frames ----

    Private Function ReadFrame() As Byte()
        Dim head(3) As Byte
        If Not ReadAll(head) Then Return Nothing
        Dim f(head(2) * 256 + head(3) - 1) As Byte
        head.CopyTo(f, 0)
        If Not ReadAll(f, 4) Then Return Nothing
        Return f
    End Function

    Private Function ReadAll(ByVal buf As Byte(), Optional ByVal start As Integer = 0) As Boolean
        While start < buf.Length
            Dim n As Integer = _stream.Read(buf, start, buf.Length - start)
            If n = 0 Then Return False
            start += n
        End While
        Return True
    End Function

    Private Shared Function Text(ByVal f As Byte()) As String
        Return Encoding.Default.GetString(f, 11, f.Length - 12)
    End Function

    Private Sub Send(ByVal type As Integer, ByVal message As String)
        Send({0, 0, 0, 1, _pid, 1, CByte(type)}, Encoding.Default.GetBytes(message))
    End Sub

    Private Sub Send(ByVal head As Byte(), ByVal data As Byte())
        Dim f As New List(Of Byte) From {1, 0, 0, 0}
        f.AddRange(head)
        f.AddRange(data)
        f.Add(3)
        f(2) = CByte(f.Count \ 256)
        f(3) = CByte(f.Count Mod 256)
        _stream.Write(f.ToArray(), 0, f.Count)
    End Sub

    ' ---- sign-in: user CR password CR counter; no password: sign-in by the address (the user may be left out) ----

    Private Function SignIn(ByVal login As String) As Boolean
        Dim parts() As String = login.Split(ChrW(13))
        _user = parts(0).ToUpperInvariant()
        Dim pass As String = If(parts.Length > 1, parts(1), "")
        If pass = "" Then
            ' Sign-in by the address: the user whose address the connection comes from.
            _user = Addresses.FirstOrDefault(Function(a) a.Value = _address And (_user = "" Or a.Key = _user)).Key
            If _user Is Nothing Then
                Send(AscW("e"c), "地址认证失败!" & _address)
                Return False
            End If
        ElseIf Not Passwords.ContainsKey(_user) OrElse Passwords(_user) <> pass Then
            Send(AscW("e"c), "用户名或密码错误!")
            Return False
        End If
        _ends = Now.AddMinutes(LeaseMinutes)
        Send(AscW("o"c), _user & " SIGNED IN  PID " & Hex(_pid) & "  " & LeaseMinutes & " MINUTES" & vbCr & ChrW(16))
        Return True
    End Function

    ' ---- commands; several lines (split by CR or LF) run in turn, the answer is the last one's ----

    Private Function Command(ByVal text As String) As String
        If text.Contains("REFUND   INFORMATION   FORM") Then Return Refund(text)
        Dim answer As String = "FORMAT"
        For Each line As String In text.Split({ChrW(13), ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
            line = line.Trim().ToUpperInvariant()
            If line = "" Then Continue For
            Dim ok As Boolean = True
            SyncLock HostData.Lock
                answer = Run(line, ok)
            End SyncLock
            If Not ok Then Exit For
        Next
        Return answer
    End Function

    Private Function Run(ByVal line As String, ByRef ok As Boolean) As String
        Dim m As Match
        If line = "[TIMEADD_REQ]" Then
            _ends = _ends.AddMinutes(LeaseMinutes)
            Return "TIME ADDED  " & CInt((_ends - Now).TotalMinutes) & " MINUTES LEFT"
        End If
        m = Regex.Match(line, "^AV?[\s:/]*(?:H[\s:/]+)?([A-Z]{3})([A-Z]{3})[\s/]*(\d{1,2}[A-Z]{3}(?:\d{2})?)?[^*]*(?:\*([A-Z0-9]{2}))?")
        If m.Success Then Return Availability(m.Groups(1).Value & m.Groups(2).Value, m.Groups(3).Value, m.Groups(4).Value)
        If line = "PN" Or line = "PB" Then
            Dim p As Integer = _page + If(line = "PN", 1, -1)
            If p < 0 Or p >= _pages.Count Then Return If(line = "PN", "NO MORE PAGE", "FIRST PAGE")
            _page = p
            Return _pages(p)
        End If
        m = Regex.Match(line, "^SD\s*(\d)\s*([A-Z])\s*(\d+)$")
        If m.Success Then
            Dim n As Integer = CInt(m.Groups(1).Value)
            If _pageflights.Count = 0 OrElse n < 1 OrElse n > _pageflights(_page).Count Then ok = False : Return "NO DISPLAY"
            Return Sell(_pageflights(_page)(n - 1), m.Groups(2).Value, _avday, CInt(m.Groups(3).Value), ok)
        End If
        m = Regex.Match(line, "^SS[\s:]*([A-Z0-9]{2}\d{3,4})[\s/]+([A-Z])[\s/]+(\d{1,2}[A-Z]{3}(?:\d{2})?)[\s/]+([A-Z]{6})[\s/]+(?:NN)?(\d+)$")
        If m.Success Then
            Dim fl As Flight = Flights.Find(Function(x) x.Number = m.Groups(1).Value And x.Pair = m.Groups(4).Value)
            If fl Is Nothing Then ok = False : Return "FLIGHT NOT FOUND"
            Return Sell(fl, m.Groups(2).Value, ParseDay(m.Groups(3).Value), CInt(m.Groups(5).Value), ok)
        End If
        m = Regex.Match(line, "^NM\s*(.+)$")
        If m.Success Then
            If _work Is Nothing Then _work = New Booking
            For Each n As Match In Regex.Matches(m.Groups(1).Value, "1([^1]+)")
                _work.Names.Add(n.Groups(1).Value.Trim())
            Next
            Return Display(_work)
        End If
        If Regex.IsMatch(line, "^(CT|OSI|TK|SSR|RMK)[\s:/]") OrElse line.StartsWith("CT") Then
            If _work Is Nothing Then ok = False : Return "NO PNR"
            _work.Elements.Add(Regex.Replace(line, "\s+", " "))
            Return Display(_work)
        End If
        If line = "@" Or line = "@I" Or line = "@K" Then
            If _work Is Nothing OrElse _work.Names.Count = 0 OrElse _work.Segments.Count = 0 Then ok = False : Return "INCOMPLETE PNR"
            If _work.Code = "" Then _work.Code = NewCode()
            For Each s As Segment In _work.Segments
                s.Status = "HK"
            Next
            Bookings(_work.Code) = _work
            Dim code As String = _work.Code
            _work = Nothing
            Return code & " -EOT SUCCESSFUL"
        End If
        m = Regex.Match(line, "^XE[\s:]*(\d+(?:[,/]\d+)*)$")
        If m.Success Then
            If _work Is Nothing Then ok = False : Return "NO PNR"
            ' The items by their display numbers (names, segments, other elements), the highest first.
            For Each n As Integer In m.Groups(1).Value.Split(","c, "/"c).Select(Function(x) CInt(x)).OrderByDescending(Function(x) x)
                If n > _work.Names.Count + _work.Segments.Count + _work.Elements.Count Or n < 1 Then ok = False : Return "ITEM " & n & "?"
                If n <= _work.Names.Count Then
                    _work.Names.RemoveAt(n - 1)
                ElseIf n <= _work.Names.Count + _work.Segments.Count Then
                    _work.Segments.RemoveAt(n - 1 - _work.Names.Count)
                Else
                    _work.Elements.RemoveAt(n - 1 - _work.Names.Count - _work.Segments.Count)
                End If
            Next
            Return Display(_work)
        End If
        If line = "I" Or line = "IG" Then
            _work = Nothing
            Return "IGNORED"
        End If
        m = Regex.Match(line, "^RT[\s:]*([A-Z0-9]{5,6})?$")
        If m.Success Then
            If m.Groups(1).Success Then
                If Bookings.ContainsKey(m.Groups(1).Value) Then
                    ' The booking becomes the one being entered: changes to it end with @I, under its code.
                    Dim b As Booking = Bookings(m.Groups(1).Value)
                    _work = New Booking With {.Code = b.Code, .Names = New List(Of String)(b.Names), .Segments = New List(Of Segment)(b.Segments), .Elements = New List(Of String)(b.Elements)}
                    Return Display(_work)
                End If
            ElseIf _work IsNot Nothing Then
                Return Display(_work)
            End If
            ok = False
            Return "NO PNR"
        End If
        m = Regex.Match(line, "^DETR[\s:]*TN/?\s*([\d-]+)")
        If m.Success Then
            Dim number As String = m.Groups(1).Value.Replace("-", "")
            If Not Tickets.ContainsKey(number) Then ok = False : Return "TICKET NUMBER NOT FOUND"
            Return Detr(Tickets(number))
        End If
        ok = False
        Return "FORMAT"
    End Function

    ' ---- AV: a date line, then per flight its line number, flight, "DS#", ten class cells (letter,
    '      seats, blank), route, times, plane; further classes on a line starting with ">" ----

    Private Function Availability(ByVal pair As String, ByVal day As String, ByVal airline As String) As String
        _avday = If(day = "", Today, ParseDay(day))
        Dim list As List(Of Flight) = Flights.FindAll(Function(x) x.Pair = pair And (airline = "" Or x.Number.StartsWith(airline)))
        If list.Count = 0 Then Return "NO ROUTING"
        Dim head As String = " " & DayText(_avday) & "(" & _avday.ToString("ddd", Globalization.CultureInfo.InvariantCulture).ToUpperInvariant() & ") " & pair
        _pages.Clear()
        _pageflights.Clear()
        For i As Integer = 0 To list.Count - 1 Step 5
            Dim page As List(Of Flight) = list.Skip(i).Take(5).ToList()
            Dim text As New StringBuilder(head)
            For n As Integer = 0 To page.Count - 1
                Dim fl As Flight = page(n)
                Dim cells As String = String.Concat(fl.Classes.Take(10).Select(Function(c) c & " ")).PadRight(30)
                text.Append(vbCr & (n + 1) & "-  " & fl.Number.PadRight(6) & "  DS# " & cells & " " & fl.Pair & " " & fl.Departs & "   " & fl.Arrives & "   " & fl.Plane & " 0^  E")
                If fl.Classes.Count > 10 Then text.Append(vbCr & ">" & Space(15) & String.Concat(fl.Classes.Skip(10).Select(Function(c) c & " ")))
            Next
            _pages.Add(text.ToString())
            _pageflights.Add(page)
        Next
        _page = 0
        Return _pages(0)
    End Function

    Private Function Sell(ByVal fl As Flight, ByVal cls As String, ByVal day As Date, ByVal count As Integer, ByRef ok As Boolean) As String
        Dim seats As String = fl.Seats(cls)
        If Not (seats = "A" OrElse (IsNumeric(seats) AndAlso CInt(seats) >= count)) Then ok = False : Return "UNABLE TO SELL " & fl.Number & " " & cls
        If _work Is Nothing Then _work = New Booking
        _work.Segments.Add(New Segment With {.Flight = fl, .Cls = cls, .Day = day, .Count = count})
        Return Display(_work)
    End Function

    ' ---- a booking as RT shows it: names (and the code), segments, then the other elements ----

    Private Function Display(ByVal b As Booking) As String
        Dim lines As New List(Of String)
        Dim n As Integer = 0
        Dim names As String = ""
        For Each name As String In b.Names
            n += 1
            names &= n & "." & name & " "
        Next
        If names <> "" Then lines.Add(" " & names & b.Code)
        For Each s As Segment In b.Segments
            n += 1
            lines.Add(CStr(n).PadLeft(2) & ".  " & s.Flight.Number.PadRight(6) & " " & s.Cls & "   " & s.Day.ToString("ddd", Globalization.CultureInfo.InvariantCulture).Substring(0, 2).ToUpperInvariant() & DayText(s.Day) & "  " & s.Flight.Pair & " " & s.Status & s.Count & "   " & s.Flight.Departs & " " & s.Flight.Arrives & "          E " & s.Flight.Terminals)
        Next
        For Each e As String In b.Elements
            n += 1
            lines.Add(CStr(n).PadLeft(2) & "." & e)
        Next
        Return String.Join(vbCr, lines)
    End Function

    ' ---- DETR: the ticket's labelled lines; the coupon status is marked (1Ch..1Dh) ----

    Private Function Detr(ByVal t As Ticket) As String
        Dim total As String = (Val(t.Fare) + Val(t.TaxCN) + Val(t.TaxYQ)).ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        Dim lines() As String = {
            "ISSUED BY: " & t.Flight.Substring(0, 2) & "                    ORG/DST: " & t.From & "/" & t.To & "                 BSP-D",
            "E/R: NON-END",
            "TOUR CODE:",
            "PASSENGER: " & t.Passenger,
            "EXCH:                               CONJ TKT:",
            "O FM:1" & t.From.PadRight(4) & t.Flight.Substring(0, 2) & t.Flight.Substring(2).PadLeft(8) & " " & t.Cls.PadRight(3) & t.Day.PadRight(6) & t.Departs & " OK " & t.Cls.PadRight(3) & Space(22) & "20K " & ChrW(28) & If(t.Refunded, "REFUNDED", "OPEN FOR USE") & ChrW(29),
            "     ---- RL:" & t.Pnr & "  /" & t.Pnr & t.Flight.Substring(0, 2),
            "  TO: " & t.To,
            "FC: " & t.Day & " " & t.From & " " & t.Flight.Substring(0, 2) & " " & t.To & " " & t.Fare & " CNY" & t.Fare & "END",
            "FARE:           CNY " & t.Fare & "|FOP:CASH",
            "TAX:            CNY " & t.TaxCN & "CN|OI:",
            "TAX:            CNY " & t.TaxYQ & "YQ|",
            "TOTAL:          CNY " & total & "|TKTN: " & t.Number.Substring(0, 3) & "-" & t.Number.Substring(3)}
        ' Each line ends with a blank, so that the labels stay apart when a reader drops the CRs.
        Return String.Join(" " & vbCr, lines) & " "
    End Function

    ' ---- the refund keys: a form with protected labels (0Eh..0Fh); sent back filled in, it refunds ----

    Private Function RefundForm(ByVal key As Char) As String
        Dim kind As String = If(key = "W"c, "I", If(key = "g"c, "R", "E"))
        Return "AIRLINE/BSP   TICKET   REFUND   INFORMATION   FORM" & vbCr &
               ChrW(14) & "REFUND TYPE:" & ChrW(15) & " " & kind & vbCr &
               ChrW(14) & "TICKET NO.:" & ChrW(15) & " " & vbCr &
               ChrW(14) & "REMARK:" & ChrW(15) & " "
    End Function

    Private Function Refund(ByVal form As String) As String
        Dim m As Match = Regex.Match(form, "TICKET NO\.:\s*([\d-]{13,14})")
        If Not m.Success Then Return "TICKET NO.?"
        Dim number As String = m.Groups(1).Value.Replace("-", "")
        SyncLock HostData.Lock
            If Not Tickets.ContainsKey(number) Then Return "TICKET NUMBER NOT FOUND"
            Tickets(number).Refunded = True
        End SyncLock
        Return "REFUND ACCEPTED  " & number
    End Function
End Class
