Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports Org.BouncyCastle.Crypto.Engines
Imports Org.BouncyCastle.Crypto.Parameters

''' <summary>
''' The host's receipt and itinerary service, from what Receiptdata sends and decodes: a statement
''' &lt;Statement&gt;&lt;Info1&gt;id+HHmmss&lt;/Info1&gt;&lt;Info2&gt;command&lt;/Info2&gt;&lt;/Statement&gt;, whose command
''' is DES-CBC (key = IV = the first 8 lower-case hex digits of MD5(Info1), upper-case hex) with
''' its first 31 characters moved to the end. Replies carry their content Blowfish-ECB encrypted
''' (PKCS#5 padding) and base64-coded, under the key that their Method names; a PNR's ticket list
''' is LZARI-packed (the lzari stand-in) and base64-coded inside that, marked COMPRESS. Refusals
''' come as a plain ErrorReason. The tickets are the host's (the TICKET lines of data.txt).
''' </summary>
Public Module Receipts
    Private Declare Function Comdata Lib "lzari" (ByVal source As Byte(), ByVal sourceLength As Integer, ByVal target As Byte(), ByRef targetLength As Integer) As IntPtr

    Private Const Key6 As String = "<BLOWFISH_KEY_METHOD6>"
    Private Const Key8 As String = "<BLOWFISH_KEY_METHOD8>"
    Private ReadOnly Ansi As Encoding = Encoding.UTF8

    Public Function Answer(ByVal statement As String) As String
        Dim info1 As String = Between(statement, "Info1")
        Dim info2 As String = Between(statement, "Info2")
        Dim command As String
        Try
            Dim key As String = Md5Hex(info1).Substring(0, 8).ToLowerInvariant()
            command = DesDecrypt(info2.Substring(info2.Length - 31) & info2.Substring(0, info2.Length - 31), key)
        Catch ex As Exception When TypeOf ex Is CryptographicException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentException
            Return Refuse("INVALID STATEMENT")
        End Try
        Dim time As Integer = command.LastIndexOf("||TIME=")
        If time < 0 OrElse Not info1.EndsWith(command.Substring(time + 7)) Then Return Refuse("INVALID STATEMENT")
        command = command.Substring(0, time)
        Dim ittn As String = Between(command.Replace("{ITTN=", "<ITTN>").Replace("}", "</ITTN>"), "ITTN")
        Dim m As Match = Regex.Match(command, "^TRAVELSKY-(ITIN:TNLIST/|ITIN:TN/|ITIN:CN/|OPENPNR:|PRINV |PRIINV |VTINV |VBLANKINV )([^,{ ]*)")
        If Not m.Success Then Return Refuse("UNKNOWN COMMAND")
        Dim what As String = m.Groups(2).Value
        Select Case m.Groups(1).Value
            Case "VBLANKINV "
                Return "<Response><Method>8</Method><RESULT>ITTN " & ittn & " VOID OK</RESULT></Response>"
            Case "ITIN:TNLIST/"
                Dim list As New StringBuilder("<DETRCN>")
                For Each t As Ticket In ByPnr(what)
                    list.Append("<TICKET><TKTN>" & t.Number & "</TKTN><TKTSTATUS>" & Status(t) & "</TKTSTATUS></TICKET>")
                Next
                list.Append("</DETRCN>")
                Dim packed As String = Convert.ToBase64String(Lzari(Ansi.GetBytes(list.ToString())))
                Return "<Response><Method>6</Method><COMPRESS>Y</COMPRESS><DETRCN>" & Seal(packed, Key6) & "</DETRCN></Response>"
            Case "OPENPNR:"
                Dim found As List(Of Ticket) = ByPnr(what)
                If found.Count = 0 Then Return Refuse("NO PNR")
                Dim text As New StringBuilder()
                text.Append("PNR " & what & vbLf)
                For Each t As Ticket In found
                    text.Append(t.Passenger.PadRight(16) & Dashed(t.Number) & "  " & t.From & "-" & t.[To] & " " & t.Flight & " " & t.Cls & " " & t.Day & " " & t.Departs & vbLf)
                Next
                Return "<Response><Method>6</Method><PNR>" & Seal(text.ToString(), Key6) & "</PNR></Response>"
        End Select
        Dim ticket As Ticket = ByTicket(what)
        If ticket Is Nothing Then Return Refuse("TICKET NUMBER " & what & " NOT FOUND")
        Select Case m.Groups(1).Value
            Case "ITIN:TN/", "ITIN:CN/"
                Return "<Response><Method>6</Method><ITINERARY>" & Seal(Itinerary(ticket), Key6) & "</ITINERARY></Response>"
            Case "VTINV "
                Return "<Response><Method>8</Method><TKT>" & Seal("ITTN " & ittn & " TKTN " & Dashed(ticket.Number) & " VOID OK" & vbLf, Key8) & "</TKT></Response>"
            Case Else
                ' The international receipt (PRIINV) carries the price given after the number: "},<price>".
                Dim price As Match = Regex.Match(command, "\},([\d.]+)$")
                Dim fare As String = If(price.Success, Val(price.Groups(1).Value).ToString("0.00", Globalization.CultureInfo.InvariantCulture), ticket.Fare)
                Return "<Response><Method>8</Method><TKT>" & Seal(Receipt(ticket, ittn, fare), Key8) & "</TKT></Response>"
        End Select
    End Function

    ''' <summary>A ticket in the form the itinerary reply carries.</summary>
    Private Function Itinerary(ByVal t As Ticket) As String
        Dim airline As String = t.Flight.Substring(0, 2)
        Return "<TICKETS><TICKET><TKTN>" & Dashed(t.Number) & "</TKTN><PNRNO>" & t.Pnr & "</PNRNO><AIRLINEPNRNO></AIRLINEPNRNO><SYSTEM>1E</SYSTEM><ET>BSP-D</ET>" &
               "<TKTSTATUS>" & Status(t) & "</TKTSTATUS><ISSUEDBY>" & airline & "</ISSUEDBY><ER>NON-END</ER></TICKET></TICKETS>" &
               "<PASSENGERLIST><PASSENGER><NAME>" & t.Passenger & "</NAME></PASSENGER></PASSENGERLIST>" &
               "<SEGMENTS><SEGMENT><NORMAL><AIRLINE>" & airline & "</AIRLINE><FLIGHTNO>" & t.Flight.Substring(2) & "</FLIGHTNO><DATE>" & t.Day & "</DATE><CLASS>" & t.Cls & "</CLASS>" &
               "<SEATSTATUS>OK</SEATSTATUS><SEGSTATUS>" & If(t.Refunded, "REFUNDED", "OPEN FOR USE") & "</SEGSTATUS><STOPS>O</STOPS><ORIGIN>" & t.From & "</ORIGIN><DEST>" & t.[To] & "</DEST>" &
               "<DEPTIME>" & t.Departs & "</DEPTIME><BAGGAGE>20K</BAGGAGE><FAREBASIS>" & t.Cls & "</FAREBASIS></NORMAL></SEGMENT></SEGMENTS>" &
               "<FCS><FC>" & t.From & " " & airline & " " & t.[To] & " " & t.Fare & "CNY" & t.Fare & "END</FC></FCS>" &
               "<FARES><TICKETFARE><AMOUNT>" & t.Fare & "</AMOUNT><CURRENCY>CNY</CURRENCY></TICKETFARE>" &
               "<TAX><AMOUNT>" & t.TaxCN & "CN</AMOUNT><CURRENCY>CNY</CURRENCY></TAX><TAX><AMOUNT>" & t.TaxYQ & "YQ</AMOUNT><CURRENCY>CNY</CURRENCY></TAX>" &
               "<TOTALFARE><AMOUNT>" & Total(t, t.Fare) & "</AMOUNT><CURRENCY>CNY</CURRENCY></TOTALFARE></FARES><FPS><PAYMENTTYPE>CASH</PAYMENTTYPE></FPS>"
    End Function

    ''' <summary>The receipt's printed lines: number, passenger, flight, fare (and the total with it) and ticket.</summary>
    Private Function Receipt(ByVal t As Ticket, ByVal ittn As String, ByVal fare As String) As String
        Return "ITTN: " & ittn & vbLf &
               " " & t.Passenger.PadRight(16) & t.Pnr & vbLf &
               "  " & t.From & "-" & t.[To] & "  " & t.Flight.PadRight(8) & t.Cls.PadRight(2) & t.Day.PadRight(6) & t.Departs & vbLf &
               "  FARE CNY " & fare & "  TAX CNY " & t.TaxCN & "CN  CNY " & t.TaxYQ & "YQ  TOTAL CNY " & Total(t, fare) & vbLf &
               "    " & Dashed(t.Number) & vbLf
    End Function

    Private Function ByTicket(ByVal number As String) As Ticket
        SyncLock HostData.Lock
            Return If(Tickets.ContainsKey(number), Tickets(number), Nothing)
        End SyncLock
    End Function

    Private Function ByPnr(ByVal pnr As String) As List(Of Ticket)
        SyncLock HostData.Lock
            Return Tickets.Values.Where(Function(t) t.Pnr = pnr).OrderBy(Function(t) t.Number).ToList()
        End SyncLock
    End Function

    Private Function Status(ByVal t As Ticket) As String
        Return If(t.Refunded, "REFUNDED", "OPEN")
    End Function

    Private Function Total(ByVal t As Ticket, ByVal fare As String) As String
        Return (Val(fare) + Val(t.TaxCN) + Val(t.TaxYQ)).ToString("0.00", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function Dashed(ByVal number As String) As String
        Return number.Substring(0, 3) & "-" & number.Substring(3)
    End Function

    Private Function Refuse(ByVal reason As String) As String
        Return "<Response><ErrorReason>" & reason & "</ErrorReason></Response>"
    End Function

    Private Function Between(ByVal text As String, ByVal tag As String) As String
        Dim a As Integer = text.IndexOf("<" & tag & ">")
        Dim b As Integer = text.IndexOf("</" & tag & ">")
        If a < 0 OrElse b < a Then Return ""
        Return text.Substring(a + tag.Length + 2, b - a - tag.Length - 2)
    End Function

    Private Function Md5Hex(ByVal text As String) As String
        Using md5 As MD5 = MD5.Create()
            Return BitConverter.ToString(md5.ComputeHash(Encoding.ASCII.GetBytes(text))).Replace("-", "")
        End Using
    End Function

    Private Function DesDecrypt(ByVal hex As String, ByVal key As String) As String
        Dim data(hex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To data.Length - 1
            data(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
        Next
        Dim k As Byte() = Encoding.ASCII.GetBytes(key)
        Using des As New DESCryptoServiceProvider()
            Return Ansi.GetString(des.CreateDecryptor(k, k).TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    ''' <summary>Blowfish-ECB with PKCS#5 padding, then base64.</summary>
    Private Function Seal(ByVal text As String, ByVal key As String) As String
        Dim plain As Byte() = Ansi.GetBytes(text)
        Dim pad As Integer = 8 - plain.Length Mod 8
        Dim data(plain.Length + pad - 1) As Byte
        Array.Copy(plain, data, plain.Length)
        For i As Integer = plain.Length To data.Length - 1
            data(i) = CByte(pad)
        Next
        Dim engine As New BlowfishEngine()
        engine.Init(True, New KeyParameter(Ansi.GetBytes(key)))
        For i As Integer = 0 To data.Length - 1 Step 8
            engine.ProcessBlock(data, i, data, i)
        Next
        Return Convert.ToBase64String(data)
    End Function

    Private Function Lzari(ByVal data As Byte()) As Byte()
        Dim length As Integer
        Dim p As IntPtr = Comdata(data, data.Length, Nothing, length)
        Dim packed(length - 1) As Byte
        Marshal.Copy(p, packed, 0, length)
        Return packed
    End Function
End Module
