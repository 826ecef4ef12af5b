''' <summary>
''' Lets the user list, add, edit and delete keyboard shortcuts, each a key code with optional CTRL
''' and ALT flags, a command and a description. The shortcuts are held in the shared array
''' _shortcutkey and saved as sections of keyshort.ini in the application's startup folder. On load,
''' inishort builds the four list columns and showkeycode fills the list from the array. Clicking a
''' row copies it into the edit controls and remembers its ini section name in nowindex, which the
''' edit and delete buttons then act on. codetokey and keytocode translate between stored key codes
''' and the key names used in ComboBox1.
''' </summary>
Public Class ShortCut
    ''' <summary>
    ''' Ini section name (array column 5) of the row last clicked in the list; set by
    ''' ShortView1_Click and read by Button2_Click and Button3_Click.
    ''' </summary>
    Dim nowindex As String = ""
    Private Sub ShortCut_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' inishort must run first: it clears the list's items and columns alike, so showkeycode's
        ' rows are not appended to earlier ones.
        Call inishort()
        Call showkeycode()
    End Sub

    ''' <summary>
    ''' Array columns per row are "CTRL" or "" (0), "ALT" or "" (1), key code (2), command (3),
    ''' description (4) and ini section name (5); rows in use come first, so the loop stops at the
    ''' first empty command.
    ''' </summary>
    Private Sub showkeycode(Optional itemsel As String = "")
        Dim f As Integer = 0
        For i As Integer = 0 To UBound(_shortcutkey, 1)
            If _shortcutkey(i, 3) = "" Then Exit Sub
            Dim skey As String = ""
            If _shortcutkey(i, 0) = "CTRL" Then
                skey &= "CTRL+"
            End If
            If _shortcutkey(i, 1) = "ALT" Then
                skey &= "ALT+"
            End If
            ' Example: a row with "CTRL", "ALT" and 116 (Keys.F5) gets the label "CTRL+ALT+F5",
            ' the same form both buttons build for their duplicate checks and ShortView1_Click
            ' splits apart.
            skey &= codetokey(_shortcutkey(i, 2))
            ' The subitem order (command, description, section) matches the columns added by
            ' inishort; ShortView1_Click reads the section name back from subitem 3.
            Dim lt As ListViewItem = ShortView1.Items.Add(skey)
            lt.SubItems.Add(_shortcutkey(i, 3))
            lt.SubItems.Add(_shortcutkey(i, 4))
            lt.SubItems.Add(_shortcutkey(i, 5))
        Next
    End Sub

    ''' <summary>
    ''' This must stay the inverse of keytocode ("`" and "~" both name the key 192, shown as
    ''' "~"), and every name it returns must also be an entry in ComboBox1. Otherwise an edited row
    ''' would not show its key or pass the duplicate check.
    ''' </summary>
    Private Function codetokey(ByVal keycode As Integer) As String

        If keycode = Keys.Separator Then
            Return "ENTER[NUMPAD]"
        ElseIf keycode = Keys.F1 Then
            Return "F1"
        ElseIf keycode = Keys.F2 Then
            Return "F2"
        ElseIf keycode = Keys.F3 Then
            Return "F3"
        ElseIf keycode = Keys.F4 Then
            Return "F4"
        ElseIf keycode = Keys.F5 Then
            Return "F5"
        ElseIf keycode = Keys.F6 Then
            Return "F6"
        ElseIf keycode = Keys.F7 Then
            Return "F7"
        ElseIf keycode = Keys.F8 Then
            Return "F8"
        ElseIf keycode = Keys.F9 Then
            Return "F9"
        ElseIf keycode = Keys.F10 Then
            Return "F10"
        ElseIf keycode = Keys.F11 Then
            Return "F11"
        ElseIf keycode = Keys.F12 Then
            Return "F12"
        ElseIf keycode = Keys.Pause Then
            Return "PAUSE"
        ElseIf keycode = Keys.Delete Then
            Return "DEL"
        ElseIf keycode = Keys.Home Then
            Return "HOME"
        ElseIf keycode = Keys.End Then
            Return "END"
        ElseIf keycode = Keys.PageUp Then
            Return "PGUP"
        ElseIf keycode = Keys.PageDown Then
            Return "PGDN"
        ElseIf keycode = Keys.Left Then
            Return "←"
        ElseIf keycode = Keys.Right Then
            Return "→"
        ElseIf keycode = Keys.Up Then
            Return "↑"
        ElseIf keycode = Keys.Down Then
            Return "↓"
        ElseIf keycode = Keys.Escape Then
            Return "ESC"
        ElseIf keycode = Keys.Oemtilde Then
            Return "~"
        ElseIf keycode = Keys.OemMinus Then
            Return "-"
        ElseIf keycode = Keys.Oemplus Then
            Return "="
        ElseIf keycode = Keys.OemOpenBrackets Then
            Return "["
        ElseIf keycode = Keys.OemCloseBrackets Then
            Return "]"
        ElseIf keycode = Keys.OemPipe Then
            Return "\"
        Else
            ' Codes with no named case become the character with that code, so letter and digit
            ' keys show as themselves, e.g. 65 (Keys.A) gives "A" and 48 (Keys.D0) gives "0".
            Return Chr(keycode)
        End If
    End Function
    Private Function keytocode(ByVal key As String) As Integer
        If key = "ENTER[NUMPAD]" Then
            Return Keys.Separator
        ElseIf key = "F1" Then
            Return Keys.F1
        ElseIf key = "F2" Then
            Return Keys.F2
        ElseIf key = "F3" Then
            Return Keys.F3
        ElseIf key = "F4" Then
            Return Keys.F4
        ElseIf key = "F5" Then
            Return Keys.F5
        ElseIf key = "F6" Then
            Return Keys.F6
        ElseIf key = "F7" Then
            Return Keys.F7
        ElseIf key = "F8" Then
            Return Keys.F8
        ElseIf key = "F9" Then
            Return Keys.F9
        ElseIf key = "F10" Then
            Return Keys.F10
        ElseIf key = "F11" Then
            Return Keys.F11
        ElseIf key = "F12" Then
            Return Keys.F12
        ElseIf key = "PAUSE" Then
            Return Keys.Pause
        ElseIf key = "DEL" Then
            Return Keys.Delete
        ElseIf key = "HOME" Then
            Return Keys.Home
        ElseIf key = "END" Then
            Return Keys.End
        ElseIf key = "PGUP" Then
            Return Keys.PageUp
        ElseIf key = "PGDN" Then
            Return Keys.PageDown
        ElseIf key = "←" Then
            Return Keys.Left
        ElseIf key = "→" Then
            Return Keys.Right
        ElseIf key = "↑" Then
            Return Keys.Up
        ElseIf key = "↓" Then
            Return Keys.Down
        ElseIf key = "ESC" Then
            Return Keys.Escape
        ElseIf key = "~" Or key = "`" Then
            Return Keys.Oemtilde
        ElseIf key = "-" Then
            Return Keys.OemMinus
        ElseIf key = "=" Then
            Return Keys.Oemplus
        ElseIf key = "[" Then
            Return Keys.OemOpenBrackets
        ElseIf key = "]" Then
            Return Keys.OemCloseBrackets
        ElseIf key = "\" Then
            Return Keys.OemPipe
        Else
            ' A name with no case of its own is turned back into a code by Asc, which uses only
            ' its first character; "A" gives 65, the Keys value for that letter.
            Return Asc(key)
        End If
    End Function
    Private Sub TextBox1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

    End Sub

    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged


    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        If ComboBox1.Text = "" Then
            MsgBox("必须指定快捷字母!")
            Exit Sub
        End If
        ' A single-character key (a letter, digit or punctuation mark) needs CTRL or ALT, while
        ' named keys such as F5 or ESC may be used alone.
        If ComboBox1.Text.Length = 1 And CheckBox1.Checked = False And CheckBox2.Checked = False Then
            MsgBox("必须钩选控制键!")
            Exit Sub
        End If
        Try
            Dim nowkey As String = ""
            Dim opk As Integer
            Dim i As Integer
            ' nowkey is built in the same "CTRL+ALT+key" form as the list labels, so a plain
            ' string comparison finds a key that is already bound.
            If CheckBox1.Checked = True Then nowkey &= "CTRL+"
            If CheckBox2.Checked = True Then nowkey &= "ALT+"
            nowkey &= ComboBox1.Text

            Dim ini As Cini
            ' After this loop, i is the first row with an empty command, which receives the new
            ' shortcut; if every row is in use, i ends one past the last row and the writes below
            ' throw, so the failure message is shown.
            For i = 0 To UBound(_shortcutkey, 1)
                If _shortcutkey(i, 3) = "" Then Exit For
                Dim skey As String = ""
                If _shortcutkey(i, 0) = "CTRL" Then
                    skey &= "CTRL+"
                End If
                If _shortcutkey(i, 1) = "ALT" Then
                    skey &= "ALT+"
                End If
                skey &= codetokey(_shortcutkey(i, 2))
                If nowkey = skey Then
                    MsgBox("已经存在该快捷键!")
                    Exit Sub
                End If
            Next
            ' The new section number is one more than the number in the last listed row's section
            ' name, for example "SHORTCUT7" gives 8; with no rows yet it is 1.
            If i > 0 Then opk = CInt(Val(Replace(_shortcutkey(i - 1, 5), "SHORTCUT", "")) + 1) Else opk = 1
            If CheckBox1.Checked = True Then _shortcutkey(i, 0) = "CTRL"
            If CheckBox2.Checked = True Then _shortcutkey(i, 1) = "ALT"

            _shortcutkey(i, 2) = keytocode(ComboBox1.Text)
            _shortcutkey(i, 3) = Trim(TextBox1.Text)
            _shortcutkey(i, 4) = Trim(TextBox2.Text)
            _shortcutkey(i, 5) = "SHORTCUT" & opk
            ' The ini section mirrors the array row: CONTROL, SHIFTORALT, KEYCODE, CMD and DESC
            ' hold columns 0 to 4, and the section name kept in column 5 lets later edits and
            ' deletes find the section.
            ini = New Cini(Application.StartupPath & "\keyshort.ini")
            ini.WriteValue("SHORTCUT" & opk, "CONTROL", _shortcutkey(i, 0))
            ini.WriteValue("SHORTCUT" & opk, "SHIFTORALT", _shortcutkey(i, 1))
            ini.WriteValue("SHORTCUT" & opk, "KEYCODE", _shortcutkey(i, 2))
            ini.WriteValue("SHORTCUT" & opk, "CMD", _shortcutkey(i, 3))
            ini.WriteValue("SHORTCUT" & opk, "DESC", _shortcutkey(i, 4))
            ini = Nothing
            ' The array row was already updated above, so the list is rebuilt straight from it.
            Call inishort()
            Call showkeycode()
            MsgBox("添加成功!")

        Catch ex As Exception
            MsgBox("添加失败!")
        End Try


    End Sub

    ''' <summary>
    ''' The column order here sets the subitem indexes that showkeycode fills and ShortView1_Click
    ''' reads.
    ''' </summary>
    Private Sub inishort()
        ShortView1.Clear()
        ShortView1.View = View.Details
        ShortView1.FullRowSelect = True
        ShortView1.Columns.Add("快捷键")
        ShortView1.Columns(0).Width = 120
        ShortView1.Columns.Add("指令")
        ShortView1.Columns(1).Width = 120
        ShortView1.Columns.Add("描述")
        ShortView1.Columns(2).Width = 120
        ShortView1.Columns.Add("索引")
        ShortView1.Columns(3).Width = 120
    End Sub
    Private Sub ListView1_DoubleClick(sender As Object, e As System.EventArgs)

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Fills the edit controls from the clicked row so Button2 can change it or Button3 can delete
    ''' it.
    ''' </summary>
    Private Sub ShortView1_Click(sender As Object, e As System.EventArgs) Handles ShortView1.Click
        If ShortView1.SelectedItems.Count > 0 Then
            Dim keyname As String = ""
            Dim desc As String = ""
            Dim ctrl As String = ""
            Dim salt As String = ""
            nowindex = ShortView1.SelectedItems(0).SubItems(3).Text
            Dim kc As String = ShortView1.SelectedItems(0).Text
            Dim cmd As String = ShortView1.SelectedItems(0).SubItems(1).Text
            desc = ShortView1.SelectedItems(0).SubItems(2).Text
            ' A label with no "+" is a bare key, so both flags stay empty and both check boxes are
            ' cleared.
            If InStr(kc, "+") = 0 Then
                keyname = kc
            Else
                If InStr(kc, "CTRL") > 0 Then
                    ctrl = "CTRL"
                End If
                If InStr(kc, "ALT") > 0 Then
                    salt = "ALT"
                End If
                ' Example: in "CTRL+ALT+F5" the last "+" is at position 9 of 11 characters, so the
                ' right 2 characters, "F5", become the key name.
                keyname = Strings.Right(kc, Len(kc) - InStrRev(kc, "+"))
            End If
            If ctrl <> "" Then
                CheckBox1.Checked = True
            Else
                CheckBox1.Checked = False
            End If

            If salt <> "" Then
                CheckBox2.Checked = True
            Else
                CheckBox2.Checked = False
            End If

            ' The name goes back into ComboBox1, from which Button2_Click turns it into a code
            ' again with keytocode.
            ComboBox1.Text = keyname
            TextBox1.Text = cmd
            TextBox2.Text = desc
        End If
    End Sub

    Private Sub ShortView1_DoubleClick(sender As Object, e As System.EventArgs) Handles ShortView1.DoubleClick

    End Sub

    ''' <summary>
    ''' Edits the row clicked last, both in the array and in its ini section, using the same checks
    ''' as Button1_Click.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        If ComboBox1.Text = "" Then
            MsgBox("必须指定快捷字母!")
            Exit Sub
        End If
        If ComboBox1.Text.Length = 1 And CheckBox1.Checked = False And CheckBox2.Checked = False Then
            MsgBox("必须钩选控制键!")
            Exit Sub
        End If
        Try
            Dim nowkey As String = ""
            ' Stays -1 when no listed row is the clicked one (none was clicked, or it has been
            ' deleted), and the edit then fails before it changes anything.
            Dim opk As Integer = -1
            If CheckBox1.Checked = True Then nowkey &= "CTRL+"
            If CheckBox2.Checked = True Then nowkey &= "ALT+"
            nowkey &= ComboBox1.Text
            For i As Integer = 0 To UBound(_shortcutkey, 1)
                If _shortcutkey(i, 3) = "" Then Exit For
                Dim skey As String = ""
                If _shortcutkey(i, 0) = "CTRL" Then
                    skey &= "CTRL+"
                End If
                If _shortcutkey(i, 1) = "ALT" Then
                    skey &= "ALT+"
                End If
                skey &= codetokey(_shortcutkey(i, 2))
                ' The clicked row itself is excluded, so saving it with its key unchanged is not
                ' reported as a duplicate.
                If nowkey = skey And _shortcutkey(i, 5) <> nowindex Then
                    MsgBox("已经存在该快捷键!")
                    Exit Sub
                End If
                If _shortcutkey(i, 5) = nowindex Then
                    opk = i
                End If
            Next

            ' Unlike adding, an unchecked box writes "", so clearing CTRL or ALT on an existing
            ' shortcut takes effect.
            If CheckBox1.Checked = True Then _shortcutkey(opk, 0) = "CTRL" Else _shortcutkey(opk, 0) = ""
            If CheckBox2.Checked = True Then _shortcutkey(opk, 1) = "ALT" Else _shortcutkey(opk, 1) = ""

            _shortcutkey(opk, 2) = keytocode(ComboBox1.Text)
            _shortcutkey(opk, 3) = Trim(TextBox1.Text)
            _shortcutkey(opk, 4) = Trim(TextBox2.Text)

            ' Writes go to the section named by nowindex, the one the row came from, so the
            ' existing ini entry is overwritten rather than a new section added.
            Dim ini As New Cini(Application.StartupPath & "\keyshort.ini")
            ini.WriteValue(nowindex, "CONTROL", _shortcutkey(opk, 0))
            ini.WriteValue(nowindex, "SHIFTORALT", _shortcutkey(opk, 1))
            ini.WriteValue(nowindex, "KEYCODE", _shortcutkey(opk, 2))
            ini.WriteValue(nowindex, "CMD", _shortcutkey(opk, 3))
            ini.WriteValue(nowindex, "DESC", _shortcutkey(opk, 4))
            ini = Nothing
            Call inishort()
            Call showkeycode()
            MsgBox("修改成功!")
        Catch ex As Exception
            MsgBox("修改失败!")
        End Try

    End Sub

    Private Sub ShortView1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ShortView1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Removes the clicked row's ini section and then calls getkeyfun before rebuilding the list;
    ''' this method does not change _shortcutkey itself, and the list is filled only from that
    ''' array.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Try
            Dim ini As New Cini(Application.StartupPath & "\keyshort.ini")
            ini.RemoveSection(nowindex)
            Call getkeyfun()
            Call inishort()
            Call showkeycode()
            MsgBox("删除成功!")
        Catch ex As Exception
            MsgBox("删除失败!")
        End Try
    End Sub
End Class
