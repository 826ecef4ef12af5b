''' <summary>
''' Collects flights and passengers for one booking and sends them as a single command block over
''' the main window's socket. Flights come from the shared flightarrlist and passengers from
''' passengerarrlist, and each ListView is rebuilt from its list. The delete handlers then rebuild
''' the list from the remaining rows, so list and grid stay in step. The ticket time limit in
''' tktlimittxt is derived from the first flight entry's time. Button6 checks that every part is
''' filled, then doss sends the text, saves changed contact and office values through updatectinfo,
''' empties both shared lists and disposes the form.
''' </summary>
Public Class QuickBook

    ''' <summary>
    ''' Flights are reloaded on each activation so the grid reflects flightarrlist as it stands
    ''' then; passengers are reloaded only on Load and after edits in this form.
    ''' </summary>
    Private Sub QuickBook_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        clearlistv1()
        GetCurFltInfo()

    End Sub
    Private Sub QuickBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Places the form 120 pixels below the main window's top and 30 pixels in from its right
        ' edge.
        Me.Top = NowMainWin.Top + 120
        Me.Left = NowMainWin.Right - Me.Width - 30

        clearlistv1()
        GetCurFltInfo()
        clearlistv2()
        GetCurPassInfo()


        ' Contact and office boxes start from the stored globals, and doss writes them back only
        ' when they were changed.
        ctinfotxt.Text = ctinfo
        officetxt.Text = officeinfo

    End Sub
    Private Sub QuickBook_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        clearlistv1()
        GetCurFltInfo()

    End Sub

    ''' <summary>
    ''' Each flightarrlist entry is split on "#", and its second piece holds ";"-separated segments.
    ''' Each segment holds "*"-separated fields: flight (with a three-character prefix dropped),
    ''' class, date, route and time. Every segment becomes one row.
    ''' </summary>
    Private Sub GetCurFltInfo()
        ListView1.HideSelection = False
        Dim i, j As Integer


        Dim Item1 As ListViewItem
        For j = 0 To flightarrlist.Count - 1
            Dim tmparr() As String
            Dim flightinfo() As String
            tmparr = Split(flightarrlist(j), "#")
            flightinfo = Split(tmparr(1), ";")

            For i = 0 To UBound(flightinfo)
                Dim tmparr1() As String

                tmparr1 = Split(flightinfo(i), "*")
                ' Only the first entry sets the ticket limit, and each of its segments overwrites
                ' tktlimittxt, so the last segment of that entry decides the value.
                If j = 0 Then
                    Dim tktlimit As String = ""
                    Dim tktlimit2 As String = ""
                    ' The limit is two hours before the time field read as HHMM: "1530" gives
                    ' 1330. Val drops a leading zero, so "0130" reads as 130.
                    tktlimit = Val(tmparr1(4)) - 200
                    tktlimit2 = tmparr1(2)
                    ' Before 0200 the result would be negative, so 2400 is added and the date
                    ' moves back a day: 130 becomes 2330 on the previous day.
                    If Val(tmparr1(4)) - 200 < 0 Then
                        tktlimit = Val(tmparr1(4)) + 2400 - 200
                        Dim tmpdate As DateTime = DateValue(formatdate(tktlimit2))

                        Dim preday As DateTime = tmpdate.AddDays(-1)
                        tktlimit2 = preday.ToString("yyyy-MM-dd")

                        ' Rebuilds the date as two-digit day, changemon's form of the month and
                        ' two-digit year, taken by position from the yyyy-MM-dd text.
                        tktlimit2 = Mid(tktlimit2, 9, 2) + changemon(Mid(tktlimit2, 6, 2)) + Mid(tktlimit2, 3, 2)
                    End If
                    ' Restores the leading zero lost to Val: "0300" gives 100, padded to 0100.
                    If tktlimit.Length < 4 Then
                        tktlimit = tktlimit.PadLeft(4, "0")
                    End If

                    tktlimittxt.Text = tktlimit + "/" + tktlimit2

                End If

                ' Drops the first three characters, the "ss:" prefix that Button1_Click writes
                ' before the flight field.
                Item1 = ListView1.Items.Add(Strings.Right(tmparr1(0), Len(tmparr1(0)) - 3))
                Item1.SubItems.Add(tmparr1(1))
                Item1.SubItems.Add(tmparr1(2))
                Item1.SubItems.Add(tmparr1(3))
                Item1.SubItems.Add(tmparr1(4))
            Next
        Next

    End Sub

    ''' <summary>
    ''' Clear also removes the columns, so they are added again on every call; their order must
    ''' match the SubItems indexes used in Button1_Click and doss.
    ''' </summary>
    Private Sub clearlistv1()

        ListView1.Clear()
        ListView1.View = View.Details
        ListView1.FullRowSelect = True  '设置整行选中方式 
        ListView1.Columns.Add("航班号")
        ListView1.Columns.Add("舱位")
        ListView1.Columns(1).Width = 40
        ListView1.Columns.Add("日期")
        ListView1.Columns.Add("航程")
        ListView1.Columns.Add("时间")

    End Sub
    Private Sub clearlistv2()

        ListView2.Clear()
        ListView2.View = View.Details
        ListView2.FullRowSelect = True  '设置整行选中方式 
        ListView2.Columns.Add("旅客姓名")
        ListView2.Columns(0).Width = 100
        ListView2.Columns.Add("身份证")
        ListView2.Columns(1).Width = 150

    End Sub

    ''' <summary>
    ''' Each passengerarrlist entry is name#id, the form written by Button3_Click and Button4_Click.
    ''' </summary>
    Private Sub GetCurPassInfo()

        ListView1.HideSelection = False

        Dim Item1 As ListViewItem

        For k = 0 To passengerarrlist.Count - 1

            Dim passengerinfo() As String
            passengerinfo = Split(passengerarrlist(k), "#")

            Item1 = ListView2.Items.Add(passengerinfo(0))
            Item1.SubItems.Add(passengerinfo(1))

        Next

    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' Name and ID are both required after trimming; the pair is stored joined by "#".
        If Trim(passengertxt.Text) = "" Or Trim(idtxt.Text) = "" Then
            MessageBox.Show("旅客姓名或身份信息不能为空!")
            Exit Sub
        End If
        passengerarrlist.Add(Trim(passengertxt.Text) + "#" + Trim(idtxt.Text))
        clearlistv2()
        GetCurPassInfo()
        passengertxt.Text = ""
        idtxt.Text = ""

        Label3.Text = "旅客人数:" & passengerarrlist.Count
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("请选择要删除的航班!")
            Exit Sub
        End If

        For Each item In ListView1.SelectedItems
            ListView1.Items.Remove(item)
        Next
        ' The shared list is rebuilt from the remaining rows so it matches what is shown, with the
        ' fields joined by "*" as GetCurFltInfo splits them on the next activation.
        flightarrlist.Clear()
        For i = 0 To ListView1.Items.Count - 1
            flightarrlist.Add("#ss:" + ListView1.Items(i).SubItems(0).Text + "*" + ListView1.Items(i).SubItems(1).Text + "*" + ListView1.Items(i).SubItems(2).Text + "*" + ListView1.Items(i).SubItems(3).Text + "*" + ListView1.Items(i).SubItems(4).Text + "#")
        Next

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Grid and shared list are cleared together, so no flight reappears on the next
        ' activation.
        clearlistv1()
        flightarrlist.Clear()

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        If ListView2.SelectedItems.Count = 0 Then
            MsgBox("请选择要删除的乘客!")
            Exit Sub
        End If

        ' As in Button1_Click, rows are removed first and passengerarrlist is rebuilt from what
        ' remains, so list order follows the grid and the count label matches.
        For Each item In ListView2.SelectedItems
            ListView2.Items.Remove(item)
        Next
        passengerarrlist.Clear()
        For i = 0 To ListView2.Items.Count - 1
            passengerarrlist.Add(ListView2.Items(i).SubItems(0).Text + "#" + ListView2.Items(i).SubItems(1).Text)
        Next

        Label3.Text = "旅客人数:" & passengerarrlist.Count

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Hide()

    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Hide()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' doss is reached only when both lists hold entries and the contact, limit and office
        ' boxes are all non-empty.
        If passengerarrlist.Count > 0 And flightarrlist.Count > 0 And ctinfotxt.Text <> "" And tktlimittxt.Text <> "" And officetxt.Text <> "" Then


            doss()

        Else
            MsgBox("信息不全!")

        End If

    End Sub

    Private Sub doss()
        Dim tmpvalue As String
        Dim nmstr As String = ""
        Dim ssrstr As String = ""
        Dim ctstr As String = ""
        Dim tkstr As String = ""
        Dim i, j, k As Integer
        Dim optr As ArrayList
        Dim tmpstr As String = ""
        For i = 0 To ListView1.Items.Count - 1
            ' Each flight line requests NN plus the passenger count, so two passengers give NN2.
            ssrstr = ssrstr + "ss:" + ListView1.Items(i).SubItems(0).Text + " " + ListView1.Items(i).SubItems(1).Text + " " + ListView1.Items(i).SubItems(2).Text + " " + ListView1.Items(i).SubItems(3).Text + " NN" & ListView2.Items.Count & vbCr
        Next
        For j = 0 To ListView2.Items.Count - 1

            ' Each name gets a leading "1", so names A and B make the line "nm1A1B".
            nmstr = nmstr + "1" + ListView2.Items(j).SubItems(0).Text '以1为头的旅客信息

        Next
        optr = New ArrayList
        For i = 0 To ListView1.Items.Count - 1
            For k = 0 To ListView2.Items.Count - 1
                ' optr holds the first two characters of the flight number, so each of those
                ' prefixes gets every passenger's ID once.
                If optr.Contains(Strings.Left(ListView1.Items(i).SubItems(0).Text, 2)) = False Then
                    ' P numbers are 1-based passenger positions, matching the order of names on
                    ' the nm line.
                    tmpstr = tmpstr + "ssr foid " + Strings.Left(ListView1.Items(i).SubItems(0).Text, 2) + " HK/NI" + ListView2.Items(k).SubItems(1).Text + "/P" & k + 1 & vbCr
                End If
            Next
            ' The prefix is recorded only after all passengers of this flight are written, so the
            ' check skips it only for later flights.
            optr.Add(Strings.Left(ListView1.Items(i).SubItems(0).Text, 2))
        Next

        nmstr = "nm" + nmstr + vbCr
        ' An 11-character contact is sent as an "osi yy ctct" line; any other length uses the "ct"
        ' form.
        If ctinfotxt.Text.Length = 11 Then
            ctstr = "osi yy ctct " + ctinfotxt.Text + vbCr
        Else
            ctstr = "ct" + ctinfotxt.Text + vbCr
        End If
        tkstr = "tk tl/" + tktlimittxt.Text + "/" + officetxt.Text + vbCr

        ' "i" is sent on its own, and a 500 ms pause follows before the full block is sent.
        NowMainWin.startsocket.sendcmd("i", 0)
        System.Threading.Thread.Sleep(500)


        tmpvalue = ssrstr + nmstr + tmpstr + ctstr + tkstr + "@i"

        ' The block is echoed into the main window's text box before it goes out on the socket.
        NowMainWin.Appendtxt(tmpvalue, NowMainWin.RichtextboxEx1)
        NowMainWin.startsocket.sendcmd(tmpvalue, 0)
        ' Contact and office are saved only when they differ from the stored globals.
        If ctinfo <> ctinfotxt.Text Or officeinfo <> officetxt.Text Then
            ctinfo = ctinfotxt.Text
            officeinfo = officetxt.Text
            updatectinfo()

        End If

        ' Both shared lists are emptied, so nothing from this booking remains in them once the
        ' form is disposed.
        passengerarrlist.Clear()
        flightarrlist.Clear()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Finds the _etermconfig row whose first column equals the first tab's title, stopping at the
    ''' first empty name, and stores contact and office in columns 11 and 12. config.ini is
    ''' decrypted if present, both values are written under the section named by that title, and the
    ''' file is encrypted again.
    ''' </summary>
    Private Sub updatectinfo()
        Dim strMyPath As String
        Dim targetpath As Integer
        strMyPath = NowMainWin.TabControl1.TabPages(0).Text

        For a = 0 To UBound(_etermconfig)


            If _etermconfig(a, 0) = "" Then Exit For

            If _etermconfig(a, 0) = strMyPath Then
                targetpath = a
                Exit For
            End If

        Next
        ' Any exception is discarded, so a failed save does not stop doss from finishing.
        Try
            _etermconfig(targetpath, 11) = ctinfo
            _etermconfig(targetpath, 12) = officeinfo

            Dim myefile As New ND.DES
            Dim chkfile As System.IO.FileInfo = New System.IO.FileInfo(Application.StartupPath + "\config.ini")
            If chkfile.Exists = True Then
                myefile.DecryptFile(Application.StartupPath + "\config.ini")
            End If
            Dim tmpini As Cini = New Cini(System.Windows.Forms.Application.StartupPath & "\config.ini")

            tmpini.WriteValue(strMyPath, "CTINFO", ctinfo)
            tmpini.WriteValue(strMyPath, "OFFICEINFO", officeinfo)
            myefile.EncryptFile(Application.StartupPath + "\config.ini")
            myefile = Nothing
            tmpini = Nothing
        Catch ex As Exception

        End Try
    End Sub

End Class
