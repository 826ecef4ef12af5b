Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Org.BouncyCastle.Crypto.Engines
Imports Org.BouncyCastle.Crypto.Parameters

''' <summary>
''' The host's receipt and itinerary service, from what Receiptdata sends and decodes: a statement
''' &lt;Statement&gt;&lt;Info1&gt;id+HHmmss&lt;/Info1&gt;&lt;Info2&gt;command&lt;/Info2&gt;&lt;/Statement&gt;, whose command
''' is DES-CBC (key = IV = the first 8 lower-case hex digits of MD5(Info1), upper-case hex) with
''' its first 31 characters moved to the end. Replies carry their content Blowfish-ECB encrypted
''' (PKCS#5 padding) and base64-coded, under the key that their Method names; a PNR's ticket list
''' is LZARI-packed (the lzari stand-in) and base64-coded inside that, marked COMPRESS. Refusals
''' come as a plain ErrorReason. The tickets are kept in tickets.xml beside the program, one
''' ITINERARY each, in the reply's own form; detr:tn/ shows the same ticket as a DETR screen.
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
                For Each t As XmlElement In ByPnr(what)
                    list.Append("<TICKET><TKTN>" & Field(t, "TKTN").Replace("-", "") & "</TKTN><TKTSTATUS>" & Field(t, "TKTSTATUS") & "</TKTSTATUS></TICKET>")
                Next
                list.Append("</DETRCN>")
                Dim packed As String = Convert.ToBase64String(Lzari(Ansi.GetBytes(list.ToString())))
                Return "<Response><Method>6</Method><COMPRESS>Y</COMPRESS><DETRCN>" & Seal(packed, Key6) & "</DETRCN></Response>"
            Case "OPENPNR:"
                Dim tickets As List(Of XmlElement) = ByPnr(what)
                If tickets.Count = 0 Then Return Refuse("NO PNR")
                Dim text As New StringBuilder()
                text.Append("PNR " & what & vbLf)
                For Each t As XmlElement In tickets
                    text.Append(Field(t, "NAME") & "  " & Field(t, "TKTN") & "  " & Route(t) & vbLf)
                Next
                Return "<Response><Method>6</Method><PNR>" & Seal(text.ToString(), Key6) & "</PNR></Response>"
        End Select
        Dim ticket As XmlElement = ByTicket(what)
        If ticket Is Nothing Then Return Refuse("TICKET NUMBER " & what & " NOT FOUND")
        Select Case m.Groups(1).Value
            Case "ITIN:TN/", "ITIN:CN/"
                Return "<Response><Method>6</Method><ITINERARY>" & Seal(ticket.InnerXml, Key6) & "</ITINERARY></Response>"
            Case "VTINV "
                Return "<Response><Method>8</Method><TKT>" & Seal("ITTN " & ittn & " TKTN " & Field(ticket, "TKTN") & " VOID OK" & vbLf, Key8) & "</TKT></Response>"
            Case Else
                Return "<Response><Method>8</Method><TKT>" & Seal(Receipt(ticket, ittn), Key8) & "</TKT></Response>"
        End Select
    End Function

    ''' <summary>The DETR screen of a ticket (detr:tn/&lt;ticket&gt;), or the host's refusal.</summary>
    Public Function Detr(ByVal ticketno As String) As String
        Dim t As XmlElement = ByTicket(ticketno.Replace("-", "").Trim())
        If t Is Nothing Then Return "ET TICKET NUMBER IS NOT EXIST" & vbCr
        Dim segs As XmlNodeList = t.SelectNodes(".//SEGMENT")
        Dim s As New StringBuilder()
        s.Append("ISSUED BY: " & Field(t, "ISSUEDBY").PadRight(26) & "ORG/DST: " & Field(segs(0), "ORIGIN") & "/" & Field(segs(segs.Count - 1), "DEST") & Space(17) & Field(t, "ET") & vbCr)
        s.Append("E/R: " & Field(t, "ER") & vbCr)
        s.Append("TOUR CODE: " & Space(51) & Field(t, "RECEIPTPNT") & vbCr)
        s.Append("PASSENGER: " & Field(t, "NAME") & vbCr)
        s.Append("EXCH: " & Field(t, "EXCHTKT").PadRight(30) & "CONJ TKT: " & Field(t, "CONJTKT") & vbCr)
        For i As Integer = 0 To segs.Count - 1
            Dim g As XmlNode = segs(i)
            s.Append(Field(g, "STOPS").PadRight(2) & If(i = 0, "FM:", "TO:") & (i + 1) & Field(g, "ORIGIN") & " " & Field(g, "AIRLINE").PadRight(2) & Field(g, "FLIGHTNO").PadLeft(8) & " " &
                     Field(g, "CLASS").PadLeft(2) & " " & Field(g, "DATE").PadRight(5) & " " & Field(g, "DEPTIME").PadRight(4) & " " & Field(g, "SEATSTATUS").PadRight(2) & " " &
                     Field(g, "FAREBASIS").PadRight(10) & " " & Field(g, "NVB").PadRight(6) & "/" & Field(g, "NVA").PadRight(6) & " " & Field(g, "BAGGAGE").PadRight(3) & " " & Field(g, "SEGSTATUS").PadRight(12) & vbCr)
            s.Append(Space(5) & Field(g, "ORI_TERMINAL").PadRight(2) & Field(g, "DEST_TERMINAL").PadRight(2) & " RL:" & Field(t, "PNRNO").PadRight(6) & "  /" & Field(t, "AIRLINEPNRNO").PadRight(6) & Field(t, "SYSTEM").PadRight(2) & vbCr)
        Next
        s.Append("  TO: " & Field(segs(segs.Count - 1), "DEST") & vbCr)
        s.Append("FC: " & Field(t, "FC") & vbCr)
        s.Append("FARE:".PadRight(16) & Amount(t.SelectSingleNode(".//TICKETFARE")) & "|FOP:" & Field(t, "PAYMENTTYPE") & vbCr)
        For Each tax As XmlNode In t.SelectNodes(".//TAX")
            s.Append("TAX:".PadRight(16) & Amount(tax) & "|" & vbCr)
        Next
        s.Append("TOTAL:".PadRight(16) & Amount(t.SelectSingleNode(".//TOTALFARE")) & "|TKTN: " & Field(t, "TKTN") & vbCr)
        Return s.ToString()
    End Function

    ''' <summary>The receipt's printed lines: number, passenger, route, fare and ticket.</summary>
    Private Function Receipt(ByVal t As XmlElement, ByVal ittn As String) As String
        Dim s As New StringBuilder()
        s.Append("ITTN: " & ittn & vbLf)
        s.Append(" " & Field(t, "NAME").PadRight(16) & Field(t, "CARDNUMBER").PadRight(29) & Field(t, "ER") & vbLf)
        s.Append(" " & Field(t, "PNRNO") & vbLf)
        For Each g As XmlNode In t.SelectNodes(".//SEGMENT")
            s.Append("  " & Field(g, "ORIGIN").PadRight(6) & Field(g, "DEST").PadRight(6) & Field(g, "AIRLINE") & Field(g, "FLIGHTNO").PadRight(7) & Field(g, "CLASS").PadRight(2) &
                     Field(g, "DATE").PadRight(6) & Field(g, "DEPTIME").PadRight(6) & Field(g, "FAREBASIS") & vbLf)
        Next
        s.Append("  FARE " & Amount(t.SelectSingleNode(".//TICKETFARE")))
        For Each tax As XmlNode In t.SelectNodes(".//TAX")
            s.Append("  TAX " & Amount(tax))
        Next
        s.Append("  TOTAL " & Amount(t.SelectSingleNode(".//TOTALFARE")) & vbLf)
        s.Append("    " & Field(t, "TKTN").PadRight(20) & Field(t, "ISSUEDBY") & "  " & Field(t, "ISSUEDDATE") & vbLf)
        Return s.ToString()
    End Function

    Private Function Tickets() As XmlNodeList
        Dim doc As New XmlDocument()
        doc.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tickets.xml"))
        Return doc.SelectNodes("/TICKETDATA/ITINERARY")
    End Function

    Private Function ByTicket(ByVal ticketno As String) As XmlElement
        For Each t As XmlElement In Tickets()
            If Field(t, "TKTN").Replace("-", "") = ticketno Then Return t
        Next
        Return Nothing
    End Function

    Private Function ByPnr(ByVal pnr As String) As List(Of XmlElement)
        Dim found As New List(Of XmlElement)
        For Each t As XmlElement In Tickets()
            If Field(t, "PNRNO") = pnr Then found.Add(t)
        Next
        Return found
    End Function

    Private Function Field(ByVal node As XmlNode, ByVal name As String) As String
        Dim f As XmlNode = node.SelectSingleNode(".//" & name)
        Return If(f Is Nothing, "", f.InnerText)
    End Function

    Private Function Amount(ByVal node As XmlNode) As String
        Return Field(node, "CURRENCY").PadRight(3) & Field(node, "AMOUNT").PadLeft(8)
    End Function

    Private Function Route(ByVal t As XmlElement) As String
        Dim r As String = ""
        For Each g As XmlNode In t.SelectNodes(".//SEGMENT")
            r &= Field(g, "ORIGIN") & "-" & Field(g, "DEST") & " " & Field(g, "AIRLINE") & Field(g, "FLIGHTNO") & " " & Field(g, "DATE") & " "
        Next
        Return r.Trim()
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
