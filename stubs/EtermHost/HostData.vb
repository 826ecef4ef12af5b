' The stand-in host's tables: users, flights and tickets from the data file (data.txt), and the
' bookings (PNRs) that the sessions make. Shared by all sessions; changes are made under HostData.Lock.

Public Class Flight
    Public Pair, Number, Departs, Arrives, Plane As String
    Public Classes As New List(Of String)     ' class letter and seat status, e.g. "YA", "B5", "LQ"
    Public Terminals As String = "----"       ' departure and arrival terminal, e.g. "T3T2"; "--" for none

    ''' <summary>The seat status of a class ("A", "5", "Q"...), or "" when the flight has no such class.</summary>
    Public Function Seats(ByVal cls As String) As String
        For Each c As String In Classes
            If c.Substring(0, 1) = cls Then Return c.Substring(1, 1)
        Next
        Return ""
    End Function
End Class

Public Class Segment
    Public Flight As Flight
    Public Cls As String
    Public Day As Date
    Public Status As String = "DK"
    Public Count As Integer
End Class

Public Class Booking
    Public Code As String = ""
    Public Names As New List(Of String)
    Public Segments As New List(Of Segment)
    Public Elements As New List(Of String)    ' contacts, time limit, SSR and OSI lines as entered
End Class

Public Class Ticket
    Public Number, Pnr, Passenger, Flight, Cls, Day, From, [To], Departs, Fare, TaxCN, TaxYQ As String
    Public Refunded As Boolean
End Class

Public Module HostData
    Public ReadOnly Lock As New Object
    Public Passwords As New Dictionary(Of String, String)
    Public Addresses As New Dictionary(Of String, String)
    Public LeaseMinutes As Integer = 60
    Public Flights As New List(Of Flight)
    Public Tickets As New Dictionary(Of String, Ticket)
    Public Bookings As New Dictionary(Of String, Booking)
    Private ReadOnly random As New Random()

    Public Sub Load(ByVal file As String)
        For Each line As String In IO.File.ReadAllLines(file, Encoding.Default)
            Dim f() As String = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length = 0 OrElse f(0).StartsWith("#") Then Continue For
            Select Case f(0)
                Case "USER" : Passwords(f(1)) = f(2)
                Case "ADDR" : Addresses(f(1)) = f(2)
                Case "LEASE" : LeaseMinutes = CInt(f(1))
                Case "FLIGHT"
                    Dim fl As New Flight With {.Pair = f(1), .Number = f(2), .Departs = f(3), .Arrives = f(4), .Plane = f(5)}
                    fl.Classes.AddRange(f.Skip(6))
                    Flights.Add(fl)
                Case "TERMINAL"
                    For Each fl As Flight In Flights.FindAll(Function(x) x.Number = f(1))
                        fl.Terminals = f(2) & f(3)
                    Next
                Case "TICKET"
                    Tickets(f(1)) = New Ticket With {.Number = f(1), .Pnr = f(2), .Passenger = f(3), .Flight = f(4), .Cls = f(5), .Day = f(6), .From = f(7), .[To] = f(8), .Departs = f(9), .Fare = f(10), .TaxCN = f(11), .TaxYQ = f(12)}
                Case "PNR"
                    Dim b As New Booking With {.Code = f(1)}
                    b.Names.AddRange(f(2).Split(","c))
                    Dim fl As Flight = Flights.Find(Function(x) x.Number = f(3) And x.Pair = f(6))
                    b.Segments.Add(New Segment With {.Flight = fl, .Cls = f(4), .Day = ParseDay(f(5)), .Status = "HK", .Count = b.Names.Count})
                    Bookings(b.Code) = b
            End Select
        Next
    End Sub

    ''' <summary>A new booking code: a letter and five letters or digits, not yet in use.</summary>
    Public Function NewCode() As String
        Const chars As String = "ABCDEFGHJKLMNPQRSTUVWXYZ0123456789"
        Do
            Dim code As String = chars.Substring(random.Next(24), 1)
            For i As Integer = 1 To 5
                code &= chars.Substring(random.Next(chars.Length), 1)
            Next
            If Not Bookings.ContainsKey(code) Then Return code
        Loop
    End Function

    ''' <summary>"16JUN" (the next such day from today on) or "16JUN25" as a date.</summary>
    Public Function ParseDay(ByVal text As String) As Date
        Dim d As Date = Date.ParseExact(text.Substring(0, 5), "ddMMM", Globalization.CultureInfo.InvariantCulture)
        If text.Length >= 7 Then Return New Date(2000 + CInt(text.Substring(5, 2)), d.Month, d.Day)
        d = New Date(Today.Year, d.Month, d.Day)
        If d < Today Then d = d.AddYears(1)
        Return d
    End Function

    ''' <summary>A date as the host writes it: "16JUN".</summary>
    Public Function DayText(ByVal d As Date) As String
        Return d.ToString("ddMMM", Globalization.CultureInfo.InvariantCulture).ToUpperInvariant()
    End Function
End Module
