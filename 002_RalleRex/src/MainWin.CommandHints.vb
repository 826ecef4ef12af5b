' Fills the suggestion list box with sample command lines for a typed command keyword, as part of
' the main window's input hints. GetListItem compares the keyword with a fixed chain of exact
' string matches and appends one or more constant example strings to ListBox1; a keyword that
' matches no branch adds nothing. Only the SSR branch reads other form state: it walks
' passengerlist, looks each name up in the first table of iddata and builds extra lines with
' nowcarrier. The method never clears ListBox1, so whether old hints stay is left to whoever calls
' it.
Imports System.Runtime.InteropServices
Imports System.Net.NetworkInformation
Imports System.Media
Imports System.Timers
Imports System.Windows.Forms
Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each branch compares the whole keyword with equality, not a prefix, so "AV" matches nothing
    ''' even though "AVH" and "AVO" exist. Lines prefixed 例 are fixed examples, while lines prefixed
    ''' 猜 are guesses built from loaded data. Branch order only decides which test runs first, since
    ''' no two branches accept the same keyword.
    ''' </summary>
    Private Sub GetListItem(ByVal keyword As String)
        ''判断输入并在联想框中添加联想内容
        If keyword = "AVH" Then
            ListBox1.Items.Add("例:AV/H/SHAPEK/+")
        ElseIf keyword = "AB" Then
            ' Two forms are offered, and they appear in the list in the order they are added:
            ' first a full date, route, class and carrier, then the same date with the middle
            ' parts left as commas.
            ListBox1.Items.Add("例:AB:11SEP/PEKHKG/F/CA")
            ListBox1.Items.Add("例:AB:11SEP/,/,/CA")
        ElseIf keyword = "ADTN" Then
            ListBox1.Items.Add("例:ADTN:D/CA/SHA")
        ElseIf keyword = "AI" Then
            ListBox1.Items.Add("例:AI:A/8401/12345A")
        ElseIf keyword = "ADM" Then
            ListBox1.Items.Add("例:ADM:2")
        ElseIf keyword = "AN" Then
            ListBox1.Items.Add("例:AN:12345A/12345C")
        ElseIf keyword = "ASR" Then
            ListBox1.Items.Add("例:ASR:2/PEKCAN/43C")
        ElseIf keyword = "AH" Then
            ' The keyword has no space, but the example inserts one ("A H"), so what is typed to
            ' reach a hint and the command shown can differ.
            ListBox1.Items.Add("例:A H/SHAPEK/+")
        ElseIf keyword = "AVO" Then
            ListBox1.Items.Add("例:AV O/SHAPEK/+")
        ElseIf keyword = "CBBG" Or keyword = "NM2" Then
            ListBox1.Items.Add("例:NM:2TEST/AAA/CBBG")
        ElseIf keyword = "CCV" Then
            ListBox1.Items.Add("例:CCV:TP122000200594946/1260.00/1210/CNY")
        ElseIf keyword = "CD" Then
            ListBox1.Items.Add("例:CD:ORD")
        ElseIf keyword = "CHLD" Or keyword = "SSRCHLD" Then
            ListBox1.Items.Add("例:SSR CHLD CA HK1 01JUN03/P1")
        ElseIf keyword = "CNTZ" Then
            ListBox1.Items.Add("例:CNTZ:A/SHA")
            ListBox1.Items.Add("例:CNTZ:D/UA")
        ElseIf keyword = "CO" Then
            ListBox1.Items.Add("例:CO:412*65/4+324")
        ElseIf keyword = "CS" Then
            ListBox1.Items.Add("例:CS 2/1")
        ElseIf keyword = "CT" Then
            ListBox1.Items.Add("例:CT 自由格式")
        ElseIf keyword = "CVOF" Then
            ListBox1.Items.Add("例:CVOF:")
        ElseIf keyword = "CY" Then
            ListBox1.Items.Add("例:CY:A")
            ListBox1.Items.Add("例:CY:S")
        ElseIf keyword = "DA" Then
            ListBox1.Items.Add("例:DA")
        ElseIf keyword = "DBI" Then
            ListBox1.Items.Add("例:DBI:P1")
        ElseIf keyword = "DDI" Then
            ListBox1.Items.Add("例:DDI:")
        ElseIf keyword = "DETR" Then
            ' The second DETR example differs only in the trailing ",F" option after the ticket
            ' number.
            ListBox1.Items.Add("例:DETR:TN/999-4600782155")
            ListBox1.Items.Add("例:DETR:TN/999-4600782155,F")
        ElseIf keyword = "DFSQ" Then
            ListBox1.Items.Add("例:DFSQ:A")
        ElseIf keyword = "DFSR" Then
            ListBox1.Items.Add("例:DFSR:A")
        ElseIf keyword = "DI" Then
            ListBox1.Items.Add("例:DI:1")
        ElseIf keyword = "DSG" Then
            ListBox1.Items.Add("例:DSG:C/CA981/Y/PEKDTW")
        ElseIf keyword = "EC" Then
            ListBox1.Items.Add("例:EC:1")
        ElseIf keyword = "EI" Then
            ListBox1.Items.Add("例:EI:不得签转")
        ElseIf keyword = "ES" Then
            ListBox1.Items.Add("例:ES:")
        ElseIf keyword = "ESYC" Then
            ListBox1.Items.Add("例:ESYC:CA")
        ElseIf keyword = "ETDZ" Then
            ListBox1.Items.Add("例:ETDZ:1")
        ElseIf keyword = "ETRF" Then
            ' The second form adds a trailing "/OPEN" segment to the same ticket reference.
            ListBox1.Items.Add("例:ETRF:1/880-1234567890/PRNT/4")
            ListBox1.Items.Add("例:ETRF:1/880-1234567890/PRNT/4/OPEN")
        ElseIf keyword = "ETRY" Then
            ListBox1.Items.Add("例:ETRY:")
        ElseIf keyword = "ETTJ" Then
            ListBox1.Items.Add("例:ETTJ:")
        ElseIf keyword = "FC" Then
            ListBox1.Items.Add("例:FC:PEK CA SHA 1000.00Y CNY1000.00END")
        ElseIf keyword = "FD" Then
            ListBox1.Items.Add("例:FD:PEKSHA/29NOV/CA")
        ElseIf keyword = "FF" Then
            ListBox1.Items.Add("例:FF:CA8888/01DEC")
        ElseIf keyword = "FN" Then
            ListBox1.Items.Add("例:FN:FCNY1000.00/SCNY1000.00/C3.00/TCNY50.00CN/TCNY40.00YQ")
        ElseIf keyword = "FP" Then
            ListBox1.Items.Add("例:FP:CASH,CNY")
        ElseIf keyword = "FY" Then
            ListBox1.Items.Add("例:FY SINPEK/*FOW8/SQ")
        ElseIf keyword = "GN" Then
            ListBox1.Items.Add("例:GN:15GROUP")
        ElseIf keyword = "IETC" Then
            ListBox1.Items.Add("例:IETC:CA")
        ElseIf keyword = "SSRINFT" Then
            ListBox1.Items.Add("例:SSR INFT CA NN1 PEKPVG 155 Y11DEC TEST/BABYINF 07DEC12/P1 ")
        ElseIf keyword = "SSRFQTV" Then
            ListBox1.Items.Add("例:SSR FQTV HU HK/PEKSYX 7179 Y11DEC CA122111221/P1")
        ElseIf keyword = "IT" Then
            ListBox1.Items.Add("例:IT:AA5790/01SEP")
        ElseIf keyword = "MAPD" Then
            ListBox1.Items.Add("例:MAPD:SHA")
        ElseIf keyword = "ML" Then
            ListBox1.Items.Add("例:ML:C/CA1355/22SEP15")
            ListBox1.Items.Add("例:ML:C/PNR/CA1355/22SEP15")
        ElseIf keyword = "NFD" Then
            ListBox1.Items.Add("例:NFD:PEKSHA/CA")
        ElseIf keyword = "NFL" Then
            ListBox1.Items.Add("例:NFL:/CA")
        ElseIf keyword = "NFN" Then
            ' The first NFN line shows a placeholder in angle brackets instead of a literal value,
            ' and the second gives a concrete value.
            ListBox1.Items.Add("例:NFN:<运价序号>")
            ListBox1.Items.Add("例:NFN:GR01/CZ")
        ElseIf keyword = "NFQ" Then
            ListBox1.Items.Add("例:NFQ:PEKTYOPEK/MU")
        ElseIf keyword = "NM" Then
            ListBox1.Items.Add("例:NM:1ZHANG/XXX")
        ElseIf keyword = "OI" Then
            ' The two OI samples differ only in the "IN/" segment placed before the ticket number.
            ListBox1.Items.Add("例:OI:ET/999-1234567890#0034 PEK 01FEB3 08300014 P2")
            ListBox1.Items.Add("例:OI:ET/IN/999-1234512345#0034 PEK 01FEB3 08300014 P2")
        ElseIf keyword = "OSI" Then
            ListBox1.Items.Add("例:OSI:MU CTCT12345678")
            ListBox1.Items.Add("例:OSI:MU CTCM12345678901/PN")
        ElseIf keyword = "PAT" Then
            ListBox1.Items.Add("例:PAT:A")
            ListBox1.Items.Add("例:PAT:A/2")
            ListBox1.Items.Add("例:PAT:A*IN")
        ElseIf keyword = "PFN" Then
            ListBox1.Items.Add("例:PFN:AZ2C/CA")
        ElseIf keyword = "PRTI" Then
            ListBox1.Items.Add("例:PRTI:1")
        ElseIf keyword = "PSAU" Then
            ListBox1.Items.Add("例:PSAU:D/PEK099")
        ElseIf keyword = "QT" Then
            ListBox1.Items.Add("例:QT")
        ElseIf keyword = "QS" Then
            ListBox1.Items.Add("例:QS:SC")
        ElseIf keyword = "QTE" Then
            ListBox1.Items.Add("例:QTE:/CA")
            ListBox1.Items.Add("例:QTE:INF/CA")
        ElseIf keyword = "QTB" Then
            ListBox1.Items.Add("例:QTB:/CA")
        ElseIf keyword = "QTP" Then
            ListBox1.Items.Add("例:QTP:/KE/G")
        ElseIf keyword = "REF" Then
            ListBox1.Items.Add("例:REF:")
        ElseIf keyword = "RMK" Then
            ' Three RMK variants are listed: free text, a TJ AUTH line and an MP line tied to
            ' passenger P1.
            ListBox1.Items.Add("例:RMK:自由文本")
            ListBox1.Items.Add("例:RMK:TJ AUTH OFFICE号")
            ListBox1.Items.Add("例:RMK:MP 13123456789/P1 ")
        ElseIf keyword = "RRT" Then
            ListBox1.Items.Add("例:RRT:V/MK7T5/CA1835/01DEC")
            ListBox1.Items.Add("例:RRT:D/CX/517GZM")
        ElseIf keyword = "RT" Then
            ListBox1.Items.Add("例:RT:PNR")
        ElseIf keyword = "RTKT" Then
            ListBox1.Items.Add("例:RTKT:880-1234567890")
        ElseIf keyword = "RTNM" Then
            ListBox1.Items.Add("例:RTNM:李建国")
        ElseIf keyword = "RVAL" Then
            ListBox1.Items.Add("例:RVAL:6955202066066/C2/P1/S2")
        ElseIf keyword = "SA" Then
            ListBox1.Items.Add("例:SA:SHAPVG")
        ElseIf keyword = "SD" Then
            ListBox1.Items.Add("例:SD:1Y1")
        ElseIf keyword = "SEL" Then
            ListBox1.Items.Add("例:SEL:2")
        ElseIf keyword = "SHOP" Then
            ListBox1.Items.Add("例:SHOP PEK30SEPHKG")
            ListBox1.Items.Add("例:SHOP SHA30SEPLAX20OCTSHA")
        ElseIf keyword = "SI" Then
            ListBox1.Items.Add("例:SI:8401/12345A/41")
        ElseIf keyword = "SIIF" Then
            ListBox1.Items.Add("例:SIIF:")
        ElseIf keyword = "SK" Then
            ListBox1.Items.Add("例:SK:H/PEKCAN/01SEP/1200/CA/Y")
        ElseIf keyword = "SMS" Then
            ListBox1.Items.Add("例:SMS:I/记录编号")
        ElseIf keyword = "SN" Then
            ListBox1.Items.Add("例:SN:CA/F/01DEC/PEKCAN")
        ElseIf keyword = "SP" Then
            ListBox1.Items.Add("例:SP:1/2/3")
        ElseIf keyword = "SSR" Then
            ListBox1.Items.Add("例:SSR FOID CA HK/NI123456789123456789/P1")
            ListBox1.Items.Add("例:SSR DOCS CZ HK1 P/CN/123456789/CN/17FEB80/M/20DEC22/TEST/TT/H/P1")
            ' The loop index i is zero-based, and "/P" & i + 1 later turns it into a one-based
            ' passenger number, so the first entry in passengerlist becomes P1. An empty
            ' passengerlist leaves only the two fixed examples.
            For i As Integer = 0 To passengerlist.Count - 1 Step 1
                ' The name goes into a DataTable.Select filter string, so every single quote is
                ' doubled to keep the quoted literal intact. A name containing O'B, for example,
                ' becomes O''B inside 姓名='...'. Matching is against the 姓名 column of the first
                ' table only.
                Dim name As DataRow() = iddata.Tables(0).Select("姓名='" & Replace(CStr(passengerlist.Item(i)), "'", "''") & "'")

                ' One name can match several rows, and each row adds its own guess line with the
                ' same Pn, so a passenger with two rows gets two suggestions.
                For ii As Integer = 0 To name.Count - 1 Step 1
                    ' Column index 1 of the matched row decides the command form: a value starting
                    ' with "NI" is treated as a FOID identifier, and anything else is used as DOCS
                    ' text.
                    If Strings.Left(name(ii).Item(1), 2) = "NI" Then
                        ' Example: with nowcarrier "CA", i = 0 and a column value "NI123", this
                        ' adds "猜:SSR FOID CA HK/NI123/P1".
                        ListBox1.Items.Add("猜:SSR FOID " & nowcarrier & " HK/" & name(ii).Item(1) & "/P" & i + 1)
                    Else
                        ' Here the stored value is inserted whole after the carrier, so it must
                        ' already contain the DOCS fields. With "CZ" and i = 1 the line ends in
                        ' "/P2".
                        ListBox1.Items.Add("猜:SSR DOCS " & nowcarrier & " " & name(ii).Item(1) & "/P" & i + 1)

                    End If
                Next
            Next
        ElseIf keyword = "SSRFOID" Then
            ' The SSRFOID and SSRDOCS keywords give only the matching fixed example, with no
            ' per-passenger guesses.
            ListBox1.Items.Add("例:SSR FOID CA HK/NI123456789123456789/P1")
        ElseIf keyword = "SSRDOCS" Then
            ListBox1.Items.Add("例:SSR DOCS CZ HK1 P/CN/123456789/CN/17FEB80/M/20DEC22/TEST/TT/H/P1")
        ElseIf keyword = "SS" Then
            ListBox1.Items.Add("例:SS:CA1351 Y 11OCT PEKCAN NN1")
        ElseIf keyword = "SSROTHS" Then
            ListBox1.Items.Add("例:SSR OTHS CA HK1 12345678/P1")
        ElseIf keyword = "TC" Then
            ListBox1.Items.Add("例:TC:IT8AZ3BJS003")
        ElseIf keyword = "TEL" Then
            ListBox1.Items.Add("例:TEL:CA")
        ElseIf keyword = "TI" Then
            ListBox1.Items.Add("例:TI:1")
        ElseIf keyword = "TK" Then
            ListBox1.Items.Add("例:TK:TL/1200/10DEC/PEK099 ")
        ElseIf keyword = "TKNE" Then
            ' The keyword here is TKNE alone, but the example it shows is a full SSR TKNE line.
            ListBox1.Items.Add("例:SSR TKNE HU HK1 NGBPEK 7097 H07MAY 8803711487812/1/P1 ")
        ElseIf keyword = "TKTV" Then
            ' The three TKTV lines build on one another: a base form, then one with /P3, then one
            ' that adds ",ADL".
            ListBox1.Items.Add("例:TKTV:1")
            ListBox1.Items.Add("例:TKTV:1/P3")
            ListBox1.Items.Add("例:TKTV:1/P3,ADL")
        ElseIf keyword = "TN" Then
            ListBox1.Items.Add("例:TN:2X/2217341600-41699")
        ElseIf keyword = "TO" Then
            ListBox1.Items.Add("例:TO:1")
        ElseIf keyword = "TOL" Then
            ListBox1.Items.Add("例:TOL:")
        ElseIf keyword = "TPR" Then
            ListBox1.Items.Add("例:TPR:1/20JAN14")
        ElseIf keyword = "TRD" Then
            ' The TRD variants follow the same pattern as PAT: a plain option, one with a
            ' passenger number, and one with a "*IN" suffix.
            ListBox1.Items.Add("例:TRD:X")
            ListBox1.Items.Add("例:TRD:X/P3")
            ListBox1.Items.Add("例:TRD:X*IN")
        ElseIf keyword = "TRFD" Then
            ListBox1.Items.Add("例:TRFD:A/8/D")
            ListBox1.Items.Add("例:TRFD:AM/8/D")
        ElseIf keyword = "TRI" Then
            ListBox1.Items.Add("例:TRI:9991122334455")
            ListBox1.Items.Add("例:TRI:9991122334455/I")
        ElseIf keyword = "TSL" Then
            ListBox1.Items.Add("例:TSL:C/1")
            ListBox1.Items.Add("例:TSL:V/1")
        ElseIf keyword = "TSS" Then
            ListBox1.Items.Add("例:TSS:TN/9991234567890/S")
            ListBox1.Items.Add("例:TSS:TN/9991234567890/B")
        ElseIf keyword = "UW" Then
            ListBox1.Items.Add("例:UW:0009")
            ListBox1.Items.Add("例:UW:D")
        ElseIf keyword = "VT" Then
            ListBox1.Items.Add("例:VT:1/999-1234567890/HNNM6H")
        ElseIf keyword = "WF" Then
            ListBox1.Items.Add("例:WF:PEK")
        ElseIf keyword = "XC" Then
            ListBox1.Items.Add("例:XC:1")
        ElseIf keyword = "XE" Then
            ' The XE examples cover a PNR ending in "@", a form with no colon ending in "\", a
            ' passenger and segment form, and a list of item numbers.
            ListBox1.Items.Add("例:XE:PNR@")
            ListBox1.Items.Add("例:XEPNR\")
            ListBox1.Items.Add("例:XE:P2/4")
            ListBox1.Items.Add("例:XE:5/8/9")
        ElseIf keyword = "XI" Then
            ListBox1.Items.Add("例:XI:1")
        ElseIf keyword = "XN" Then
            ' Unlike the other branches, this line is added without the 例 prefix.
            ListBox1.Items.Add("XN:IN/TEST/BABY INF(SEP13)/P1")
        ElseIf keyword = "XO" Then
            ListBox1.Items.Add("例:XO:1")
        ElseIf keyword = "XS" Then
            ' XS gives four sub-forms (FSI, FSD, FSQ, FSM), each added as a separate list entry in
            ' this order.
            ListBox1.Items.Add("例:XS FSI S CA837 C 23FEB PEK 0130<1825 HNL 0 S #VPA")
            ListBox1.Items.Add("例:XS FSD CTULHR/BA")
            ListBox1.Items.Add("例:XS FSQ 2")
            ListBox1.Items.Add("例:XS FSM CTU HKG LON")
        ElseIf keyword = "YY" Then
            ' The last branch offers the route alone and the same route with a "/X" suffix. Any
            ' keyword not handled above falls through the chain and leaves ListBox1 unchanged.
            ListBox1.Items.Add("例:YY:PEKYYZ")
            ListBox1.Items.Add("例:YY:PEKYYZ/X")
        End If
    End Sub
End Class
