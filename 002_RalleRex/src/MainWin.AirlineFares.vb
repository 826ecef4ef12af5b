' Looks up reference fares for a flight picked from the editor's text. GarmetoWeb builds a
' pipe-separated search string from '#' and '*' delimited text, encrypts it with MyDES and calls
' the web service. It caches the stripped reply in websend, then passes reply, search string and
' original text, joined by "^$", to showwebresult on the form's thread. showwebresult puts the
' cheapest matching fare in the tip panel and, through Createhtml and CreateUl, writes a grouped,
' price-sorted page that a thread-pool worker loads into the shared airlinewba browser.
' showagentrate fills the same tip panel from a '/' and ',' delimited rate string, and the
' remaining handlers manage caret, overwrite typing, font tracking and the completion list.
Imports System.Management
Imports System.Threading
Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Upper bound on the editor's height, enforced whenever the form is resized.
    ''' </summary>
    Dim oldrectangle As Integer
    ''' <summary>
    ''' Service replies keyed by the short search key, so repeated lookups with the same key reuse
    ''' one reply instead of calling the service again.
    ''' </summary>
    Private websend As New Hashtable
    ''' <summary>
    ''' One browser control serves every fares page; Createhtml reparents and docks it each time.
    ''' </summary>
    Private airlinewba As New ExtendedWebBrowser
    Private needChangefont As Boolean
    ''' <summary>
    ''' str needs a '#' followed by at least three '*' fields, or six when it contains ';' since
    ''' carr(5) is then read; fewer fields throw IndexOutOfRangeException out of this method.
    ''' </summary>
    Private Sub GarmetoWeb(ByVal str As String)
        Dim garmetowebapp As New garmetoapi.Qservice
        Dim serachstr, oldserachstr As String
        Dim carr() As String
        carr = Split(Split(str, "#")(1), "*")

        oldserachstr = ""
        serachstr = ""
        ' With ';' present, the destination letters are the last three characters of carr(5)
        ' instead of carr(2).
        If InStr(str, ";") > 0 Then
            ' Example: carr(0) = "01.AB1234" and carr(2) = "XXXYYY" give "AB1234|XXX|YYY|" plus
            ' anadatenew's result for carr(1) and "||OW|GARMETO", while the cache key keeps only
            ' "AB" of the flight field.
            serachstr = Mid(carr(0), 4, carr(0).Length - 3) & "|" & Strings.Left(carr(2), 3) & "|" & Strings.Right(carr(5), 3) & "|" & anadatenew(carr(1), True) & "||OW|GARMETO"
            oldserachstr = Mid(carr(0), 4, 2) & "|" & Strings.Left(carr(2), 3) & "|" & Strings.Right(carr(5), 3) & "|" & anadatenew(carr(1), True) & "||OW|GARMETO"
        Else
            serachstr = Mid(carr(0), 4, carr(0).Length - 3) & "|" & Strings.Left(carr(2), 3) & "|" & Strings.Right(carr(2), 3) & "|" & anadatenew(carr(1), True) & "||OW|GARMETO"
            oldserachstr = Mid(carr(0), 4, 2) & "|" & Strings.Left(carr(2), 3) & "|" & Strings.Right(carr(2), 3) & "|" & anadatenew(carr(1), True) & "||OW|GARMETO"
        End If

        ' A missing key makes the Hashtable return Nothing, which VB compares equal to "", so a
        ' miss takes the service path.
        If websend(oldserachstr) = "" Then
            ' The search string goes to the service encrypted with MyDES.
            Dim send = MyDES.Encrypt(serachstr, "YOUR_KEY")
            Debug.WriteLine(send)
            Dim receive As String = garmetowebapp.GetAirWebprice(send)
            ' Removes the XML string wrapper and line breaks so only the ';'-separated records
            ' remain for showwebresult and CreateUl.
            receive = Replace(Replace(Replace(receive, "<string xmlns=""http://tempuri.org/"">", ""), "</string>", ""), vbCrLf, "")
            websend.Add(oldserachstr, receive)
            ' Invoke runs showwebresult synchronously on the UI thread, so this method can be
            ' called from a worker thread; showwebresult splits the payload on "^$" in this order.
            Me.Invoke(New showwebresultcallback(AddressOf showwebresult), New Object() {receive & "^$" & serachstr & "^$" & str})
        Else
            ' A cached reply is paired with the current full search string and text, so the
            ' highlight and fare match use this flight even though the key kept only two
            ' characters of it.
            Me.Invoke(New showwebresultcallback(AddressOf showwebresult), New Object() {websend(oldserachstr) & "^$" & serachstr & "^$" & str})
        End If

    End Sub
    ''' <summary>
    ''' The payload splits on "^$" into the policy string and, at index 2, the clicked text kept in
    ''' nowclicktext.
    ''' </summary>
    Private Sub showagentrate(ByVal policystr As String)
        nowpolicystr = Split(policystr, "^$")(0)
        Dim carr As String = Split(policystr, "^$")(1)

        nowclicktext = Split(policystr, "^$")(2)
        Dim tipings As String = ""
        ' Text containing "PNR:" relabels Button10 at width 80 and sets tipings to a single space.
        If InStr(nowclicktext, "PNR:") = 0 Then
            tipings = ""
            Button10.Visible = True
        Else
            Button10.Visible = True : Button10.Width = 80
            Button10.Text = "提交出票"
            tipings = " "
        End If

        ' Example: "..Y/3,1.5,0" drops the first two characters of the first part for cabin "Y"
        ' and shows price "3+1.5"; without '/', the whole string, including those two characters,
        ' feeds the price rules.
        If nowpolicystr <> "" Then
            Dim carr2() As String = Split(nowpolicystr, "/")
            Dim nowchanwei As String = Strings.Right(carr2(0), carr2(0).Length - 2)
            Dim nowlowprice As String = ""
            Dim nowlowpricestr As String = ""
            Dim tip As String = ""
            If carr2.Length > 1 Then
                nowlowpricestr = carr2(1)
                Dim pricecarr() As String = Split(nowlowpricestr, ",")
                ' Three or more comma fields with a non-empty first field join the first two with
                ' '+'; otherwise only the first field is shown, possibly empty.
                If pricecarr.Length > 2 Then
                    If pricecarr(0) <> "" Then
                        nowlowprice = pricecarr(0) & "+" & pricecarr(1)
                    Else
                        nowlowprice = pricecarr(0)
                    End If
                Else
                    nowlowprice = pricecarr(0)
                End If
            Else
                nowlowpricestr = carr2(0)
                Dim pricecarr() As String = Split(nowlowpricestr, ",")
                If pricecarr.Length > 2 Then
                    If pricecarr(0) <> "" Then
                        nowlowprice = pricecarr(0) & "+" & pricecarr(1)
                    Else
                        nowlowprice = pricecarr(0)
                    End If
                Else
                    nowlowprice = pricecarr(0)
                End If
            End If
            PictureBox1.Visible = False
            tiptext.BackColor = System.Drawing.Color.FromArgb(255, 255, 216)
            tiptext.Text = tipings & vbCrLf & vbCrLf & " 舱位:" & nowchanwei & vbCrLf & vbCrLf & " 同行扣率(参考):" & vbCrLf & " " & nowlowprice
            Panel2.Visible = True
        Else
            ' Trim(" ") is empty, so the fallback text appears after an empty policy whether or
            ' not the text contained "PNR:".
            If Trim(tipings) = "" Then
                tipings = " 暂时无法获得扣率"
            End If
            PictureBox1.Visible = False
            tiptext.BackColor = System.Drawing.Color.FromArgb(255, 255, 216)
            tiptext.Text = tipings
            Panel2.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Payload order is reply, search string, original text, as built by GarmetoWeb.
    ''' </summary>
    Private Sub showwebresult(ByVal policystr As String)
        nowpolicystr = Split(policystr, "^$")(0)
        Dim carr As String = Split(policystr, "^$")(1)

        oldclicktext = Split(policystr, "^$")(2)
        ' That one fixed reply collapses the browser pane through SplitterShouQi instead of
        ' building a page; the tip panel is still filled below.
        If nowpolicystr <> "暂不支持!" Then
            Createhtml(nowpolicystr, carr)
        Else
            SplitContainerEx1.SplitterShouQi = True
        End If

        Dim sendstr As String = ""
        ' Example: with flight field "01.CD5678" and fourth field t = "AB;XYZ1234", InStr gives 3,
        ' so Mid starts at 7 and takes 10 - 3 - 3 = 4 characters, making sendstr "CD5678-1234".
        If InStr(oldclicktext, ";") > 0 Then
            sendstr = Split(Split(oldclicktext, "#")(1), "*")(0)
            sendstr = Mid(sendstr, 4, sendstr.Length - 3)
            Dim t As String = Split(Split(oldclicktext, "#")(1), "*")(3)
            sendstr &= "-" & Mid(t, InStr(t, ";") + 4, t.Length - 3 - InStr(t, ";"))
        Else
            sendstr = Split(Split(oldclicktext, "#")(1), "*")(0)
            sendstr = Mid(sendstr, 4, sendstr.Length - 3)
        End If
        Dim carr2() As String = Split(nowpolicystr, ";")

        Dim nowchanwei, nowlowprice As String
        nowchanwei = "" : nowlowprice = ""
        ' Among records containing sendstr, case-insensitively, the lowest Val of field 1 wins,
        ' ties keep the earlier record, and each matching record must have at least five fields.
        For iarr As Integer = 0 To carr2.Length - 1
            ' InStr returns a position, and any nonzero position counts as True.
            If InStr(carr2(iarr), sendstr, CompareMethod.Text) Then
                If nowlowprice = "" Then
                    nowchanwei = Split(carr2(iarr), ",")(0) & "*" & Split(carr2(iarr), ",")(4)
                    nowlowprice = Split(carr2(iarr), ",")(1)
                Else
                    If Val(Split(carr2(iarr), ",")(1)) < Val(nowlowprice) Then
                        nowchanwei = Split(carr2(iarr), ",")(0) & "*" & Split(carr2(iarr), ",")(4)
                        nowlowprice = Split(carr2(iarr), ",")(1)
                    End If
                End If
            End If
        Next

        If nowchanwei <> "" Then
            PictureBox1.Visible = False
            tiptext.BackColor = System.Drawing.Color.FromArgb(255, 255, 216)
            tiptext.Text = "  " & vbCrLf & vbCrLf & " 舱位:" & nowchanwei & vbCrLf & vbCrLf & " 官网最低价(参考):" & vbCrLf & " " & nowlowprice & "(不含税)"
            Panel2.Visible = True
        Else
            PictureBox1.Visible = False
            tiptext.BackColor = System.Drawing.Color.FromArgb(255, 255, 216)
            tiptext.Text = "  " & vbCrLf & vbCrLf & " 舱位:无" & vbCrLf & vbCrLf & " 官网最低价(参考):" & vbCrLf & " 无"
            Panel2.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Any failure here only reaches debug output, leaving the browser as it was.
    ''' </summary>
    Private Sub Createhtml(ByVal airlineresult As String, ByVal nowsend As String)
        Try
            Dim priceresult As String = CreateUl(airlineresult, nowsend)
            Dim webstr As String
            ' show toggles a group's list, which the CSS hides at first; highlight upper-cases the
            ' term and wraps its first occurrence in each child after the first of the body's
            ' first child node, because replace with a string pattern changes only the first
            ' match.
            webstr = "<!DOCTYPE html PUBLIC '-//W3C//DTD XHTML 1.0 Transitional//EN' 'http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd'> " & _
            " <html>" & _
            "    <head>  " & _
            "  <meta http-equiv='Content-Type' content='text/html; charset=GB2312'>" & _
            "   <title>航司价格显示</title>" & _
            "    <style>body{" & _
            "	margin-top:0px;" & _
            "	font-size:16px;" & _
            "	 	" & _
            "	}.airlinetitle{" & _
            "	padding:2px;" & _
            "	background-color:#3bafda;" & _
            "	}.pricetitle{" & _
            "	background-color:#4a89dc; margin-bottom:1px; " & _
            " padding-top:5px;" & _
            "	color:white;" & _
            "	cursor:pointer;" & _
            "	}ul{" & _
            "	padding:0px;" & _
            "	margin:0px;" & _
            "		display:none; " & _
            "	} ul li{" & _
            "	background-color:#37bc9b;" & _
            "	list-style-type:none;" & _
            "		line-height:25px; " & _
            " padding:3px;  " & _
            " margin:1px; " & _
            "} .highlight{ background-color:green; font-weight: bold;  " & _
            " width: 100px; height: 32px; }</style><script>function show(id){" & _
            "	if (document.getElementById(id).style.display=='none' || document.getElementById(id).style.display=='') {" & _
            "	document.getElementById(id).style.display='block';" & _
            "	}else{" & _
            "	document.getElementById(id).style.display='none';" & _
            "	}" & _
            "} function highlight(s){  " & _
            " if (s.length==0){ " & _
            " alert('搜索内容未填写！');  return false;   } " & _
            "  s= s.toUpperCase(); " & _
            " var ob=document.getElementsByTagName('body')[0].childNodes[0];  " & _
            " for (var i=1,c;c=ob.childNodes[i];i++){  " & _
            " var t=c.innerHTML.replace(s,'<span class=highlight>'+ s +'</span>');  " & _
            " c.innerHTML=t;  " & _
            " } }</script> </head>   " & _
            priceresult & _
            " </div></body> </html>"
            ' The file is overwritten each time (append False), and the worker queued below loads
            ' it from this same path.
            My.Computer.FileSystem.WriteAllText(exepath & "airlineprice.html", webstr, False)
            airlinewba.Parent = SplitContainerEx1.Panel2
            airlinewba.Dock = DockStyle.Fill
            '设置web控件          
            airlinewba.ScriptErrorsSuppressed = True
            ' Page script can reach the form through window.external.
            airlinewba.ObjectForScripting = Me
            ' Placeholder text is shown until the worker finishes loading the saved page.
            airlinewba.DocumentText = "正在打开网页,请稍候!"
            airlinewba.Focus()
            airlinewba.Visible = True
            SplitContainerEx1.SplitterShouQi = False
            '使用一个thread来载入web，可以即时打开web控件，网络慢的时候可以显示载入..
            Dim oneWba As MainWin.WBA = New MainWin.WBA(airlinewba, exepath & "airlineprice.html")
            ThreadPool.QueueUserWorkItem(AddressOf LoadWebProc, oneWba)
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the body markup: a header, then one collapsible block per field-0 group, with groups
    ''' ordered by their cheapest fare and records within a group by price.
    ''' </summary>
    Private Function CreateUl(ByVal airresult As String, ByVal nowsend As String) As String
        Dim uresult As String

        Try
            Dim result() As String
            Dim grouparr() As String
            Dim i, j As Integer
            Dim title As String
            Dim titleya As String
            result = Split(airresult, ";")
            ' Sorting the whole records brings records with equal field 0 next to each other,
            ' which the single grouping pass below depends on.
            Array.Sort(result)
            '根据舱位分类
            uresult = ""
            titleya = ""
            j = -1

            ' An empty reply throws here: its only record's key equals the initial empty titleya
            ' and grouparr is not yet allocated, so the Catch page is returned.
            For i1 As Integer = 0 To result.Length - 1
                If titleya <> Split(result(i1), ",")(0) Then
                    j += 1
                    ReDim Preserve grouparr(j)
                    grouparr(j) = result(i1)
                    titleya = Split(result(i1), ",")(0)
                Else
                    grouparr(j) &= ";" & result(i1)
                End If
            Next
            '进行排序
            Dim cwarray(), sortingarr() As String
            Dim intarray(), pricearr() As Integer

            ReDim intarray(grouparr.Length - 1)
            ReDim sortingarr(grouparr.Length - 1)
            For j = 0 To grouparr.Length - 1
                cwarray = Split(grouparr(j), ";")
                ReDim pricearr(cwarray.Length - 1)
                For i = 0 To cwarray.Length - 1
                    ' Val returns a Double that is rounded into the Integer array, and non-numeric
                    ' prices become 0, so they sort first.
                    pricearr(i) = Val(Split(cwarray(i), ",")(1))
                Next

                ' The two-array Sort reorders cwarray in step with its prices, so each group's
                ' cheapest record comes first.
                Array.Sort(pricearr, cwarray)
                intarray(j) = pricearr(0)
                For i = 0 To cwarray.Length - 1
                    sortingarr(j) &= ";" & cwarray(i)
                Next
                ' Drops the leading ';' left by the join loop.
                sortingarr(j) = Strings.Right(sortingarr(j), sortingarr(j).Length - 1)
            Next

            ' Example: groups A1 with fares 650 and 800 and B2 with 700 come out A1 then B2, since
            ' 650 < 700.
            Array.Sort(intarray, sortingarr)

            title = ""
            For i = 0 To sortingarr.Length - 1
                Dim whiletemp() As String
                whiletemp = Split(sortingarr(i), ";")
                For ib As Integer = 0 To whiletemp.Length - 1
                    If ib = 0 Then
                        ' Ids U1, U2 and so on match the show() calls; each record needs six
                        ' fields, and only the last five characters of field 5 are shown.
                        uresult &= "<div class='pricetitle' onclick=show('U" & i + 1 & "')>" & System.Net.WebUtility.HtmlEncode(Split(whiletemp(ib), ",")(0).PadRight(6)) & " " & System.Net.WebUtility.HtmlEncode(Strings.Right(Split(whiletemp(ib), ",")(5), 5)) & "  " & System.Net.WebUtility.HtmlEncode(Split(whiletemp(ib), ",")(4)) & "舱 " & System.Net.WebUtility.HtmlEncode(Split(whiletemp(ib), ",")(1)) & "元 <ul id='U" & i + 1 & "'>"
                        If title = "" Then
                            ' The title uses the route fields of nowsend and the first
                            ' space-separated token of field 5 from the first group only.
                            title = Split(nowsend, "|")(1) & "-" & Split(nowsend, "|")(2) & " " & Split(Split(whiletemp(ib), ",")(5), " ")(0)
                        End If
                    End If
                    ' Every record, including the one in the group header, becomes a list item.
                    uresult &= "<li>" & System.Net.WebUtility.HtmlEncode(Split(whiletemp(ib), ",")(4)) & "舱     " & System.Net.WebUtility.HtmlEncode(Split(whiletemp(ib), ",")(1)) & "元</li>"

                Next
                uresult &= "</ul></div>"
            Next

            Dim firinstr As String
            '建立table
            firinstr = "   <body onLoad=""highlight('" & JsText(Split(nowsend, "|")(0)) & "')"">     <div > <div class='airlinetitle'><h4>" & System.Net.WebUtility.HtmlEncode(Strings.Left(Split(nowsend, "|")(0), 2)) & "官网价格(不含税)</h4> " & System.Net.WebUtility.HtmlEncode(title) & "<br/> 关键字:<input type='text' name='fname' id='s' /> <input type='button' name='bname' onClick='highlight(s.value)' value='搜索'  /></div>"

            uresult = firinstr & uresult
        Catch ex As Exception
            ' Any exception, such as a short record or an empty reply, yields the header with an
            ' error message and no fare groups.
            uresult = "   <body onLoad=""highlight('" & JsText(Split(nowsend, "|")(0)) & "')"">     <div > <div class='airlinetitle'><h4>" & System.Net.WebUtility.HtmlEncode(Strings.Left(Split(nowsend, "|")(0), 2)) & "官网价格(不含税)：</h4> <span style='color:red '>获取数据失败,请稍候再试!</span> <br/> 关键字:<input type='text' name='fname' id='s' /> <input type='button' name='bname' onClick='highlight(s.value)' value='搜索'  /></div>"

        End Try
        Return uresult

    End Function
    Private Shared Function JsText(ByVal s As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In s
            If AscW(ch) < 128 AndAlso Char.IsLetterOrDigit(ch) Then
                sb.Append(ch)
            Else
                sb.Append("\u").Append(Convert.ToInt32(ch).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Equal codes match, as do two codes from the same one of three fixed pairs; comparison is
    ''' case-sensitive.
    ''' </summary>
    Private Function IsSameAirline(ByVal airline1 As String, ByVal airline2 As String) As Boolean
        If airline1 = airline2 Then
            Return True
        Else

            If (airline1 = "MU" Or airline1 = "FM") And (airline2 = "MU" Or airline2 = "FM") Then
                Return True
            Else
                If (airline1 = "AF" Or airline1 = "KL") And (airline2 = "AF" Or airline2 = "KL") Then
                    Return True
                Else
                    If (airline1 = "KA" Or airline1 = "CX") And (airline2 = "KA" Or airline2 = "CX") Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Equal codes or both within the SHA/PVG pair give True; other inputs reach End Function with
    ''' no Return, which yields Boolean's default False.
    ''' </summary>
    Private Function IsSameCity(ByVal airport1 As String, ByVal airport2 As String) As Boolean
        If airport1 = airport2 Then
            Return True
        Else
            If (airport1 = "SHA" Or airport1 = "PVG") And (airport2 = "SHA" Or airport2 = "PVG") Then
                Return True
            Else
            End If
        End If
    End Function
    ''' <summary>
    ''' Puts the caret back at nowcursorpoint after each mouse release in the editor.
    ''' </summary>
    Private Sub RichtextboxEx1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RichtextboxEx1.MouseUp
        SetCaretPos(nowcursorpoint.X, nowcursorpoint.Y)
    End Sub

    Private Sub RichtextboxEx1_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RichtextboxEx1.MouseWheel
        MouseWheelRedirector.Attach(PanelEx1)
    End Sub
    ''' <summary>
    ''' Resizing can grow the editor, so its height is clamped back to oldrectangle.
    ''' </summary>
    Private Sub MainWin_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        If RichtextboxEx1.Height > oldrectangle Then RichtextboxEx1.Height = oldrectangle
    End Sub

    ''' <summary>
    ''' Clicking the surrounding panel moves the caret to the end of the text and shows it.
    ''' </summary>
    Private Sub PanelEx1_Click(sender As Object, e As System.EventArgs) Handles PanelEx1.Click
        RichtextboxEx1.SelectionStart = RichtextboxEx1.TextLength
        RichtextboxEx1.Focus()
        RichtextboxEx1.DrawCaret()
    End Sub
    ''' <summary>
    ''' Gives the loaded document keyboard focus; the hash code in debug output tells browser
    ''' instances apart.
    ''' </summary>
    Private Sub Document_Compelte(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        Dim nowb As WebBrowser = CType(sender, WebBrowser)
        nowb.Document.Focus()
        Debug.Write(nowb.GetHashCode())
    End Sub

    ''' <summary>
    ''' Marks page script errors handled so the browser shows no error dialog.
    ''' </summary>
    Private Sub Window_Error(ByVal sender As Object, ByVal e As System.Windows.Forms.HtmlElementErrorEventArgs)
        e.Handled = True
    End Sub

    Private Sub RichtextboxEx1_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles RichtextboxEx1.PreviewKeyDown
        Debug.WriteLine(e.KeyCode.ToString)
        '特殊按键
        If InStr(e.KeyCode.ToString, "CONTROL", CompareMethod.Text) = 0 And InStr(e.KeyCode.ToString, "SHIFT", CompareMethod.Text) = 0 And _
            InStr(e.KeyCode.ToString, "Menu", CompareMethod.Text) = 0 Then
            If e.KeyCode <> Keys.Left And e.KeyCode <> Keys.Up And e.KeyCode <> Keys.Right _
                And e.KeyCode <> Keys.Down And e.KeyCode <> Keys.Escape And e.KeyCode <> Keys.Back Then
                ' "ProcessKey" is the key an IME reports while composing, so it is left alone, as
                ' are Enter, the paging, editing and function keys and keys held with Ctrl or Alt: only
                ' a typed character replaces the next.
                If e.KeyCode.ToString <> "ProcessKey" And overwriteMode = True And e.KeyCode <> Keys.Enter And Not e.Control And Not e.Alt _
                    And Not (e.KeyCode >= Keys.PageUp And e.KeyCode <= Keys.Help) And Not (e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24) Then
                    ' Overwrite applies only with no selection and the caret before the end;
                    ' selecting the next character lets the typed one replace it, while at the end
                    ' text is inserted.
                    If DirectCast(sender, RichtextboxEx).SelectionLength = 0 And DirectCast(sender, RichtextboxEx).SelectionStart < DirectCast(sender, RichtextboxEx).TextLength Then
                        DirectCast(sender, RichtextboxEx).SelectionLength = 1
                        SendKeys.Send("{left}")
                    End If
                End If
                Debug.WriteLine("modify font pre")
                ' RichTextBox returns Nothing for SelectionFont when the selection spans several
                ' fonts, which also sets needChangefont.
                If Not DirectCast(sender, RichtextboxEx).SelectionFont Is Nothing Then
                    If DirectCast(sender, RichtextboxEx).SelectionFont.FontFamily.Name <> nowfont Then
                        needChangefont = True
                    End If
                Else
                    needChangefont = True

                End If
            End If
        End If


        ' This runs for every key, whatever the filters above decided: Tab accepts the selected
        ' list entry and Up or Down move focus into the visible list.
        If e.KeyCode = Keys.Tab And ListBox1.Visible = True And ListBox1.SelectedIndices.Count > 0 Then
            GetCmdStr()
        Else
            If (e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up) And ListBox1.Visible Then
                ListBox1.Focus()
            End If
        End If
    End Sub
End Class
