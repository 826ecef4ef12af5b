''' <summary>
''' Lets the user build flight-segment tasks and manage them in the shared _eterm_catchcabin table,
''' where each row is one task and column 12 holds its state code. Segments are collected in
''' ListBox1 as dash-joined lines, either typed in through Button9 or picked by Button4 from a PNR
''' reply that updatedata parses into Panel1. Button8 turns them into a new row plus a matching
''' section in taskinfo.ini. ListBox2 mirrors the table through showalltask, and each of its items
''' starts with the task id, which Button1, Button2 and the double-click handler split back out to
''' find the row. Cancel and pause/resume change the row, the ini file and any Catchcabin object
''' stored under that id in Catchcabin.alltask together.
''' </summary>
Public Class Cctool
    ''' <summary>
    ''' Takes one String like updatedata, so a delegate of this type can point at that method.
    ''' </summary>
    Public Delegate Sub updatedatacallback(pnrcon As String) '线程回调函数
    ''' <summary>
    ''' Counts Timer1 ticks; Button3 resets it to 0 before each PNR analysis.
    ''' </summary>
    Dim anawait As Integer = 0
    ''' <summary>
    ''' Holds one ini section per task, named by its id, with keys CID through WHICHCONFIG that
    ''' mirror the row's columns.
    ''' </summary>
    Dim taskinfo As New Cini(Application.StartupPath & "\taskinfo.ini")
    Dim nowcid As String
    ''' <summary>
    ''' Stores where the mouse went down inside Panel1, in panel coordinates, so MouseUp can shift
    ''' the panel by the same offset.
    ''' </summary>
    Dim panelpoint As New Point '用于分析pnr控件的拖动

    Private Sub Cctool_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only the ini wrapper is dropped here; the task rows live in _eterm_catchcabin, so
        ' showalltask finds them again when the form loads next time.
        taskinfo = Nothing
    End Sub

    Private Sub Cctool_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        taskstarttime.Format = DateTimePickerFormat.Custom
        taskstarttime.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        taskendtime.Format = DateTimePickerFormat.Custom
        taskendtime.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        ' The end time defaults to one hour after the form opens; the start picker keeps its own
        ' initial value.
        taskendtime.Value = Now.AddHours(1)
        ' Example text is shown in gray. The GotFocus handlers clear it only while it is gray, so
        ' real input survives refocus. Button9 takes untouched example text as not filled in.
        flightdate.Text = "例如:02FEB"
        flightdate.ForeColor = Color.LightGray
        flighttime.Text = "例如:1900"
        flighttime.ForeColor = Color.LightGray


        Dim i As Integer
        ' Config names are read from column 0 until the first empty one, so the configs must be
        ' packed from index 0 with no gaps.
        For i = 0 To UBound(_etermconfig)
            If _etermconfig(i, 0) = "" Then
                Exit For
            End If
            whichconfig.Items.Add(_etermconfig(i, 0))
        Next
        ToolTip1.IsBalloon = True

        showalltask()

    End Sub

    ''' <summary>
    ''' Rebuilds ListBox2 as "id-prePnr-label" for each filled row, stopping at the first empty id.
    ''' Callers take Split(item, "-")(0) as the id, which works because ids are "task" followed by
    ''' digits. A state code not listed below gets an empty label.
    ''' </summary>
    Private Sub showalltask()
        ListBox2.Items.Clear()
        Dim i As Integer
        For i = 0 To UBound(_eterm_catchcabin)
            If _eterm_catchcabin(i, 0) = "" Then
                Exit For
            End If
            Dim zz As String
            zz = ""
            If _eterm_catchcabin(i, 12) = "0" Then
                zz = "等待执行"
            ElseIf _eterm_catchcabin(i, 12) = "1" Then
                zz = "正在执行"
            ElseIf _eterm_catchcabin(i, 12) = "2" Then
                zz = "暂停执行"
            ElseIf _eterm_catchcabin(i, 12) = "3" Then
                zz = "取消执行"
            ElseIf _eterm_catchcabin(i, 12) = "4" Then
                zz = "任务过期"
            ElseIf _eterm_catchcabin(i, 12) = "8" Then
                zz = "执行结束,抓位成功"
            ElseIf _eterm_catchcabin(i, 12) = "9" Then
                zz = "执行结束,抓位失败"
            End If
            ListBox2.Items.Add(_eterm_catchcabin(i, 0) & "-" & _eterm_catchcabin(i, 13) & "-" & zz)

        Next
    End Sub

    ''' <summary>
    ''' The gray test clears the box only the first time, while it still shows the example text.
    ''' </summary>
    Private Sub flightdate_GotFocus(sender As Object, e As System.EventArgs) Handles flightdate.GotFocus
        If flightdate.ForeColor = Color.LightGray Then
            flightdate.ForeColor = Color.Black
            flightdate.Text = ""
        End If
        ToolTip1.SetToolTip(flightdate, "注意:航班日期格式,例如可用:10SEP,不能用2014-09-10")
    End Sub

    Private Sub flighttime_GotFocus(sender As Object, e As System.EventArgs) Handles flighttime.GotFocus
        If flighttime.ForeColor = Color.LightGray Then
            flighttime.ForeColor = Color.Black
            flighttime.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds a segment line in the order dep-des-flightno-date-time-cabin. Colons are dropped from
    ''' the time, so "19:00" becomes "1900". No field may contain "-", because Button8 splits the
    ''' line on "-" and reads parts 0 to 5 by position.
    ''' </summary>
    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click '添加
        If dep.Text <> "" And des.Text <> "" And flightno.Text <> "" And flightdate.Text <> "" And flighttime.Text <> "" And cabin.Text <> "" And flightdate.Text <> "例如:02FEB" And flighttime.Text <> "例如:1900" Then
            ListBox1.Items.Add(dep.Text & "-" & des.Text & "-" & flightno.Text & "-" & flightdate.Text & "-" & Replace(flighttime.Text, ":", "") & "-" & cabin.Text)
        Else
            MsgBox("数据不全!")
        End If
    End Sub
    ''' <summary>
    ''' Saves the segments in ListBox1 as a new task. It needs a passenger, a config and one or two
    ''' segment lines. It always makes a new id and a new row, so a task loaded by double-click and
    ''' then saved again is added as a second task.
    ''' </summary>
    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        If passenger.Text = "" Then
            MsgBox("缺少旅客姓名!")
            Exit Sub
        End If
        If ListBox1.Items.Count = 0 Then
            MsgBox("缺少航段信息!")
            Exit Sub
        End If
        If whichconfig.Text = "" Then
            MsgBox("请指定配置!")
            Exit Sub
        End If
        If ListBox1.Items.Count > 2 Then
            MsgBox("目前最多支持2段!")
            Exit Sub
        End If
        '保存数据
        Try
            Dim cid, sta() As String
            ' Ids are "task" followed by the time down to milliseconds, and the ini section is
            ' keyed by that id.
            cid = "task" & Format(Now, "yyyyMMddHHmmssfff")
            flighttime.Text = Replace(flighttime.Text, ":", "")
            Dim i As Integer
            ' Uses the first row with an empty id, which keeps the table packed the way every
            ' reader's Exit For expects.
            For i = 0 To UBound(_eterm_catchcabin)
                If _eterm_catchcabin(i, 0) = "" Then
                    ' Columns: 1 start, 2 end, 3 interval, 4 dep, 5 des, 6 flight no, 7 date, 8
                    ' time, 9 passenger, 10 cabin, 11 created, 12 state, 13 prePnr, 14 xe command,
                    ' 15 tel, 16 config.
                    sta = Split(CStr(ListBox1.Items(0)), "-")
                    _eterm_catchcabin(i, 0) = cid
                    _eterm_catchcabin(i, 1) = taskstarttime.Text
                    _eterm_catchcabin(i, 2) = taskendtime.Text
                    _eterm_catchcabin(i, 3) = freshinterval.Text
                    _eterm_catchcabin(i, 4) = sta(0)
                    _eterm_catchcabin(i, 5) = sta(1)
                    _eterm_catchcabin(i, 6) = sta(2)
                    _eterm_catchcabin(i, 7) = sta(3)
                    _eterm_catchcabin(i, 8) = sta(4)
                    _eterm_catchcabin(i, 9) = passenger.Text
                    _eterm_catchcabin(i, 10) = sta(5)
                    _eterm_catchcabin(i, 11) = Now
                    ' State 0 is shown by showalltask as waiting.
                    _eterm_catchcabin(i, 12) = 0
                    _eterm_catchcabin(i, 13) = prePnrno.Text
                    _eterm_catchcabin(i, 14) = xecmd.Text
                    _eterm_catchcabin(i, 15) = tel.Text
                    _eterm_catchcabin(i, 16) = whichconfig.Text
                    Dim j As Integer
                    ' Further segments are comma-appended to the same columns. For lines
                    ' "AAA-BBB-..." and "BBB-CCC-...", column 4 becomes "AAA,BBB" and column 5
                    ' "BBB,CCC". The double-click handler splits these columns back on ",".
                    For j = 1 To ListBox1.Items.Count - 1
                        sta = Split(CStr(ListBox1.Items(j)), "-")
                        _eterm_catchcabin(i, 4) = _eterm_catchcabin(i, 4) & "," & sta(0)
                        _eterm_catchcabin(i, 5) = _eterm_catchcabin(i, 5) & "," & sta(1)
                        _eterm_catchcabin(i, 6) = _eterm_catchcabin(i, 6) & "," & sta(2)
                        _eterm_catchcabin(i, 7) = _eterm_catchcabin(i, 7) & "," & sta(3)
                        _eterm_catchcabin(i, 8) = _eterm_catchcabin(i, 8) & "," & sta(4)
                        _eterm_catchcabin(i, 10) = _eterm_catchcabin(i, 10) & "," & sta(5)
                    Next
                    taskinfo.WriteValue(cid, "CID", cid)
                    taskinfo.WriteValue(cid, "TASKSTARTTIME", taskstarttime.Text)
                    taskinfo.WriteValue(cid, "TASKENDTIME", taskendtime.Text)
                    ' The ini value goes through Val, so "30s" is stored as 30 and an empty box as
                    ' 0, while column 3 keeps the raw text.
                    taskinfo.WriteValue(cid, "FRESHINTERVAL", Val(freshinterval.Text))
                    taskinfo.WriteValue(cid, "DEP", _eterm_catchcabin(i, 4))
                    taskinfo.WriteValue(cid, "DES", _eterm_catchcabin(i, 5))
                    taskinfo.WriteValue(cid, "FLIGHTNO", _eterm_catchcabin(i, 6))
                    taskinfo.WriteValue(cid, "FLIGHTDATE", _eterm_catchcabin(i, 7))
                    taskinfo.WriteValue(cid, "FLIGHTTIME", _eterm_catchcabin(i, 8))
                    taskinfo.WriteValue(cid, "PASSENGER", passenger.Text)
                    taskinfo.WriteValue(cid, "CABIN", _eterm_catchcabin(i, 10))
                    taskinfo.WriteValue(cid, "CREATETIME", Now)
                    taskinfo.WriteValue(cid, "STATE", 0)
                    taskinfo.WriteValue(cid, "PREPNRNO", prePnrno.Text)
                    taskinfo.WriteValue(cid, "XECMD", xecmd.Text)
                    taskinfo.WriteValue(cid, "TEL", tel.Text)
                    taskinfo.WriteValue(cid, "WHICHCONFIG", whichconfig.Text)

                    ' Leaving the loop here keeps i on the filled row, which the full-table check
                    ' below relies on.
                    Exit For
                End If
            Next
            showalltask()
            ' i passes the last row only when no row was empty, and then nothing was stored.
            If i > UBound(_eterm_catchcabin) Then
                MsgBox("任务已满,添加任务失败!")
            Else
                MsgBox("添加任务成功!")
            End If
        Catch ex As Exception
            ' Any failure here, such as a segment line with fewer than six "-" parts, is only
            ' written to debug output, and no message box appears.
            Debug.WriteLine(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs) Handles Button10.Click '删除
        If ListBox1.SelectedItems.Count > 0 Then
            ListBox1.Items.Remove(ListBox1.SelectedItem)
        End If

    End Sub
    ''' <summary>
    ''' Cancels the selected task. With nothing selected, Item(0) throws and the exception is only
    ''' logged. The item leaves ListBox2 and the ini section is deleted, but the row stays in the
    ''' table with state 3, so a later showalltask lists it as cancelled.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Try
            Dim str As String = ListBox2.SelectedItems.Item(0).ToString
            Dim s() As String = Split(str, "-")
            Dim cid As String = s(0)
            ListBox2.Items.Remove(ListBox2.SelectedItems.Item(0))
            Dim i As Integer
            For i = 0 To UBound(_eterm_catchcabin)
                If _eterm_catchcabin(i, 0) = "" Then
                    Exit For
                End If
                If _eterm_catchcabin(i, 0) = cid Then
                    _eterm_catchcabin(i, 12) = 3 '任务改变为取消
                    taskinfo.RemoveSection(cid)
                    ' Catchcabin.alltask is walked as key/value entries keyed by task id, and each
                    ' matching object is told the new state.
                    For Each elem As DictionaryEntry In Catchcabin.alltask
                        If elem.Key = cid Then
                            CType(elem.Value, Catchcabin).changestate("3", "")
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' What the button does depends on its own caption. Pause moves only a waiting task (0) to 2,
    ''' and resume moves only a paused task (2) back to 0, so a running task is left alone. The
    ''' caption flips even when no row matched.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click '暂停或继续

        If ListBox2.SelectedItems.Count > 0 Then

            Dim str As String = ListBox2.SelectedItems.Item(0).ToString
            Dim s() As String = Split(str, "-")
            Dim cid As String = s(0)
            If Button1.Text = "暂停" Then
                Dim i As Integer
                For i = 0 To UBound(_eterm_catchcabin)
                    If _eterm_catchcabin(i, 0) = "" Then
                        Exit For
                    End If
                    If _eterm_catchcabin(i, 0) = cid And _eterm_catchcabin(i, 12) = 0 Then
                        _eterm_catchcabin(i, 12) = 2 '任务改变为暂停
                        taskinfo.WriteValue(cid, "STATE", 2)
                        For Each elemx As DictionaryEntry In Catchcabin.alltask
                            If elemx.Key = cid Then
                                CType(elemx.Value, Catchcabin).changestate("2", "")
                            End If
                        Next
                    End If
                Next
                Button1.Text = "继续"
            Else
                Dim i As Integer
                For i = 0 To UBound(_eterm_catchcabin)
                    If _eterm_catchcabin(i, 0) = "" Then
                        Exit For
                    End If
                    If _eterm_catchcabin(i, 0) = cid And _eterm_catchcabin(i, 12) = 2 Then
                        _eterm_catchcabin(i, 12) = 0 '任务改变为等待
                        taskinfo.WriteValue(cid, "STATE", 0)
                        For Each elemx As DictionaryEntry In Catchcabin.alltask
                            If elemx.Key = cid Then
                                CType(elemx.Value, Catchcabin).changestate("0", "")
                            End If
                        Next
                    End If
                Next
                Button1.Text = "暂停"
            End If
            showalltask()
        End If
    End Sub

    ''' <summary>
    ''' Loads the double-clicked task back into the input controls. It also sets Button1's caption
    ''' from the label, so the next click pauses a waiting task or resumes a paused one.
    ''' </summary>
    Private Sub ListBox2_DoubleClick(sender As Object, e As System.EventArgs) Handles ListBox2.DoubleClick
        Try
            Dim str As String = ListBox2.SelectedItems.Item(0).ToString
            If str <> "" Then
                If InStr(str, "等待") > 0 Then
                    Button1.Text = "暂停"
                ElseIf InStr(str, "暂停") > 0 Then
                    Button1.Text = "继续"
                End If
                Dim s() As String = Split(str, "-")
                Dim cid As String = s(0)
                Dim i As Integer
                ' The empty-id check sits inside the id match, so this scan covers every row
                ' rather than stopping at the first empty one.
                For i = 0 To UBound(_eterm_catchcabin)
                    If cid = _eterm_catchcabin(i, 0) Then
                        If _eterm_catchcabin(i, 0) = "" Then
                            Exit For
                        End If

                        nowcid = _eterm_catchcabin(i, 0)
                        taskstarttime.Text = _eterm_catchcabin(i, 1)
                        taskendtime.Text = _eterm_catchcabin(i, 2)
                        freshinterval.Text = _eterm_catchcabin(i, 3)
                        Dim dep() As String = Split(_eterm_catchcabin(i, 4), ",")
                        Dim des() As String = Split(_eterm_catchcabin(i, 5), ",")
                        Dim fno() As String = Split(_eterm_catchcabin(i, 6), ",")
                        Dim fdate() As String = Split(_eterm_catchcabin(i, 7), ",")
                        Dim ftime() As String = Split(_eterm_catchcabin(i, 8), ",")
                        Dim cabin() As String = Split(_eterm_catchcabin(i, 10), ",")
                        Dim j As Integer
                        ListBox1.Items.Clear()
                        ' The comma-joined columns are assumed to hold the same number of parts as
                        ' dep, and each segment is rebuilt in Button9's dash format.
                        For j = 0 To dep.Count - 1
                            ListBox1.Items.Add(dep(j) & "-" & des(j) & "-" & fno(j) & "-" & fdate(j) & "-" & ftime(j) & "-" & cabin(j))
                        Next
                        passenger.Text = _eterm_catchcabin(i, 9)
                        prePnrno.Text = _eterm_catchcabin(i, 13)
                        xecmd.Text = _eterm_catchcabin(i, 14)
                        tel.Text = _eterm_catchcabin(i, 15)
                        whichconfig.Text = _eterm_catchcabin(i, 16)
                    End If

                Next

            End If

        Catch ex As Exception
            Debug.WriteLine(ex.StackTrace)
        End Try

    End Sub

    Private Sub ListBox2_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ListBox2.SelectedIndexChanged

    End Sub

    Private Sub flightdate_TextChanged(sender As System.Object, e As System.EventArgs) Handles flightdate.TextChanged

    End Sub

    ''' <summary>
    ''' The hint says to leave this box empty when a new PNR should be created.
    ''' </summary>
    Private Sub prePnrno_GotFocus(sender As Object, e As System.EventArgs) Handles prePnrno.GotFocus
        ToolTip1.SetToolTip(prePnrno, "如果需要生成新的PNR,则此处留空!")
    End Sub

    Private Sub prePnrno_TextChanged(sender As System.Object, e As System.EventArgs) Handles prePnrno.TextChanged

    End Sub

    ''' <summary>
    ''' The hint shows "xe2" as the way to cancel item 2 before the booking is closed.
    ''' </summary>
    Private Sub xecmd_GotFocus(sender As Object, e As System.EventArgs) Handles xecmd.GotFocus
        ToolTip1.SetToolTip(xecmd, "如需要封口前取消某项,则在此处设置。例如:填写xe2,表示需要取消第2项!")
    End Sub

    Private Sub xecmd_TextChanged(sender As System.Object, e As System.EventArgs) Handles xecmd.TextChanged

    End Sub

    ''' <summary>
    ''' Clears the shared pnrcontent and the tick counter, then creates an Anapnr with the main
    ''' window's socket, this form and the trimmed PNR number; the object is not kept in a field.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click '分析pnr
        pnrcontent = ""
        anawait = 0
        Dim anapnrobj As New Anapnr(NowMainWin.startsocket, Me, Trim(prePnrno.Text))
    End Sub
    ''' <summary>
    ''' Public entry that shows the segment picker: it rebuilds the list header and then parses the
    ''' reply text into rows.
    ''' </summary>
    Public Sub updatedata(ByVal pnrcon As String) '更新显示数据
        Panel1.Visible = True
        inisegment()
        anapnrcont(pnrcon)
    End Sub

    ''' <summary>
    ''' ListView.Clear removes columns as well as items, so the header is rebuilt on every call;
    ''' columns 4 and 7 keep the default width.
    ''' </summary>
    Private Sub inisegment() '初始化表头
        ListView1.Clear()
        ListView1.View = View.Details
        ListView1.FullRowSelect = True  '预留
        ListView1.Columns.Add("序号")
        ListView1.Columns(0).Width = 20
        ListView1.Columns.Add("航班号")
        ListView1.Columns(1).Width = 50
        ListView1.Columns.Add("舱位")
        ListView1.Columns(2).Width = 30
        ListView1.Columns.Add("出发日期")
        ListView1.Columns(3).Width = 70
        ListView1.Columns.Add("出发地")
        ListView1.Columns.Add("目的地")
        ListView1.Columns(5).Width = 50
        ListView1.Columns.Add("时间")
        ListView1.Columns(6).Width = 40
        ListView1.Columns.Add("状态")
    End Sub
    ''' <summary>
    ''' Treats the text from the first "1." (or "0.") up to the PNR number as the name block,
    ''' matched case-insensitively. If prePnrno is empty, InStr returns i1 itself, so no error shows
    ''' and the name list comes out empty.
    ''' </summary>
    Private Sub anapnrcont(ByVal pnrcont As String) '分析pnr内容
        Dim i1 As Integer = InStr(pnrcont, "1.")
        If i1 = 0 Then
            i1 = InStr(pnrcont, "0.")
        End If
        Dim i2 As Integer = If(i1 > 0, InStr(i1, pnrcont, Trim(prePnrno.Text), CompareMethod.Text), 0)
        If i2 = 0 Then
            MsgBox("pnr error!")
            Exit Sub
        End If
        Dim segmentinfo As String = Trim(Mid(pnrcont, i1, i2 - i1))
        Debug.WriteLine(segmentinfo)
        '抽旅客姓名
        Dim namedata As String = ""
        Dim j1 As Integer = 1
        Dim j2 As Integer = 1
        ' Each name is the text after a dot, minus the one character before the next dot, which
        ' assumes one-digit indexes. For "1.AA/B 2.CC/D", j1=2 and j2=9, so Mid takes 5
        ' characters, giving "AA/B"; the last name is taken from the right, and the result is
        ' "AA/B,CC/D".
        Do
            j1 = InStr(j2, segmentinfo, ".", CompareMethod.Binary)
            If j1 <= 0 Then Exit Do
            j2 = InStr(j1 + 1, segmentinfo, ".", CompareMethod.Binary)
            If j2 <= 0 Then
                namedata = namedata & Trim(Microsoft.VisualBasic.Right(segmentinfo, segmentinfo.Length - j1))
                Exit Do
            End If
            namedata = namedata & Trim(Mid(segmentinfo, j1 + 1, j2 - j1 - 2)) & ","
        Loop

        passenger.Text = namedata

        '抽航段
        Dim kk As Integer = 0
        Dim k1 As Integer = 0
        Dim k2 As Integer = 0
        ' Segment lines are found by ". " followed by a second space or by "*", searching the
        ' whole reply from its start, and the nearer non-zero hit wins. kk moves past each hit so
        ' the loop ends when neither pattern is left.
        Do
            k1 = InStr(kk + 1, pnrcont, ".  ", CompareMethod.Binary)
            k2 = InStr(kk + 1, pnrcont, ". *", CompareMethod.Binary)
            If k1 = 0 Or (k1 > k2 And Not k2 = 0) Then
                k1 = k2
            End If
            If k1 <= 0 Then Exit Do
            kk = k1
            ' Fields are cut at fixed offsets from the dot. With the dot at 100: number 98-99,
            ' flight 103-108, cabin 110, date 116-120, dep 123-125, des 126-128, status 130-133,
            ' time 136-139.
            Dim listitem As ListViewItem = ListView1.Items.Add(Trim(Mid(pnrcont, k1 - 2, 2)))
            listitem.SubItems.Add(Trim(Mid(pnrcont, k1 + 3, 6)))
            listitem.SubItems.Add(Mid(pnrcont, k1 + 10, 1))
            listitem.SubItems.Add(Mid(pnrcont, k1 + 16, 5))
            listitem.SubItems.Add(Mid(pnrcont, k1 + 23, 3))
            listitem.SubItems.Add(Mid(pnrcont, k1 + 26, 3))
            listitem.SubItems.Add(Mid(pnrcont, k1 + 36, 4))
            listitem.SubItems.Add(Mid(pnrcont, k1 + 30, 4))
        Loop
    End Sub

    ''' <summary>
    ''' Adds each selected segment to ListBox1 in Button9's order by reading subitems 4,5,1,3,6,2.
    ''' It also replaces xecmd with the selected numbers, so picking 2 and 3 gives "xe2,3" once Left
    ''' drops the trailing comma.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click '确定
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("请选中需抓位的航段!")
            Exit Sub
        End If
        Dim s As String = "xe"
        For Each i As ListViewItem In ListView1.SelectedItems
            ListBox1.Items.Add(i.SubItems(4).Text & "-" & i.SubItems(5).Text & "-" & i.SubItems(1).Text & "-" & i.SubItems(3).Text & "-" & i.SubItems(6).Text & "-" & i.SubItems(2).Text)
            s = s & i.SubItems(0).Text & ","
        Next
        xecmd.Text = Microsoft.VisualBasic.Left(s, s.Length - 1)
        Panel1.Visible = False
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
        panelpoint.X = e.X
        panelpoint.Y = e.Y
    End Sub

    ''' <summary>
    ''' The panel jumps only on release, by the drag distance: a press at (10,5) and release at
    ''' (60,25) move it 50 right and 20 down.
    ''' </summary>
    Private Sub Panel1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseUp
        Panel1.Location = New Point(e.X - panelpoint.X + Panel1.Location.X, e.Y - panelpoint.Y + Panel1.Location.Y)
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs)
        Panel1.Visible = False
    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        anawait = anawait + 1
    End Sub

    ''' <summary>
    ''' Closes the picker without adding segments or touching xecmd.
    ''' </summary>
    Private Sub Button5_Click_1(sender As System.Object, e As System.EventArgs) Handles Button5.Click '取消
        Panel1.Visible = False
    End Sub
End Class
