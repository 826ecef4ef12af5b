Imports System.Management
Imports System.Threading

#Const Debug = TRUE

Partial Public Class Receiptdata
    ''' <summary>
    ''' _receipttype, _receiptcode, _tktno, _tktprice and _configname are declared here but never
    ''' read or set in the code below; queries take these values as arguments instead.
    ''' </summary>
    Private _receipttype As String
    Private _receiptcode As String
    Private _tktno As String
    Private _tktprice As String
    ''' <summary>
    ''' _rebackdata is the reply buffer. Each query empties it before sending, and the wait loop
    ''' ends as soon as it holds any text. In this code only the receiptmessage setter gives it a
    ''' non-empty value.
    ''' </summary>
    Private _rebackdata As String
    Private _configname As String
    ''' <summary>
    ''' timesum counts the seconds of the current wait. It is reset to 0 before each query and
    ''' raised by receiptTimer_tick.
    ''' </summary>
    Private timesum As Integer
    ''' <summary>
    ''' Interval of 1000 ms; WithEvents lets receiptTimer_tick handle its Elapsed event.
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so the count keeps rising while
    ''' the querying thread sleeps in its wait loop.
    ''' </summary>
    Private WithEvents receiptTimer As New Timers.Timer(1000)
    ''' <summary>
    ''' aKey is the Blowfish key picked from the reply's &lt;Method&gt; tag. A reply naming neither
    ''' method 6 nor 8 leaves in place the key from an earlier query on this instance.
    ''' </summary>
    Private aKey() As Byte
    ''' <summary>
    ''' abCipher holds the bytes decoded from Radix-64 text: first the encrypted payload, and for
    ''' compressed PNR replies afterwards the compressed data.
    ''' </summary>
    Private abCipher() As Byte
    ''' <summary>
    ''' ispnr is set when the identifier's last ten characters start with a non-digit. It picks the
    ''' TNLIST command and is required for the decompression branch.
    ''' </summary>
    Private ispnr As Boolean = False
    Private issucess As Boolean = False
    ''' <summary>
    ''' Pairs a ticket number with its finished XML document; querydata passes one through
    ''' ThreadPool.QueueUserWorkItem to showinlistview.
    ''' </summary>
    Public Structure tktnolist
        Public tktno As String
        Public tktcontent As String
    End Structure
    ''' <summary>
    ''' The window that receives list entries and message boxes; each query overwrites it with the
    ''' window it was given.
    ''' </summary>
    Dim _mwcontrol As MainWin
    ''' <summary>
    ''' Setting receiptmessage to any non-empty text releases a query waiting in its loop. The
    ''' getter returns the raw reply, not the decrypted result.
    ''' </summary>
    Public Property receiptmessage As String
        Get
            Return _rebackdata
        End Get
        Set(value As String)
            _rebackdata = value
        End Set
    End Property
    ''' <summary>
    ''' Builds one encrypted command for receipttype and sends it over the socket registered under
    ''' config. It then waits up to about 30 seconds, decrypts the reply payload (decompressing PNR
    ''' lists), wraps it as an XML document with a stylesheet and queues it for the main window's
    ''' list. The calling thread blocks during the wait, and errors after sending end in a message
    ''' box, not an exception. A PNR listing several open tickets leads to one nested call, and one
    ''' list entry, per ticket.
    ''' </summary>
    Public Sub querydata(ByVal config As String, ByVal receipttype As String, ByVal receiptcode As String, ByVal tktno As String, ByVal mw As MainWin, Optional ByVal tktprice As String = "0", Optional ByVal lang As String = "CN", Optional ByVal tip As String = "tipC3", Optional ByVal singlexcd As Boolean = True)
        Dim pnr As String = ""
        Dim cmdstr As String = ""
        Dim abyte() As Byte
        Dim outstring As String = ""
        Dim channelnode As String = ""
        _rebackdata = ""
        timesum = 0
        Dim tktstarstr As String = ""
        Dim tktendstr As String = ""
        Dim mytktnolist As New tktnolist
        Dim tktstr As String = Trim(tktno)
        _mwcontrol = mw
        ' Only the last ten characters are kept, e.g. "999-1234567890" becomes "1234567890". This
        ' value, not the full tktno, seeds the key and is sent as Info1.
        tktstr = Trim(Microsoft.VisualBasic.Right(tktstr, 10))
        ispnr = False
        '提取出小写字母，改成大写字母
        If Not IsNumeric(Mid(tktstr, 1, 1)) Then
            Dim str3 As String = ""
            Dim k As Integer
            For k = 1 To tktstr.Length
                str3 = str3 + StrCon(Mid(UCase(tktstr), k, 1))
            Next k
            ispnr = True
            tktstr = str3
        End If
        Dim nowstr As String
        ' The six-digit time of day is appended to tktstr and also written as TIME= into the
        ' command, so key and command change every second. For example, "1234567890" at 14:30:05
        ' gives "1234567890143005".
        nowstr = Format(Now, "HHmmss")
        tktstr = tktstr + nowstr
        ' cpnr picks the channel written into the command's system= field: tipC3 when set, tipB
        ' otherwise.
        If cpnr Then
            channelnode = "C3"
        Else
            channelnode = "B"
        End If
        ' Each branch builds the command text and encrypts it with MyDES. The key is the first
        ' eight hex digits of MD5Encrypt(tktstr) in lower case, and tktstr itself goes in clear as
        ' Info1 next to the ciphertext. The start and end tags set here mark the reply content
        ' that is later cut out and decrypted.
        If receipttype = "行程单:电子客票" Or receipttype = "SCNY查询" Then
            If ispnr Then
                ' A booking reference asks for the ticket list and expects a <DETRCN> payload,
                ' which later triggers one follow-up query per open ticket. A ticket number asks
                ' for its itinerary directly.
                cmdstr = "TRAVELSKY-ITIN:TNLIST/" + Replace(Trim(tktno), "-", "") + ",{system=tip" + channelnode + "}||TIME=" & nowstr
                pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
                tktstarstr = "<DETRCN>"
                tktendstr = "</DETRCN>"
            Else
                cmdstr = "TRAVELSKY-ITIN:TN/" + Replace(Trim(tktno), "-", "") + ",{system=tip" + channelnode + ";language=" + lang + ";ET=Y}||TIME=" & nowstr
                pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
                tktstarstr = "<ITINERARY>"
                tktendstr = "</ITINERARY>"
            End If
        ElseIf receipttype = "打印国内报销凭证" Then
            cmdstr = "TRAVELSKY-PRINV " + Replace(Trim(tktno), "-", "") + ",{ITTN=" + receiptcode + "}||TIME=" & nowstr
            pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
            tktstarstr = "<TKT>"
            tktendstr = "</TKT>"
        ElseIf receipttype = "打印国际报销凭证" Then
            ' Val reads the leading number of tktprice: "12.50" gives 12.5, and text with no
            ' leading digits gives 0.
            cmdstr = "TRAVELSKY-PRIINV " + Replace(Trim(tktno), "-", "") + ",{ITTN=" + receiptcode + "}," & Val(tktprice) _
                    & "||TIME=" & nowstr
            pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
            tktstarstr = "<TKT>"
            tktendstr = "</TKT>"
        ElseIf receipttype = "作废报销凭证" Then
            ' For voiding, the receipt number is taken from the tktprice argument, so callers pass
            ' it there rather than in receiptcode.
            receiptcode = tktprice
            cmdstr = "TRAVELSKY-VTINV " + Replace(Trim(tktno), "-", "") + ",{ITTN=" + receiptcode + "}||TIME=" & nowstr
            pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
            tktstarstr = "<TKT>"
            tktendstr = "</TKT>"
            Diagnostics.Debug.WriteLine(pnr)
        ElseIf receipttype = "作废空白报销凭证" Then
            receiptcode = tktprice
            ' The blank-receipt void sends no ticket number and sets no tags. Both tag searches
            ' later use empty strings, so the payload test fails and only an <ErrorReason> element
            ' or the raw reply is shown.
            pnr = MyDES.Encrypt("TRAVELSKY-VBLANKINV " + "{ITTN=" + receiptcode + "}||TIME=" & nowstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
        ElseIf receipttype = "本票" Then
            ' This type is refused before any command is built or sent.
            showmsgboxInMain("功能禁用!")
            Exit Sub
        ElseIf receipttype = "行程单:普通" Then
            ' Unlike the other branches, the CN and OPENPNR commands use tktno as given, without
            ' trimming or removing dashes.
            cmdstr = "TRAVELSKY-ITIN:CN/" + tktno + ",{system=tip" + channelnode + ";language=" + lang + ";ET=N}||TIME=" & nowstr
            pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
            tktstarstr = "<ITINERARY>"
            tktendstr = "</ITINERARY>"
        ElseIf receipttype = "行程单:PNR" Then
            cmdstr = "TRAVELSKY-OPENPNR:" + tktno + ",{system=tip" + channelnode + "}||TIME=" & nowstr
            pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
            tktstarstr = "<PNR>"
            tktendstr = "</PNR>"
        End If
        Diagnostics.Debug.WriteLine(MD5Encrypt(tktstr))
        Diagnostics.Debug.WriteLine(pnr)
        ' Rotates the ciphertext left by 31 characters: characters 32 onward come first, then the
        ' first 31. pnr must hold at least 31 characters here. An unmatched receipttype leaves it
        ' empty, and Right with a negative length raises an ArgumentException on this line, which
        ' lies outside the Try.
        pnr = Microsoft.VisualBasic.Right(pnr, Len(pnr) - 31) + Microsoft.VisualBasic.Left(pnr, 31)
        Diagnostics.Debug.WriteLine(pnr)
        ' The statement carries the plain tktstr in Info1 and the rotated ciphertext in Info2.
        outstring = "<Statement><Info1>" + tktstr + "</Info1><Info2>" + pnr + "</Info2></Statement>"
        Try
            ' Only the first socket whose key equals config receives the statement. With no match
            ' nothing is sent, the loop below waits the full time, and processing continues with
            ' an empty reply.
            For Each mysoket As DictionaryEntry In Socket.allsocket
                If mysoket.Key = config Then
                    CType(mysoket.Value, Socket).sendcmd(outstring, 2, Me)
                    Exit For
                End If
            Next
            ' The timer adds one to timesum every second, so a reply is awaited about 30 seconds.
            receiptTimer.Enabled = True
            ' Polls every 50 ms and ends on the first non-empty reply or once timesum reaches 30.
            ' The timer is switched off after the wait either way.
            While _rebackdata = "" And timesum < 30
                System.Threading.Thread.Sleep(50)
            End While
            receiptTimer.Enabled = False
            Diagnostics.Debug.WriteLine("_rebackdata:" + _rebackdata)
            ' The reply's <Method> tag, matched ignoring case, selects the Blowfish key. The key
            ' schedule is initialised below even when the reply carries no payload.
            If InStr(_rebackdata, "<Method>6</Method>", CompareMethod.Text) > 0 Then
                aKey = System.Text.Encoding.Default.GetBytes("<BLOWFISH_KEY_METHOD6>")
            ElseIf InStr(_rebackdata, "<Method>8</Method>", CompareMethod.Text) > 0 Then
                aKey = System.Text.Encoding.Default.GetBytes("<BLOWFISH_KEY_METHOD8>")
            End If
            basBlowfish.blf_KeyInit(aKey)
            Dim beforxml = ""
            Dim afterxml = ""
            Dim xmlstr As String = ""
            ' xmlstart is the first character after the start tag and xmlend the start of the end
            ' tag. For "<R><TKT>abcd</TKT></R>", "<TKT>" is at 4, so xmlstart = 4 + 5 = 9 and
            ' xmlend = 13, and Mid takes the 4 characters "abcd". A missing end tag makes xmlend
            ' 0, so the test below falls to the error branch.
            Dim xmlstart As Integer = InStr(_rebackdata, tktstarstr, CompareMethod.Text) + Len(tktstarstr)
            Dim xmlend As Integer = InStr(_rebackdata, tktendstr, CompareMethod.Binary)
            If xmlend > xmlstart Then
                ' For itineraries, the reply's own text around the payload, including both tags,
                ' is kept, and the decrypted text replaces the ciphertext. Other types get a fresh
                ' <Response><tag>…</tag></Response> wrapper.
                If tktstarstr = "<ITINERARY>" Then
                    beforxml = Microsoft.VisualBasic.Left(_rebackdata, xmlstart - 1)
                    afterxml = Microsoft.VisualBasic.Right(_rebackdata, Len(_rebackdata) - xmlend + 1)
                Else
                    beforxml = "<Response>" + tktstarstr
                    afterxml = tktendstr + "</Response>"
                End If
                cmdstr = Mid(_rebackdata, xmlstart, xmlend - xmlstart)
                ' The payload is Radix-64 text. It is decoded to bytes, Blowfish-decrypted with
                ' the key set above, and read as text in the system's default ANSI code page.
                abCipher = basRadix64.DecodeBytes64(cmdstr)
                abyte = basBlowfishByteFns.blf_BytesDec(abCipher)
                xmlstr = System.Text.Encoding.Default.GetString(abyte, 0, abyte.Length)
                ' For PNR replies flagged <COMPRESS>Y</COMPRESS>, the decrypted text is cut at the
                ' first character with code 0 found from position 5 on, kept through that
                ' character. It is then Radix-64 decoded again and passed to Lzari_dll.UnComdata.
                ' When no such character exists, the whole text is decoded.
                If ispnr And InStr(_rebackdata, "<COMPRESS>Y</COMPRESS>", CompareMethod.Text) > 0 Then
                    Dim Cmd As String = ""
                    For tempi As Integer = 5 To Microsoft.VisualBasic.Len(xmlstr)
                        Diagnostics.Debug.WriteLine(tempi & " " & Microsoft.VisualBasic.Asc(Mid(xmlstr, tempi, 1)))
                        If Microsoft.VisualBasic.Asc(Mid(xmlstr, tempi, 1)) <= 0 Then
                            Cmd = Microsoft.VisualBasic.Left(xmlstr, tempi)
                            Exit For
                        End If
                    Next tempi
                    If Cmd = "" Then Cmd = xmlstr
                    abCipher = basRadix64.DecodeBytes64(Cmd)
                    Dim DstByte(0) As Byte
                    Dim DstStr() As Byte
                    Dim DstLen As Integer
                    Dim P As IntPtr
                    ' UnComdata returns a pointer to the decompressed data and sets DstLen.
                    ' Marshal.Copy brings DstLen bytes into DstStr, and ByteArrayToString turns
                    ' each byte into one character with Chr.
                    P = Lzari_dll.UnComdata(abCipher(0), Microsoft.VisualBasic.UBound(abCipher) + 1, DstByte(0), DstLen)
                    ReDim DstStr(DstLen - 1)
                    Runtime.InteropServices.Marshal.Copy(P, DstStr, 0, DstLen)
                    xmlstr = ""
                    ByteArrayToString(xmlstr, DstStr, DstLen)
                    Diagnostics.Debug.WriteLine(xmlstr)
                    ' A <DETRCN> payload lists the booking's tickets. GetTktList keeps only those
                    ' with status OPEN, and an empty list means a wrong ticket number or PNR.
                    If tktstarstr = "<DETRCN>" Then
                        Dim mytkt As ArrayList = GetTktList(xmlstr)
                        If mytkt.Count = 0 Then
                            showmsgboxInMain("请提供正确的票号或PNR!")
                            Exit Sub
                        End If
                        ' Each open ticket is queried by a nested call on this same instance. The
                        ' nested call overwrites the instance fields _rebackdata, timesum, ispnr
                        ' and aKey, so this call exits right after the loop instead of building
                        ' its own document. Ticket numbers start with a digit, so each nested call
                        ' takes the single-ticket command.
                        For i As Integer = 0 To mytkt.Count - 1
                            _rebackdata = ""
                            timesum = 0
                            querydata(config, receipttype, receiptcode, mytkt.Item(i), mw, tktprice, lang, "TIP" + channelnode)
                            '如果是打印报销凭证的话，要自动更新no
                            If receipttype = "打印国内报销凭证" Or receipttype = "打印国际报销凭证" Then
                                nowno = nowno + 1.0#
                                receiptcode = nowno
                            End If
                        Next
                        Exit Sub
                    End If
                Else
                    ' The decrypted text can end in characters past the real content. Itinerary
                    ' XML is cut back to its last '>', and other payloads to their last line feed.
                    Do While Not Microsoft.VisualBasic.Right(xmlstr, 1) = ">" And tktstarstr = "<ITINERARY>"
                        xmlstr = Microsoft.VisualBasic.Left(xmlstr, Microsoft.VisualBasic.Len(xmlstr) - 1)
                    Loop
                    Do While Not Microsoft.VisualBasic.Right(xmlstr, 1) = vbLf And Not tktstarstr = "<ITINERARY>"
                        xmlstr = Microsoft.VisualBasic.Left(xmlstr, Microsoft.VisualBasic.Len(xmlstr) - 1)
                    Loop
                End If
            Else
                ' Without a payload, the reply's <ErrorReason> element is kept whole: 14 is the
                ' length of "</ErrorReason>", so the slice runs from the start tag through the end
                ' tag. If no complete element is found, the raw reply is shown as is, and it is
                ' empty after a timeout.
                xmlend = 0
                xmlstart = 0
                xmlstart = InStr(_rebackdata, "<ErrorReason>", CompareMethod.Text)
                xmlend = InStr(_rebackdata, "</ErrorReason>", CompareMethod.Binary) + 14
                If xmlend > xmlstart And xmlstart > 0 Then
                    beforxml = "<Response>"
                    afterxml = "</Response>"
                    xmlstr = Mid(_rebackdata, xmlstart, xmlend - xmlstart)
                Else
                    xmlstr = _rebackdata
                End If
            End If
            ' Everything from the first NUL character on is dropped, e.g. "abc" followed by two
            ' NULs becomes "abc".
            Dim nullstr As Integer = InStr(xmlstr, vbNullChar, CompareMethod.Binary)
            If nullstr > 0 Then
                xmlstr = Microsoft.VisualBasic.Left(xmlstr, nullstr - 1)
            End If
            Dim reback As String = beforxml + xmlstr + afterxml
            Dim invoicexslname As String = ""
            Dim encodename As String = ""
            ' invoicelang picks the stylesheet: the OPEN variant for PNR itineraries, the BSP
            ' variant otherwise, in one of four languages. encodename is BIG5 for the "繁体" setting
            ' and GB2312 for all others, including unknown values.
            If invoicelang = "中文" Then
                If Not receipttype = "行程单:PNR" Then
                    invoicexslname = "ItinBSPCHS.xsl"
                Else
                    invoicexslname = "ITINOPENCHS.xsl"
                End If
                encodename = "GB2312"
            ElseIf invoicelang = "英文" Then
                If Not receipttype = "行程单:PNR" Then
                    invoicexslname = "ItinBSPENG.xsl"
                Else
                    invoicexslname = "ITINOPENENG.xsl"
                End If
                encodename = "GB2312"
            ElseIf invoicelang = "繁体" Then
                If Not receipttype = "行程单:PNR" Then
                    invoicexslname = "ItinBSPCHT.xsl"
                Else
                    invoicexslname = "ITINOPENCHT.xsl"
                End If
                encodename = "BIG5"
            ElseIf invoicelang = "日文" Then
                If Not receipttype = "行程单:PNR" Then
                    invoicexslname = "ItinBSPJPN.xsl"
                Else
                    invoicexslname = "ITINOPENJPN.xsl"
                End If
                encodename = "GB2312"
            Else
                invoicexslname = "ItinBSPCHS.xsl"
                encodename = "GB2312"
            End If
            ' invoiceformat picks the stylesheet's subfolder; unknown values fall back to STD\.
            Dim formatfolder As String = ""
            If invoiceformat = "标准" Then
                formatfolder = "STD\"
            ElseIf invoiceformat = "国航" Then
                formatfolder = "CA\"
            ElseIf invoiceformat = "东航" Then
                formatfolder = "MU\"
            ElseIf invoiceformat = "港航" Then
                formatfolder = "HX\"
            ElseIf invoiceformat = "澳航" Then
                formatfolder = "NX\"
            ElseIf invoiceformat = "香港快运" Then
                formatfolder = "UO\"
            Else
                formatfolder = "STD\"
            End If
            ' Receipt print and void replies get a prolog pointing at INV.xsl. The language and
            ' format chosen above therefore affect only the three itinerary types.
            If receipttype = "打印国内报销凭证" Or receipttype = "打印国际报销凭证" Or receipttype = "作废报销凭证" Or receipttype = "作废空白报销凭证" Then
                If receipttype = "打印国内报销凭证" Or receipttype = "打印国际报销凭证" Then
                    ' After printing, nowno moves to the next receipt number only if three things
                    ' hold: the reply contains the last four digits of the current number, it
                    ' contains a <TKT> element, and singlexcd is set. For example, nowno
                    ' 1234567890 is checked as "7890".
                    If InStr(reback, Microsoft.VisualBasic.Right(nowno, 4), CompareMethod.Binary) > 0 And InStr(reback, "<TKT>", CompareMethod.Binary) > 0 And singlexcd = True Then
                        nowno = nowno + 1.0#
                    End If
                End If
                reback = "<?xml version='1.0' encoding='" + encodename + "'?><?xml-stylesheet type='text/xsl' href='INV.xsl'?>" + reback
            ElseIf receipttype = "行程单:电子客票" Then
                If encodename = "BIG5" Then
                    reback = StrConv(reback, vbTraditionalChinese)
                    ' The text is converted to traditional characters, encoded in code page 936,
                    ' converted to code page 950 bytes, and read back through 936. The string thus
                    ' holds the 950 byte sequence, reinterpreted as 936 characters, to match the
                    ' BIG5 prolog.
                    reback = System.Text.Encoding.GetEncoding(936).GetString(System.Text.Encoding.Convert(System.Text.Encoding.GetEncoding(936), System.Text.Encoding.GetEncoding(950), System.Text.Encoding.GetEncoding(936).GetBytes(reback)))
                End If
                reback = "<?xml version='1.0' encoding='" + encodename + "'?><?xml-stylesheet type='text/xsl' href='" + formatfolder + invoicexslname + "'?>" + reback
                ' With showlocalagent set, the local agent's name, address, phone and fax replace
                ' or are added to the values in <AGENTINFO> and <CONTACTINFO>. Each addcontent
                ' call also rewrites <NOTICE> from agentdesc.
                If showlocalagent And Not InStr(reback, "<ITINERARY>") = 0 Then
                    reback = addcontent("<NAME>", "</NAME>", "<AGENTINFO>", "</AGENTINFO>", reback, ticketagent)
                    reback = addcontent("<ADDRESS>", "</ADDRESS>", "<CONTACTINFO>", "</CONTACTINFO>", reback, agentaddress)
                    reback = addcontent("<PHONE>", "</PHONE>", "<CONTACTINFO>", "</CONTACTINFO>", reback, agenttel)
                    reback = addcontent("<FAX>", "</FAX>", "<CONTACTINFO>", "</CONTACTINFO>", reback, agentfax)
                End If
                Diagnostics.Debug.WriteLine(reback)
            ElseIf receipttype = "行程单:普通" Then
                If encodename = "BIG5" Then
                    reback = StrConv(reback, vbTraditionalChinese)
                    reback = System.Text.Encoding.GetEncoding(936).GetString(System.Text.Encoding.Convert(System.Text.Encoding.GetEncoding(936), System.Text.Encoding.GetEncoding(950), System.Text.Encoding.GetEncoding(936).GetBytes(reback)))
                End If
                reback = "<?xml version='1.0' encoding='" + encodename + "'?><?xml-stylesheet type='text/xsl' href='" + formatfolder + invoicexslname + "'?>" + reback
            ElseIf receipttype = "行程单:PNR" Then
                If encodename = "BIG5" Then
                    reback = StrConv(reback, vbTraditionalChinese)
                    reback = System.Text.Encoding.GetEncoding(936).GetString(System.Text.Encoding.Convert(System.Text.Encoding.GetEncoding(936), System.Text.Encoding.GetEncoding(950), System.Text.Encoding.GetEncoding(936).GetBytes(reback)))
                End If
                reback = "<?xml version='1.0' encoding='" + encodename + "'?><?xml-stylesheet type='text/xsl' href='" + formatfolder + invoicexslname + "'?>" + reback
            End If
            ' The original tktno labels the list entry. QueueUserWorkItem returns at once, so this
            ' thread does not wait for the window's thread.
            mytktnolist.tktno = tktno
            mytktnolist.tktcontent = reback
            ThreadPool.QueueUserWorkItem(AddressOf showinlistview, mytktnolist)
            Exit Sub
        Catch ex As Exception
            ' Any exception after sending, e.g. from decoding or decompression, ends the query
            ' with its message shown in a box.
            showmsgboxInMain(ex.Message)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Runs the same exchange as querydata but returns text instead of filling the list. A single
    ''' ticket yields a DETR-style text block from anatktcontent, or the &lt;ErrorReason&gt; text
    ''' when the reply has one. An exception yields "Error!", and the refused type yields Nothing. A
    ''' PNR expands into one result per open ticket, joined into one string.
    ''' </summary>
    Public Function querydata2(ByVal config As String, ByVal receipttype As String, ByVal receiptcode As String, ByVal tktno As String, ByVal mw As Form, Optional ByVal tktprice As String = "0", Optional ByVal lang As String = "CN", Optional ByVal tip As String = "tipC3", Optional ByVal singlexcd As Boolean = True) As String
        Dim pnr As String = ""
        Dim cmdstr As String = ""
        Dim abyte() As Byte
        Dim outstring As String = ""
        Dim channelnode As String = ""
        _rebackdata = ""
        timesum = 0
        Dim tktstarstr As String = ""
        Dim tktendstr As String = ""
        Dim mytktnolist As New tktnolist
        Dim tktstr As String = Trim(tktno)
        ' mw is stored in the MainWin-typed field, so it must be a MainWin or Nothing. It is only
        ' used here for message boxes.
        _mwcontrol = mw
        tktstr = Trim(Microsoft.VisualBasic.Right(tktstr, 10))
        ispnr = False
        '提取出小写字母，改成大写字母
        If Not IsNumeric(Mid(tktstr, 1, 1)) Then
            Dim str3 As String = ""
            Dim k As Integer
            For k = 1 To tktstr.Length
                str3 = str3 + StrCon(Mid(UCase(tktstr), k, 1))
            Next k
            ispnr = True
            tktstr = str3
        End If
        Dim nowstr As String
        nowstr = Format(Now, "HHmmss")
        tktstr = tktstr + nowstr
        If cpnr Then
            channelnode = "C3"
        Else
            channelnode = "B"
        End If
        ' Commands, keys and expected tags match querydata branch for branch.
        If receipttype = "行程单:电子客票" Or receipttype = "SCNY查询" Then
            If ispnr Then
                cmdstr = "TRAVELSKY-ITIN:TNLIST/" + Replace(Trim(tktno), "-", "") + ",{system=tip" + channelnode + "}||TIME=" & nowstr
                pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
                tktstarstr = "<DETRCN>"
                tktendstr = "</DETRCN>"
            Else
                cmdstr = "TRAVELSKY-ITIN:TN/" + Replace(Trim(tktno), "-", "") + ",{system=tip" + channelnode + ";language=" + lang + ";ET=Y}||TIME=" & nowstr
                pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
                tktstarstr = "<ITINERARY>"
                tktendstr = "</ITINERARY>"
            End If
        ElseIf receipttype = "打印国内报销凭证" Then
            cmdstr = "TRAVELSKY-PRINV " + Replace(Trim(tktno), "-", "") + ",{ITTN=" + receiptcode + "}||TIME=" & nowstr
            pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
            tktstarstr = "<TKT>"
            tktendstr = "</TKT>"
        ElseIf receipttype = "打印国际报销凭证" Then
            cmdstr = "TRAVELSKY-PRIINV " + Replace(Trim(tktno), "-", "") + ",{ITTN=" + receiptcode + "}," & Val(tktprice) _
                    & "||TIME=" & nowstr
            pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
            tktstarstr = "<TKT>"
            tktendstr = "</TKT>"
        ElseIf receipttype = "作废报销凭证" Then
            receiptcode = tktprice
            cmdstr = "TRAVELSKY-VTINV " + Replace(Trim(tktno), "-", "") + ",{ITTN=" + receiptcode + "}||TIME=" & nowstr
            pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
            tktstarstr = "<TKT>"
            tktendstr = "</TKT>"
            Diagnostics.Debug.WriteLine(pnr)
        ElseIf receipttype = "作废空白报销凭证" Then
            receiptcode = tktprice
            pnr = MyDES.Encrypt("TRAVELSKY-VBLANKINV " + "{ITTN=" + receiptcode + "}||TIME=" & nowstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
        ElseIf receipttype = "本票" Then
            showmsgboxInMain("功能禁用!")
            Exit Function
        ElseIf receipttype = "行程单:普通" Then
            cmdstr = "TRAVELSKY-ITIN:CN/" + tktno + ",{system=tip" + channelnode + ";language=" + lang + ";ET=N}||TIME=" & nowstr
            pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
            tktstarstr = "<ITINERARY>"
            tktendstr = "</ITINERARY>"
        ElseIf receipttype = "行程单:PNR" Then
            cmdstr = "TRAVELSKY-OPENPNR:" + tktno + ",{system=tip" + channelnode + "}||TIME=" & nowstr
            pnr = MyDES.Encrypt(cmdstr, LCase(Microsoft.VisualBasic.Left(MD5Encrypt(tktstr), 8)))
            tktstarstr = "<PNR>"
            tktendstr = "</PNR>"
        End If
        Diagnostics.Debug.WriteLine(MD5Encrypt(tktstr))
        Diagnostics.Debug.WriteLine(pnr)
        pnr = Microsoft.VisualBasic.Right(pnr, Len(pnr) - 31) + Microsoft.VisualBasic.Left(pnr, 31)
        Diagnostics.Debug.WriteLine(pnr)
        outstring = "<Statement><Info1>" + tktstr + "</Info1><Info2>" + pnr + "</Info2></Statement>"
        Try
            For Each mysoket As DictionaryEntry In Socket.allsocket
                If mysoket.Key = config Then
                    CType(mysoket.Value, Socket).sendcmd(outstring, 2, Me)
                    Exit For
                End If
            Next
            ' The timer adds one to timesum every second, so a reply is awaited about 30 seconds.
            receiptTimer.Enabled = True
            ' Same wait as in querydata: up to about 30 timer ticks, checked every 50 ms.
            While _rebackdata = "" And timesum < 30
                System.Threading.Thread.Sleep(50)
            End While
            receiptTimer.Enabled = False
            Diagnostics.Debug.WriteLine("_rebackdata:" + _rebackdata)
            If InStr(_rebackdata, "<Method>6</Method>", CompareMethod.Text) > 0 Then
                aKey = System.Text.Encoding.Default.GetBytes("<BLOWFISH_KEY_METHOD6>")
            ElseIf InStr(_rebackdata, "<Method>8</Method>", CompareMethod.Text) > 0 Then
                aKey = System.Text.Encoding.Default.GetBytes("<BLOWFISH_KEY_METHOD8>")
            End If
            basBlowfish.blf_KeyInit(aKey)
            Dim beforxml = ""
            Dim afterxml = ""
            Dim xmlstr As String = ""
            Dim xmlstart As Integer = InStr(_rebackdata, tktstarstr, CompareMethod.Text) + Len(tktstarstr)
            Dim xmlend As Integer = InStr(_rebackdata, tktendstr, CompareMethod.Binary)
            If xmlend > xmlstart Then
                If tktstarstr = "<ITINERARY>" Then
                    beforxml = Microsoft.VisualBasic.Left(_rebackdata, xmlstart - 1)
                    afterxml = Microsoft.VisualBasic.Right(_rebackdata, Len(_rebackdata) - xmlend + 1)
                Else
                    beforxml = "<Response>" + tktstarstr
                    afterxml = tktendstr + "</Response>"
                End If
                cmdstr = Mid(_rebackdata, xmlstart, xmlend - xmlstart)
                abCipher = basRadix64.DecodeBytes64(cmdstr)
                abyte = basBlowfishByteFns.blf_BytesDec(abCipher)
                xmlstr = System.Text.Encoding.Default.GetString(abyte, 0, abyte.Length)
                If ispnr And InStr(_rebackdata, "<COMPRESS>Y</COMPRESS>", CompareMethod.Text) > 0 Then
                    Dim Cmd As String = ""
                    For tempi As Integer = 5 To Microsoft.VisualBasic.Len(xmlstr)
                        Diagnostics.Debug.WriteLine(tempi & " " & Microsoft.VisualBasic.Asc(Mid(xmlstr, tempi, 1)))
                        If Microsoft.VisualBasic.Asc(Mid(xmlstr, tempi, 1)) <= 0 Then
                            Cmd = Microsoft.VisualBasic.Left(xmlstr, tempi)
                            Exit For
                        End If
                    Next tempi
                    If Cmd = "" Then Cmd = xmlstr
                    abCipher = basRadix64.DecodeBytes64(Cmd)
                    Dim DstByte(0) As Byte
                    Dim DstStr() As Byte
                    Dim DstLen As Integer
                    Dim P As IntPtr
                    P = Lzari_dll.UnComdata(abCipher(0), Microsoft.VisualBasic.UBound(abCipher) + 1, DstByte(0), DstLen)
                    ReDim DstStr(DstLen - 1)
                    Runtime.InteropServices.Marshal.Copy(P, DstStr, 0, DstLen)
                    xmlstr = ""
                    ByteArrayToString(xmlstr, DstStr, DstLen)
                    Diagnostics.Debug.WriteLine(xmlstr)
                    If tktstarstr = "<DETRCN>" Then
                        Dim mytkt As ArrayList = GetTktList(xmlstr)
                        If mytkt.Count = 0 Then
                            showmsgboxInMain("请提供正确的票号或PNR!")
                            Exit Function
                        End If
                        Dim returnvalue As String = ""
                        For i As Integer = 0 To mytkt.Count - 1
                            _rebackdata = ""
                            timesum = 0
                            ' Each ticket contributes "##," + ticket + ",," followed by its
                            ' result, and the leading "##," is cut off on return. For tickets T1
                            ' and T2 with results R1 and R2, the result is "T1,,R1##,T2,,R2".
                            returnvalue = returnvalue + "##," + mytkt.Item(i) + ",,"
                            ' The nested call shares this instance's fields, as in querydata, so
                            ' this loop only collects return values.
                            returnvalue = returnvalue + querydata2(config, receipttype, receiptcode, mytkt.Item(i), mw, tktprice, lang, "TIP" + channelnode)
                            '如果是打印报销凭证的话，要自动更新no
                            If receipttype = "打印国内报销凭证" Or receipttype = "打印国际报销凭证" Then
                                nowno = nowno + 1.0#
                                receiptcode = nowno
                            End If
                        Next
                        Return Microsoft.VisualBasic.Right(returnvalue, returnvalue.Length - 3)
                    End If
                Else
                    Do While Not Microsoft.VisualBasic.Right(xmlstr, 1) = ">" And tktstarstr = "<ITINERARY>"
                        xmlstr = Microsoft.VisualBasic.Left(xmlstr, Microsoft.VisualBasic.Len(xmlstr) - 1)
                    Loop
                    Do While Not Microsoft.VisualBasic.Right(xmlstr, 1) = vbLf And Not tktstarstr = "<ITINERARY>"
                        xmlstr = Microsoft.VisualBasic.Left(xmlstr, Microsoft.VisualBasic.Len(xmlstr) - 1)
                    Loop
                End If
            Else
                xmlend = 0
                xmlstart = 0
                xmlstart = InStr(_rebackdata, "<ErrorReason>", CompareMethod.Text)
                xmlend = InStr(_rebackdata, "</ErrorReason>", CompareMethod.Binary) + 14
                If xmlend > xmlstart And xmlstart > 0 Then
                    beforxml = "<Response>"
                    afterxml = "</Response>"
                    xmlstr = Mid(_rebackdata, xmlstart, xmlend - xmlstart)
                Else
                    xmlstr = _rebackdata
                End If
            End If
            Dim nullstr As Integer = InStr(xmlstr, vbNullChar, CompareMethod.Binary)
            If nullstr > 0 Then
                xmlstr = Microsoft.VisualBasic.Left(xmlstr, nullstr - 1)
            End If
            Dim reback As String = beforxml + xmlstr + afterxml
            Diagnostics.Debug.WriteLine(reback)
            ' A reply with no <ErrorReason> is formatted into the DETR-style block. Otherwise only
            ' the text between the ErrorReason tags is returned.
            If InStr(reback, "<ErrorReason>", CompareMethod.Binary) = 0 Then
                Return anatktcontent(tktno, reback)
            Else
                Return GetXmlValue(reback, "ErrorReason")
            End If
        Catch ex As Exception
            ' Any exception yields the fixed text "Error!" with no message box.
            Return "Error!"
        End Try
    End Function
    ''' <summary>
    ''' Turns one ticket's itinerary XML into the fixed-width layout of a DETR display. The layout
    ''' has a header, two lines per segment, the fare calculation wrapped at 72 characters, fare, up
    ''' to three tax lines and the total. On Error Resume Next skips any failing statement, so a
    ''' missing section yields empty values or omitted lines rather than an exception.
    ''' </summary>
    Private Function anatktcontent(ByVal tn As String, ByVal tktcontent As String) As String
        On Error Resume Next
        Dim currentskip As String
        Dim xmlcontent As String
        Dim aoe As String
        Dim segments() As String
        Dim vc As String
        Dim baggage() As String
        Dim issueat As String
        Dim connectedPrntickets As String
        Dim farecalculation() As String
        Dim faredetails As String
        Dim FOPframe As String
        Dim paymentway As String
        Dim extraservice() As String
        Dim extraserviceuserdefined() As String
        Dim globalextraservice As String
        Dim globalplatinginformation As String
        Dim Airline() As String
        Dim flightnumber() As String
        Dim classofservice() As String
        Dim flightdate() As String
        Dim boardcity() As String
        Dim boardcityname() As String
        Dim offcity() As String
        Dim offcityname() As String

        Dim boardterminal() As String
        Dim offterminal() As String
        Dim equipment() As String
        Dim deptime() As String
        Dim stops() As String
        Dim dateofdeparture() As String
        Dim arrivaltime() As String
        Dim statuscode() As String
        Dim stopcode() As String
        Dim fareBasis() As String
        Dim IllegalFareBasis() As String
        Dim NVA() As String
        Dim NVB() As String

        Dim tno As String
        Dim originalreservationoffice As String
        Dim adapteridentity As String
        Dim alsosupplyticketnumber As String
        Dim originalissues As String
        Dim originalair As String
        Dim exchangetkt As String
        Dim remark As String
        Dim indicatoret As String
        Dim salesperson As String
        Dim senddate As String
        Dim commissionrate As String
        Dim ER As String
        Dim TOURNO As String
        Dim ET As String
        Dim RECEIPTPNT As String
        Dim CONJTKT As String
        Dim TKTSTR As String
        Dim ticketstatus As String
        Dim ISSUEDBY As String
        Dim ISSUEDDATE As String
        Dim PNRNO As String
        Dim AIRLINEPNRNO As String
        Dim SYSTEM As String
        Dim E_TICKETNO As String
        Dim passnamecount As Integer

        Dim PASSENGERLIST As String
        Dim NAME As String
        Dim CARDTYPE As String
        Dim CARDNUMBER As String
        Dim TICKETFARE As String
        Dim FARESIGN As String
        Dim AMOUNT As String
        Dim CURRENCY As String
        Dim tickettyp As String
        Dim TYPE As String
        Dim TAX() As String
        Dim GAMOUNT As String
        Dim TOTALFARE As String
        Dim ORIGIN As String
        Dim TAXSTR As String
        Dim GTSTR As String
        Dim FCSTR As String
        Dim FARESTR As String
        Dim PAYMENTTYPE As String
        Dim FCSTRTMP As String
        Dim SFARE As String
        Dim SFAREAMOUT As String
        Dim SFARECURRENCY As String
        Dim FC As String
        Dim TAXAMOUNTList() As String
        Dim TAXCURRENCY() As String
        Dim TF As String
        Dim rlflag As String
        Dim FPSstr As String
        Dim IATANUMBER As String
        Dim pnrstr As String
        Dim segstr As String
        Dim backtktstr As String = tktcontent
        ' Double quotes become single quotes before any slicing.
        backtktstr = Replace(backtktstr, """", "'")
        Dim start_place As Integer
        Dim end_place As Integer
        Dim i As Integer
        Dim j As Integer
        Dim taxcount As Integer
        ' TKTSTR runs from <ITINERARY> through the end of "</TICKETS>" (10 characters). With
        ' either tag missing it stays empty, and every header field below reads as "".
        start_place = InStr(backtktstr, "<ITINERARY>", CompareMethod.Binary)
        end_place = InStr(backtktstr, "</TICKETS>", CompareMethod.Binary)
        TKTSTR = ""
        If end_place > start_place Then
            TKTSTR = Mid(backtktstr, start_place, end_place - start_place + 10)
        End If
        PNRNO = GetXmlValue(TKTSTR, "PNRNO")
        AIRLINEPNRNO = GetXmlValue(TKTSTR, "AIRLINEPNRNO")
        SYSTEM = GetXmlValue(TKTSTR, "SYSTEM")
        E_TICKETNO = GetXmlValue(TKTSTR, "TKTN")
        exchangetkt = GetXmlValue(TKTSTR, "EXCHTKT")
        ET = GetXmlValue(TKTSTR, "ET")
        ' The tour code is read from the RECEIPTPNT element.
        TOURNO = GetXmlValue(TKTSTR, "RECEIPTPNT")
        CONJTKT = GetXmlValue(TKTSTR, "CONJTKT")
        ticketstatus = GetXmlValue(TKTSTR, "TKTSTATUS")
        ISSUEDBY = GetXmlValue(TKTSTR, "ISSUEDBY")
        ISSUEDDATE = GetXmlValue(TKTSTR, "ISSUEDDATE")
        ER = GetXmlValue(TKTSTR, "ER")
        start_place = 0
        end_place = 0
        ' Each section is cleared before its Mid call. When a tag is missing, Mid fails on start
        ' 0, and the resumed code then sees an empty section. 16 is the length of
        ' "</PASSENGERLIST>".
        start_place = InStr(backtktstr, "<PASSENGERLIST>", CompareMethod.Binary)
        end_place = InStr(backtktstr, "</PASSENGERLIST>", CompareMethod.Binary)
        PASSENGERLIST = ""
        PASSENGERLIST = Mid(backtktstr, start_place, end_place - start_place + 16)
        NAME = GetXmlValue(PASSENGERLIST, "NAME")
        CARDTYPE = GetXmlValue(PASSENGERLIST, "CARDTYPE")
        CARDNUMBER = GetXmlValue(PASSENGERLIST, "CARDNUMBER")
        start_place = 0
        end_place = 0
        start_place = InStr(backtktstr, "<SEGMENTS>", CompareMethod.Binary)
        end_place = InStr(backtktstr, "</SEGMENTS>", CompareMethod.Binary)
        segstr = ""
        segstr = Mid(backtktstr, start_place, end_place - start_place + 11)
        ' Splitting on "</SEGMENT>" leaves the text after the last segment as an extra final
        ' piece, so Count - 2 is the last segment index. Two segments give three pieces and arrays
        ' indexed 0 to 1; "</SEGMENTS>" does not match the separator.
        segments = Split(segstr, "</SEGMENT>")
        ReDim Airline(segments.Count - 2)
        ReDim flightnumber(segments.Count - 2)
        ReDim flightdate(segments.Count - 2)
        ReDim classofservice(segments.Count - 2)
        ReDim statuscode(segments.Count - 2)
        ReDim stopcode(segments.Count - 2)
        ReDim stops(segments.Count - 2)
        ReDim boardterminal(segments.Count - 2)
        ReDim offterminal(segments.Count - 2)
        ReDim boardcity(segments.Count - 2)
        ReDim offcity(segments.Count - 2)
        ReDim deptime(segments.Count - 2)
        ReDim dateofdeparture(segments.Count - 2)
        ReDim arrivaltime(segments.Count - 2)
        ReDim baggage(segments.Count - 2)
        ReDim fareBasis(segments.Count - 2)
        ReDim NVA(segments.Count - 2)
        ReDim NVB(segments.Count - 2)
        ' Each segment is read by kind. <NORMAL> takes every field. <ARNK> keeps only the cities
        ' and marks flight number, date and segment status VOID. <OPEN> takes the fields but shows
        ' OPEN for flight number and date. City codes are cut to three characters.
        For i = 0 To segments.Count - 2
            If InStr(segments(i), "<NORMAL>", CompareMethod.Binary) > 0 Then
                Airline(i) = GetXmlValue(segments(i), "AIRLINE")
                flightnumber(i) = GetXmlValue(segments(i), "FLIGHTNO")
                flightdate(i) = GetXmlValue(segments(i), "DATE")
                classofservice(i) = GetXmlValue(segments(i), "CLASS")
                statuscode(i) = GetXmlValue(segments(i), "SEATSTATUS")
                stopcode(i) = GetXmlValue(segments(i), "SEGSTATUS")
                stops(i) = GetXmlValue(segments(i), "STOPS")
                boardterminal(i) = GetXmlValue(segments(i), "ORI_TERMINAL")
                offterminal(i) = GetXmlValue(segments(i), "DEST_TERMINAL")
                boardcity(i) = Microsoft.VisualBasic.Left(GetXmlValue(segments(i), "ORIGIN"), 3)
                offcity(i) = Microsoft.VisualBasic.Left(GetXmlValue(segments(i), "DEST"), 3)
                deptime(i) = GetXmlValue(segments(i), "DEPTIME")
                dateofdeparture(i) = GetXmlValue(segments(i), "DEPDATE")
                arrivaltime(i) = GetXmlValue(segments(i), "ARRTIME")
                baggage(i) = GetXmlValue(segments(i), "BAGGAGE")
                fareBasis(i) = GetXmlValue(segments(i), "FAREBASIS")
                NVA(i) = GetXmlValue(segments(i), "NVA")
                NVB(i) = GetXmlValue(segments(i), "NVB")
            ElseIf InStr(segments(i), "<ARNK>", CompareMethod.Binary) > 0 Then
                boardcity(i) = Microsoft.VisualBasic.Left(GetXmlValue(segments(i), "ORIGIN"), 3)
                offcity(i) = Microsoft.VisualBasic.Left(GetXmlValue(segments(i), "DEST"), 3)
                flightdate(i) = "VOID"
                stopcode(i) = "VOID"
                Airline(i) = ""
                flightnumber(i) = "VOID"
                classofservice(i) = ""
                statuscode(i) = ""
                stops(i) = ""
                boardterminal(i) = ""
                offterminal(i) = ""
                deptime(i) = ""
                dateofdeparture(i) = ""
                arrivaltime(i) = ""
                baggage(i) = ""
                fareBasis(i) = ""
                NVA(i) = ""
                NVB(i) = ""
            ElseIf InStr(segments(i), "<OPEN>", CompareMethod.Binary) > 0 Then
                Airline(i) = GetXmlValue(segments(i), "AIRLINE")
                flightnumber(i) = "OPEN"
                flightdate(i) = "OPEN"
                classofservice(i) = GetXmlValue(segments(i), "CLASS")
                statuscode(i) = GetXmlValue(segments(i), "SEATSTATUS")
                stopcode(i) = GetXmlValue(segments(i), "SEGSTATUS")
                stops(i) = GetXmlValue(segments(i), "STOPS")
                boardterminal(i) = GetXmlValue(segments(i), "ORI_TERMINAL")
                offterminal(i) = GetXmlValue(segments(i), "DEST_TERMINAL")
                boardcity(i) = Microsoft.VisualBasic.Left(GetXmlValue(segments(i), "ORIGIN"), 3)
                offcity(i) = Microsoft.VisualBasic.Left(GetXmlValue(segments(i), "DEST"), 3)
                deptime(i) = GetXmlValue(segments(i), "DEPTIME")
                dateofdeparture(i) = GetXmlValue(segments(i), "DEPDATE")
                arrivaltime(i) = GetXmlValue(segments(i), "ARRTIME")
                baggage(i) = GetXmlValue(segments(i), "BAGGAGE")
                fareBasis(i) = GetXmlValue(segments(i), "FAREBASIS")
                NVA(i) = GetXmlValue(segments(i), "NVA")
                NVB(i) = GetXmlValue(segments(i), "NVB")
            End If
        Next
        start_place = 0
        end_place = 0
        start_place = InStr(backtktstr, "<AGENTINFO>", CompareMethod.Binary)
        end_place = InStr(backtktstr, "</AGENTINFO>", CompareMethod.Binary)
        aoe = ""
        ' 12 is the length of "</AGENTINFO>"; only IATANUMBER is read from this section.
        aoe = Mid(backtktstr, start_place, end_place - start_place + 12)
        IATANUMBER = GetXmlValue(aoe, "IATANUMBER")
        start_place = 0
        end_place = 0
        start_place = InStr(backtktstr, "<FCS>", CompareMethod.Binary)
        end_place = InStr(backtktstr, "</FCS>", CompareMethod.Binary)
        FCSTR = ""
        ' The fare-calculation and fare sections are sliced only when both of their tags are
        ' present; otherwise FC and the fare values stay empty.
        If start_place > 0 And end_place > 0 Then
            FCSTR = Mid(backtktstr, start_place, end_place - start_place + 5)
        End If
        FC = GetXmlValue(FCSTR, "FC")
        start_place = 0
        end_place = 0
        start_place = InStr(backtktstr, "<FARES>", CompareMethod.Binary)
        end_place = InStr(backtktstr, "</FARES>", CompareMethod.Binary)
        FARESTR = ""
        If start_place > 0 And end_place > 0 Then
            FARESTR = Mid(backtktstr, start_place, end_place - start_place + 8)
        End If
        TICKETFARE = GetXmlValue(FARESTR, "TICKETFARE")
        AMOUNT = GetXmlValue(TICKETFARE, "AMOUNT")
        CURRENCY = GetXmlValue(TICKETFARE, "CURRENCY")
        ' Splitting on "<TAX>" puts the text before the first tax in element 0. Taxes therefore
        ' sit in elements 1 and up and are stored one index lower: two taxes give three pieces and
        ' fill indexes 0 and 1.
        TAX = Split(FARESTR, "<TAX>")
        ReDim TAXAMOUNTList(TAX.Count - 1)
        ReDim TAXCURRENCY(TAX.Count - 1)
        For j = 1 To UBound(TAX)
            TAXAMOUNTList(j - 1) = GetXmlValue(TAX(j), "AMOUNT")
            TAXCURRENCY(j - 1) = GetXmlValue(TAX(j), "CURRENCY")
        Next
        ' The TOTALFARE variable receives the total's currency, and GAMOUNT its amount.
        GTSTR = GetXmlValue(FARESTR, "TOTALFARE")
        GAMOUNT = GetXmlValue(GTSTR, "AMOUNT")
        TOTALFARE = GetXmlValue(GTSTR, "CURRENCY")
        SFARE = GetXmlValue(FARESTR, "SFARE")
        SFAREAMOUT = GetXmlValue(SFARE, "AMOUNT")
        SFARECURRENCY = GetXmlValue(SFARE, "CURRENCY")
        start_place = 0
        end_place = 0
        start_place = InStr(backtktstr, "<FPS>", CompareMethod.Binary)
        end_place = InStr(backtktstr, "</FPS>", CompareMethod.Binary)
        FPSstr = ""
        FPSstr = Mid(backtktstr, start_place, end_place - start_place + 6)
        paymentway = GetXmlValue(FPSstr, "PAYMENTTYPE")
        ' Payment codes CA3 and CA5 are both shown as CASH; other codes are shown as received.
        If paymentway = "CA3" Then
            paymentway = "CASH"
        End If
        If paymentway = "CA5" Then
            paymentway = "CASH"
        End If
        Dim byticket As String = ""
        ' The text starts with character 30 and the DETR command for tn, and every line ends with
        ' vbCr alone.
        byticket = "" + Chr(30) + "DETR:TN/" & tn & vbCr
        ' ORG/DST joins the first segment's origin and the last segment's destination.
        byticket = byticket + "ISSUED BY: " & ISSUEDBY.PadRight(26) + "ORG/DST: " & boardcity(0) & "/" & offcity(UBound(offcity)) & Microsoft.VisualBasic.Space(17) & ET & vbCr
        byticket = byticket + "E/R: " & ER & " " & vbCr
        byticket = byticket + "TOUR CODE: " + Microsoft.VisualBasic.Space(51) + TOURNO.PadRight(17) + vbCr
        byticket = byticket + "PASSENGER: " & NAME & vbCr
        byticket = byticket + "EXCH: " & exchangetkt.PadRight(30) & "CONJ TKT: " & CONJTKT & vbCr
        ' Each segment gets two lines. The first holds the stop flag, FM: for the first segment
        ' and TO: for the rest, the 1-based number, city, flight and fare details. It also has a
        ' 13-character validity block: NVB/NVA (6 + 1 + 6) or 13 blanks when both are empty. The
        ' second line holds terminals, PNR and airline PNR. After the last segment, a TO: line
        ' names its destination.
        For i = 0 To segments.Count - 2
            byticket = byticket + stops(i).PadRight(2) & _
                             IIf(i = 0, "FM:", "TO:") & _
                             i + 1 & _
                             boardcity(i) & " " & _
                             Airline(i).PadRight(2) & _
                             flightnumber(i).PadLeft(8) & " " & _
                             classofservice(i).PadLeft(2) & " " & _
                             flightdate(i).PadRight(5) & " " & _
                             deptime(i).PadRight(4) & " " & _
                             statuscode(i).PadRight(2) & " " & _
                             fareBasis(i).PadRight(10) & " " & _
                             IIf(NVA(i) = "" And NVB(i) = "", "             ", NVB(i).PadRight(6) + "/" + NVA(i).PadRight(6)) & " " & _
                             baggage(i).PadRight(3) & " " & _
                             stopcode(i).PadRight(12) & vbCr
            byticket = byticket + Microsoft.VisualBasic.Space(5) + boardterminal(i).PadRight(2) + offterminal(i).PadRight(2) + " RL:" + PNRNO.PadRight(6) + "  /" + AIRLINEPNRNO.PadRight(6) + SYSTEM.PadRight(2) + vbCr
            If i = segments.Count - 2 Then
                byticket = byticket + "  TO: " & offcity(i) & vbCr
            End If
        Next

        j = 0
        byticket = byticket & "FC: "
        ' FC is cut into 72-character lines by emitting a slice whenever i is a multiple of 72:
        ' 150 characters give slices of 72, 72 and 6. An empty FC leaves "FC: " with no line break
        ' before the FARE line.
        For i = 0 To FC.Length - 1
            If i Mod 72 = 0 Then
                byticket = byticket + Mid(FC, j * 72 + 1, 72) + vbCr
                j = j + 1
            End If

        Next i
        byticket = byticket + ("FARE:").PadRight(16) & CURRENCY.PadRight(3) & AMOUNT.PadLeft(8) & "|FOP:" + paymentway + vbCr
        ' The loop covers every tax but prints only the first three. The third carries the "FOR
        ' ALL TAXES" prompt with the DETR:TN/…,X command when TAX.Count exceeds 3, i.e. with three
        ' or more taxes.
        For i = 0 To UBound(TAX) - 1
            If i = 0 Then
                byticket = byticket + ("TAX:").PadRight(16) & TAXCURRENCY(i).PadRight(3) & TAXAMOUNTList(i).PadLeft(8) & "|OI:" + vbCr
            ElseIf i = 1 Then
                byticket = byticket + ("TAX:").PadRight(16) & TAXCURRENCY(i).PadRight(3) & TAXAMOUNTList(i).PadLeft(8) & "|" + vbCr
            ElseIf i = 2 Then
                If TAX.Count > 3 Then
                    byticket = byticket + ("TAX:").PadRight(16) & TAXCURRENCY(i).PadRight(3) & TAXAMOUNTList(i).PadLeft(8) & "|FOR ALL TAXES: " + Chr(30) + "DETR:TN/" + tn + ",X" + vbCr
                Else
                    byticket = byticket + ("TAX:").PadRight(16) & TAXCURRENCY(i).PadRight(3) & TAXAMOUNTList(i).PadLeft(8) & "|" + vbCr
                End If
            End If
        Next
        ' The TOTAL line has no trailing carriage return.
        byticket = byticket + ("TOTAL:").PadRight(16) & TOTALFARE.PadRight(3) & GAMOUNT.PadLeft(8) & "|TKTN: " & tn

        Return byticket
    End Function

    ''' <summary>
    ''' Returns the text between the first &lt;nodename&gt; and the first &lt;/nodename&gt;, matched
    ''' case-sensitively, or "" when the end tag is missing or not after the start. For
    ''' "&lt;A&gt;&lt;B&gt;xy&lt;/B&gt;&lt;/A&gt;" with "B": fnode = 4 and enode = 9, so Mid starts
    ''' at 4 + 1 + 2 = 7 and takes 9 - 1 - 4 - 2 = 2 characters, "xy". A start tag with attributes
    ''' is not matched.
    ''' </summary>
    Function GetXmlValue(ByVal xmlstr As String, ByVal nodename As String) As String
        Dim fnode As Integer = InStr(xmlstr, "<" + nodename + ">", CompareMethod.Binary)
        Dim enode As Integer = InStr(xmlstr, "</" + nodename + ">", CompareMethod.Binary)
        If enode > fnode Then
            Return Mid(xmlstr, fnode + nodename.Length + 2, enode - nodename.Length - fnode - 2)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Puts newcontent into the child element myflag…myflage inside the first
    ''' fatherflag…fatherflage element. An existing child's text is replaced; otherwise a new child
    ''' is appended at the end of the parent. Without the parent start tag the document comes back
    ''' unchanged. On every other call, a non-empty agentdesc then rewrites the &lt;NOTICE&gt;
    ''' content.
    ''' </summary>
    Private Function addcontent(ByVal myflag As String, ByVal myflage As String, ByVal fatherflag As String, ByVal fatherflage As String, ByVal allcontent As String, ByVal newcontent As String) As String
        On Error Resume Next
        Dim mynewstr As String
        Dim fatherstr As Integer = InStr(allcontent, fatherflag, CompareMethod.Binary)
        Dim fatherendstr As Integer = InStr(allcontent, fatherflage, CompareMethod.Binary)
        Dim myflagstr As Integer
        Dim myflagestr As Integer
        If fatherstr > 0 Then
            ' Child tags are searched from the parent's start, so a same-named tag earlier in the
            ' document is skipped.
            myflagstr = InStr(fatherstr, allcontent, myflag, CompareMethod.Binary)
            myflagestr = InStr(fatherstr, allcontent, myflage, CompareMethod.Binary)
        Else
            Return allcontent
        End If
        ' mynewstr is the parent's current inner text, between the end of its start tag and the
        ' start of its end tag.
        mynewstr = Mid(allcontent, fatherstr + fatherflag.Length, fatherendstr - fatherstr - fatherflag.Length)
        If myflagstr > 0 Then
            ' Keeps everything through the child's start tag and everything from its end tag on,
            ' so "<N>old</N>" becomes "<N>new</N>".
            allcontent = Microsoft.VisualBasic.Left(allcontent, myflagstr + myflag.Length - 1) & newcontent & Microsoft.VisualBasic.Right(allcontent, allcontent.Length - myflagestr + 1)
        Else
            ' The new child is appended to the parent's existing inner text, so it lands just
            ' before the parent's end tag.
            mynewstr = mynewstr + myflag + newcontent + myflage
            allcontent = Microsoft.VisualBasic.Left(allcontent, fatherstr + fatherflag.Length - 1) & mynewstr & Microsoft.VisualBasic.Right(allcontent, allcontent.Length - fatherendstr + 1)
        End If
        If Not agentdesc.Length = 0 Then
            ' Each "[LINE]"-separated part becomes one <LINE> element: "a[LINE]b" gives
            ' "<LINE>a</LINE><LINE>b</LINE>".
            Dim myline() As String = Split(agentdesc, "[LINE]")
            Dim vtstr As String = ""
            Dim mystr1 As Integer
            Dim mystr2 As Integer
            For i As Integer = 0 To myline.Length - 1
                vtstr = vtstr + "<LINE>" + myline(i) + "</LINE>"
            Next
            mystr1 = InStr(allcontent, "<NOTICE>", CompareMethod.Binary)
            mystr2 = InStr(allcontent, "</NOTICE>", CompareMethod.Binary)
            If mystr1 > 0 And mystr2 > mystr1 Then
                ' mystr1 + 7 keeps the eight characters of "<NOTICE>"; the old content up to
                ' "</NOTICE>" is dropped.
                allcontent = Microsoft.VisualBasic.Left(allcontent, mystr1 + 7) + vtstr + Microsoft.VisualBasic.Right(allcontent, allcontent.Length - mystr2 + 1)
            End If
        End If
        Return allcontent
    End Function
    ''' <summary>
    ''' Returns the MD5 hash of the string's ASCII bytes as 32 uppercase hex digits. ASCIIEncoding
    ''' encodes non-ASCII characters as '?', so they hash like '?'. Callers use the first eight
    ''' digits, lower-cased, as the DES key.
    ''' </summary>
    Private Function MD5Encrypt(ByVal EncrtyptStr As String) As String
        Dim MD5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim EncrtyptByte, ByteKey As Byte()
        ByteKey = New System.Text.ASCIIEncoding().GetBytes(EncrtyptStr)
        EncrtyptByte = MD5.ComputeHash(ByteKey)
        Dim result As New System.Text.StringBuilder()
        For Each bTemp As Byte In EncrtyptByte
            result.AppendFormat("{0:X2}", bTemp)
        Next
        Return result.ToString()
    End Function
    ''' <summary>
    ''' Maps an uppercase letter A–Z to its position 1–26 as text (the Integer return is converted
    ''' to String), so "Z" gives "26". Any other string, including digits and lowercase letters,
    ''' comes back unchanged.
    ''' </summary>
    Private Function StrCon(ByVal str As String) As String
        Select Case str
            Case "A"
                Return 1
            Case "B"
                Return 2
            Case "C"
                Return 3
            Case "D"
                Return 4
            Case "E"
                Return 5
            Case "F"
                Return 6
            Case "G"
                Return 7
            Case "H"
                Return 8
            Case "I"
                Return 9
            Case "J"
                Return 10
            Case "K"
                Return 11
            Case "L"
                Return 12
            Case "M"
                Return 13
            Case "N"
                Return 14
            Case "O"
                Return 15
            Case "P"
                Return 16
            Case "Q"
                Return 17
            Case "R"
                Return 18
            Case "S"
                Return 19
            Case "T"
                Return 20
            Case "U"
                Return 21
            Case "V"
                Return 22
            Case "W"
                Return 23
            Case "X"
                Return 24
            Case "Y"
                Return 25
            Case "Z"
                Return 26
            Case Else
                Return str
        End Select
    End Function
    ''' <summary>
    ''' Fills the first size bytes with the codes of the first size characters, taken by Asc in the
    ''' system ANSI code page. The array must already hold at least size elements.
    ''' </summary>
    Private Sub StringToByteArray(ByRef ByteArray() As Byte, ByVal str As String, ByVal size As Long)
        Dim i As Long
        For i = 0 To size - 1
            ByteArray(i) = Microsoft.VisualBasic.Asc(Mid(str, i + 1, 1))
        Next i
    End Sub
    ''' <summary>
    ''' Rebuilds str from the first size bytes, one character per byte through Chr. str is cleared
    ''' first, so any earlier value is replaced.
    ''' </summary>
    Private Sub ByteArrayToString(ByRef str As String, ByVal hex() As Byte, ByVal size As Long)
        Dim i As Long
        str = ""
        For i = 0 To size - 1
            str = str + Microsoft.VisualBasic.Chr(hex(i))
        Next i
    End Sub
    ''' <summary>
    ''' Splits the list on "&lt;/TICKET&gt;" and collects the &lt;TKTN&gt; text of each piece whose
    ''' status is OPEN; 6 is the length of "&lt;TKTN&gt;". Pieces lacking a TKTN start or end tag
    ''' are skipped. The result is sorted as strings, so follow-up queries run in ascending ticket
    ''' order.
    ''' </summary>
    Private Function GetTktList(ByVal tktxml As String) As ArrayList
        Dim tkts As ArrayList = New ArrayList
        Dim handtkts() As String
        handtkts = Split(tktxml, "</TICKET>")
        Dim i As Integer
        Dim starti As Integer
        Dim endi As Integer
        For i = 0 To UBound(handtkts)
            If InStr(handtkts(i), "<TKTSTATUS>OPEN</TKTSTATUS>", CompareMethod.Binary) > 0 Then
                starti = InStr(handtkts(i), "<TKTN>", CompareMethod.Binary)
                If starti > 0 Then endi = InStr(handtkts(i), "</TKTN>", CompareMethod.Binary)
                If starti > 0 And endi > 0 Then
                    tkts.Add(Mid(handtkts(i), starti + 6, endi - starti - 6))
                End If
            End If
        Next
        tkts.Sort()
        Return tkts

    End Function
End Class
Partial Public Class Receiptdata
    Private Sub receiptTimer_tick(ByVal sender As Object, ByVal e As EventArgs) Handles receiptTimer.Elapsed
        ' Runs on each 1-second Elapsed event; the query's wait loop stops once this count reaches
        ' 30.
        timesum = timesum + 1
    End Sub

    ''' <summary>
    ''' Puts one result (ticket number and content) into the main window's ticket list, on the
    ''' window's own thread.
    ''' </summary>
    Private Sub showinlistview(ByVal state As Object)
        ' state is the tktnolist queued by querydata. Invoke runs addtktno on the window's thread
        ' and blocks this pool thread until it finishes.
        Dim result As tktnolist = CType(state, tktnolist)
        _mwcontrol.Invoke(New MainWin.addtktnoCallBack(AddressOf _mwcontrol.addtktno), _mwcontrol.ListView1, result.tktno, result.tktcontent)
    End Sub

    ''' <summary>
    ''' Shows a message box on the main window's thread, or directly when the query has no main
    ''' window (the offline form's queries).
    ''' </summary>
    Private Sub showmsgboxInMain(ByVal info As String)
        If _mwcontrol Is Nothing Then
            MsgBox(info)
        Else
            ' Invoke waits for the delegate and MsgBox is modal, so the calling thread stays
            ' blocked until the user closes the box.
            _mwcontrol.Invoke(New MainWin.showmsgboxCallBack(Sub(text As String) MsgBox(text)), info)
        End If
    End Sub
End Class
