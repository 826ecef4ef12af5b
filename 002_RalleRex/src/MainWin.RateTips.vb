' Shows a floating tip panel beside the pointer for clickable items in the rich text box, and
' builds fare and rebate queries from the clicked item's text. The tip works over two calls: when
' the clicked text is new, showtooltip_efly shows the loading picture, records oldclicktext and
' queues a background lookup; on a later call with the same text it formats nowpolicystr into the
' tip. GetPolicy and GetEflyPolicy cut the click text on "#", ";" and "*" into carrier, flight,
' cabin, date, city pair and price fields. They produce a string of the form "O:" or "R:", then a
' flight and cabin summary, then "/" and the service's policy text, which is the layout the tip
' parser reads. The shared fields nowclicktext, oldclicktext and nowpolicystr carry state between
' these methods and the background work.
Imports System.Threading

Imports RalleRex.ETservice

Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

    '----------变量设置---------------------

    '----------END--------------------------

    '----------显示信息，获取扣点）
    Private Sub showtooltip_efly(ByVal sender As Object)

        ' Converts the screen pointer position to form-relative coordinates, removes the tab
        ' control's top offset, and places the panel 40 px above and 10 px left of the pointer.
        Panel2.Top = (Control.MousePosition.Y - Me.Top) - TabControl1.Top - 40
        Panel2.Left = Control.MousePosition.X - Me.Left - 10

        ' Hidden first, so each branch below decides for itself whether the panel is shown again.
        Panel2.Visible = False

        ' The tip is shown only while the pointer is the hand cursor, i.e. over a clickable item;
        ' otherwise it is cleared. The mouse handlers set that cursor on the text box (Mono's
        ' Cursor.Current only reports a cursor set through it).
        If RichtextboxEx1.Cursor = Cursors.Hand Then

            '本次点击的内容与上次不同   则获取政策
            If nowclicktext <> oldclicktext And nowclicktext <> "" Then
                ' Text containing "ss:" takes the flight-rebate path; any other clickable text
                ' takes the official-site price path.
                If InStr(nowclicktext, "ss:") > 0 Then
                    Button10.Text = "预订"
                    PictureBox1.Visible = True
                    tiptext.BackColor = Color.White
                    Panel2.Visible = True
                    tiptext.Text = ""
                    ' Recording oldclicktext before queuing the work makes the next call with the
                    ' same text fall into the display branch instead of queuing another lookup.
                    oldclicktext = nowclicktext

                    ' The lookup runs on a thread-pool thread with the click text as its state, so
                    ' the UI is not blocked; PictureBox1 stays visible until the display branch
                    ' hides it.
                    ThreadPool.QueueUserWorkItem(AddressOf GetFlightPrice, nowclicktext)
                Else
                    Button10.Text = "官网"

                    Button10.Visible = True
                    PictureBox1.Visible = True
                    tiptext.BackColor = Color.White
                    Panel2.Visible = True
                    tiptext.Text = ""
                    oldclicktext = nowclicktext

                    ThreadPool.QueueUserWorkItem(AddressOf GetOfficePrice, nowclicktext)
                End If

            Else
                '如果是PNR或者航班

                If InStr(nowclicktext, "ss:") > 0 Then
                    ' str becomes the first line of the tip; it is blank in both branches below.
                    Dim str As String = ""

                    If InStr(nowclicktext, "PNR:") = 0 Then
                        str = ""
                        Button10.Visible = True
                    Else
                        Button10.Visible = True
                        Button10.Width = 80
                        Button10.Text = "提交出票"

                        str = " "
                    End If

                    ' nowpolicystr is parsed in the layout GetPolicy and GetEflyPolicy build: a
                    ' two-character prefix, a flight and cabin summary, "/", then comma-separated
                    ' rate fields.
                    If nowpolicystr <> "" Then '查询运价成功
                        Dim pr As String

                        Dim plarr As String() = Split(nowpolicystr, "/")

                        ' Drops the two-character "O:" or "R:" prefix, e.g. "O:CA1234*Y/3,1,x"
                        ' gives plarr(0) "O:CA1234*Y" and clstr "CA1234*Y".
                        Dim clstr As String = Strings.Right(plarr(0), plarr(0).Length - 2)

                        pr = ""
                        Dim srarr As String = ""

                        Dim prarr As String()
                        Dim prstr As String = ""

                        If plarr.Length > 1 Then
                            srarr = plarr(1)

                            prarr = Split(srarr, ",")

                            ' With three or more fields and a non-empty first one, the first two
                            ' are joined, e.g. "3,1,x" gives "3+1"; with two or fewer fields, as
                            ' in "3,1", only the first field, "3", is shown.
                            If prarr.Length > 2 Then
                                If prarr(0) <> "" Then
                                    pr = prarr(0) & "+" & prarr(1)
                                Else
                                    pr = prarr(0)
                                End If
                            Else
                                pr = prarr(0)
                            End If

                        Else

                            ' With no "/" in the string, the same whole string feeds both the
                            ' cabin line and the rate fields.
                            srarr = plarr(0)

                            prarr = Split(srarr, ",")

                            If prarr.Length > 2 Then
                                If prarr(0) <> "" Then
                                    pr = prarr(0) & "+" & prarr(1)
                                Else
                                    pr = prarr(0)
                                End If
                            Else
                                pr = prarr(0)
                            End If

                        End If


                        PictureBox1.Visible = False
                        tiptext.BackColor = Color.FromArgb(255, 255, 216)

                        tiptext.Text = str & vbCrLf & vbCrLf & " 舱位:" & clstr & vbCrLf & vbCrLf & " 同行扣率(参考):" & vbCrLf & " " & pr

                        Panel2.Visible = True

                    Else
                        ' Both branches leave str blank, so Trim makes it empty and the fallback
                        ' message is shown.
                        If Trim(str) = "" Then str = " 暂时无法获得扣率"

                        PictureBox1.Visible = False
                        tiptext.BackColor = Color.FromArgb(255, 255, 216)
                        tiptext.Text = str

                        Panel2.Visible = True

                    End If

                Else
                    Button10.Text = "官网"
                    Button10.Visible = True

                    '官网查询

                    Dim tmpstr As String

                    ' Takes the part of oldclicktext after the first "#" and before the next "*",
                    ' then drops its first three characters, e.g. "...#xx:K123*..." gives "K123".
                    tmpstr = Split(Split(oldclicktext, "#")(1), "*")(0)
                    tmpstr = Mid(tmpstr, 4, tmpstr.Length - 3)

                    ' Each ";"-separated entry is expected to hold at least five comma-separated
                    ' fields, because fields 0, 1 and 4 are read below.
                    Dim polarr As String() = Split(nowpolicystr, ";")

                    Dim chehao As String = ""
                    Dim yunjia As String = ""

                    For i = 0 To polarr.Length - 1

                        ' InStr returns a position, and any non-zero position converts to True;
                        ' the match ignores case and stops at the first matching entry.
                        If InStr(polarr(i), tmpstr, CompareMethod.Text) Then
                            ' chehao joins field 0 and field 4 with "*"; yunjia is field 1, shown
                            ' below as the lowest price excluding tax.
                            chehao = Split(polarr(i), ",")(0) & "*" & Split(polarr(i), ",")(4)
                            yunjia = Split(polarr(i), ",")(1)

                            Exit For
                        End If

                    Next

                    If chehao <> "" Then
                        PictureBox1.Visible = False
                        tiptext.BackColor = Color.FromArgb(255, 255, 216)
                        tiptext.Text = "  " & vbCrLf & vbCrLf & " 舱位:" & chehao & vbCrLf & vbCrLf & " 官网最低价(参考):" & vbCrLf & " " & yunjia & "(不含税)"

                        Panel2.Visible = True
                    Else
                        PictureBox1.Visible = False
                        tiptext.BackColor = Color.FromArgb(255, 255, 216)
                        ' With no matching entry, the tip still appears, with "无" in place of the
                        ' cabin and the price.
                        tiptext.Text = "  " & vbCrLf & vbCrLf & " 舱位:无" & vbCrLf & vbCrLf & " 官网最低价(参考):" & vbCrLf & " 无"

                        Panel2.Visible = True
                    End If

                End If

            End If

        Else
            ' When the pointer is not the hand cursor, the panel stays hidden and its text is
            ' cleared.
            Panel2.Visible = False

            tiptext.Text = ""
        End If

    End Sub


    ''' <summary>
    ''' Reads the shared nowclicktext, not flightstr. Any exception, such as a missing field or a
    ''' bad date, makes it return "", which is also what a multi-segment PNR that is neither a round
    ''' trip nor an ARNK trip returns.
    ''' </summary>
    Private Function GetPolicy(ByVal flightstr As String) As String
        Try

            If InStr(nowclicktext, "PNR:") = 0 Then
                Dim flightstrarr As String() = Split(nowclicktext, "#")
                Dim singlestrarr As String() = Split(flightstrarr(1), "*")
                Dim itapi As New itermAPIClient

                Dim polstr As String = ""

                ' Field 0 supplies the carrier (characters 4 to 5) and the flight number (from
                ' character 6 on), e.g. "ss:CA1234" gives "CA" and "1234"; field 1 is the cabin,
                ' field 2 the date, and field 3 the six-letter city pair, split into departure and
                ' arrival.
                polstr = itapi.GetPolicy(Mid(singlestrarr(0), 4, 2), "ow", Strings.Left(singlestrarr(3), 3), Strings.Right(singlestrarr(3), 3), singlestrarr(1), DateValue(formatdate(singlestrarr(2))), Strings.Right(singlestrarr(0), singlestrarr(0).Length - 5), "")

                ' The "O:" summary repeats carrier, flight and cabin before the "/" so the tip can
                ' show them next to the rate.
                polstr = "O:" & Mid(singlestrarr(0), 4, 2) & Strings.Right(singlestrarr(0), singlestrarr(0).Length - 5) & "*" & singlestrarr(1) & "/" & polstr

                Return polstr

            Else

                Debug.WriteLine(nowclicktext)


                Dim flightstrarr As String() = Split(nowclicktext, "#")
                ' In a PNR, segments are separated by ";"; the last piece after the final ";" is
                ' not treated as a segment below.
                Dim singlestrarr As String() = Split(flightstrarr(1), ";")

                Dim itapi As New itermAPIClient

                Dim polstr As String = ""

                ' UBound above 1 means at least three pieces, i.e. two or more segments; the
                ' arrays hold UBound entries, indices 0 to UBound-1.
                If UBound(singlestrarr) > 1 Then
                    Dim ccarr(UBound(singlestrarr) - 1) As String
                    Dim depcityarr(UBound(singlestrarr) - 1) As String
                    Dim cabinarr(UBound(singlestrarr) - 1) As String
                    Dim datefullarr(UBound(singlestrarr) - 1) As String
                    Dim flightarr(UBound(singlestrarr) - 1) As String

                    Dim tmpstrarr As String()

                    For i = 0 To UBound(singlestrarr) - 1

                        Debug.WriteLine(singlestrarr(i))

                        tmpstrarr = Split(singlestrarr(i), "*")

                        ' An ARNK segment has no carrier or flight number, so it gets an empty
                        ' carrier and the marker "ARNK" as its flight.
                        If InStr(tmpstrarr(0), "ARNK") = 0 Then
                            ccarr(i) = Trim(Mid(tmpstrarr(0), 4, 2))

                            flightarr(i) = Trim(Strings.Right(tmpstrarr(0), tmpstrarr(0).Length - 5))

                        Else
                            ccarr(i) = ""
                            flightarr(i) = "ARNK"
                        End If

                        depcityarr(i) = Trim(tmpstrarr(3))
                        cabinarr(i) = Trim(tmpstrarr(1))

                        If tmpstrarr(2) <> "" Then
                            datefullarr(i) = formatdate(tmpstrarr(2))
                        Else
                            ' A blank date reuses the previous segment's date; on the first
                            ' segment, index -1 throws, and the Catch returns "".
                            datefullarr(i) = datefullarr(i - 1)
                        End If

                    Next



                    Dim chainedairway As String = ""
                    Dim chainedroute As String = ""
                    Dim chainedcabin As String = ""
                    Dim chaineddate As String = ""
                    Dim chainedflight As String = ""
                    Dim hasARNK As Boolean = False


                    For i = 0 To UBound(ccarr)
                        If i = 0 Then
                            chainedairway = ccarr(i)

                        End If

                        ' Carriers are appended only when IsSameAirline reports a difference, so a
                        ' trip on one carrier keeps a two-character code, which the round-trip
                        ' test below relies on.
                        If Not IsSameAirline(chainedairway, ccarr(i)) Then
                            chainedairway = chainedairway & ccarr(i) '多段时的航司判断
                        End If

                        If i = 0 Then
                            chainedroute = depcityarr(i)
                        ElseIf i > 0 Then
                            If Trim(flightarr(i)) = "ARNK" Then
                                chainedroute = chainedroute & "///"
                                hasARNK = True
                            End If

                            ' Consecutive segments share a city, so only the arrival is appended:
                            ' "PEKSHA" then "SHAPEK" gives "PEKSHAPEK"; a break in the chain
                            ' inserts the "///" marker and the whole pair.
                            If Strings.Right(chainedroute, 3) = Strings.Left(depcityarr(i), 3) Then
                                chainedroute = chainedroute & Strings.Right(depcityarr(i), 3)
                            Else
                                chainedroute = chainedroute & "///" & depcityarr(i)
                            End If
                        End If

                        chainedcabin = chainedcabin & cabinarr(i) & "#"
                        chaineddate = chaineddate & DateValue(datefullarr(i)) & "#"
                        chainedflight = chainedflight & flightarr(i) & "#"

                    Next

                    ' Removing the markers leaves a plain run of three-letter city codes.
                    chainedroute = Replace(chainedroute, "///", "")

                    ' The loop runs at least twice here, so each joined string ends with one "#"
                    ' that is cut off.
                    chainedcabin = Strings.Left(chainedcabin, chainedcabin.Length - 1)
                    chaineddate = Strings.Left(chaineddate, chaineddate.Length - 1)
                    chainedflight = Strings.Left(chainedflight, chainedflight.Length - 1)

                    Debug.WriteLine("route:" & chainedroute)


                    Dim i2 As Integer
                    Dim bincity As Boolean = False

                    ' i2 is half the number of cities, rounded down, e.g. "PEKSHAPEK" has 9
                    ' characters, giving Fix(1.5) = 1.
                    i2 = Fix(chainedroute.Length / 3 / 2)
                    If chainedairway.Length = 2 Then
                        For i1 = 0 To i2 - 1
                            ' Each of the first i2 cities is compared with the last city; bincity
                            ' stays True only if every one matches, and stays False when several
                            ' carriers were joined.
                            If IsSameCity(Mid(chainedroute, i1 * 3 + 1, 3), Mid(chainedroute, ((chainedroute.Length / 3) - 1) * 3 + 1, 3)) = False Then
                                bincity = False
                                Exit For
                            Else
                                bincity = True
                            End If
                        Next
                    End If

                    If bincity Then
                        ' The destination is the city at index i2, e.g. "SHA" in "PEKSHAPEK", sent
                        ' as a round-trip query with the "#"-joined cabins, dates and flights.
                        polstr = itapi.GetPolicy(chainedairway, "rt", Strings.Left(chainedroute, 3), Mid(chainedroute, i2 * 3 + 1, 3), chainedcabin, chaineddate, chainedflight, "")


                        polstr = "R:" & chainedairway & chainedflight & "*" & chainedcabin & "/" & polstr

                        Return polstr

                    End If

                    Debug.WriteLine(polstr)


                    ' A route containing an ARNK segment is sent as the same round-trip query,
                    ' even when it did not pass the round-trip test.
                    If hasARNK Then
                        polstr = itapi.GetPolicy(chainedairway, "rt", Strings.Left(chainedroute, 3), Mid(chainedroute, i2 * 3 + 1, 3), chainedcabin, chaineddate, chainedflight, "")

                        polstr = "R:" & chainedairway & chainedflight & "*" & chainedcabin & "/" & polstr

                        Return polstr
                    End If

                Else
                    ' A PNR with a single segment is queried as one-way, in the same way as a
                    ' non-PNR click.
                    Dim strs As String() = Split(flightstrarr(1), "*")
                    polstr = itapi.GetPolicy(Mid(strs(0), 4, 2), "ow", Strings.Left(strs(3), 3), Strings.Right(strs(3), 3), strs(1), DateValue(formatdate(strs(2))), Strings.Right(strs(0), strs(0).Length - 5), "")
                    polstr = "O:" & Mid(strs(0), 4, 2) & Strings.Right(strs(0), strs(0).Length - 5) & "*" & strs(1) & "/" & polstr

                End If

                Return polstr

            End If

        Catch ex As Exception
            Return ""

        End Try
    End Function


    ''' <summary>
    ''' Stores flightstrs in nowclicktext, then builds a query for the local policy service and
    ''' hands the result to showagentrate. It always does this through Me.Invoke, which runs
    ''' showagentrate on the form's UI thread, with the result and the click text separated by
    ''' "^$^$".
    ''' </summary>
    Private Sub GetEflyPolicy(ByVal flightstrs As String)

        nowclicktext = flightstrs

        Try
            If InStr(nowclicktext, "PNR:") = 0 Then
                Dim flightstrarr As String() = Split(nowclicktext, "#")
                Dim singlestrarr As String() = Split(flightstrarr(1), "*")
                Dim flightstringarr As String() = Split(flightstrarr(1), ";")

                Dim localpolicy As New GetEflyPolicy

                Dim polstr As String = ""

                ' One or more ";" means several segments; here every piece, including the last, is
                ' parsed, and each needs at least six "*" fields, or the index error goes to the
                ' Catch.
                If UBound(flightstringarr) >= 1 Then
                    Dim carriertmp As String = ""
                    Dim depcitytmp As String = ""
                    Dim arrcitytmp As String = ""
                    Dim flightdate As String = ""
                    Dim cabintmp As String = ""
                    Dim flightnotmp As String = ""
                    Dim adultprice As String = ""

                    Dim tmpstrarr As String()

                    For i = 0 To UBound(flightstringarr)
                        Debug.WriteLine(flightstringarr(i))

                        tmpstrarr = Split(flightstringarr(i), "*")

                        ' ARNK segments add nothing, so every "#"-joined list holds only flown
                        ' segments.
                        If InStr(tmpstrarr(0), "ARNK") = 0 Then
                            carriertmp &= "#" & Trim(Mid(tmpstrarr(0), 4, 2))
                            depcitytmp &= "#" & Strings.Left(Trim(tmpstrarr(3)), 3)
                            arrcitytmp &= "#" & Strings.Right(Trim(tmpstrarr(3)), 3)
                            cabintmp &= "#" & Trim(tmpstrarr(1))
                            flightdate &= "#" & anadatenew(tmpstrarr(2), True)
                            flightnotmp &= "#" & Trim(Strings.Right(tmpstrarr(0), tmpstrarr(0).Length - 5))
                            adultprice &= "#" & Trim(tmpstrarr(5))

                        Else

                        End If

                    Next


                    ' Each list starts with "#", which is cut off here; if all segments were ARNK,
                    ' the lists are empty, the negative length makes Strings.Right throw, and the
                    ' Catch sends an empty result.
                    carriertmp = Strings.Right(carriertmp, carriertmp.Length - 1)
                    depcitytmp = Strings.Right(depcitytmp, depcitytmp.Length - 1)
                    arrcitytmp = Strings.Right(arrcitytmp, arrcitytmp.Length - 1)
                    cabintmp = Strings.Right(cabintmp, cabintmp.Length - 1)
                    flightdate = Strings.Right(flightdate, flightdate.Length - 1)
                    flightnotmp = Strings.Right(flightnotmp, flightnotmp.Length - 1)
                    adultprice = Strings.Right(adultprice, adultprice.Length - 1)

                    ' The passport argument is empty for non-PNR clicks, and the user name is
                    ' passed in lower case.
                    polstr = localpolicy.Getpolicy("", depcitytmp, arrcitytmp, carriertmp, flightnotmp, cabintmp, flightdate, "", adultprice, LCase(curuser))


                    polstr = "R:" & carriertmp & "*" & flightnotmp & "*" & cabintmp & "/" & polstr
                Else

                    ' For one-way queries, the parsed flight date is passed in both date
                    ' positions, and field 5 is the adult price.
                    polstr = localpolicy.Getpolicy("", Strings.Left(singlestrarr(3), 3), Strings.Right(singlestrarr(3), 3), Mid(singlestrarr(0), 4, 2), Strings.Right(singlestrarr(0), singlestrarr(0).Length - 5), singlestrarr(1), anadatenew(singlestrarr(2), True), anadatenew(singlestrarr(2), True), singlestrarr(5), LCase(curuser))
                    polstr = "O:" & Mid(singlestrarr(0), 4, 2) & Strings.Right(singlestrarr(0), singlestrarr(0).Length - 5) & "*" & singlestrarr(1) & "/" & polstr

                End If


                Me.Invoke(New showagentratecallback(AddressOf showagentrate), polstr & "^$^$" & nowclicktext)

            Else

                Debug.WriteLine(nowclicktext)


                Dim flightstrarr As String() = Split(nowclicktext, "#")
                Dim flightstringarr As String() = Split(flightstrarr(1), ";")

                ' A PNR click carries the passport as a third "#" field; if it is absent, the
                ' index error goes to the Catch.
                Dim passport As String = flightstrarr(2)

                Dim localpolicy As New GetEflyPolicy

                Dim polstr As String = ""

                ' Unlike the non-PNR path, this needs at least three pieces and skips the last
                ' one, as GetPolicy does.
                If UBound(flightstringarr) > 1 Then
                    Dim carriertmp As String = ""
                    Dim depcitytmp As String = ""
                    Dim arrcitytmp As String = ""
                    Dim flightdate As String = ""
                    Dim cabintmp As String = ""
                    Dim flightnotmp As String = ""
                    Dim adultprice As String = ""

                    Dim tmpstrarr As String()

                    For i = 0 To UBound(flightstringarr) - 1
                        Debug.WriteLine(flightstringarr(i))

                        tmpstrarr = Split(flightstringarr(i), "*")

                        If InStr(tmpstrarr(0), "ARNK") = 0 Then
                            carriertmp &= "#" & Trim(Mid(tmpstrarr(0), 4, 2))
                            depcitytmp &= "#" & Strings.Left(Trim(tmpstrarr(3)), 3)
                            arrcitytmp &= "#" & Strings.Right(Trim(tmpstrarr(3)), 3)
                            cabintmp &= "#" & Trim(tmpstrarr(1))
                            flightdate &= "#" & anadatenew(tmpstrarr(2), True)
                            flightnotmp &= "#" & Trim(Strings.Right(tmpstrarr(0), tmpstrarr(0).Length - 5))
                            adultprice &= "#" & Trim(tmpstrarr(5))

                        Else

                        End If

                    Next


                    carriertmp = Strings.Right(carriertmp, carriertmp.Length - 1)
                    depcitytmp = Strings.Right(depcitytmp, depcitytmp.Length - 1)
                    arrcitytmp = Strings.Right(arrcitytmp, arrcitytmp.Length - 1)
                    cabintmp = Strings.Right(cabintmp, cabintmp.Length - 1)
                    flightdate = Strings.Right(flightdate, flightdate.Length - 1)
                    flightnotmp = Strings.Right(flightnotmp, flightnotmp.Length - 1)
                    adultprice = Strings.Right(adultprice, adultprice.Length - 1)

                    polstr = localpolicy.Getpolicy(passport, depcitytmp, arrcitytmp, carriertmp, flightnotmp, cabintmp, flightdate, "", adultprice, LCase(curuser))


                    polstr = "R:" & carriertmp & "*" & flightnotmp & "*" & cabintmp & "/" & polstr
                Else

                    ' One or two pieces are treated as a single segment read from the text before
                    ' the first "*".
                    Dim oarr = Split(flightstrarr(1), "*")

                    polstr = localpolicy.Getpolicy(passport, Strings.Left(oarr(3), 3), Strings.Right(oarr(3), 3), Mid(oarr(0), 4, 2), Strings.Right(oarr(0), oarr(0).Length - 5), oarr(1), anadatenew(oarr(2), True), anadatenew(oarr(2), True), oarr(5), LCase(curuser))
                    polstr = "O:" & Mid(oarr(0), 4, 2) & Strings.Right(oarr(0), oarr(0).Length - 5) & "*" & oarr(1) & "/" & polstr

                End If

                Me.Invoke(New showagentratecallback(AddressOf showagentrate), polstr & "^$^$" & nowclicktext)

            End If


        Catch ex As Exception

            ' On failure, the policy part before "^$^$" is empty, so showagentrate still receives
            ' the click text.
            Me.Invoke(New showagentratecallback(AddressOf showagentrate), "^$^$" & nowclicktext)

        End Try

    End Sub
End Class
