' A small recursive arithmetic evaluator, interop structures and callback types for MainWin, and
' several of the form's event handlers. Calc.Compute first has ChkSpc expand function names and
' constants into numbers, with SearchSpecialOp calling Compute back for each bracketed argument.
' Compute then splits the text at the rightmost top-level operator of the lowest precedence and
' recurses on both halves. The structures copy Win32 layouts, with explicit-layout structures
' standing in for C unions. The handlers save WebBrowser3's page as an .mht file, draw ListBox1
' and pass keys to RichtextboxEx1, and store the CMDTIP setting in 3in1.ini.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Partial Public Class MainWin
    Inherits System.Windows.Forms.Form


    Class Calc
        ''' <summary>
        ''' Longer names come before the shorter names they contain ("asin" before "sin", "sec"
        ''' before "e"). Because ChkSpc restarts from the top after each replacement, "e" and "pi"
        ''' are only searched once no function name is left in the text.
        ''' </summary>
        Private Shared spop() As String = {"asin", "acos", "atan", "csc", "sec", "cot", "sin", "cos", "tan", "lg", "ln", "abs", "rnd", "sqrt", "e", "pi"}

        ''' <summary>
        ''' Precedence comes from the order of the scans: + and - are split first, then * and /,
        ''' then ^. Each scan splits at the rightmost match, so operators group to the left. For
        ''' example "1+2*3" splits at "+" into 1 + Compute("2*3") = 7.
        ''' </summary>
        Public Shared Function Compute(ByVal expression As String) As Double
            expression = ChkSpc(expression) '特殊字符处理，如e会转化为2.718...
            ' The second pass lowercases any "E" exponent that number text spliced in by the first
            ' pass may carry. "1E-05" becomes "1e-05" and then "1*10^-05".
            expression = ChkSpc(expression)

            ' Brackets are stripped only when the first "(" closes at the last character.
            ' "(1)+(2)" fails WrappedInBrackets and goes to the scans instead.
            If Mid(expression, 1, 1) = "(" AndAlso Mid(expression, expression.Length, 1) = ")" AndAlso WrappedInBrackets(expression) Then
                Compute = Compute(Mid(expression, 2, expression.Length - 2)) '如果最外层有括号，则将括号去掉后直接计算
                Exit Function
            ElseIf InStrCount(expression, {"+", "-", "*", "/", "^"}) = 0 Then
                ' Val("") is 0, which makes a leading sign unary: "-5" splits into Compute("") -
                ' Compute("5") = -5.
                Compute = Val(expression) '没有运算操作符斌有括号，则为数值
                Exit Function
            End If
            ' Scanning leftward, ")" lowers the count and "(" raises it, so 0 means the character
            ' lies outside every bracket. The count carries into the later scans, and a full pass
            ' over balanced brackets leaves it at 0 again.
            Dim sign As Integer = 0 '括号标记
            Dim sg As String = ""
            Dim s As Char
            For i = expression.Length To 1 Step -1 '扫描符号
                s = Mid(expression, i, 1)
                Select Case s
                    Case "(" : sign = sign + 1
                    Case ")" : sign = sign - 1
                    Case "+"
                        If sign = 0 Then
                            ' A "+" right after "^" belongs to the exponent, as in "10^+20" from a
                            ' "1E+20" value, so it is not split here.
                            If i > 1 AndAlso Mid(expression, i - 1, 1) = "^" Then
                            Else
                                Compute = Compute(Mid(expression, 1, i - 1)) + Compute(Mid(expression, i + 1, expression.Length - i))
                                Exit Function
                            End If
                        End If
                    Case "-"
                        If sign = 0 Then
                            ' A minus right after *, / or ^ signs the operand that follows: "2*-3"
                            ' reaches the * scan and gives 2*(0-3) = -6.
                            If i > 1 AndAlso InStr("^*/", Mid(expression, i - 1, 1)) > 0 Then
                            Else
                                ' Splitting at the rightmost minus keeps subtraction left-grouped:
                                ' "8-3-2" is Compute("8-3") - Compute("2") = 3.
                                Compute = Compute(Mid(expression, 1, i - 1)) - Compute(Mid(expression, i + 1, expression.Length - i))
                                Exit Function
                            End If
                        End If
                End Select
            Next
            Dim ss As Char
            For i = expression.Length To 1 Step -1 '扫描符号
                ss = Mid(expression, i, 1)
                Select Case ss
                    Case "(" : sign = sign + 1
                    Case ")" : sign = sign - 1
                    Case "*"
                        If sign = 0 Then
                            ' The rightmost split keeps division left-grouped as well: "8/4/2" is
                            ' Compute("8/4") / Compute("2") = 1.
                            Compute = Compute(Mid(expression, 1, i - 1)) * Compute(Mid(expression, i + 1, expression.Length - i))
                            Exit Function
                        End If
                    Case "/"
                        If sign = 0 Then
                            ' This is Double division, so a zero divisor gives Infinity or NaN
                            ' rather than an exception.
                            Compute = Compute(Mid(expression, 1, i - 1)) / Compute(Mid(expression, i + 1, expression.Length - i))
                            Exit Function
                        End If
                End Select
            Next
            For i = expression.Length To 1 Step -1 '乘幂
                s = Mid(expression, i, 1)
                Select Case s
                    Case "(" : sign = sign + 1
                    Case ")" : sign = sign - 1
                    Case "^"
                        If sign = 0 Then
                            ' The rightmost "^" is split too: "2^3^2" is Compute("2^3") ^
                            ' Compute("2") = 64.
                            Compute = (Compute(Mid(expression, 1, i - 1)) ^ Compute(Mid(expression, i + 1, expression.Length - i)))
                            Exit Function
                        End If
                End Select
            Next
        End Function

        ''' <summary>
        ''' Returns True only when the bracket depth never falls back to 0 before the last
        ''' character, i.e. when the opening bracket is matched by the final one. "((1)+2)" gives
        ''' True and "(1)+(2)" gives False at its third character.
        ''' </summary>
        Private Shared Function WrappedInBrackets(ByVal sourceString As String) As Boolean
            Dim depth As Integer = 0
            ' The loop stops short of the last character, the closing bracket that Compute has
            ' already checked.
            For index = 1 To sourceString.Length - 1
                Select Case Mid(sourceString, index, 1)
                    Case "(" : depth += 1
                    Case ")" : depth -= 1
                End Select
                If depth = 0 Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Sums the hits of every listed character: "1+2-3" with {"+","-"} gives 2. Compute only
        ''' tests the result against 0.
        ''' </summary>
        Private Shared Function InStrCount(ByVal sourceString As String, ByVal chr() As Char) As Integer '返回指定字符串中的任意字符出现的次数
            Dim count As Integer = 0
            For Each c As Char In chr
                For index = 1 To sourceString.Length
                    If Mid(sourceString, index, 1) = c Then
                        count += 1
                    End If
                Next
            Next
            InStrCount = count
        End Function

        ''' <summary>
        ''' Each hit drops the text up to and including the first character of the match, so
        ''' overlapping matches count: "aaa" with "aa" gives 2.
        ''' </summary>
        Private Shared Function InStrCount(ByVal sourceString As String, ByVal str As String) As Integer '返回指定的字符串出现的次数
            Dim count As Integer = 0
            Do
                If InStr(sourceString, str) = 0 Then
                    Exit Do
                Else
                    sourceString = Microsoft.VisualBasic.Right(sourceString, sourceString.Length - InStr(sourceString, str))
                    count += 1
                End If
            Loop
            InStrCount = count
        End Function

        Private Shared Function ChkSpc(ByVal sourceString As String) As String '字符串特殊处理函数，如e会转化为2.718...
            sourceString = sourceString.ToLower
' After each replacement the search restarts at the first name, so every occurrence is expanded.
' Each pass removes one name, which ends the loop.
chk:        For Each o As String In spop
                If InStr(sourceString, o) > 0 Then
                    sourceString = SearchSpecialOp(sourceString, o)
                    GoTo chk
                End If
            Next
            Return sourceString
        End Function

        ''' <summary>
        ''' Replaces only the first occurrence of op with its numeric value. ChkSpc calls it again
        ''' for the others.
        ''' </summary>
        Private Shared Function SearchSpecialOp(ByVal sourceString As String, ByVal op As String) As String '查找并计算特殊操作符，如e、sin、pi
            Dim sign As Integer = 0 '括号标记
            Select Case op
                Case "sin", "cos", "tan", "csc", "sec", "cot", "asin", "acos", "atan", "lg", "ln", "abs", "rnd", "sqrt"
                    Dim index As Integer = InStr(sourceString, op)
                    ' The argument is taken to start just after the name, with the name's own "("
                    ' at index + op.Length. The scan runs until that bracket closes.
                    For j = index + op.Length To sourceString.Length
                        Select Case Mid(sourceString, j, 1)
                            Case "(" : sign += 1
                            Case ")"
                                sign -= 1
                                If sign = 0 Then
                                    ' For "2+sqrt(9)", index is 3, the ")" at j = 9 closes the
                                    ' bracket, and the argument is Mid(s, 8, 1) = "9". The result
                                    ' is 3, so the text becomes "2+3".
                                    Dim v1 As Double = Compute(Mid(sourceString, index + op.Length + 1, j - (index + op.Length + 1)))
                                    Dim v2 As Double
                                    Select Case op
                                        ' Math.Sin, Cos and Tan take radians.
                                        Case "sin" : v2 = Math.Sin(v1)
                                        Case "cos" : v2 = Math.Cos(v1)
                                        Case "tan" : v2 = Math.Tan(v1)
                                        Case "csc" : v2 = 1 / Math.Sin(v1)
                                        Case "sec" : v2 = 1 / Math.Cos(v1)
                                        Case "cot" : v2 = 1 / Math.Tan(v1)
                                        Case "asin" : v2 = Math.Asin(v1)
                                        Case "acos" : v2 = Math.Acos(v1)
                                        Case "atan" : v2 = Math.Atan(v1)
                                        Case "lg" : v2 = Math.Log10(v1)
                                        Case "ln" : v2 = Math.Log(v1)
                                        Case "abs" : v2 = Math.Abs(v1)
                                        ' Rnd returns a value in [0, 1), so "rnd(10)" yields a
                                        ' number in [0, 10).
                                        Case "rnd" : v2 = Rnd() * v1
                                        Case "sqrt" : v2 = Math.Sqrt(v1)
                                    End Select
                                    ' Concatenating v2 turns the Double into text. Very large or
                                    ' small results come out like "1E-05", which the second ChkSpc
                                    ' pass in Compute expands.
                                    SearchSpecialOp = Mid(sourceString, 1, index - 1) & v2 & Mid(sourceString, j + 1, sourceString.Length - j)
                                    Exit Function
                                End If
                        End Select
                    Next
                    ' Without a closed bracket the name is dropped, so "2+sqrt" is "2+".
                    SearchSpecialOp = Mid(sourceString, 1, index - 1) & Mid(sourceString, index + op.Length)
                Case "e", "pi"
                    Dim index = InStr(sourceString, op)
                    Dim v As String
                    Select Case (op)
                        ' An "e" right after a digit is read as a decimal exponent: "2e3" becomes
                        ' "2*10^3" = 2000. Any other "e" becomes the constant.
                        Case "e" : v = (IIf(index > 1 AndAlso Mid(sourceString, index - 1, 1) Like "#", "*10^", Math.E.ToString))
                        Case "pi" : v = Math.PI
                    End Select
                    ' The text before and after the name is kept around the inserted value: "2*pi"
                    ' becomes "2*" followed by the digits of Math.PI.
                    SearchSpecialOp = Mid(sourceString, 1, index - 1) & v & Mid(sourceString, index + op.Length, sourceString.Length - index - op.Length + 1)
                Case Else
                    Exit Function
            End Select
        End Function

    End Class

    ''' <summary>
    ''' Two 32-bit integers, 8 bytes in all. They form the position field of DevModeDisplayFields.
    ''' </summary>
    Public Structure POINTL
        Dim x As Int32
        Dim y As Int32
    End Structure
    ''' <summary>
    ''' CharSet.Unicode makes each ByValTStr an inline run of 32 UTF-16 characters. Win32 expects
    ''' the caller to set dmSize to the structure's size before passing it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> Public Structure DEVMODEW
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public dmDeviceName As String
        Public dmSpecVersion As UInt16
        Public dmDriverVersion As UInt16
        Public dmSize As UInt16
        Public dmDriverExtra As UInt16
        Public dmFields As UInt32
        ''' <summary>
        ''' An overlay of the printer fields and the display fields, as in the C union of DEVMODEW.
        ''' </summary>
        Public PrinterOrDisplay As DevModePrinterOrDisplay
        Public dmColor As Short
        Public dmDuplex As Short
        Public dmYResolution As Short
        Public dmTTOption As Short
        Public dmCollate As Short
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public dmFormName As String
        Public dmLogPixels As UInt16
        Public dmBitsPerPel As UInt32
        Public dmPelsWidth As UInt32
        Public dmPelsHeight As UInt32
        ''' <summary>
        ''' Two UInt32 views of the same 4 bytes.
        ''' </summary>
        Public DisplayFlagsOrNup As DevModeDisplayFlagsOrNup
        Public dmDisplayFrequency As UInt32
        Public dmICMMethod As UInt32
        Public dmICMIntent As UInt32
        Public dmMediaType As UInt32
        Public dmDitherType As UInt32
        Public dmReserved1 As UInt32
        Public dmReserved2 As UInt32
        Public dmPanningWidth As UInt32
        Public dmPanningHeight As UInt32

    End Structure

    ''' <summary>
    ''' Printer fields and display fields share the same 16 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)> Public Structure DevModePrinterOrDisplay
        <FieldOffset(0)> Public Printer As DevModePrinterFields
        <FieldOffset(0)> Public Display As DevModeDisplayFields

    End Structure
    ''' <summary>
    ''' Eight Shorts, 16 bytes, matching the size of DevModeDisplayFields at the same offset.
    ''' </summary>
    Public Structure DevModePrinterFields
        Dim dmOrientation As Short
        Dim dmPaperSize As Short
        Dim dmPaperLength As Short
        Dim dmPaperWidth As Short
        Dim dmScale As Short
        Dim dmCopies As Short
        Dim dmDefaultSource As Short
        Dim dmPrintQuality As Short

    End Structure
    ''' <summary>
    ''' POINTL (8 bytes) plus two UInt32s (8 bytes) make 16 bytes.
    ''' </summary>
    Public Structure DevModeDisplayFields
        Dim dmPosition As POINTL
        Dim dmDisplayOrientation As UInt32
        Dim dmDisplayFixedOutput As UInt32

    End Structure
    <StructLayout(LayoutKind.Explicit)> Public Structure DevModeDisplayFlagsOrNup
        <FieldOffset(0)> Public dmDisplayFlags As UInt32
        <FieldOffset(0)> Public dmNup As UInt32

    End Structure
    ''' <summary>
    ''' The strings are marshaled as pointers to wide strings. Win32 expects cbSize to hold the
    ''' structure's size.
    ''' </summary>
    Public Structure DOCINFOW
        Dim cbSize As Int32
        <MarshalAs(UnmanagedType.LPWStr)> Public lpszDocName As String
        <MarshalAs(UnmanagedType.LPWStr)> Public lpszOutput As String
        <MarshalAs(UnmanagedType.LPWStr)> Public lpszDatatype As String
        Dim fwType As UInt32
    End Structure
    Private Structure PARAFORMAT2
        Dim cbSize As Int32
        Dim dwMask As UInt16
        Dim wNumbering As Short
        Dim wReserved As Short
        Dim dxStartIndent As Int32
        Dim dxRightIndent As Int32
        Dim dxOffset As Int32
        Dim wAlignment As Short
        Dim cTabCount As Short

        ''' <summary>
        ''' The marshaler copies exactly 32 Int32 values inline, so the array must have 32 elements
        ''' when the structure is marshaled.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=32)> _
        Dim rgxTabs() As Int32
        Dim dySpaceBefore As Int32
        Dim dySpaceAfter As Int32
        Dim dyLineSpacing As Int32
        Dim sStyle As Short
        Dim bLineSpacingRule As Byte
        Dim bOutlineLevel As Byte
        Dim wShadingWeight As Short
        Dim wShadingStyle As Short
        Dim wNumberingStart As Short
        Dim wNumberingStyle As Short
        Dim wNumberingTab As Short
        Dim wBorderSpace As Short
        Dim wBorderWidth As Short
        Dim wBorders As Short
    End Structure

    Public Delegate Sub AppendtxtCallBack(ByVal txt As String, ByVal c As RichtextboxEx)
    Public Delegate Sub BKCallBack(ByVal colors As System.Drawing.Color, ByVal c As RichtextboxEx)
    Public Delegate Sub ChangeTabTitleCallBack(ByVal title As String)
    Public Delegate Sub SKCLOSECallBack(ByVal c As RichtextboxEx, ByVal d As ToolStripSplitButton, ByVal e As ToolStripButton)
    Public Delegate Sub PauselabelCallBack(ByVal cmdn As String)
    ''' <summary>
    ''' Holds a browser and a delegate together, so both travel as one object.
    ''' </summary>
    Public Class WBC
        Public _wb As WebBrowser
        Public _del1 As System.Delegate
        Public Sub New(ByVal wb As WebBrowser, ByVal del1 As System.Delegate)
            _wb = wb
            _del1 = del1
        End Sub
    End Class
    ''' <summary>
    ''' Holds a browser and a URL together, so both travel as one object.
    ''' </summary>
    Public Class WBA
        Public _wb As ExtendedWebBrowser
        Public _url As String
        Public Sub New(ByVal wb As ExtendedWebBrowser, ByVal url As String)
            _wb = wb
            _url = url
        End Sub
    End Class

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The save runs only while the button carries this caption.
        If Me.Button3.Text = "保存行程单" Then
            Dim outtxt As String = ""
            With Me.SaveFileDialog1
                .AddExtension = True
                .DefaultExt = "mht"
                .Filter = "Web文档(*.mht)|*.mht"
                .Title = "文件保存到"
                .FileName = Me.TextBox1.Text
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    outtxt = .FileName
                    Dim htmltxt As String = Me.WebBrowser3.DocumentText
                    ' CreateMHTMLBody in SavePage reads from a file path, so the current page text
                    ' is written to temp\temp.html first. False overwrites that file rather than
                    ' appending to it.
                    My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\temp\temp.html", htmltxt, False)
                    SavePage(Application.StartupPath & "\temp\temp.html", outtxt)
                End If
            End With
        End If

    End Sub
    Private Sub SavePage(ByVal url As String, ByVal filepath As String)
        Const CLS_STREAM As String = "00000566-0000-0010-8000-00AA006D2EA4"
        Const CLS_MESSAGE As String = "CD000001-8B95-11D1-82DB-00C04FB1625D"
        Dim objMessage As CDO.Message = New CDO.Message
        ' cdoSuppressNone leaves every resource the page references in the MHTML body.
        Call objMessage.CreateMHTMLBody(url, CDO.CdoMHTMLFlags.cdoSuppressNone, "", "")
        Dim objStream As New ADODB.Stream
        With objStream
            .Type = ADODB.StreamTypeEnum.adTypeText
            .Charset = "gb2312"
            ' The stream has to be open before SaveToObject can write the message into it. The
            ' gb2312 charset then governs how the text is written to disk.
            .Open()
            objMessage.DataSource.SaveToObject(objStream, "_Stream")
            .SaveToFile(filepath, ADODB.SaveOptionsEnum.adSaveCreateOverWrite) '保存
        End With
    End Sub
    Private Sub triptranslateToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles triptranslateToolStripMenuItem.Click
        sdtranslate.Show()
        ' Select gives the form focus after Show, including when it was already open.
        sdtranslate.Select()
    End Sub

    Private Sub ListBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem

        ' An empty list with the focus is drawn with index -1: there is no row to draw.
        If e.Index < 0 Then Exit Sub
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            e.Graphics.DrawRectangle(System.Drawing.Pens.Blue, e.Bounds.Left, e.Bounds.Top, e.Bounds.Width - 1, e.Bounds.Height - 1)
            Dim test As New Rectangle(e.Bounds.Left, e.Bounds.Top, e.Bounds.Width, e.Bounds.Height)
            e.Graphics.FillRectangle(System.Drawing.Brushes.Blue, test)
            ' Selected rows are filled blue and their text is drawn in the background colour.
            e.Graphics.DrawString(sender.Items(e.Index).ToString(), e.Font, New SolidBrush(e.BackColor), e.Bounds)
        Else
            Dim test As New Rectangle(e.Bounds.Left, e.Bounds.Top, e.Bounds.Width, e.Bounds.Height)
            e.Graphics.FillRectangle(New SolidBrush(e.BackColor), test)
            ' Items beginning with "猜" are drawn in red.
            If Strings.Left(ListBox1.Items.Item(e.Index).ToString, 1) = "猜" Then
                e.Graphics.DrawString(sender.Items(e.Index).ToString(), e.Font, New SolidBrush(Color.Red), e.Bounds)
            Else
                e.Graphics.DrawString(sender.Items(e.Index).ToString(), e.Font, New SolidBrush(e.ForeColor), e.Bounds)
            End If
            e.DrawFocusRectangle()
        End If
    End Sub
    Private Sub ListBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
        ' Up and Down stay with the list for moving the selection, and Enter takes the selected
        ' entry through GetCmdStr.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.Enter Then
            If e.KeyCode = Keys.Enter Then
                e.Handled = False
                GetCmdStr()
            Else
                e.Handled = False
            End If
        Else
            Me.RichtextboxEx1.Focus()
            ' Any other key moves focus to RichtextboxEx1 and is then replayed there. BeginInvoke
            ' queues the replay until this handler has returned.
            Me.RichtextboxEx1.BeginInvoke(New transferkeycallback(AddressOf transferkey), e.KeyValue)
        End If
    End Sub
    Private Sub transferkey(ByVal num As Integer)
        Debug.WriteLine(num)

        ' The key's virtual-key code is sent as a WM_CHAR character code. For letter keys this is
        ' the uppercase letter, so the A key gives 65.
        SendMessageW(Me.RichtextboxEx1.Handle, WM_CHAR, num, 0)

    End Sub
    Private Sub ListBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseClick
        GetCmdStr()
    End Sub
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        Dim ini = New Cini(Application.StartupPath & "\3in1.ini")

        ' _cmdtip is set before allclass runs in both branches, so allclass sees the new value.
        ' The same value is also stored under OTHS/CMDTIP in 3in1.ini.
        If Me.CheckBox3.Checked Then
            _cmdtip = "1"
            ini.WriteValue("OTHS", "CMDTIP", "1")
            allclass()
        Else
            _cmdtip = "0"
            ini.WriteValue("OTHS", "CMDTIP", "0")
            allclass()
        End If
    End Sub
    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        ' Process.Start with a URL can start no browser under Mono (it throws), so the page opens in
        ' the program's own web tab, as 关于 does.
        webnav(helphomeurl)
        TabControl1.SelectedTab = TabPage2
    End Sub
End Class
