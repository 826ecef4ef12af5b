' Connects the form to one row of the _etermconfig table, runs receipt and itinerary queries, and
' prints their results. connectdefault and SE_Click pick a row: either the first row flagged as
' default, or the row named by a dropdown item. They then reload that row's saved .rtf log into
' RichtextboxEx1, build startsocket from the row's columns and raise the row's column 13 counter,
' and SKCLOSE later saves the log back to the same file. ComboBox1 picks a mode that reshapes the
' input controls, Button1 runs the query through Receiptdata.querydata, and Button2 prints the
' result. isprinted links the last two so that printing the same result twice needs confirmation.
Imports System.Net.Sockets


Imports System.IO
Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button1_Click resets this to False after each query, and the non-LPT print path of
    ''' Button2_Click sets it to True; while it is True, Button2_Click asks before printing the list
    ''' again.
    ''' </summary>
    Private isprinted As Boolean

    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents WebBrowser3 As System.Windows.Forms.WebBrowser
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
    ''' <summary>
    ''' Its meaning follows the ComboBox1 mode: a fare in the international receipt mode, or a
    ''' receipt number in the two void modes. Button1_Click passes its trimmed text to querydata in
    ''' every mode.
    ''' </summary>
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Disabling the button stops a second query from starting while this one runs. Each path
        ' turns it back on, also the one that ends in an error.
        Button1.Enabled = False

        Dim tp As Receiptdata

        Dim tmpreceiptnotype As String
        Dim presult As ArrayList

        Try
            If Not startsocket Is Nothing Then


                If startsocket._etermconn = False Then
                    MsgBox("配置未连接!")
                    Button1.Enabled = True
                    Exit Sub
                End If

                tp = New Receiptdata


                ListView1.Clear()

                cal1.Text = ""
                cal2.Text = ""
                CheckBox1.Checked = False
                CheckBox1.Visible = True
                inilistview()



                ' Maps the invoicelang setting to the two codes querydata receives. Chinese and
                ' Traditional give "CN", English and Japanese give "EN", and any other value keeps
                ' the "CN" default set here.
                tmpreceiptnotype = "CN"

                If invoicelang = "中文" Then
                    tmpreceiptnotype = "CN"
                ElseIf invoicelang = "英文" Then
                    tmpreceiptnotype = "EN"
                ElseIf invoicelang = "繁体" Then
                    tmpreceiptnotype = "CN"
                ElseIf invoicelang = "日文" Then
                    tmpreceiptnotype = "EN"
                End If
                ' Input with a hyphen at character 5 or later, or longer than 15 characters,
                ' counts as a ticket range. GetConTkt expands it into single entries, each queried
                ' on its own; for example "ABC123" (no hyphen, 6 characters) takes the
                ' single-query branch below.
                If (InStr(5, Trim(TextBox1.Text), "-") > 0 Or Trim(TextBox1.Text).Length > 15) Then
                    presult = GetConTkt(Trim(TextBox1.Text))
                    For i As Integer = 0 To presult.Count - 1

                        tp.querydata(TabControl1.TabPages(0).Text, ComboBox1.Text, nowno, CStr(presult.Item(i)), Me, Trim(TextBox2.Text), tmpreceiptnotype, "tipC3", True)
                    Next

                    ' Remaining count is endno - nowno + 1, so both ends are included: nowno
                    ' 1000000001 and endno 1000000010 show 10. The label is refreshed here only
                    ' after the range loop.
                    Label3.Text = "当前报销凭证号:" & nowno & " 剩余:" & CDbl(endno) - CDbl(nowno) + 1

                Else
                    tp.querydata(TabControl1.TabPages(0).Text, ComboBox1.Text, nowno, Trim(TextBox1.Text), Me, Trim(TextBox2.Text), tmpreceiptnotype, "tipC3", True)
                End If




                ' A fresh result has not been printed yet, so Button2_Click will print it without
                ' asking.
                isprinted = False
            Else
                MsgBox("配置未连接!")
            End If
            Button1.Enabled = True

        Catch ex As Exception
            MsgBox(ex.Message)
            Button1.Enabled = True
        End Try
    End Sub




    Private Sub DToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles DToolStripMenuItem1.Click
        SystemSetup.ShowDialog()
    End Sub


    Private Sub ToolStripSplitButton1_ButtonClick(sender As Object, e As EventArgs) Handles ToolStripSplitButton1.ButtonClick
        showprocess(5, ProgressBar2)
        connectdefault()

    End Sub
    ''' <summary>
    ''' Opens a connection from the first row whose column 8 is 1. It acts only when startsocket is
    ''' Nothing or its _etermconn flag is False; when already connected it does nothing and shows no
    ''' message. The "no default config" message appears only if the scan finds no flagged row,
    ''' because a match leaves through Exit Sub.
    ''' </summary>
    Public Sub connectdefault()
        Dim isconn As Boolean = False


        If startsocket Is Nothing Then

            ' The table is scanned row by row and stops at the first row with an empty name, so
            ' rows after a blank one are never considered.
            For i As Integer = 0 To UBound(_etermconfig)
                If _etermconfig(i, 0) = "" Then
                    Exit For
                End If
                If _etermconfig(i, 8) = 1 Then
                    ProgressBar2.Visible = True
                    ProgressBar2.Value = 5
                    RichtextboxEx1.Clear()
                    If IO.File.Exists(Application.StartupPath & "\" & _etermconfig(i, 0) & ".rtf") Then
                        RichtextboxEx1.LoadFile(Application.StartupPath & "\" & _etermconfig(i, 0) & ".rtf", RichTextBoxStreamType.RichText)


                        ReplaceTrg(RichtextboxEx1, "")
                        ' Grows the box to fit the loaded text: the Y position of the last
                        ' character plus one line of font height.
                        RichtextboxEx1.Height = RichtextboxEx1.GetPositionFromCharIndex(RichtextboxEx1.TextLength).Y + RichtextboxEx1.Font.Height
                    End If
                    ' Centres the bar horizontally at a fixed Y of 150; for example a form 800
                    ' wide and a bar 200 wide give X = 400 - 100 = 300.
                    ProgressBar2.Location = New System.Drawing.Point(CInt(Me.Width / 2 - ProgressBar2.Width / 2), 150)
                    ProgressBar2.Visible = True
                    ProgressBar2.Value = 0
                    ' Columns go to the constructor in the order 0 to 5, then 9, 7, 6, the form
                    ' itself, and the numeric value of column 13. Any reorder of that signature
                    ' must be applied in all three places that build startsocket.
                    startsocket = New Socket(_etermconfig(i, 0), _etermconfig(i, 1), _etermconfig(i, 2), _etermconfig(i, 3), _etermconfig(i, 4), _etermconfig(i, 5), _etermconfig(i, 9), _etermconfig(i, 7), _etermconfig(i, 6), Me, CInt(Val(_etermconfig(i, 13))))
                    curuser = UCase(_etermconfig(i, 4))
                    ctinfo = _etermconfig(i, 11)
                    officeinfo = _etermconfig(i, 12)
                    TabControl1.TabPages(0).Text = _etermconfig(i, 0)
                    Tabpage1Title = _etermconfig(i, 0)
                    ' The counter is passed before it is raised: "3" is sent as 3 and stored back
                    ' as "4", and an empty cell reads as 0 through Val and becomes "1".
                    _etermconfig(i, 13) = CStr(Val(_etermconfig(i, 13)) + 1)

                    RichtextboxEx1.Text = ""

                    Me.Text = "GarmeTo Client[" & _etermconfig(i, 0) & "]"
                    ToolStripSplitButton1.Enabled = False
                    ToolStripButton1.Enabled = True
                    isconn = True
                    Exit Sub
                End If


            Next
            If Not isconn Then
                MsgBox("没有默认配置!")
            End If
        Else
            ' Reconnect path for an existing but disconnected startsocket. It repeats the steps
            ' above, except that the progress bar is not shown at value 5 first.
            If startsocket._etermconn = False Then
                For i As Integer = 0 To UBound(_etermconfig)
                    If _etermconfig(i, 0) = "" Then
                        Exit For
                    End If
                    If _etermconfig(i, 8) = 1 Then

                        RichtextboxEx1.Clear()
                        If IO.File.Exists(Application.StartupPath & "\" & _etermconfig(i, 0) & ".rtf") Then
                            RichtextboxEx1.LoadFile(Application.StartupPath & "\" & _etermconfig(i, 0) & ".rtf", RichTextBoxStreamType.RichText)


                            ReplaceTrg(RichtextboxEx1, "")
                            RichtextboxEx1.Height = RichtextboxEx1.GetPositionFromCharIndex(RichtextboxEx1.TextLength).Y + RichtextboxEx1.Font.Height
                        End If
                        ProgressBar2.Location = New System.Drawing.Point(CInt(Me.Width / 2 - ProgressBar2.Width / 2), 150)
                        ProgressBar2.Visible = True
                        ProgressBar2.Value = 0
                        startsocket = New Socket(_etermconfig(i, 0), _etermconfig(i, 1), _etermconfig(i, 2), _etermconfig(i, 3), _etermconfig(i, 4), _etermconfig(i, 5), _etermconfig(i, 9), _etermconfig(i, 7), _etermconfig(i, 6), Me, CInt(Val(_etermconfig(i, 13))))
                        curuser = UCase(_etermconfig(i, 4))
                        ctinfo = _etermconfig(i, 11)
                        officeinfo = _etermconfig(i, 12)
                        TabControl1.TabPages(0).Text = _etermconfig(i, 0)
                        Tabpage1Title = _etermconfig(i, 0)
                        _etermconfig(i, 13) = CStr(Val(_etermconfig(i, 13)) + 1)
                        Me.Text = "GarmeTo Client[" & _etermconfig(i, 0) & "]"
                        ToolStripSplitButton1.Enabled = False
                        ToolStripButton1.Enabled = True
                        isconn = True
                        Exit Sub
                    End If


                Next
                If Not isconn Then
                    MsgBox("没有默认配置!")
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the dropdown on every click from the table rows up to the first blank name. Each
    ''' entry shows "name(column 1)", is named after column 0 so SE_Click can find its row, and is
    ''' wired to SE_Click.
    ''' </summary>
    Private Sub ToolStripSplitButton1_Click(sender As Object, e As EventArgs) Handles ToolStripSplitButton1.Click
        ToolStripSplitButton1.DropDownItems.Clear()

        For i As Integer = 0 To UBound(_etermconfig)
            If _etermconfig(i, 0) = "" Then
                Exit For
            End If
            Dim tp As New ToolStripMenuItem
            tp.Text = _etermconfig(i, 0) & "(" & _etermconfig(i, 1) & ")"
            tp.Name = _etermconfig(i, 0)
            AddHandler tp.Click, AddressOf SE_Click
            ToolStripSplitButton1.DropDownItems.Add(tp)

        Next

        ' With exactly one config row, a second entry with empty text is added; it has no click
        ' handler, so choosing it does nothing.
        If ToolStripSplitButton1.DropDownItems.Count = 1 Then
            Dim tp As New ToolStripMenuItem
            tp.Text = ""
            tp.Name = ""
            ToolStripSplitButton1.DropDownItems.Add(tp)
        End If

    End Sub

    ''' <summary>
    ''' Connects to the row whose column 0 equals the clicked item's Name; with duplicate names the
    ''' first matching row wins because of Exit For. If a connection is already live, it only asks
    ''' the user to disconnect first.
    ''' </summary>
    Private Sub SE_Click(sender As Object, e As EventArgs)
        showprocess(5, ProgressBar2)
        If startsocket Is Nothing Then

            Dim tmpconfig As ToolStripMenuItem = CType(sender, ToolStripMenuItem)


            For i As Integer = 0 To UBound(_etermconfig)
                If _etermconfig(i, 0) = "" Then
                    Exit For
                End If
                If _etermconfig(i, 0) = tmpconfig.Name Then
                    TabControl1.TabPages(0).Text = _etermconfig(i, 0)
                    Tabpage1Title = _etermconfig(i, 0)
                    Me.Text = "GarmeTo Client[" & _etermconfig(i, 0) & "]"

                    RichtextboxEx1.Clear()
                    If IO.File.Exists(Application.StartupPath & "\" & _etermconfig(i, 0) & ".rtf") Then
                        ' In this branch a failed load is swallowed, leaving the box cleared; the
                        ' height is still recomputed from whatever text remains. Unlike
                        ' connectdefault, this path does not call ReplaceTrg.
                        Try
                            RichtextboxEx1.LoadFile(Application.StartupPath & "\" & _etermconfig(i, 0) & ".rtf", RichTextBoxStreamType.RichText)
                        Catch

                        End Try

                        RichtextboxEx1.Height = RichtextboxEx1.GetPositionFromCharIndex(RichtextboxEx1.TextLength).Y + RichtextboxEx1.Font.Height
                    End If
                    ProgressBar2.Location = New System.Drawing.Point(CInt(Me.Width / 2 - ProgressBar2.Width / 2), 150)
                    ProgressBar2.Visible = True
                    ProgressBar2.Value = 0
                    startsocket = New Socket(_etermconfig(i, 0), _etermconfig(i, 1), _etermconfig(i, 2), _etermconfig(i, 3), _etermconfig(i, 4), _etermconfig(i, 5), _etermconfig(i, 9), _etermconfig(i, 7), _etermconfig(i, 6), Me, CInt(Val(_etermconfig(i, 13))))
                    curuser = UCase(_etermconfig(i, 4))
                    ctinfo = _etermconfig(i, 11)
                    officeinfo = _etermconfig(i, 12)

                    TabControl1.TabPages(0).Text = _etermconfig(i, 0)
                    _etermconfig(i, 13) = CStr(Val(_etermconfig(i, 13)) + 1)
                    ToolStripSplitButton1.Enabled = False
                    ToolStripButton1.Enabled = True
                    Exit For
                End If
            Next
        Else
            ' Here the load has no Try, so a failing .rtf read throws out of the handler.
            If startsocket._etermconn = False Then
                Dim tmpconfig As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
                For i As Integer = 0 To UBound(_etermconfig)
                    If _etermconfig(i, 0) = "" Then
                        Exit For
                    End If
                    If _etermconfig(i, 0) = tmpconfig.Name Then

                        RichtextboxEx1.Clear()
                        If IO.File.Exists(Application.StartupPath & "\" & _etermconfig(i, 0) & ".rtf") Then
                            RichtextboxEx1.LoadFile(Application.StartupPath & "\" & _etermconfig(i, 0) & ".rtf", RichTextBoxStreamType.RichText)

                            RichtextboxEx1.Height = RichtextboxEx1.GetPositionFromCharIndex(RichtextboxEx1.TextLength).Y + RichtextboxEx1.Font.Height
                        End If
                        ProgressBar2.Location = New System.Drawing.Point(CInt(Me.Width / 2 - ProgressBar2.Width / 2), 150)
                        ProgressBar2.Visible = True
                        ProgressBar2.Value = 0
                        startsocket = New Socket(_etermconfig(i, 0), _etermconfig(i, 1), _etermconfig(i, 2), _etermconfig(i, 3), _etermconfig(i, 4), _etermconfig(i, 5), _etermconfig(i, 9), _etermconfig(i, 7), _etermconfig(i, 6), Me, CInt(Val(_etermconfig(i, 13))))
                        curuser = UCase(_etermconfig(i, 4))
                        ctinfo = _etermconfig(i, 11)
                        officeinfo = _etermconfig(i, 12)
                        TabControl1.TabPages(0).Text = _etermconfig(i, 0)
                        Tabpage1Title = _etermconfig(i, 0)
                        _etermconfig(i, 13) = CStr(Val(_etermconfig(i, 13)) + 1)
                        Me.Text = "GarmeTo Client[" & _etermconfig(i, 0) & "]"
                        ToolStripSplitButton1.Enabled = False
                        ToolStripButton1.Enabled = True
                        Exit For
                    End If
                Next

            Else
                MsgBox("请先断开当前连接!")

            End If

        End If
    End Sub

    Private Sub cnToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles cnToolStripMenuItem.Click
        showprocess(5, ProgressBar2)
        connectdefault()
    End Sub

    Private Sub ucnToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ucnToolStripMenuItem.Click
        ' client_close(False) is called only for a live connection; a Nothing or already
        ' disconnected startsocket is left alone.
        If Not startsocket Is Nothing Then
            If startsocket._etermconn Then
                startsocket.client_close(False)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Saves the log to "&lt;tab page 0 title&gt;.rtf" in the startup folder. The connect paths set
    ''' that title to the row's column 0, so this is the same file they reload on the next connect
    ''' with that config. It then re-enables the connect button and disables the other button.
    ''' </summary>
    Public Sub SKCLOSE(ByVal c As RichtextboxEx, ByVal d As ToolStripSplitButton, ByVal e As ToolStripButton)
        c.SaveFile(Application.StartupPath & "\" & TabControl1.TabPages(0).Text & ".rtf", RichTextBoxStreamType.RichText)
        d.Enabled = True
        e.Enabled = False
    End Sub

    Private Sub exitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles exitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        SystemSetup.ShowDialog()
    End Sub

    Private Sub MenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub

    Private Sub fnToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles fnToolStripMenuItem.Click
        fontsetup.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each mode sets which labels, boxes and buttons are visible and what Button1 says. Text that
    ''' matches no branch leaves the controls as they were. Only the two print modes show the
    ''' remaining-receipt count, computed as in Button1_Click.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

        If ComboBox1.Text = "打印国内报销凭证" Then

            Label2.Visible = True
            Label2.Text = "PNR或票号:"
            Label4.Visible = False
            TextBox1.Visible = True
            TextBox2.Visible = False
            Label3.Text = "当前报销凭证号:" & nowno & " 剩余:" & CDbl(endno) - CDbl(nowno) + 1
            Label3.ForeColor = Drawing.Color.Red

            Button1.Text = "创建报销凭证"
            Button2.Visible = True
            Button3.Visible = False

            CheckBox1.Visible = True
        ElseIf ComboBox1.Text = "打印国际报销凭证" Then

            Label2.Visible = True
            Label2.Text = "票号:"
            Label4.Visible = True
            Label4.Text = "票价输入:"
            TextBox1.Visible = True
            TextBox2.Visible = True
            Label3.Text = "当前报销凭证号:" & nowno & " 剩余:" & CDbl(endno) - CDbl(nowno) + 1
            Label3.ForeColor = Drawing.Color.Red

            Button1.Text = "创建报销凭证"
            Button2.Visible = True
            Button3.Visible = True

            CheckBox1.Visible = True
        ElseIf ComboBox1.Text = "作废报销凭证" Then
            Label2.Visible = True
            Label2.Text = "票号:"
            Label4.Visible = True
            Label4.Text = "报销凭证号:"
            TextBox1.Visible = True
            TextBox2.Visible = True
            Label3.Text = "提示:请输入电子客票号(13位)及报销凭证(10)"
            Label3.ForeColor = Drawing.Color.Red
            Button1.Text = "作废报销凭证"
            Button2.Visible = False
            Button3.Visible = False
            CheckBox1.Visible = False

        ElseIf ComboBox1.Text = "作废空白报销凭证" Then
            Label2.Visible = False
            Label2.Text = "票号:"
            Label4.Visible = True
            Label4.Text = "报销凭证号:"
            TextBox1.Visible = False
            TextBox2.Visible = True
            Label3.Text = "提示:请输入报销凭证号(10位)"
            Label3.ForeColor = Drawing.Color.Red
            Button1.Text = "作废空白报销凭证"
            Button2.Visible = False
            Button3.Visible = False
            Button3.Text = "获取SSCNY"
            CheckBox1.Visible = False

        ElseIf ComboBox1.Text = "本票" Then
            Label2.Visible = True
            Label2.Text = "PNR或票号:"
            Label4.Visible = False
            Label4.Text = "报销凭证号:"
            TextBox1.Visible = True
            TextBox2.Visible = False
            Label3.Text = "提示:请输入5位或6位PNR"
            Label3.ForeColor = Drawing.Color.Red
            Button1.Text = "出本票"
            Button2.Visible = True
            Button2.Visible = False
            Button3.Visible = False
            CheckBox1.Visible = False


        ElseIf ComboBox1.Text = "行程单:普通" Or ComboBox1.Text = "行程单:PNR" Then
            Label2.Visible = True
            Label2.Text = "PNR或票号:"
            Label4.Visible = False
            Label4.Text = "报销凭证号:"
            TextBox1.Visible = True
            TextBox2.Visible = False
            Label3.Text = "提示:请输入5位或6位PNR"
            Label3.ForeColor = Drawing.Color.Red
            Button1.Text = "创建行程单"
            Button2.Visible = True
            Button2.Text = "打印行程单"
            Button3.Visible = False
            CheckBox1.Visible = False
        ElseIf ComboBox1.Text = "行程单:电子客票" Then
            Label2.Visible = True
            Label2.Text = "PNR或票号:"
            Label4.Visible = False
            TextBox1.Visible = True
            TextBox2.Visible = False
            Label3.Text = "提示:请输入PNR(6位)或者电子客票号(13)"
            Label3.ForeColor = Drawing.Color.Red
            Button1.Text = "创建行程单"
            Button2.Visible = True
            Button2.Text = "打印行程单"
            Button3.Visible = True
            Button3.Text = "保存行程单"
            CheckBox1.Visible = False
        End If
    End Sub



    ''' <summary>
    ''' In the two receipt print modes it prints the queried list, either through Printxcd or, when
    ''' islpt is True, as raw text to port lptno. Every other mode opens the WebBrowser3 print
    ''' dialog instead.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim j As Integer
        Try
            If ComboBox1.Text = "打印国内报销凭证" Or ComboBox1.Text = "打印国际报销凭证" Then
                ' isprinted is True after an earlier print of this result; cancelling the prompt
                ' (the default button) stops the print.
                If isprinted = True Then
                    If MsgBox("已经打印过该页，是否需要重新打印?", MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                End If

                If islpt = False Then
                    ' The list counts too: on Mono the browser has no engine and no document.
                    If WebBrowser3.Document IsNot Nothing Or ListView1.Items.Count > 0 Then
                        ' With the check box shown and ticked, every row is printed, each from the
                        ' text in its second column. Otherwise only the selected row is printed,
                        ' or the first row when nothing is selected.
                        If CheckBox1.Visible = True And CheckBox1.Checked = True Then
                            For j = 0 To ListView1.Items.Count - 1

                                Printxcd(GetXcdContent(ListView1.Items(j).SubItems(1).Text))
                            Next
                        Else
                            ' If the list is empty while the browser still has a document,
                            ' Items(0) throws and the Catch below shows the generic error.
                            If ListView1.SelectedItems.Count = 0 Then
                                ListView1.Items(0).Selected = True
                            End If


                            Printxcd(GetXcdContent(ListView1.SelectedItems(0).SubItems(1).Text))
                        End If

                        isprinted = True
                    End If
                Else



                    If WebBrowser3.Document IsNot Nothing Then


                        ' The LPT path takes only the inner text of the body's second child
                        ' element; a body with fewer than two children throws into the Catch.
                        nowreceiptdata = WebBrowser3.Document.Body.Children(1).InnerText
                        ' Replace makes one pass over non-overlapping matches, so runs of blank
                        ' lines shrink but may not disappear: three CRLFs in a row become two, not
                        ' one.
                        nowreceiptdata = Replace(nowreceiptdata, vbCrLf & vbCrLf, vbCrLf)

                        If nowreceiptdata <> "" Then
                            printbylpt(lptno, nowreceiptdata)
                        Else

                            MsgBox("NO DATA!")
                        End If
                    Else
                        MsgBox("NO DATA!")
                    End If
                End If
            Else
                ' SetIEHeaderFooter runs before the dialog so the browser's page header and footer
                ' settings are applied to this print.
                SetIEHeaderFooter()
                WebBrowser3.ShowPrintDialog()
            End If

        Catch ex As Exception
            ' Only the inner exception reaches the debug output, and the user sees a generic
            ' message whatever the failure was.
            Debug.WriteLine(ex.InnerException)
            MsgBox("Error!")
        End Try
    End Sub

End Class
