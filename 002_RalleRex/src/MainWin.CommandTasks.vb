' Handles several MainWin menu and button actions: opening carrier or procurement sites in new
' browser tabs, gating the command-task page and offline printing behind a disk-based registration
' check, and running a batch of command lines through CmdTask. The task page is built once by
' showtaskpage. Its Start button sends the lines from SendCmdList to a pool thread, which creates
' a CmdTask with this form. rsaddline, recoverbut and Pauselabel are public entry points that add
' result rows and set the status label, and the pausepress flag lets a stopped run keep its stop
' message. ExportRst writes the grid to text or an Excel workbook.
Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Management

Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Holds the delegate whose BeginInvoke runs openurlgp for the procurement tab; the async
    ''' result goes to iasync.
    ''' </summary>
    Dim del3 As openurlgpcallback
    ''' <summary>
    ''' Acts on the last clicked text in oldclicktext. Text with neither "PNR:" nor "#fd:" is queued
    ''' in flightarrlist for QuickBook, and "PNR:" text only gets a message. Any text containing
    ''' "#fd:" opens a carrier site. Empty text matches no branch and does nothing.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If oldclicktext <> "" And InStr(oldclicktext, "PNR:") = 0 And InStr(oldclicktext, "#fd:") = 0 Then
            flightarrlist.Add(oldclicktext)
            ToolTip1.RemoveAll()
            QuickBook.Show()
            QuickBook.Focus()
        ElseIf oldclicktext <> "" And InStr(oldclicktext, "PNR:") > 0 And InStr(oldclicktext, "#fd:") = 0 Then
            MsgBox("未开放!")
        ElseIf InStr(oldclicktext, "#fd:") > 0 Then
            ' The code is read from characters 5 and 6, which follow the prefix when the text
            ' starts with "#fd:"; for "#fd:XY123" this gives "XY".
            Dim airline As String = Mid(oldclicktext, 5, 2)
            Dim url As String = ""
            ' Each known two-letter code maps to one site address, and some codes share an
            ' address; an unknown code leaves url empty.
            If airline = "MU" Then
                url = "http://www.ceair.com"
            ElseIf airline = "CA" Then
                url = "http://www.airchina.com.cn"
            ElseIf airline = "CZ" Then
                url = "http://www.csair.com"
            ElseIf airline = "FM" Then
                url = "http://www.ceair.com/fm.html"
            ElseIf airline = "ZH" Then
                url = "http://www.shenzhenair.com"
            ElseIf airline = "SC" Then
                url = "http://www.shandongair.com.cn"
            ElseIf airline = "MF" Then
                url = "http://www.xiamenair.com/zh-cn/"
            ElseIf airline = "KN" Then
                url = "http://www.flycua.com/"
            ElseIf airline = "HU" Then
                url = "http://www.hnair.com/"
            ElseIf airline = "HO" Then
                url = "http://www.juneyaoair.com/"
            ElseIf airline = "9C" Then
                url = "http://www.ch.com/"
            ElseIf airline = "JD" Then
                url = "http://www.jdair.net/"
            ElseIf airline = "3U" Then
                url = "http://www.scal.com.cn/Web"
            ElseIf airline = "CN" Then
                url = "http://www.hnair.com/"
            ElseIf airline = "PN" Then
                url = "http://www.westair.cn/WestAirPortal/"
            ElseIf airline = "GS" Then
                url = "http://www.tianjin-air.com/"
            ElseIf airline = "8L" Then
                url = "http://www.luckyair.net/"
            ElseIf airline = "OK" Then
                url = "http://bk.travelsky.com/bkair/index.jsp"
            ElseIf airline = "EU" Then
                url = "http://b2c.cdal.com.cn/euair/index.jsp"
            ElseIf airline = "G5" Then
                url = "http://www.chinaexpressair.com/index.html"
            ElseIf airline = "QQ" Then
                url = "http://www.chongqingairlines.cn/"
            ElseIf airline = "TV" Then
                url = "http://www.tibetairlines.com.cn/tibetair/index.jsp"
            ElseIf airline = "JR" Then
                url = "http://www.joy-air.com/pssui/joyairportal/views/"
            ElseIf airline = "KY" Then
                url = "http://www.airkunming.com/"
            ElseIf airline = "VD" Then
                url = "http://www.csair.com"
            ElseIf airline = "RY" Then
                url = "http://www.airjiangxi.com/jiangxiair/v2/index.action"
            End If
            If url <> "" Then
                ' Every click appends a new tab, and the browser is parented to that last page and
                ' selected, so repeated clicks open repeated tabs.
                TabControl1.TabPages.Add("航空公司官网")
                Dim wb1 As New ExtendedWebBrowser
                wb1.Parent = TabControl1.TabPages(TabControl1.TabCount - 1)
                TabControl1.SelectedIndex = TabControl1.TabCount - 1
                wb1.Dock = DockStyle.Fill
                wb1.ScriptErrorsSuppressed = True
                ' An outside site gets no scripting object, so its script cannot reach this form's
                ' members through window.external.
                wb1.ObjectForScripting = Nothing
                wb1.DocumentText = "正在打开网页,请稍候!"
                wb1.Focus()
                wb1.Visible = True
                ' Mono's browser has no engine, so there is no Document whose script errors to catch.
                If wb1.Document IsNot Nothing Then AddHandler wb1.Document.Window.Error, AddressOf Window_Error
                AddHandler wb1.DocumentCompleted, AddressOf Document_Compelte
                AddHandler wb1.Navigating, AddressOf wb_navigating
                AddHandler wb1.NewWindowWithTaget, AddressOf wb_newindowswithtage
                Dim wbargs As New WBA(wb1, url)
                ' The browser and address travel together in a WBA to openurlcq on a thread-pool
                ' thread, so the click handler returns at once while the placeholder text shows.
                ThreadPool.QueueUserWorkItem(AddressOf openurlcq, wbargs)
            Else
                MsgBox("暂未收录相关网站!")
            End If
        End If
    End Sub
    Private Sub SplitContainerEx1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainerEx1.SplitterMoved
    End Sub
    ''' <summary>
    ''' The most recent CmdTask, replaced by newtask on every run.
    ''' </summary>
    Private ctclass As CmdTask
    ''' <summary>
    ''' A passing getreginfo builds the page. The page is then shown or hidden by reged, which
    ''' getreginfo never resets, so a True left by an earlier check keeps it visible. Any exception,
    ''' such as from the WMI query, becomes a generic message.
    ''' </summary>
    Private Sub taskToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles taskToolStripMenuItem.Click
        Try
            If getreginfo() = True Then
                showtaskpage()
            End If
            If reged = False Then
                If Not tasktabpage Is Nothing Then
                    tasktabpage.Hide()
                End If
            Else
                If Not tasktabpage Is Nothing Then
                    tasktabpage.Show()
                End If
            End If
        Catch ex As Exception
            MsgBox("内部错误")
        End Try

    End Sub
    Private tasktabpage As TabPage
    ''' <summary>
    ''' Builds the command-task page only on the first call, since tasktabpage stays set afterwards.
    ''' Later calls do nothing, not even the focus step, and this keeps the button and text handlers
    ''' from being attached twice. getreginfo2 passes False so a startup build does not switch tabs.
    ''' </summary>
    Private Sub showtaskpage(Optional ByVal needfocus As Boolean = True)
        If Not tasktabpage Is Nothing Then
        Else
            tasktabpage = New TabPage("指令任务")
            TabControl1.Controls.Add(tasktabpage)
            tasktabid = TabControl1.TabIndex
            Debug.WriteLine(tasktabid)
            Dim sc As New Windows.Forms.SplitContainer
            sc.Width = tasktabpage.Width
            sc.Height = tasktabpage.Height
            sc.Panel1.BackColor = Color.FromName("control")
            ' The left panel takes a quarter of the form width; a 1200-pixel form gives a
            ' 300-pixel splitter distance.
            sc.SplitterDistance = Me.Width * 0.25
            sc.SplitterWidth = 6
            sc.Panel2.BackColor = Color.White

            stbut.Text = "开始执行"
            stbut.Location = New Point(sc.Location.X + 10, sc.Location.Y + 10)
            psbut.Text = "停止任务"
            psbut.Location = New Point(sc.Location.X + 100, sc.Location.Y + 10)
            exportbut.Text = "导出结果"
            exportbut.Location = New Point(sc.Location.X + 190, sc.Location.Y + 10)
            Dim lb1 As New Windows.Forms.Label
            lb1.Location = New Point(sc.Location.X + 10, sc.Location.Y + 50)
            lb1.Width = 200
            lb1.Text = "请输入要执行的指令列表："

            cmdtext.Multiline = True
            cmdtext.BorderStyle = BorderStyle.FixedSingle
            cmdtext.ScrollBars = RichTextBoxScrollBars.Vertical

            cmdtext.Width = sc.Panel1.Width - 15
            cmdtext.Height = 400
            cmdtext.Font = New Font("宋体", 14)
            cmdtext.Location = New Point(sc.Location.X + 10, sc.Location.Y + 75)
            Dim cb1 As New ComboBox
            cb1.Items.Add("国内运价扫描")
            cb1.Text = "国内运价扫描"
            cb1.Location = New Point(sc.Location.X + 10, sc.Location.Y + 480)

            statelable.Text = ""
            statelable.ForeColor = Color.Blue
            statelable.Location = New Point(sc.Location.X + 10, sc.Location.Y + 510)
            statelable.Width = 200

            ' Thirteen generic columns A to M, filled by rsaddline from comma-separated fields.
            rsdata.Columns.Add("A", "A")
            rsdata.Columns.Add("B", "B")
            rsdata.Columns.Add("C", "C")
            rsdata.Columns.Add("D", "D")
            rsdata.Columns.Add("E", "E")
            rsdata.Columns.Add("F", "F")
            rsdata.Columns.Add("G", "G")
            rsdata.Columns.Add("H", "H")
            rsdata.Columns.Add("I", "I")
            rsdata.Columns.Add("J", "J")
            rsdata.Columns.Add("K", "K")
            rsdata.Columns.Add("L", "L")
            rsdata.Columns.Add("M", "M")
            rsdata.Width = sc.Panel2.Width
            rsdata.Height = sc.Panel2.Height
            tasktabpage.Controls.Add(sc)
            sc.Panel1.Controls.Add(stbut)
            sc.Panel1.Controls.Add(psbut)
            sc.Panel1.Controls.Add(exportbut)
            sc.Panel1.Controls.Add(lb1)
            sc.Panel1.Controls.Add(cmdtext)
            sc.Panel1.Controls.Add(cb1)
            sc.Panel1.Controls.Add(statelable)
            sc.Panel2.Controls.Add(rsdata)

            AddHandler stbut.Click, AddressOf SendCmdList
            AddHandler psbut.Click, AddressOf StopCmd
            AddHandler exportbut.Click, AddressOf ExportRst
            AddHandler cmdtext.TextChanged, AddressOf cmdtxtchange
            AddHandler cmdtext.KeyDown, AddressOf cmdKeypress
            If needfocus Then
                TabControl1.SelectedTab = tasktabpage
                cmdtext.Focus()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Set by StopCmd and cleared at each start; rsaddline and recoverbut skip their status text
    ''' while it is True, so the stop message stays.
    ''' </summary>
    Dim pausepress As Boolean
    Private stbut As New Button
    Private psbut As New Button
    Public rsdata As New DataGridView
    Private allowexec As Boolean
    ''' <summary>
    ''' Splits the box on line feeds, one command per element, then clears old results and queues
    ''' newtask on a pool thread. Nothing starts unless startsocket exists and reports _etermconn
    ''' True; with a socket that is not connected the label is left unchanged. Start stays disabled
    ''' until recoverbut, Pauselabel or StopCmd enables it.
    ''' </summary>
    Private Sub SendCmdList(ByVal sender As Object, ByVal e As EventArgs)
        Dim cmdlist As String() = Split(cmdtext.Text, vbLf)
        pausepress = False
        rsdata.Rows.Clear()
        If Not startsocket Is Nothing And cmdlist.Count > 0 Then
            If startsocket._etermconn = True Then
                ThreadPool.QueueUserWorkItem(AddressOf newtask, cmdlist)
                stbut.Enabled = False
                statelable.Text = "正在执行任务..."
            End If
        Else
            statelable.Text = "请先连接Eterm黑屏!"
        End If
    End Sub
    ''' <summary>
    ''' Shows the line count while the list is edited, overwriting any run status.
    ''' </summary>
    Private Sub cmdtxtchange(ByVal sender As Object, ByVal e As EventArgs)
        statelable.Text = cmdtext.Lines.Count
    End Sub
    ''' <summary>
    ''' Ctrl+V is replaced by a plain-text paste, so clipboard formatting does not enter the command
    ''' box.
    ''' </summary>
    Private Sub cmdKeypress(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.Control And e.KeyCode = Keys.V Then
            e.SuppressKeyPress = True
            cmdtext.Paste(DataFormats.GetFormat(DataFormats.Text))
        End If
    End Sub
    ''' <summary>
    ''' Runs on the pool thread; the CmdTask gets the socket, the lines, the task page and this
    ''' form.
    ''' </summary>
    Private Sub newtask(ByVal str As String())
        ctclass = New CmdTask(startsocket, str, tasktabpage, Me)
    End Sub
    ''' <summary>
    ''' Re-enables Start and marks the run stopped. The loop exits after one pass, so it acts only
    ''' on the first entry in CmdTask.Alltasks: it clears allowexec and tempstr, then disposes that
    ''' entry.
    ''' </summary>
    Private Sub StopCmd()
        stbut.Enabled = True
        pausepress = True
        For Each de As DictionaryEntry In CmdTask.Alltasks
            CType(de.Value, CmdTask).allowexec = False
            CType(de.Value, CmdTask).tempstr = ""
            CType(de.Value, CmdTask).Dispose()
            Exit For
        Next
        statelable.Text = "任务停止!"
    End Sub
    Private statelable As New Label
    ''' <summary>
    ''' Any name containing ".xls", including ".xlsx", goes to Excel; otherwise a name containing
    ''' ".txt" is written as tab-separated text. Any other name does nothing. Cancelling leaves
    ''' FileName empty and skips the export.
    ''' </summary>
    Private Sub ExportRst()
        Dim sf As New SaveFileDialog
        sf.DefaultExt = "*.xlsx"
        sf.Filter = "txt files(*.txt)|*.txt|xls files(*.xls)|*.xls|xlsx files(*.xlsx)|*.xlsx"
        sf.FilterIndex = 1
        sf.ShowDialog()
        Dim str = sf.FileName
        If str = "" Then
        Else
            Try
                If InStr(str, ".xls") > 0 Then
                    Dim clsid As Guid = New Guid("00024500-0000-0000-C000-000000000046") '接收Excel的guid  
                    Dim app As Microsoft.Office.Interop.Excel.Application = New Microsoft.Office.Interop.Excel.Application
                    ' With alerts off, SaveAs replaces an existing file without asking.
                    app.DisplayAlerts = False
                    app.Workbooks.Add(True)
                    app.Visible = False
                    For i = 0 To rsdata.Columns.Count - 1
                        app.Cells(1, i + 1) = rsdata.Columns(i).HeaderText
                    Next
                    ' All cells go into one string array, written under the header row in a single
                    ' Value2 assignment instead of one Excel call per cell.
                    Dim arr As Array = Array.CreateInstance(GetType(String), rsdata.RowCount, rsdata.ColumnCount)
                    ' The loop stops before the grid's last row, which under default grid settings
                    ' is the blank row for new entries; that array row stays empty.
                    For i = 0 To rsdata.RowCount - 2
                        For b = 0 To rsdata.ColumnCount - 1
                            ' A cell with no value is written empty.
                            arr.SetValue(rsdata.Rows(i).Cells(b).Value & "", i, b)
                        Next
                    Next
                    ' The range starts at sheet row 2 and spans RowCount rows by ColumnCount
                    ' columns, matching the array.
                    Dim rng2 As Microsoft.Office.Interop.Excel.Range = app.Range(app.Cells(2, 1), app.Cells(rsdata.RowCount + 1, rsdata.ColumnCount))
                    rng2.Value2 = arr
                    app.Workbooks.Item(1).SaveAs(str)
                    app.Quit()
                    MsgBox("导出" + str + "成功！")
                ElseIf InStr(str, ".txt") > 0 Then
                    Dim sb As New StringBuilder
                    Dim fs As New FileStream(str, FileMode.Create)
                    ' Encoding.Default writes in the system's default code page, and
                    ' FileMode.Create replaces an existing file. The text file gets no header row.
                    Dim sw As New StreamWriter(fs, System.Text.Encoding.Default)
                    ' Every cell is appended with a tab, and each row is a line of its own that
                    ' starts with a tab.
                    sb.Append(vbTab)
                    ' Same bound as the Excel loop, leaving out the last grid row.
                    For i = 0 To rsdata.Rows.Count - 2
                        If i > 0 Then sb.Append(vbCrLf & vbTab)
                        For b = 0 To rsdata.ColumnCount - 1
                            sb.Append(rsdata.Rows(i).Cells(b).Value & vbTab)
                        Next
                    Next
                    sw.Write(sb)
                    sw.Close()
                    fs.Close()
                    MsgBox("导出" + str + "成功！")
                End If
            Catch ex As Exception
                Debug.WriteLine(ex.Message)
                MsgBox("导出" + str + "出错！" + ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Expects comma-separated fields, then "^", then the command index. "x,y,z^4" adds the row x,
    ''' y, z and, unless stopped, shows 第5/N, with N the box's line count. A string without "^"
    ''' makes the index lookup throw, and Val turns a non-numeric index into 0.
    ''' </summary>
    Public Sub rsaddline(ByVal cl As String)
        SyncLock cl
            Dim args2 As String = Split(cl, "^")(1)
            Dim args() = Split(Split(cl, "^")(0), ",")
            rsdata.Rows.Add(args)
            If Not pausepress Then
                statelable.Text = "正在执行第" + (Val(args2) + 1).ToString() + "/" + cmdtext.Lines.Count.ToString() + "条任务"
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Expects "status:count", and Start is re-enabled before the Try, so this happens even if
    ''' parsing fails. A status containing "invalid" in any case shows the abnormal-stop message.
    ''' For "done:37" the label gives the line count and 37 commands. A value without ":" throws
    ''' inside the Try and is only logged.
    ''' </summary>
    Public Sub recoverbut(ByVal cmdcount As String)
        stbut.Enabled = True
        Try
            If pausepress = False Then
                If InStr(Split(cmdcount, ":")(0), "invalid", CompareMethod.Text) = 0 Then
                    statelable.Text = cmdtext.Lines.Count.ToString() + "条任务完成!累计指令数：" + Split(cmdcount, ":")(1)
                Else
                    statelable.Text = "执行任务异常中止！"
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

    End Sub
    Private exportbut As New Button
    ''' <summary>
    ''' Re-enables Start and reports where the run broke off; unlike rsaddline and recoverbut it
    ''' ignores pausepress.
    ''' </summary>
    Public Sub Pauselabel(ByVal cmdn As String)
        stbut.Enabled = True
        statelable.Text = "意外中断在第" + cmdn + "条任务！"
    End Sub
    ''' <summary>
    ''' Uses the signature of the first WMI disk drive whose signature is neither empty nor "0"; if
    ''' none qualifies, Uid ends with the last disk's value. A mismatch with redreg() opens RegWin
    ''' and returns False, and a match sets reged.
    ''' </summary>
    Public Function getreginfo() As Boolean
        Dim disks As New ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")
        For Each mo As ManagementObject In disks.Get()
            Uid = mo("signature")
            If Uid <> "" And Uid <> "0" Then
                Exit For
            End If
        Next
        Dim str As String = MyDES.Encrypt(Uid, "CHANGEME")
        ' The last seven characters move to the front, so "ABCDEFGHIJ" becomes "DEFGHIJABC". A
        ' result shorter than seven makes Left throw, which the calling handlers catch.
        str = Microsoft.VisualBasic.Right(str, 7) + Microsoft.VisualBasic.Left(str, Len(str) - 7)
        If redreg() <> str Or str = "" Then
            RegWin.Show()
            RegWin.Focus()
            Return False
        Else
            reged = True
            Return reged
        End If
    End Function
    ''' <summary>
    ''' Runs the same check silently. It sets reged False on a mismatch or any exception instead of
    ''' opening RegWin, and on success builds the task page without taking focus.
    ''' </summary>
    Public Sub getreginfo2()
        Try
            Dim disks As New ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")
            For Each mo As ManagementObject In disks.Get()
                Uid = mo("signature")
                If Uid <> "" And Uid <> "0" Then
                    Exit For
                End If
            Next
            Dim str As String = MyDES.Encrypt(Uid, "CHANGEME")
            str = Microsoft.VisualBasic.Right(str, 7) + Microsoft.VisualBasic.Left(str, Len(str) - 7)
            If redreg() <> str Or str = "" Then
                reged = False
            Else
                reged = True
                showtaskpage(False)
            End If
        Catch ex As Exception
            reged = False
        End Try

    End Sub

    ''' <summary>
    ''' Builds the tab like the carrier tabs but sets this form as ObjectForScripting, so page
    ''' script can call the form's public members through window.external. openurlgp gets an empty
    ''' address and runs through the delegate's BeginInvoke.
    ''' </summary>
    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        TabControl1.TabPages.Add("政府采购系统")
        Dim wb1 As New ExtendedWebBrowser
        wb1.Parent = TabControl1.TabPages(TabControl1.TabCount - 1)
        TabControl1.SelectedIndex = TabControl1.TabCount - 1
        wb1.Dock = DockStyle.Fill
        wb1.ScriptErrorsSuppressed = True
        wb1.ObjectForScripting = Me
        wb1.DocumentText = "正在打开网页,请稍候!"
        wb1.Focus()
        wb1.Visible = True
        ' Mono's browser has no engine, so there is no Document whose script errors to catch.
        If wb1.Document IsNot Nothing Then AddHandler wb1.Document.Window.Error, AddressOf Window_Error
        AddHandler wb1.DocumentCompleted, AddressOf Document_Compelte
        AddHandler wb1.Navigating, AddressOf wb_navigating
        AddHandler wb1.NewWindowWithTaget, AddressOf wb_newindowswithtage
        del3 = New openurlgpcallback(AddressOf openurlgp)
        Dim wbargs As New WBA(wb1, "")
        iasync = del3.BeginInvoke(wbargs, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Shows OfflinePrint after a passing getreginfo. The later hide or show by reged happens only
    ''' once the task page exists, so before that a failed check leaves OfflinePrint as it was.
    ''' </summary>
    Private Sub Offline_ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Offline_ToolStripMenuItem.Click
        Try
            If getreginfo() = True Then
                OfflinePrint.Show()
            End If
            If reged = False Then
                If Not tasktabpage Is Nothing Then
                    OfflinePrint.Hide()
                End If
            Else
                If Not tasktabpage Is Nothing Then
                    OfflinePrint.Show()
                End If
            End If
        Catch ex As Exception
            MsgBox("内部错误")
        End Try
    End Sub
End Class
