' Takes a ticket number (or a PNR) from the user and passes it to DetrPrint, together with this
' form. Each returned ticket text comes back through addtktno, which stores it in ListView1 and
' its number in tnumber, and then fills the form by calling inidetr. inidetr parses one ticket
' text into about sixty text boxes, using marker searches and fixed column offsets. The user can
' edit the boxes and print them as twenty fixed-column text lines through the main window.
' ListView1 rows and tnumber items must stay in the same order, because selecting a ticket number
' looks up its text in ListView1 by index.
Imports System.Text
Public Class OfflinePrint
    ''' <summary>
    ''' Same parameters as addtktno, so an instance of this delegate can target that method.
    ''' </summary>
    Delegate Sub addtktnoCallBack(ByVal tktno As String, ByVal tktcontent As String) '创建代理
    ''' <summary>
    ''' Same parameter as inidetr, so an instance of this delegate can target that method.
    ''' </summary>
    Delegate Sub inidetrcallback(ByVal detrdata As String)
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Both lists are emptied before a new lookup because addtktno appends to them, and
        ' tnumber_SelectedIndexChanged needs matching indexes in both.
        Me.ListView1.Items.Clear()
        Me.tnumber.Items.Clear()
        ' The two branches differ only in which radio button's caption is passed to DetrPrint.
        If rb1.Checked = True Then
            Dim getdtr As New DetrPrint(TextBox1.Text, nowno, Me, NowMainWin.startsocket, rb1.Text)
        Else
            Dim getdtr As New DetrPrint(TextBox1.Text, nowno, Me, NowMainWin.startsocket, rb2.Text)
        End If

    End Sub
    ''' <summary>
    ''' Parses one ticket text by finding section markers with InStr and cutting fields at fixed
    ''' offsets from them. It then writes the fields into the form, so calling it again overwrites
    ''' what an earlier ticket left there.
    ''' </summary>
    Public Sub inidetr(ByVal detrdata As String)
        ' With carriage returns removed, each line break counts as one character in all the
        ' offsets below.
        detrdata = Replace(detrdata, vbCr, "")
        Dim fallow(4), vaa(4), vab(4), fbase(4), fdate(4) As String
        Dim carrier(4), flight(4), fclass(4), fromc(4), fromz(5), station(10) As String
        Dim fare, atax, ftax, otax, ftotal, fcinfo As String
        Dim tno, tname As String
        Dim fm, strSegs, strSegs0, strSegs1 As String
        Dim abc, omc, fcn, mc, tkn, str, conj, fpos As Integer
        Dim tamp, iend As Integer
        fcinfo = ""
        ' From here on, any statement that fails is skipped and its target keeps its previous
        ' value. Examples are a Mid with a negative length when a marker is missing, or an array
        ' index past its bound. A missing section therefore leaves fields unchanged instead of
        ' stopping the parse.
        On Error Resume Next
        ' InStr gives a 1-based position, or 0 when the marker is absent. CompareMethod.Text makes
        ' each search case-insensitive.
        abc = InStr(1, detrdata, "E/R:", CompareMethod.Text)
        omc = InStr(1, detrdata, "TOUR CODE:", CompareMethod.Text)
        tkn = InStr(1, detrdata, "PASSENGER:", CompareMethod.Text)
        str = InStr(1, detrdata, "EXCH:", CompareMethod.Text)
        conj = InStr(1, detrdata, "CONJ TKT:", CompareMethod.Text)
        mc = InStr(1, detrdata, "O FM:", CompareMethod.Text)
        fcn = InStr(1, detrdata, "FC:", CompareMethod.Text)
        fpos = InStr(1, detrdata, "FARE:", CompareMethod.Text)
        ' Without an "FC:" section, the segment block ends at "FARE:". Otherwise fcinfo runs from
        ' "FC:" to two characters before "FARE:". For example, fcn=200 and fpos=230 give 29
        ' characters, positions 200 to 228.
        If fcn = 0 Then
            fcn = fpos
        Else
            fcinfo = Mid(detrdata, fcn, fpos - fcn - 1)
        End If

        With Me
            ' The text starts after the 4-character "E/R:" and stops one character short of "TOUR
            ' CODE:". For example, abc=10 and omc=30 take 15 characters, positions 14 to 28.
            If abc > 0 And omc > abc Then
                .ei.Text = Trim(Mid(detrdata, abc + 4, omc - abc - 5))
            End If
            ' This skips the 10 characters of "PASSENGER:" and ends just before "EXCH:".
            If tkn > 0 And str > tkn Then
                .passname.Text = Trim(Mid(detrdata, tkn + 10, str - tkn - 10))
            End If
            ' This skips the 9 characters of "CONJ TKT:" and runs up to "O FM:". Unlike the other
            ' fields, it is not trimmed.
            If conj > 0 And mc > conj Then
                .ctkt.Text = (Mid(detrdata, conj + 9, mc - conj - 9))
            End If

            ' fm holds everything from "O FM:" up to "FC:" (or "FARE:"). The loop eats fm one
            ' segment per pass, and iend is the segment index. Each segment's origin city goes to
            ' fromz(iend) and its flight fields go to the parallel arrays at that index.
            If mc > 0 And fcn > mc Then
                fm = Mid(detrdata, mc, fcn - mc)
                iend = 0
                Dim ctc As New CityCodeToChinese
                Dim tcn As String = ""
                Do While Len(fm) > 0
                    tamp = InStr(1, fm, "FM:", CompareMethod.Text)
                    omc = InStr(1, fm, "TO:", CompareMethod.Text)
                    ' The FM branch handles a segment whose "FM:" comes before its "TO:". strSegs
                    ' runs from "FM:" to three characters before "TO:".
                    If tamp > 0 And omc > tamp Then
                        strSegs = Mid(fm, tamp, omc - tamp - 3)
                        mc = InStr(1, strSegs, "FM:", CompareMethod.Text)
                        ' The offsets are added to tamp, which is 3 on the first pass because fm
                        ' begins with "O FM:". The layout from tamp is: +2 city (4 chars), +6
                        ' carrier (2), +8 flight number (8), +17 class (3), +20 date (6), +26
                        ' time, +34 fbase (3), +45 vab (6), +52 vaa (6), +59 fallow (3).
                        fromz(iend) = Mid(strSegs, tamp + 2, 4)
                        ' The converted city name is used only when it is non-empty and at most 4
                        ' characters long. Otherwise the trimmed code from the ticket text is
                        ' kept.
                        tcn = ctc.convert(Trim(fromz(iend)))
                        If tcn <> "" Then
                            If tcn.Length > 4 Then
                                fromz(iend) = Trim(fromz(iend))
                            Else
                                fromz(iend) = tcn
                            End If
                        Else
                            fromz(iend) = Trim(fromz(iend))
                        End If

                        ' carrier shows the name from FormatAirline, while flight keeps the raw
                        ' 2-character code followed by the trimmed flight number.
                        carrier(iend) = FormatAirline(Mid(strSegs, tamp + 6, 2))
                        flight(iend) = Mid(strSegs, tamp + 6, 2) & Trim(Mid(strSegs, tamp + 8, 8))
                        fclass(iend) = Trim(Mid(strSegs, tamp + 17, 3))
                        ' A date is built only when the time column is non-blank. A time of "0830"
                        ' becomes " 08:30" after the anadate result.
                        If Trim(Mid(strSegs, tamp + 26, 5)) <> "" Then
                            fdate(iend) = anadate(Trim(Mid(strSegs, tamp + 20, 6)), True) & " " & Trim(Mid(strSegs, tamp + 26, 2)) & ":" & Trim(Mid(strSegs, tamp + 28, 2))
                        End If
                        fbase(iend) = Trim(Mid(strSegs, tamp + 34, 3))
                        vab(iend) = Trim(Mid(strSegs, tamp + 45, 6))
                        vaa(iend) = Trim(Mid(strSegs, tamp + 52, 6))
                        fallow(iend) = Trim(Mid(strSegs, tamp + 59, 3))
                        ' When "RL:" is present, the two 2-character fields just before it go to
                        ' this segment's pair of station slots, with "--" blanked. The 6-character
                        ' codes at +3 and +12 after it are kept. A later segment overwrites them,
                        ' so the last "RL:" decides pnrno.
                        conj = InStr(1, strSegs, "RL:", CompareMethod.Text)
                        If conj > 0 Then
                            station(2 * iend) = Replace(Trim(Mid(strSegs, conj - 5, 2)), "--", "")
                            station(2 * iend + 1) = Replace(Trim(Mid(strSegs, conj - 3, 2)), "--", "")
                            strSegs0 = Trim(Mid(strSegs, conj + 3, 6))
                            strSegs1 = Trim(Mid(strSegs, conj + 12, 6))
                        End If
                        ' fm now starts at this segment's "TO:". On the next pass omc is 1, so the
                        ' FM test fails and the TO branch handles the rest.
                        fm = Microsoft.VisualBasic.Right(fm, Len(fm) - omc + 1)
                        strSegs = ""
                    Else
                        ' A segment here runs from this "TO:" to one character before the next
                        ' "TO:".
                        str = InStr(omc + 1, fm, "TO:", CompareMethod.Text)
                        If omc > 0 And str > omc Then
                            strSegs = Mid(fm, omc, str - omc - 1)
                            Debug.Print(iend & strSegs)
                            mc = InStr(1, strSegs, "TO:", CompareMethod.Text)
                            ' The column layout is the FM branch's shifted three columns right,
                            ' still measured from tamp.
                            fromz(iend) = Mid(strSegs, tamp + 5, 4)
                            tcn = ctc.convert(Trim(fromz(iend)))
                            If tcn <> "" Then
                                If tcn.Length > 4 Then
                                    fromz(iend) = Trim(fromz(iend))
                                Else
                                    fromz(iend) = tcn
                                End If
                            Else
                                fromz(iend) = Trim(fromz(iend))
                            End If
                            carrier(iend) = FormatAirline(Mid(strSegs, tamp + 9, 2))
                            flight(iend) = Mid(strSegs, tamp + 9, 2) & Trim(Mid(strSegs, tamp + 11, 8))
                            fclass(iend) = Trim(Mid(strSegs, tamp + 20, 3))
                            If Trim(Mid(strSegs, tamp + 29, 5)) <> "" Then
                                fdate(iend) = anadate(Trim(Mid(strSegs, tamp + 23, 6)), True) & " " & Trim(Mid(strSegs, tamp + 29, 2)) & ":" & Trim(Mid(strSegs, tamp + 31, 2))
                            End If
                            fbase(iend) = Trim(Mid(strSegs, tamp + 37, 3))
                            vab(iend) = Trim(Mid(strSegs, tamp + 48, 6))
                            vaa(iend) = Trim(Mid(strSegs, tamp + 55, 6))
                            fallow(iend) = Trim(Mid(strSegs, tamp + 62, 3))
                            conj = InStr(1, strSegs, "RL:", CompareMethod.Text)
                            If conj > 0 Then
                                station(2 * iend) = Replace(Trim(Mid(strSegs, conj - 5, 2)), "--", "")
                                station(2 * iend + 1) = Replace(Trim(Mid(strSegs, conj - 3, 2)), "--", "")
                                strSegs0 = Trim(Mid(strSegs, conj + 3, 6))
                                strSegs1 = Trim(Mid(strSegs, conj + 12, 6))
                            End If
                            ' fm now starts at the next "TO:", so this branch repeats until no
                            ' later "TO:" remains.
                            fm = Microsoft.VisualBasic.Right(fm, Len(fm) - str + 1)
                            strSegs = ""
                        Else
                            ' With no later "TO:", only the city is read, as the final
                            ' destination, and the loop exits without advancing iend. For example,
                            ' two flights give origins in fromz(0) and fromz(1) and the
                            ' destination in fromz(2).
                            strSegs = fm
                            Debug.Print(iend & strSegs)
                            mc = InStr(1, strSegs, "TO:", CompareMethod.Text)
                            fromz(iend) = Mid(strSegs, tamp + 5, 4)
                            tcn = ctc.convert(Trim(fromz(iend)))
                            If tcn <> "" Then
                                If tcn.Length > 4 Then
                                    fromz(iend) = Trim(fromz(iend))
                                Else
                                    fromz(iend) = tcn
                                End If
                            Else
                                fromz(iend) = Trim(fromz(iend))
                            End If
                            Exit Do
                        End If
                    End If
                    ' The segment arrays hold indexes 0 to 4. Writes past them fail and are
                    ' skipped under On Error Resume Next, so at most four flight rows plus
                    ' fromz(4) reach the form.
                    iend = iend + 1
                Loop
            End If

            ' fm now starts at "FARE:", so fpos is 1. For example, "FARE: CNY 1200.00|" puts "|"
            ' at 18, so Mid(fm, 6, 12) gives " CNY 1200.00", which trims to "CNY 1200.00".
            fm = Microsoft.VisualBasic.Right(detrdata, Len(detrdata) - fpos + 1)
            fpos = InStr(1, fm, "FARE:")
            str = InStr(fpos + 1, fm, "|")
            fare = Trim(Mid(fm, 6, str - fpos - 5))

            ' The three "TAX:" markers are read in order, each search starting after the previous
            ' one. Each value starts 6 characters past its marker, runs up to the next "|", and
            ' has "CNY" removed.
            tamp = InStr(1, fm, "TAX:")
            str = InStr(tamp + 1, fm, "|")
            atax = Trim(Replace(Mid(fm, tamp + 6, str - tamp - 6), "CNY", ""))

            tamp = InStr(tamp + 1, fm, "TAX:")
            str = InStr(tamp + 1, fm, "|")
            ftax = Trim(Replace(Mid(fm, tamp + 6, str - tamp - 6), "CNY", ""))

            tamp = InStr(tamp + 1, fm, "TAX:")
            str = InStr(tamp + 1, fm, "|")

            ' The third tax is taken only if a third "TAX:" exists. Otherwise otax stays unset.
            If tamp > 0 Then
                otax = Trim(Replace(Mid(fm, tamp + 6, str - tamp - 6), "CNY", ""))
            End If

            tamp = InStr(1, fm, "TOTAL:")
            str = InStr(tamp + 1, fm, "|")
            ' The total skips 8 characters after the marker and ends at the next "|". Its first 3
            ' characters are later split off as the currency type.
            ftotal = Trim(Mid(fm, tamp + 8, str - tamp - 8))

            ' The ticket number starts 5 characters after "TKTN:" and ends at "}" or at the end of
            ' the text. For a length of 100 with tamp=80 and no "}", Mid(fm, 85, 16) reads
            ' positions 85 to 100.
            tamp = InStr(1, fm, "TKTN:")
            iend = InStr(tamp + 1, fm, "}")
            If iend = 0 Then
                iend = fm.Length
                tno = Trim(Mid(fm, tamp + 5, iend - tamp - 4))
            Else
                tno = Trim(Mid(fm, tamp + 5, iend - tamp - 5))
            End If

            ' The second code after the last "RL:" is preferred, and the first is used only when
            ' the second is blank.
            .pnrno.Text = strSegs0
            If Trim(strSegs1).Length <> 0 Then
                .pnrno.Text = strSegs1
            End If

            ' Display row k gets station(2k), fromz(k), station(2k+1) and segment k's fields. Each
            ' fromc box shows the same city as fromz. The fifth row carries only stations 8 and 9
            ' and fromz(4).
            .station0.Text = station(0)
            .fromz0.Text = fromz(0)
            .fromc0.Text = fromz(0)
            .station1.Text = station(1)
            .carrier0.Text = carrier(0)
            .flight0.Text = flight(0)
            .class0.Text = fclass(0)
            .fdate0.Text = fdate(0) & " " & fromc(0)
            .fbase0.Text = fbase(0)
            .vab0.Text = vab(0)
            .vaa0.Text = vaa(0)
            .fallow0.Text = fallow(0)

            .station2.Text = station(2)
            .fromz1.Text = fromz(1)
            .fromc1.Text = fromz(1)
            .station3.Text = station(3)
            .carrier1.Text = carrier(1)
            .flight1.Text = flight(1)
            .class1.Text = fclass(1)
            .fdate1.Text = fdate(1) & " " & fromc(1)
            .fbase1.Text = fbase(1)
            .vab1.Text = vab(1)
            .vaa1.Text = vaa(1)
            .fallow1.Text = fallow(1)

            .station4.Text = station(4)
            .fromz2.Text = fromz(2)
            .fromc2.Text = fromz(2)
            .station5.Text = station(5)
            .carrier2.Text = carrier(2)
            .flight2.Text = flight(2)
            .class2.Text = fclass(2)
            .fdate2.Text = fdate(2) & " " & fromc(2)
            .fbase2.Text = fbase(2)
            .vab2.Text = vab(2)
            .vaa2.Text = vaa(2)
            .fallow2.Text = fallow(2)

            .station6.Text = station(6)
            .fromz3.Text = fromz(3)
            .fromc3.Text = fromz(3)
            .station7.Text = station(7)
            .carrier3.Text = carrier(3)
            .flight3.Text = flight(3)
            .class3.Text = fclass(3)
            .fdate3.Text = fdate(3) & " " & fromc(3)
            .fbase3.Text = fbase(3)
            .vab3.Text = vab(3)
            .vaa3.Text = vaa(3)
            .fallow3.Text = fallow(3)

            .station8.Text = station(8)
            .fromz4.Text = fromz(4)
            .fromc4.Text = fromz(4)
            .station9.Text = station(9)

            .tnumber.Text = tno
            ' For "CNY 1200.00", faretype becomes "CNY" and fare becomes "1200.00".
            .faretype.Text = Microsoft.VisualBasic.Left(fare, 3)
            .fare.Text = Trim(Microsoft.VisualBasic.Right(fare, fare.Length - 3))
            ' When the last two characters are not numeric they are a tax type code: "50.00CN"
            ' splits into "CN" and "50.00", while "50.00" is shown whole.
            If IsNumeric(Microsoft.VisualBasic.Right(atax, 2)) = False Then
                .ataxtype.Text = Microsoft.VisualBasic.Right(atax, 2)
                .atax.Text = Microsoft.VisualBasic.Left(atax, atax.Length - 2)
            Else
                .atax.Text = atax
            End If

            ' The second tax is always split into its last two characters and the rest, with no
            ' numeric check.
            .ftaxtype.Text = Microsoft.VisualBasic.Right(ftax, 2)
            .ftax.Text = Microsoft.VisualBasic.Left(ftax, ftax.Length - 2)

            ' "EXEMPTXT" is shown whole in the amount box. Any other third-tax value is split like
            ' the second tax.
            If otax <> "EXEMPTXT" Then
                .otaxfare.Text = Microsoft.VisualBasic.Right(otax, 2)
                .otax.Text = Microsoft.VisualBasic.Left(otax, otax.Length - 2)
            Else
                .otax.Text = otax
            End If

            .ftotaltype.Text = Microsoft.VisualBasic.Left(ftotal, 3)
            .ftotal.Text = Trim(Microsoft.VisualBasic.Right(ftotal, ftotal.Length - 3))
            .fcinfo.Text = fcinfo

            ' Every parse resets the issuer to the module setting and the issue date to today.
            .issuedby.Text = ticketagent
            .issueddate.Text = Format(Now, "yyyy-MM-dd")
        End With
    End Sub

    ''' <summary>
    ''' The office code, agent code and issuer come from the module-level settings, which Button8
    ''' updates and saves.
    ''' </summary>
    Private Sub OfflinePrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        offcode.Text = Offcodestr
        agentcode.Text = Agentcodestr
        issuedby.Text = ticketagent
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' Blanks every ticket field and the ticket-number list. It then restores the office, agent
        ' and issuer values from the module settings and stamps today's date.
        With Me
            .pnrno.Text = ""
            .passname.Text = ""
            .idno.Text = ""
            .ei.Text = ""
            .station0.Text = ""
            .fromz0.Text = ""
            .fromc0.Text = ""
            .station1.Text = ""
            .carrier0.Text = ""
            .flight0.Text = ""
            .class0.Text = ""
            .fdate0.Text = ""
            .fbase0.Text = ""
            .vab0.Text = ""
            .vaa0.Text = ""
            .fallow0.Text = ""
            .station2.Text = ""
            .fromz1.Text = ""
            .fromc1.Text = ""
            .station3.Text = ""
            .carrier1.Text = ""
            .flight1.Text = ""
            .class1.Text = ""
            .fdate1.Text = ""
            .fbase1.Text = ""
            .vab1.Text = ""
            .vaa1.Text = ""
            .fallow1.Text = ""
            .station4.Text = ""
            .fromz2.Text = ""
            .fromc2.Text = ""
            .station5.Text = ""
            .carrier2.Text = ""
            .flight2.Text = ""
            .class2.Text = ""
            .fdate2.Text = ""
            .fbase2.Text = ""
            .vab2.Text = ""
            .vaa2.Text = ""
            .fallow2.Text = ""
            .station6.Text = ""
            .fromz3.Text = ""
            .fromc3.Text = ""
            .station7.Text = ""
            .carrier3.Text = ""
            .flight3.Text = ""
            .class3.Text = ""
            .fdate3.Text = ""
            .fbase3.Text = ""
            .vab3.Text = ""
            .vaa3.Text = ""
            .fallow3.Text = ""
            .station8.Text = ""
            .fromz4.Text = ""
            .fromc4.Text = ""
            .station9.Text = ""

            .tnumber.Text = ""
            .tnumber.Items.Clear()
            .faretype.Text = ""
            .fare.Text = ""
            .ataxtype.Text = ""
            .atax.Text = ""
            .ftaxtype.Text = ""
            .ftax.Text = ""
            .otaxfare.Text = ""
            .otax.Text = ""
            .ftotaltype.Text = ""
            .ftotal.Text = ""
            .fcinfo.Text = ""
            .offcode.Text = Module1.Offcodestr
            .agentcode.Text = Module1.Agentcodestr
            .issuedby.Text = Module1.ticketagent
            .issueddate.Text = Format(Now, "yyyy-MM-dd")
        End With
    End Sub

    ''' <summary>
    ''' Saves the office code, agent code and issuer both to the module variables and to 3in1.ini
    ''' before building the print text. The edited values are therefore kept even if the printing
    ''' steps fail.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim strprt As String
        Dim strArr(20) As String
        Dim frmInit As New Cini(Application.StartupPath & "\3in1.ini")
        Offcodestr = Trim(offcode.Text)
        Agentcodestr = agentcode.Text
        ticketagent = Trim(issuedby.Text)
        frmInit.WriteValue("INVOICESETUP", "OFFCODE", offcode.Text)
        frmInit.WriteValue("INVOICESETUP", "AGENTCODE", agentcode.Text)
        frmInit.WriteValue("INVOICESETUP", "TICKETAGENT", issuedby.Text)
        ' Twenty lines, each ending in CR LF: blank lines separate the type line, the passenger
        ' line, the PNR, four segment rows, and a fare row. Ticket, conjunction, office and agent
        ' lines follow.
        strArr(0) = vbCr & vbLf
        If tkttype.Text = "国际" Then
            strArr(1) = "  国际(I)" & vbCr & vbLf
        Else
            strArr(1) = vbCr & vbLf
        End If
        ' From here, a failing assignment is skipped and leaves its line unset, which joins as
        ' nothing.
        On Error Resume Next
        strArr(2) = vbCr & vbLf
        For i = 0 To 0
            strArr(3 + i) = " " & passname.Text.PadRight(16) & idno.Text.PadRight(29) & ei.Text & vbCr & vbLf
        Next
        strArr(4) = vbCr & vbLf
        strArr(5) = " " & pnrno.Text & vbCr & vbLf
        strArr(6) = vbCr & vbLf
        ' PadRight counts characters, while padc counts bytes in the default encoding. This keeps
        ' city and carrier names in Chinese aligned when each character takes two columns.
        strArr(7) = station0.Text.PadRight(2) & padc(fromz0.Text, 14) & station1.Text.PadRight(2) & _
                    padc(carrier0.Text, 4) & flight0.Text.PadRight(7) & class0.Text.PadRight(2) & _
                    fdate0.Text.PadRight(17) & fbase0.Text.PadRight(11) & vab0.Text.PadRight(6) & vaa0.Text.PadRight(6) & fallow0.Text & vbCr & vbLf
        strArr(8) = vbCr & vbLf
        strArr(9) = station2.Text.PadRight(2) & padc(fromz1.Text, 14) & station3.Text.PadRight(2) & _
                    padc(carrier1.Text, 4) & flight1.Text.PadRight(7) & class1.Text.PadRight(2) & _
                    fdate1.Text.PadRight(17) & fbase1.Text.PadRight(11) & vab1.Text.PadRight(6) & vaa1.Text.PadRight(6) & fallow1.Text & vbCr & vbLf
        strArr(10) = vbCr & vbLf
        strArr(11) = station4.Text.PadRight(2) & padc(fromz2.Text, 14) & station5.Text.PadRight(2) & _
                    padc(carrier2.Text, 4) & flight2.Text.PadRight(7) & class2.Text.PadRight(2) & _
                    fdate2.Text.PadRight(17) & fbase2.Text.PadRight(11) & vab2.Text.PadRight(6) & vaa2.Text.PadRight(6) & fallow2.Text & vbCr & vbLf
        strArr(12) = vbCr & vbLf
        strArr(13) = station6.Text.PadRight(2) & padc(fromz3.Text, 14) & station7.Text.PadRight(2) & _
                    padc(carrier3.Text, 4) & flight3.Text.PadRight(7) & class3.Text.PadRight(2) & _
                    fdate3.Text.PadRight(17) & fbase3.Text.PadRight(11) & vab3.Text.PadRight(6) & vaa3.Text.PadRight(6) & fallow3.Text & vbCr & vbLf
        strArr(14) = vbCr & vbLf
        ' The final-destination city gets only 9 columns here. Each amount is right-aligned in 8
        ' columns after a 3-column type code.
        strArr(15) = station8.Text.PadRight(2) & padc(fromz4.Text, 9) & station9.Text.PadRight(2) & _
                    faretype.Text.PadRight(3) & fare.Text.PadLeft(8) & _
                    ataxtype.Text.PadRight(3) & atax.Text.PadLeft(8) & _
                    ftaxtype.Text.PadRight(3) & ftax.Text.PadLeft(8) & _
                    otaxfare.Text.PadRight(3) & otax.Text.PadLeft(8) & _
                    ftotaltype.Text.PadRight(3) & ftotal.Text & vbCr & vbLf
        strArr(16) = "    " & tnumber.Text.PadRight(20) & ck.Text.PadRight(45) & insurance.Text & vbCr & vbLf
        strArr(17) = "                                        " & ctkt.Text & vbCr & vbLf
        strArr(18) = "    " & offcode.Text.PadRight(58) & issueddate.Text & vbCr & vbLf
        strArr(19) = "    " & agentcode.Text.PadRight(20) & issuedby.Text & vbCr & vbLf

        strprt = ""
        For ifirst = 0 To 19
            strprt = strprt & strArr(ifirst)
        Next
        Module1.NowMainWin.Printxcd(strprt)
    End Sub

    ''' <summary>
    ''' Pads str with spaces until its byte count in the default encoding reaches tnum. Under a code
    ''' page with two bytes per Chinese character, "上海" is 4 bytes, so tnum=14 adds 10 spaces. Text
    ''' longer than tnum is returned unchanged, not cut.
    ''' </summary>
    Private Function padc(ByVal str As String, ByVal tnum As Integer) As String
        Dim tnbyte() As Byte
        Dim tlstr As Integer
        tnbyte = System.Text.Encoding.Default.GetBytes(str)
        tlstr = tnbyte.Length
        If tnum >= tlstr Then
            If tlstr = str.Length Then
                Return str & "".PadRight(tnum - tlstr)
            Else
                Return str & "".PadRight(tnum - tlstr)
            End If
        Else
            Return str
        End If

    End Function

    ''' <summary>
    ''' Opens the shared SystemSetup form on its third tab.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        SystemSetup.Show()
        SystemSetup.TabControl1.SelectedIndex = 2

    End Sub
    ''' <summary>
    ''' Maps a fixed set of two-character carrier codes to short Chinese names. Any other code,
    ''' including an empty one, is returned as given.
    ''' </summary>
    Private Function FormatAirline(ByVal airline As String) As String
        Select Case airline
            Case "MU" : Return "东航"
            Case "CA" : Return "国航"
            Case "CZ" : Return "南航"
            Case "ZH" : Return "深航"
            Case "HU" : Return "海航"
            Case "MF" : Return "厦航"
            Case "HO" : Return "吉航"
            Case "9C" : Return "春航"
            Case "G5" : Return "华夏"
            Case "VD" : Return "鲲鹏"
            Case "3U" : Return "川航"
            Case "SC" : Return "山航"
            Case "FM" : Return "上航"
            Case "EU" : Return "成航"
            Case Else : Return airline
        End Select
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The list and the ticket box are cleared so tickets from an earlier lookup are not mixed
        ' into this one.
        Me.ListView1.Items.Clear()
        Me.tnumber.Items.Clear()
        ' The literal "PNR" goes where Button1 passes a radio button caption, so TextBox2 is
        ' looked up as a PNR.
        Dim getdtr As New DetrPrint(TextBox2.Text, nowno, Me, NowMainWin.startsocket, "PNR")

    End Sub
    ''' <summary>
    ''' Has the addtktnoCallBack signature. It appends one ticket and redisplays the first ticket,
    ''' so the form keeps showing ticket 0 however many are added. Any exception ends the call
    ''' silently.
    ''' </summary>
    Public Sub addtktno(ByVal tktno As String, ByVal tktcontent As String)
        Try
            Dim lstItem As ListViewItem
            lstItem = Me.ListView1.Items.Add(tktno)
            lstItem.SubItems.Add(tktcontent)


            ' The ticket is added to tnumber in the same order as ListView1, so the index of a
            ' selected number is also its row in ListView1.
            Me.tnumber.Items.Add(tktno)

            '处理第一张票
            inidetr(ListView1.Items(0).SubItems(1).Text)
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the ticket fields and then parses the ticket text stored at the same index in
    ''' ListView1.
    ''' </summary>
    Private Sub tnumber_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tnumber.SelectedIndexChanged
        Dim nselect As Integer
        With Me
            .pnrno.Text = ""
            .passname.Text = ""
            .idno.Text = ""
            .ei.Text = ""
            .station0.Text = ""
            .fromz0.Text = ""
            .fromc0.Text = ""
            .station1.Text = ""
            .carrier0.Text = ""
            .flight0.Text = ""
            .class0.Text = ""
            .fdate0.Text = ""
            .fbase0.Text = ""
            .vab0.Text = ""
            .vaa0.Text = ""
            .fallow0.Text = ""
            .station2.Text = ""
            .fromz1.Text = ""
            .fromc1.Text = ""
            .station3.Text = ""
            .carrier1.Text = ""
            .flight1.Text = ""
            .class1.Text = ""
            .fdate1.Text = ""
            .fbase1.Text = ""
            .vab1.Text = ""
            .vaa1.Text = ""
            .fallow1.Text = ""
            .station4.Text = ""
            .fromz2.Text = ""
            .fromc2.Text = ""
            .station5.Text = ""
            .carrier2.Text = ""
            .flight2.Text = ""
            .class2.Text = ""
            .fdate2.Text = ""
            .fbase2.Text = ""
            .vab2.Text = ""
            .vaa2.Text = ""
            .fallow2.Text = ""
            .station6.Text = ""
            .fromz3.Text = ""
            .fromc3.Text = ""
            .station7.Text = ""
            .carrier3.Text = ""
            .flight3.Text = ""
            .class3.Text = ""
            .fdate3.Text = ""
            .fbase3.Text = ""
            .vab3.Text = ""
            .vaa3.Text = ""
            .fallow3.Text = ""
            .station8.Text = ""
            .fromz4.Text = ""
            .fromc4.Text = ""
            .station9.Text = ""

            .tnumber.Text = ""
            .faretype.Text = ""
            .fare.Text = ""
            .ataxtype.Text = ""
            .atax.Text = ""
            .ftaxtype.Text = ""
            .ftax.Text = ""
            .otaxfare.Text = ""
            .otax.Text = ""
            .ftotaltype.Text = ""
            .ftotal.Text = ""
            .fcinfo.Text = ""
        End With
        '处理选中的票号
        nselect = tnumber.SelectedIndex

        ' This works only while tnumber and ListView1 hold the same tickets in the same order,
        ' which addtktno and the lookup buttons maintain.
        inidetr(ListView1.Items(nselect).SubItems(1).Text)
    End Sub

End Class
