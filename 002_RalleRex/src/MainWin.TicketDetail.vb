' Fills the ticket-detail panel on the form from one block of ticket text by finding fixed labels
' such as "PASSENGER:", "O FM:", "FC:", "FARE:", "TAX:" and "TOTAL:" and cutting values at fixed
' character offsets from them. The single method works in three passes: header fields, then a loop
' that splits the routing into parallel per-segment arrays, then the fare area after "FARE:". The
' arrays and temporaries are copied to the numbered controls only at the end. City codes pass
' through CityCodeToChinese and dates through Module1.anadate.
Imports System.Runtime.InteropServices.Marshal, System.Runtime.InteropServices, System.Threading, System.Drawing.Imaging
Imports Microsoft.Win32
Imports System.ServiceModel.Description
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Text

Partial Public Class MainWin
    Inherits System.Windows.Forms.Form


    Public Sub inidetr(ByVal detrdata As String)
        Panel1.Visible = True
        Panel1.Left = 50
        Panel1.Top = 50
        ' Carriage returns are stripped before any position is taken, so every fixed offset below
        ' counts characters the same way for CRLF and LF input.
        detrdata = Replace(detrdata, vbCr, "")
        Dim conjtkt As Integer
        Dim fallow() As String
        Dim ctemp As String
        Dim aline() As String
        Dim flight() As String
        Dim fclass() As String
        Dim fdate() As String
        Dim temp As String
        Dim utemp As String
        Dim fbase() As String
        Dim fcline As String
        ' Segment data goes into parallel arrays indexed by segment number: sline runs 0..5 and
        ' the others 0..4. rline holds two values per segment, at 2*i and 2*i+1.
        Dim sline(5) As String
        Dim stemp As String
        Dim mnysegment As String
        Dim fsegment As String
        Dim segctkt As String
        Dim otemp As String
        Dim indexA As String
        Dim indexS As String
        Dim rline(10) As String
        ReDim aline(4)
        ReDim flight(4)
        ReDim fclass(4)
        ReDim fdate(4)
        Dim atime(4) As String
        ReDim fbase(4)
        Dim jtotal As String
        Dim vaa() As String
        Dim vab(4) As String
        ReDim vaa(4)
        ReDim fallow(4)
        ' From here a failing line, such as a Mid with a negative length or an index past an
        ' array's end, is skipped and execution continues. The affected variable or control simply
        ' keeps its earlier value.
        On Error Resume Next
        ' Header labels are found case-insensitively; InStr returns a 1-based position, or 0 when
        ' the label is absent.
        Dim eirline As Integer = InStr(1, detrdata, "E/R:", vbTextCompare)
        Dim exchstart As Integer
        Dim farepos As Integer
        Dim pipepos As Integer
        Dim fc As Integer
        Dim fmpos As Integer
        Dim ofm As Integer
        Dim manyofm As Integer
        Dim passstart As Integer
        Dim rlstart As Integer
        Dim taxstart As Integer
        Dim taxstart2 As Integer
        Dim taxstart3 As Integer
        Dim tourstart As Integer = InStr(1, detrdata, "TOUR CODE:", vbTextCompare)
        passstart = InStr(1, detrdata, "PASSENGER:", vbTextCompare)
        exchstart = InStr(1, detrdata, "EXCH:", vbTextCompare)
        conjtkt = InStr(1, detrdata, "CONJ TKT:", vbTextCompare)
        ofm = InStr(1, detrdata, "O FM:", vbTextCompare)
        fc = InStr(1, detrdata, "FC:", vbTextCompare)
        farepos = InStr(1, detrdata, "FARE:", vbTextCompare)
        Dim ttkt As Integer
        Dim ofmtwo As Integer
        Dim tothree As Integer
        Dim totalstart As Integer
        Dim cityconv As CityCodeToChinese
        Dim cityname As String
        With Me
            ' Without "FC:" the routing loop is bounded by "FARE:" instead, and fcline stays
            ' unset. Otherwise fcline is the text from "FC:" up to one character before "FARE:".
            If fc = 0 Then
                fc = farepos
            Else
                fcline = Mid(detrdata, fc, farepos - fc - 1)
            End If
            ' The "E/R:" label is 4 characters long and is skipped; the length also drops the
            ' character just before "TOUR CODE:". For example, eirline=1 and tourstart=20 read
            ' characters 5 through 18.
            If eirline > 0 And tourstart > eirline Then
                .ei.Text = Trim(Mid(detrdata, eirline + 4, tourstart - eirline - 5))
            End If
            If passstart > 0 And exchstart > passstart Then
                ' Adding 10 skips the 10-character "PASSENGER:" label; the name ends just before
                ' "EXCH:".
                .passname.Text = Trim(Mid(detrdata, passstart + 10, exchstart - passstart - 10))

            End If
            If (conjtkt > 0 And ofm > conjtkt) Then .ctkt.Text = Mid(detrdata, conjtkt + 9, ofm - conjtkt - 9)
            ' The routing text runs from "O FM:" to just before "FC:". The loop consumes it one
            ' segment per pass, with manyofm as the segment index.
            If (ofm > 0 And fc > ofm) Then
                mnysegment = Mid(detrdata, ofm, fc - ofm)

                manyofm = 0
                cityconv = New CityCodeToChinese()
                cityname = ""
                While Len(mnysegment) > 0

                    ' There are two layouts. A segment that starts at "FM:" comes before the next
                    ' "TO:". Otherwise segments are delimited by successive "TO:" labels.
                    fmpos = InStr(1, mnysegment, "FM:", vbTextCompare)
                    ofmtwo = InStr(1, mnysegment, "TO:", vbTextCompare)
                    If (fmpos > 0 And ofmtwo > fmpos) Then
                        ' The first segment always starts at "O FM:", so fmpos is 3 here. The
                        ' offsets below therefore read city at column 5, airline at 9, class at
                        ' 20, date at 23, time at 29 of fsegment.
                        fsegment = Mid(mnysegment, fmpos, ofmtwo - fmpos - 3)

                        ofm = InStr(1, fsegment, "FM:", vbTextCompare)
                        sline(manyofm) = Mid(fsegment, fmpos + 2, 4)
                        ' A converted name of up to 4 characters replaces the code. An empty
                        ' result, or a name longer than 4 characters, leaves the trimmed code
                        ' shown.
                        cityname = cityconv.convert(Trim(sline(manyofm)))
                        If cityname <> "" Then
                            If cityname.Length > 4 Then
                                sline(manyofm) = Trim(sline(manyofm))
                            Else
                                sline(manyofm) = cityname
                            End If
                        Else
                            sline(manyofm) = Trim(sline(manyofm))
                        End If

                        aline(manyofm) = Mid(fsegment, fmpos + 6, 2)
                        flight(manyofm) = Mid(fsegment, fmpos + 6, 2) & Trim(Mid(fsegment, fmpos + 8, 8))
                        fclass(manyofm) = Trim(Mid(fsegment, fmpos + 17, 3))
                        ' Date and time are filled only when the 5-character time field is
                        ' non-blank. A time of "1430" becomes "14:30" after the anadate result.
                        If Trim(Mid(fsegment, fmpos + 26, 5)) <> "" Then fdate(manyofm) = Module1.anadate(Trim(Mid(fsegment, fmpos + 20, 6)), True) & " " & Trim(Mid(fsegment, fmpos + 26, 2)) & ":" & Trim(Mid(fsegment, fmpos + 28, 2))
                        fbase(manyofm) = Trim(Mid(fsegment, fmpos + 34, 3))
                        vab(manyofm) = Trim(Mid(fsegment, fmpos + 45, 6))
                        vaa(manyofm) = Trim(Mid(fsegment, fmpos + 52, 6))
                        fallow(manyofm) = Trim(Mid(fsegment, fmpos + 59, 3))

                        ' The two 2-character fields sitting 5 and 3 characters before "RL:" fill
                        ' this segment's rline pair, with "--" blanked. A later segment with "RL:"
                        ' overwrites indexA and indexS, so the last one wins.
                        rlstart = InStr(1, fsegment, "RL:", vbTextCompare)
                        If rlstart > 0 Then
                            rline(2 * manyofm) = Replace(Trim(Mid(fsegment, rlstart - 5, 2)), "--", "")
                            rline(2 * manyofm + 1) = Replace(Trim(Mid(fsegment, rlstart - 3, 2)), "--", "")
                            indexA = Trim(Mid(fsegment, rlstart + 3, 6))
                            indexS = Trim(Mid(fsegment, rlstart + 12, 6))
                        End If

                        ' Keeps the text from this "TO:" onward, so the next pass begins at that
                        ' "TO:" and normally takes the "TO:"-delimited branch.
                        mnysegment = Strings.Right(mnysegment, Len(mnysegment) - ofmtwo + 1)
                        fsegment = ""
                    Else
                        ' The segment spans from this "TO:" to one character before the following
                        ' "TO:".
                        tothree = InStr(ofmtwo + 1, mnysegment, "TO:", vbTextCompare)
                        If (ofmtwo > 0 And tothree > ofmtwo) Then
                            fsegment = Mid(mnysegment, ofmtwo, tothree - ofmtwo - 1)
                            Debug.Print(manyofm & fsegment)
                            ofm = InStr(1, fsegment, "TO:", vbTextCompare)
                            ' fmpos is usually 0 in this branch. The offsets are 3 larger than in
                            ' the "FM:" branch (+5 versus +2, +9 versus +6), so they reach the
                            ' same columns.
                            sline(manyofm) = Mid(fsegment, fmpos + 5, 4)
                            cityname = cityconv.convert(Trim(sline(manyofm)))
                            If cityname <> "" Then
                                If cityname.Length > 4 Then
                                    sline(manyofm) = Trim(sline(manyofm))
                                Else
                                    sline(manyofm) = cityname
                                End If
                            Else
                                sline(manyofm) = Trim(sline(manyofm))
                            End If

                            aline(manyofm) = Mid(fsegment, fmpos + 9, 2)
                            flight(manyofm) = Mid(fsegment, fmpos + 9, 2) & Trim(Mid(fsegment, fmpos + 11, 8))
                            fclass(manyofm) = Trim(Mid(fsegment, fmpos + 20, 3))
                            If Trim(Mid(fsegment, fmpos + 29, 5)) <> "" Then fdate(manyofm) = Module1.anadate(Trim(Mid(fsegment, fmpos + 23, 6)), True) & " " & Trim(Mid(fsegment, fmpos + 29, 2)) & ":" & Trim(Mid(fsegment, fmpos + 31, 2))
                            fbase(manyofm) = Trim(Mid(fsegment, fmpos + 37, 3))
                            vab(manyofm) = Trim(Mid(fsegment, fmpos + 48, 6))
                            vaa(manyofm) = Trim(Mid(fsegment, fmpos + 55, 6))
                            fallow(manyofm) = Trim(Mid(fsegment, fmpos + 62, 3))

                            rlstart = InStr(1, fsegment, "RL:", vbTextCompare)
                            If rlstart > 0 Then
                                rline(2 * manyofm) = Replace(Trim(Mid(fsegment, rlstart - 5, 2)), "--", "")
                                rline(2 * manyofm + 1) = Replace(Trim(Mid(fsegment, rlstart - 3, 2)), "--", "")
                                indexA = Trim(Mid(fsegment, rlstart + 3, 6))
                                indexS = Trim(Mid(fsegment, rlstart + 12, 6))
                            End If
                            ' Drops the consumed segment, leaving the text from the next "TO:" for
                            ' the following pass.
                            mnysegment = Strings.Right(mnysegment, Len(mnysegment) - tothree + 1)
                            fsegment = ""
                        Else
                            ' With no further "TO:", this is the final destination; only its city
                            ' is read. The loop exits before manyofm increments, so with n flown
                            ' segments the city lands in sline(n).
                            fsegment = mnysegment
                            Debug.Print(manyofm & fsegment)
                            ofm = InStr(1, fsegment, "TO:", vbTextCompare)
                            sline(manyofm) = Mid(fsegment, fmpos + 5, 4)
                            cityname = cityconv.convert(Trim(sline(manyofm)))
                            If cityname <> "" Then
                                If cityname.Length > 4 Then
                                    sline(manyofm) = Trim(sline(manyofm))
                                Else
                                    sline(manyofm) = cityname
                                End If
                            Else
                                sline(manyofm) = Trim(sline(manyofm))
                            End If
                            Exit While
                        End If
                    End If
                    manyofm = manyofm + 1
                End While
            End If

            ' utemp is the text from "FARE:" to the end, so farepos becomes 1. From here labels
            ' match case-sensitively and must appear exactly in upper case.
            utemp = Strings.Right(detrdata, Len(detrdata) - farepos + 1)
            farepos = InStr(1, utemp, "FARE:", CompareMethod.Binary)
            pipepos = InStr(farepos + 1, utemp, "|", CompareMethod.Binary)
            ' Reads the value after the 5-character "FARE:" label up to the first "|". For
            ' example, a pipe at 20 gives characters 6 through 19.
            temp = Trim(Mid(utemp, 6, pipepos - farepos - 5))

            taxstart = InStr(1, utemp, "TAX:", CompareMethod.Binary)
            pipepos = InStr(taxstart + 1, utemp, "|", CompareMethod.Binary)
            ' The offset of 6 skips "TAX:" and two more characters, and "CNY" is removed. The
            ' result is split later into a type code and an amount.
            If taxstart > 0 Then ctemp = Trim(Replace(Mid(utemp, taxstart + 6, pipepos - taxstart - 6), "CNY", ""))
            ' Each TAX: search starts after the previous one, so the taxes fill atax, ftax and
            ' otax in the order they appear. Each is read only if present.
            taxstart2 = InStr(taxstart + 1, utemp, "TAX:", CompareMethod.Binary)
            pipepos = InStr(taxstart2 + 1, utemp, "|", CompareMethod.Binary)
            If taxstart2 > 0 Then stemp = Trim(Replace(Mid(utemp, taxstart2 + 6, pipepos - taxstart2 - 6), "CNY", ""))
            taxstart3 = InStr(taxstart2 + 1, utemp, "TAX:", CompareMethod.Binary)
            pipepos = InStr(taxstart3 + 1, utemp, "|", CompareMethod.Binary)
            ' The second tax must exist as well. With taxstart2 at 0, the search would restart at
            ' position 1 and find the first "TAX:" again.
            If taxstart2 > 0 And taxstart3 > 0 Then
                otemp = Trim(Replace(Mid(utemp, taxstart3 + 6, pipepos - taxstart3 - 6), "CNY", ""))
            End If

            totalstart = InStr(1, utemp, "TOTAL:", CompareMethod.Binary)
            pipepos = InStr(totalstart + 1, utemp, "|", CompareMethod.Binary)
            ' As with the taxes, 8 skips "TOTAL:" plus two characters, ending before the next "|".
            jtotal = Trim(Mid(utemp, totalstart + 8, pipepos - totalstart - 8))
            ttkt = InStr(1, utemp, "TKTN:", CompareMethod.Binary)
            ' The ticket number is taken as the 18 characters after "TKTN:".
            segctkt = Trim(Mid(utemp, ttkt + 5, 18))


            ' indexS takes precedence when non-empty. If it was never set, .Length fails, the line
            ' is skipped, and indexA stays.
            .pnrno.Text = indexA
            If indexS.Length <> 0 Then .pnrno.Text = indexS
            ' Row i shows segment i. Its station fields take rline(2i) and rline(2i+1), and both
            ' city fields show the same sline value.
            .station0.Text = rline(0)
            .fromz0.Text = sline(0)
            .fromc0.Text = sline(0)
            .station1.Text = rline(1)
            .carrier0.Text = aline(0)
            .flight0.Text = flight(0)
            .class0.Text = fclass(0)
            .fdate0.Text = fdate(0) + " " + atime(0)
            .fbase0.Text = fbase(0)
            .vab0.Text = vab(0)
            .vaa0.Text = vaa(0)
            .fallow0.Text = fallow(0)
            .station2.Text = rline(2)
            .fromz1.Text = sline(1)
            .fromc1.Text = sline(1)
            .station3.Text = rline(3)
            .carrier1.Text = aline(1)
            .flight1.Text = flight(1)
            .class1.Text = fclass(1)
            .fdate1.Text = fdate(1) + " " + atime(1)
            .fbase1.Text = fbase(1)
            .vab1.Text = vab(1)
            .vaa1.Text = vaa(1)
            .fallow1.Text = fallow(1)
            .station4.Text = rline(4)
            .fromz2.Text = sline(2)
            .fromc2.Text = sline(2)
            .station5.Text = rline(5)
            .carrier2.Text = aline(2)
            .flight2.Text = flight(2)
            .class2.Text = fclass(2)
            .fdate2.Text = fdate(2) + " " + atime(2)
            .fbase2.Text = fbase(2)
            .vab2.Text = vab(2)
            .vaa2.Text = vaa(2)
            .fallow2.Text = fallow(2)
            .station6.Text = rline(6)
            .fromz3.Text = sline(3)
            .fromc3.Text = sline(3)
            .station7.Text = rline(7)
            .carrier3.Text = aline(3)
            .flight3.Text = flight(3)
            .class3.Text = fclass(3)
            .fdate3.Text = fdate(3) + " " + atime(3)
            .fbase3.Text = fbase(3)
            .vab3.Text = vab(3)
            .vaa3.Text = vaa(3)
            .fallow3.Text = fallow(3)
            .station8.Text = rline(8)
            ' Row 4 carries only a city and stations; it holds the final destination when there
            ' are four flown segments.
            .fromz4.Text = sline(4)
            .fromc4.Text = sline(4)
            .station9.Text = rline(9)
            .tnumber.Text = segctkt
            ' The first 3 characters are the currency and the rest is the amount, so "CNY 1200.00"
            ' gives "CNY" and "1200.00".
            .faretype.Text = Strings.Left(temp, 3)
            .fare.Text = Trim(Strings.Right(temp, temp.Length - 3))
            ' The last 2 characters are the tax type and the rest is the amount. For example,
            ' "50.00CN" gives "CN" and "50.00"; Math.Max keeps the length at 0 or more for short
            ' values.
            .ataxtype.Text = Strings.Right(ctemp, 2)
            .atax.Text = Strings.Left(ctemp, Math.Max(Len(ctemp) - 2, 0))
            .ftaxtype.Text = Strings.Right(stemp, 2)
            .ftax.Text = Strings.Left(stemp, Math.Max(Len(stemp) - 2, 0))
            .otaxfare.Text = Strings.Right(otemp, 2)
            .otax.Text = Strings.Left(otemp, Math.Max(Len(otemp) - 2, 0))
            ' The total is split like the fare: a 3-character currency, then the trimmed amount.
            .ftotaltype.Text = Strings.Left(jtotal, 3)
            .ftotal.Text = Trim(Strings.Right(jtotal, jtotal.Length - 3))

            .fcinfo.Text = fcline
            .issuedby.Text = ticketagent
            ' The issue date is today's date at the time of the call, not a value read from the
            ' ticket text.
            .issueddate.Text = Format(Now, "yyyy-MM-dd")
        End With
    End Sub
End Class
