' Holds the program's shared state as public module fields and provides the entry point, the
' loaders that fill that state from files beside the executable, and helpers for date text, ticket
' number ranges, printers and a rich-text marker character. Main creates MainWin and runs it. Each
' loader reads one file (config.ini through a decrypted temporary copy, font.ini, keyshort.ini,
' taskinfo.ini, 3in1.ini, idinfo.dat or msl.ini) and writes the values into public fields or fixed
' 1000-row arrays that any code can read. ReplaceTrg and AppendTextTrg read nowfont, _fontsize and
' _fontcolor, so their output follows whatever GetFont or the field initializers last set.
Imports System.IO
Imports System.Drawing.Printing
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Management
Imports System.Data.OleDb
Imports System.Security

Module Module1
    ''' <summary>
    ''' Untyped, so it holds an Object and every call on it is resolved at run time; InitDictinary
    ''' fills it with a COM dictionary.
    ''' </summary>
    Public d
    ''' <summary>
    ''' localip is written only by GetLocalIp and stays Nothing until that runs.
    ''' </summary>
    Public nowreceiptdata As String
    Public localip As String
    ''' <summary>
    ''' Flags for CreateFile in printbylpt; the two access flags are combined with Or to open the
    ''' port for both reading and writing.
    ''' </summary>
    Public Const GENERIC_READ As Int32 = &H80000000
    Public Const GENERIC_WRITE As Int32 = &H40000000
    Public Const OPEN_EXISTING As Int32 = 3
    ''' <summary>
    ''' Passed to MultiByteToWideChar by SetTriangle so low control bytes convert to visible glyph
    ''' characters.
    ''' </summary>
    Public Const MB_USEGLYPHCHARS As Integer = 4

    ' The one caller sends WM_CHAR with lParam 0. lParam is a plain Integer because Mono cannot marshal
    ' an Object (a VARIANT).
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' ANSI entry point; printbylpt passes a port name such as "LPT1" and treats a returned handle
    ''' of -1 as failure to open.
    ''' </summary>
    Public Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As IntPtr

    ''' <summary>
    ''' The empty body is never run: DllImport makes the runtime call the native user32 function
    ''' instead. ShowCaret below follows the same pattern.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="CreateCaret", CharSet:=CharSet.Auto, SetLastError:=True)>
    <SecurityCritical()>
    <SuppressUnmanagedCodeSecurity()>
    Public Function CreateCaret(ByVal hwnd As IntPtr, ByVal hbitmap As IntPtr, ByVal width As Integer, ByVal height As Integer) As Boolean
    End Function

    <DllImport("user32.dll", EntryPoint:="ShowCaret", CharSet:=CharSet.Auto, SetLastError:=True)>
    <SuppressUnmanagedCodeSecurity()>
    <SecurityCritical()>
    Public Function ShowCaret(ByVal hwnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Two further user32 message declarations with different lParam types, so the same Windows
    ''' message can be sent with a string pointer or a plain integer.
    ''' </summary>
    Public Declare Function SendMessageA Lib "user32" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Public Declare Function SendMessageW Lib "user32" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' lpWideCharStr is an output buffer; passing Nothing with a count of 0 asks only for the
    ''' required length, which SetTriangle relies on in its first call.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="MultiByteToWideChar")>
    Public Function MultiByteToWideChar(ByVal CodePage As UInteger, ByVal dwFlags As UInteger, <[In](), MarshalAs(UnmanagedType.LPStr)> ByVal lpMultiByteStr As String, ByVal cbMultiByte As Integer, <Out(), MarshalAs(UnmanagedType.LPWStr)> ByVal lpWideCharStr As Text.StringBuilder, ByVal cchWideChar As Integer) As Integer
    End Function

    ''' <summary>
    ''' Printer, invoice-number, paper and agent settings below are all written by get3in1info from
    ''' 3in1.ini.
    ''' </summary>
    Public islpt As Boolean
    Public lptno As String
    Public leftblank As String
    Public topblank As String
    Public cpnr As Boolean
    Public exepath As String = ""
    Public beginno As String
    Public endno As String
    Public nowno As String
    Public paperheight As String
    Public paperwidth As String
    Public invoicelang As String
    Public invoiceformat As String
    Public showprice As Boolean
    Public showlocalagent As Boolean
    Public ticketagent As String
    Public agentaddress As String
    Public agenttel As String
    Public agentfax As String
    Public agentlogo As String
    Public agentdesc As String
    ''' <summary>
    ''' Indexed (row, column); 1000 rows of 15 columns. GetConfig replaces it with a 1000 × 14 array
    ''' and writes one row per INI section in section order.
    ''' </summary>
    Public _etermconfig(999, 14) As String
    ''' <summary>
    ''' One row per section of keyshort.ini, filled by getkeyfun; column 5 holds the section name
    ''' itself.
    ''' </summary>
    Public _shortcutkey(999, 5) As String
    ''' <summary>
    ''' SMS credentials and signature, read from the SMS section of 3in1.ini.
    ''' </summary>
    Public _nowsmsuser As String = ""
    Public _nowsmspass As String = ""
    Public _nowsmssign As String = ""
    Public _nowtailtxt As String = ""
    ''' <summary>
    ''' Colours are kept as text of a signed 32-bit ARGB value; the integer initializers are
    ''' converted to strings implicitly.
    ''' </summary>
    Public _backcolor As String = -16777216
    ''' <summary>
    ''' ReplaceTrg turns this back into a colour with Color.FromArgb(Val(...)): -16711936 is
    ''' &amp;HFF00FF00, fully opaque with green 255 and red and blue 0.
    ''' </summary>
    Public _fontcolor As String = -16711936
    Public _cabinAcolor As String = -16711681
    Public _cabinBcolor As String = -4144960
    Public _pnrcolor As String = -16711681
    Public _fontsize As String = 12
    ''' <summary>
    ''' Grows one element per line in GetMyServerList; remains Nothing if that file has no lines.
    ''' </summary>
    Public myserverlist() As String
    ''' <summary>
    ''' Window size from font.ini; Val gives 0 when either key is missing.
    ''' </summary>
    Public wininiwidth As Integer
    Public wininiheight As Integer
    ''' <summary>
    ''' Set from the OTHS section of 3in1.ini; _formatavs falls back to "AV/H/" when empty.
    ''' </summary>
    Public _formatavs As String = ""
    Public _formatave As String = ""
    ''' <summary>
    ''' Only the exact text "1" makes allclass return its full list.
    ''' </summary>
    Public _cmdtip As String = ""
    Public _nocabincolor As Boolean = False
    Public updateserverurl As String = ""
    Public opengpurl As String = ""
    Public helphomeurl As String = ""
    Public helpsiteurl As String = ""
    Public def_printer As String = ""
    Public NowMainWin As MainWin
    ''' <summary>
    ''' Holds "test" until get3in1info overwrites it with the PAPERFORMAT value, which may be empty.
    ''' </summary>
    Public paperformat As String = "test"
    ''' <summary>
    ''' 1000 rows of 18 columns; GetTaskInfo fills columns 0 to 16 per taskinfo.ini section and
    ''' never clears it first.
    ''' </summary>
    Public _eterm_catchcabin(999, 17) As String
    Public ismsl As Boolean = False
    Public overwriteMode As Boolean = True
    Public keyboardstate As Boolean = True
    Public flightarrlist As New ArrayList
    Public passengerarrlist As New ArrayList
    Public ctinfo As String = ""
    Public officeinfo As String = ""
    Public pnrcontent As String = ""
    Public isVipChecked As Boolean = False
    Public fullmode As Boolean = False
    ''' <summary>
    ''' Font name used by ReplaceTrg and AppendTextTrg for ordinary text around the marker
    ''' character.
    ''' </summary>
    Public nowfont As String = "宋体"
    ''' <summary>
    ''' Kept sorted by the MySort comparer rather than by default key order.
    ''' </summary>
    Public idlist As New SortedList(New MySort)
    ''' <summary>
    ''' GetIdInfo adds a two-column table to this DataSet and fills it from idinfo.dat.
    ''' </summary>
    Public iddata As New Data.DataSet
    ''' <summary>
    ''' Shared list that allclass clears and refills on every call, so any holder of the returned
    ''' reference sees it change.
    ''' </summary>
    Public lists As New List(Of String)
    Public nowcarrier As String = ""
    ''' <summary>
    ''' Starts as "}", the character AppendTextTrg sends and ReplaceTrg wraps in font switches;
    ''' SetTriangle replaces it with the converted glyph.
    ''' </summary>
    Public TrgCode As String = "}"
    Public Tabpage1Title As String = ""
    Public allowgbk As Boolean = False
    Public nowcmd As String = ""
    ''' <summary>
    ''' Main clears this when the first command-line argument contains "update".
    ''' </summary>
    Public needupdate As Boolean = True
    Public Uid As String = ""
    Public reged As Boolean = False
    ''' <summary>
    ''' Sets TrgCode to the glyph that code page 437 shows for control byte 16. Without
    ''' MB_USEGLYPHCHARS the byte would map to a control character instead of a visible
    ''' glyph.
    ''' </summary>
    Public Sub SetTriangle()

        Dim nLength As Integer  'Unicode 字符串的字符数    
        Dim strUnc As Text.StringBuilder 'Unicode 字符串    
        ' ChrW(16) is marshalled as one ANSI byte plus a terminating zero; because the length
        ' argument is -1 the terminator is counted, so this size query returns 2.
        nLength = MultiByteToWideChar(437, MB_USEGLYPHCHARS, ChrW(16), -1, Nothing, 0)
        ' A capacity equal to the reported length leaves room for the converted character and its
        ' terminator.
        strUnc = New Text.StringBuilder(nLength)
        nLength = MultiByteToWideChar(437, MB_USEGLYPHCHARS, ChrW(16), -1, strUnc, strUnc.Capacity)
        ' ToString stops at the terminator, so TrgCode receives the single converted character.
        TrgCode = strUnc.ToString()
    End Sub


    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for COM-based features such as the clipboard
    ''' and common dialogs.
    ''' </summary>
    <STAThread()>
    Public Sub Main(ByVal CmdArgs() As String)

        ' Has to run before any form or control is created, or those controls are drawn without
        ' visual styles.
        Application.EnableVisualStyles()

        If CmdArgs.Length > 0 Then
            ' The match ignores case and position, so "update", "/Update" or "noupdate" all clear
            ' needupdate.
            If InStr(CmdArgs(0), "update", CompareMethod.Text) > 0 Then
                needupdate = False
            End If
        End If
        NowMainWin = New MainWin

        ' Blocks here and pumps messages until NowMainWin closes; Main returns only after that.
        System.Windows.Forms.Application.Run(NowMainWin)

    End Sub
    ''' <summary>
    ''' Uses WMI to pick an address for localip; any failure in the query falls back to a fixed
    ''' address.
    ''' </summary>
    Public Sub GetLocalIp()
        Try
            ' Lists every network adapter configuration, including disabled ones, so the IPEnabled
            ' check below filters them.
            Dim Query As New ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration")  '初始化查询

            For Each Info As ManagementObject In Query.Get

                Dim IpEnabled As Boolean = CBool(Info("IPEnabled"))     '地址是否可用

                If IpEnabled Then  '地址可用

                    Dim ipList As String() = CType(Info.Item("IPAddress"), String())   '获取 IP

                    ' Overwritten for each enabled adapter, so localip ends up as the first
                    ' address of the last enabled adapter enumerated. With no enabled adapter it
                    ' keeps its previous value.
                    localip = ipList(0)

                End If

            Next

        Catch ex As Exception
            localip = "192.168.0.1"
        End Try

       
    End Sub
    ''' <summary>
    ''' Loads server connection profiles. config.ini is decrypted to configtemp.ini, read section by
    ''' section, then the temporary file is removed.
    ''' </summary>
    Public Sub GetConfig()
        Try
            Dim DES As New ND.DES
            ' DecryptFile is given config.ini as source and configtemp.ini as target; everything
            ' after it reads only the target.
            DES.DecryptFile(Application.StartupPath & "\config.ini", Application.StartupPath & "\configtemp.ini")
            Dim MyIni As Cini = New Cini(Application.StartupPath & "\configtemp.ini")


            ' A new array drops rows from an earlier load, so a config with fewer sections leaves
            ' no stale rows behind.
            _etermconfig = New String(999, 13) {}
            Dim list() As String
            ' list is filled by reference with the section names, in the order they are read.
            MyIni.ReadSections(list)

            ' Row i corresponds to the i-th section; more than 1000 sections overflow the array
            ' and the Catch below ends the loop.
            For i As Integer = 0 To UBound(list)
                _etermconfig(i, 0) = MyIni.ReadValue(list(i), "CONFIGNAME")
                _etermconfig(i, 1) = MyIni.ReadValue(list(i), "SERVER_IP")
                _etermconfig(i, 2) = MyIni.ReadValue(list(i), "PORT")
                _etermconfig(i, 3) = MyIni.ReadValue(list(i), "ISPWD")
                _etermconfig(i, 4) = MyIni.ReadValue(list(i), "USERNAME")
                _etermconfig(i, 5) = MyIni.ReadValue(list(i), "PASSWORD")
                _etermconfig(i, 6) = MyIni.ReadValue(list(i), "SECURITY")
                _etermconfig(i, 7) = MyIni.ReadValue(list(i), "BAK")
                _etermconfig(i, 8) = MyIni.ReadValue(list(i), "DEFAULT")
                _etermconfig(i, 9) = MyIni.ReadValue(list(i), "BINDIP")
                _etermconfig(i, 10) = MyIni.ReadValue(list(i), "REMEMBERPASS")
                _etermconfig(i, 11) = MyIni.ReadValue(list(i), "CTINFO")
                _etermconfig(i, 12) = MyIni.ReadValue(list(i), "OFFICEINFO")

                ' Column 13 is not read from the file; every row starts with "0" there.
                _etermconfig(i, 13) = 0
            Next

            DES = Nothing
            MyIni = Nothing

            ' Runs only after every section has been read; an exception before this line skips the
            ' delete.
            File.Delete(Application.StartupPath & "\configtemp.ini")
        Catch ex As Exception
            ' Failures are only written to debug output; the profiles already copied into
            ' _etermconfig stay in place.
            Debug.WriteLine(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Reads display colours, font size and switches from the FONT section of font.ini; every
    ''' colour and the size fall back to a built-in value when the key is empty.
    ''' </summary>
    Public Sub GetFont()
        Dim MyIni As Cini = New Cini(Application.StartupPath & "\font.ini")
        _backcolor = MyIni.ReadValue("FONT", "BACKCOLOR")
        If _backcolor = "" Then
            _backcolor = -16777216
        End If
        _fontcolor = MyIni.ReadValue("FONT", "FONTCOLOR")
        If _fontcolor = "" Then
            ' This fallback (&HFF008000, opaque green 128) differs from the field initializer, so
            ' an empty FONTCOLOR after GetFont gives a darker green than never calling GetFont.
            _fontcolor = -16744448
        End If
        _cabinAcolor = MyIni.ReadValue("FONT", "CABINACOLOR")
        If _cabinAcolor = "" Then
            _cabinAcolor = -16711681
        End If
        _cabinBcolor = MyIni.ReadValue("FONT", "CABINBCOLOR")
        If _cabinBcolor = "" Then
            _cabinBcolor = -4144960
        End If
        _pnrcolor = MyIni.ReadValue("FONT", "PNRCOLOR")
        If _pnrcolor = "" Then
            _pnrcolor = -16711681
        End If
        ' Stored as text; an empty value becomes the integer 12 converted to "12".
        _fontsize = MyIni.ReadValue("FONT", "FONTSIZE")
        If _fontsize = "" Then
            _fontsize = 12
        End If
        Dim nocabincolor As String
        nocabincolor = MyIni.ReadValue("FONT", "NOCABINCOLOR")
        ' Only a value whose number is exactly 1 turns the switch on; empty, "0", "2" or "true"
        ' all leave it off.
        If Val(nocabincolor) = 1 Then
            _nocabincolor = True
        Else
            _nocabincolor = False
        End If

        Dim allothers As String
        allothers = MyIni.ReadValue("FONT", "ALLOWGBK")
        If Val(allothers) = 1 Then
            allowgbk = True
        Else
            allowgbk = False
        End If
        ' Val reads the leading number only, so "800px" gives 800 and empty gives 0.
        wininiwidth = Val(MyIni.ReadValue("FONT", "WININIWIDTH"))
        wininiheight = Val(MyIni.ReadValue("FONT", "WININIHEIGHT"))


        MyIni = Nothing
    End Sub
    ''' <summary>
    ''' Office and agent codes read from INVOICESETUP by get3in1info.
    ''' </summary>
    Public Offcodestr As String
    Public Agentcodestr As String
    ''' <summary>
    ''' Refills the shared lists field with fixed entries and returns that same object, not a copy.
    ''' </summary>
    Public Function allclass() As List(Of String)
        lists.Clear()

        ' Exact string match: " 1" or "01" selects the short list.
        If _cmdtip = "1" Then
            ' Most entries appear twice, once ending in a space and once in a colon, so both
            ' separators after the same letters are present in the list.
            lists.Add("AB ")
            lists.Add("AB:")
            lists.Add("ADTN ")
            lists.Add("ADTN:")
            lists.Add("AI ")
            lists.Add("AI:")
            lists.Add("ADM:")
            lists.Add("ADM ")
            lists.Add("AN:")
            lists.Add("AN ")
            lists.Add("ASR:")
            lists.Add("ASR ")
            lists.Add("AV/H/")
            lists.Add("AV H/")
            lists.Add("AV H ")
            lists.Add("A H ")
            lists.Add("A H/")
            lists.Add("AUFD ")
            lists.Add("AUFD:")
            lists.Add("CBBG:")
            lists.Add("CBBG ")
            lists.Add("CVV ")
            lists.Add("CVV:")
            lists.Add("CD:")
            lists.Add("CD ")
            lists.Add("CNTZ ")
            lists.Add("CNTZ:")
            lists.Add("CO ")
            lists.Add("CO:")
            lists.Add("CS ")
            lists.Add("CS:")
            lists.Add("CT:")
            lists.Add("CT ")
            lists.Add("CVOF")
            lists.Add("CY:")
            lists.Add("CY ")
            lists.Add("CY")
            lists.Add("DBI:")
            lists.Add("DBI ")
            lists.Add("DETR ")
            lists.Add("DFSQ")
            lists.Add("DFSR")
            lists.Add("DDI")
            lists.Add("DI")
            lists.Add("DSG ")
            lists.Add("DSG:")
            lists.Add("EC")
            lists.Add("EI")
            lists.Add("ES ")
            lists.Add("ES:")
            lists.Add("ESYC:")
            lists.Add("ESYC ")
            lists.Add("ETDZ")
            lists.Add("ETRF")
            lists.Add("ETRY")
            lists.Add("ETTJ")
            lists.Add("FC:")
            lists.Add("FC ")
            lists.Add("FD:")
            lists.Add("FD ")
            lists.Add("FF ")
            lists.Add("FF:")
            lists.Add("FN:")
            lists.Add("FN ")
            lists.Add("FP ")
            lists.Add("FP:")
            lists.Add("FQTV")
            lists.Add("SSRFQTV")
            lists.Add("FV:")
            lists.Add("FV ")
            lists.Add("FY ")
            lists.Add("FY:")
            lists.Add("GN:")
            lists.Add("GN ")
            lists.Add("IETC")
            lists.Add("SSR INFT")
            lists.Add("SSR:INFT")
            lists.Add("IT:")
            lists.Add("IT ")
            lists.Add("MAPD")
            lists.Add("ML ")
            lists.Add("ML:")
            lists.Add("NFD")
            lists.Add("NFL")
            lists.Add("NFN")
            lists.Add("NFQ")
            lists.Add("NM")
            lists.Add("OI:")
            lists.Add("OI ")
            lists.Add("PAT")
            lists.Add("PFN")
            lists.Add("PRTI")
            lists.Add("PSAU")
            lists.Add("QT ")
            lists.Add("QT:")
            lists.Add("QS:")
            lists.Add("QS ")
            lists.Add("QTE")
            lists.Add("QTB")
            lists.Add("QTP")
            lists.Add("REF")
            lists.Add("RMK")
            lists.Add("RRT")
            lists.Add("RTKT")
            lists.Add("RTNM")
            lists.Add("RVAL")
            lists.Add("SA ")
            lists.Add("SA:")
            lists.Add("SD:")
            lists.Add("SD ")
            lists.Add("SS ")
            lists.Add("SEL")
            lists.Add("SHOP")
            lists.Add("SI")
            lists.Add("SIIF")
            lists.Add("SK")
            lists.Add("SMS")
            lists.Add("SN")
            lists.Add("SP")
            lists.Add("SS:")
            lists.Add("SSR ")
            lists.Add("SSR:")
            lists.Add("SSR FOID")
            lists.Add("SSR DOCS")
            lists.Add("SSR:FOID")
            lists.Add("SSR:DOCS")
            lists.Add("SSR OTHS")
            lists.Add("OSI ")
            lists.Add("OSI:")
            lists.Add("TC")
            lists.Add("TEL")
            lists.Add("TI")
            lists.Add("TK ")
            lists.Add("TK:")
            lists.Add("TK/")
            lists.Add("TKNE")
            lists.Add("SSR TKNE")
            lists.Add("SSR:TKNE")
            lists.Add("TKTV")
            lists.Add("TN")
            lists.Add("TO")
            lists.Add("TOL")
            lists.Add("TPR")
            lists.Add("TRD")
            lists.Add("TRFD")
            lists.Add("TRI")
            lists.Add("TSL")
            lists.Add("TSS")
            lists.Add("UW")
            lists.Add("VT")
            lists.Add("WF")
            lists.Add("XC")
            lists.Add("XE")
            lists.Add("XI")
            lists.Add("XO")
            lists.Add("XS")
            lists.Add("YY")
        Else
            ' The short list is the six SSR entries that also appear in the full list.
            lists.Add("SSR ")
            lists.Add("SSR:")
            lists.Add("SSR FOID")
            lists.Add("SSR DOCS")
            lists.Add("SSR:FOID")
            lists.Add("SSR:DOCS")
        End If

        Return lists
    End Function
    ''' <summary>
    ''' Loads name and ID pairs from idinfo.dat into the DataSet's first table.
    ''' </summary>
    Public Sub GetIdInfo()
        Try
            ' A second call finds a table of that name already present; the resulting exception
            ' ends the call in the Catch, so rows are added only once.
            iddata.Tables.Add("idtable")
            iddata.Tables(0).Columns.Add("姓名")
            iddata.Tables(0).Columns.Add("身份证")

            Dim mylines() As String
            ' A missing file throws here; the table and its two columns already exist, so the
            ' DataSet is left with an empty table.
            mylines = File.ReadAllLines(Application.StartupPath & "\idinfo.dat")
            Dim tempdr As Data.DataRow
            For i As Integer = 0 To mylines.Length - 1
                tempdr = iddata.Tables(0).NewRow
                ' Each line is split on "=": "NAME=ID" gives "NAME" and "ID". Text after a second
                ' "=" is dropped, and a line with no "=" throws at index 1, ending the load after
                ' the rows already added.
                tempdr(0) = Split(mylines(i), "=")(0)
                tempdr(1) = Split(mylines(i), "=")(1)
                iddata.Tables(0).Rows.Add(tempdr)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads msl.ini line by line into myserverlist using the system ANSI code page. There is no
    ''' error handling, so a missing file throws to the caller.
    ''' </summary>
    Public Sub GetMyServerList()
        Dim pth As String = Application.StartupPath & "\msl.ini"
        Dim lineNum As Integer
        lineNum = 0

        Dim sr As New StreamReader(pth, System.Text.Encoding.Default)
        ' Peek returns -1 at end of stream, which ends the loop.
        While sr.Peek > 0
            ' Grows the array by one element per line while keeping earlier lines; three lines
            ' give indices 0 to 2.
            ReDim Preserve myserverlist(lineNum)
            myserverlist(lineNum) = sr.ReadLine
            lineNum = lineNum + 1
        End While
        sr.Close()
        sr = Nothing
    End Sub
    ''' <summary>
    ''' Loads shortcut definitions from keyshort.ini into _shortcutkey, one row per section.
    ''' </summary>
    Public Sub getkeyfun()
        Dim MyIni As Cini = New Cini(Application.StartupPath & "\keyshort.ini")
        ' A fresh array clears rows from a previous call before refilling.
        _shortcutkey = New String(999, 5) {}
        Dim list() As String
        MyIni.ReadSections(list)

        For i As Integer = 0 To UBound(list)
            _shortcutkey(i, 0) = MyIni.ReadValue(list(i), "CONTROL")
            _shortcutkey(i, 1) = MyIni.ReadValue(list(i), "SHIFTORALT")
            _shortcutkey(i, 2) = MyIni.ReadValue(list(i), "KEYCODE")
            _shortcutkey(i, 3) = MyIni.ReadValue(list(i), "CMD")
            _shortcutkey(i, 4) = MyIni.ReadValue(list(i), "DESC")
            ' The section name is kept beside its values so a row can be traced back to its INI
            ' section.
            _shortcutkey(i, 5) = list(i)
        Next

        MyIni = Nothing
    End Sub

    ''' <summary>
    ''' Loads task rows from taskinfo.ini into _eterm_catchcabin, one row per section.
    ''' </summary>
    Public Sub GetTaskInfo()
        Dim MyIni As Cini = New Cini(Application.StartupPath & "\taskinfo.ini")


        Dim list() As String
        MyIni.ReadSections(list)

        ' The array is not recreated, so rows past the current section count keep values from any
        ' earlier load, and column 17 is never written here.
        For i As Integer = 0 To UBound(list)
            _eterm_catchcabin(i, 0) = MyIni.ReadValue(list(i), "CID")
            _eterm_catchcabin(i, 1) = MyIni.ReadValue(list(i), "TASKSTARTTIME")
            _eterm_catchcabin(i, 2) = MyIni.ReadValue(list(i), "TASKENDTIME")
            _eterm_catchcabin(i, 3) = MyIni.ReadValue(list(i), "FRESHINTERVAL")
            _eterm_catchcabin(i, 4) = MyIni.ReadValue(list(i), "DEP")
            _eterm_catchcabin(i, 5) = MyIni.ReadValue(list(i), "DES")
            _eterm_catchcabin(i, 6) = MyIni.ReadValue(list(i), "FLIGHTNO")
            _eterm_catchcabin(i, 7) = MyIni.ReadValue(list(i), "FLIGHTDATE")
            _eterm_catchcabin(i, 8) = MyIni.ReadValue(list(i), "FLIGHTTIME")
            _eterm_catchcabin(i, 9) = MyIni.ReadValue(list(i), "PASSENGER")
            _eterm_catchcabin(i, 10) = MyIni.ReadValue(list(i), "CABIN")
            _eterm_catchcabin(i, 11) = MyIni.ReadValue(list(i), "CREATETIME")
            _eterm_catchcabin(i, 12) = MyIni.ReadValue(list(i), "STATE")
            _eterm_catchcabin(i, 13) = MyIni.ReadValue(list(i), "PREPNRNO")
            _eterm_catchcabin(i, 14) = MyIni.ReadValue(list(i), "XECMD")
            _eterm_catchcabin(i, 15) = MyIni.ReadValue(list(i), "TEL")
            _eterm_catchcabin(i, 16) = MyIni.ReadValue(list(i), "WHICHCONFIG")
        Next
    End Sub
    ''' <summary>
    ''' Any failed read ends the whole load silently. The switches are read as numbers, so an empty
    ''' or non-numeric value is off instead of ending the load.
    ''' </summary>
    Public Sub get3in1info()
        Try
            Dim MyIni As Cini = New Cini(Application.StartupPath & "\3in1.ini")
            def_printer = MyIni.ReadValue("PRINTER", "PRINTERNAME")
            ' CBool of a number is True for any nonzero value: "1" or "2" give True, empty or "0"
            ' give False.
            islpt = CBool(Val(MyIni.ReadValue("PRINTER", "ISLPT")))
            lptno = MyIni.ReadValue("PRINTER", "PRINTPORT")
            ' The number from Val is stored back as text, so "12mm" becomes "12" and empty becomes
            ' "0".
            leftblank = Val(MyIni.ReadValue("PRINTER", "LEFTBLANK"))
            topblank = Val(MyIni.ReadValue("PRINTER", "TOPBLANK"))
            cpnr = CBool(Val(MyIni.ReadValue("PNRSYSTEM", "CPNR")))
            ' Numeric conversion drops leading zeros: "0012345" is stored as "12345".
            beginno = Val(MyIni.ReadValue("INVOICENO", "STARTNO"))
            endno = Val(MyIni.ReadValue("INVOICENO", "ENDNO"))
            ' Kept as raw text so leading zeros survive; only a value that reads as zero or empty
            ' is replaced by ten zeros.
            nowno = MyIni.ReadValue("INVOICENO", "NOWNO")
            If Val(nowno) = 0 Then
                nowno = "0000000000"
            End If
            paperformat = MyIni.ReadValue("PAPER", "PAPERFORMAT")
            paperheight = MyIni.ReadValue("PAPER", "PAPERHEIGHT")
            paperwidth = MyIni.ReadValue("PAPER", "PAPERWIDTH")
            invoicelang = MyIni.ReadValue("INVOICESETUP", "LANG")
            invoiceformat = MyIni.ReadValue("INVOICESETUP", "MODE")
            showprice = CBool(Val(MyIni.ReadValue("INVOICESETUP", "PRICEVIEW")))
            ' Any nonzero number turns the local agent details on; empty or non-numeric text
            ' leaves them off.
            If (Val(MyIni.ReadValue("INVOICESETUP", "USELOCALINFO"))) = 0 Then
                showlocalagent = False
            Else
                showlocalagent = True
            End If
            ticketagent = MyIni.ReadValue("INVOICESETUP", "TICKETAGENT")
            agentaddress = MyIni.ReadValue("INVOICESETUP", "AGENTADDRESS")
            agenttel = MyIni.ReadValue("INVOICESETUP", "TELEPHONE")
            agentfax = MyIni.ReadValue("INVOICESETUP", "FAX")
            agentlogo = MyIni.ReadValue("INVOICESETUP", "LOGO")
            agentdesc = MyIni.ReadValue("INVOICESETUP", "DESCRIPTION")
            Offcodestr = MyIni.ReadValue("INVOICESETUP", "OFFCODE")
            Agentcodestr = MyIni.ReadValue("INVOICESETUP", "AGENTCODE")
            _nowsmsuser = MyIni.ReadValue("SMS", "SMSUSER")
            _nowsmspass = MyIni.ReadValue("SMS", "SMSPASS")
            _nowsmssign = MyIni.ReadValue("SMS", "SMSSIGN")
            _nowtailtxt = MyIni.ReadValue("SMS", "SMSTAIL")

            updateserverurl = MyIni.ReadValue("UPDATESERVER", "URL")
            ' An empty value falls back to a built-in update host.
            If updateserverurl = "" Then
                updateserverurl = "app.update.example"
            End If

            ' The procurement tab and the help pages; empty falls back to the built-in addresses.
            opengpurl = MyIni.ReadValue("OPENGP", "URL")
            If opengpurl = "" Then
                opengpurl = "http://119.254.233.14/OpenGP/login/forwardLogin.action"
            End If
            helphomeurl = MyIni.ReadValue("HELP", "HOME")
            If helphomeurl = "" Then
                helphomeurl = "http://www.vendor-home.example"
            End If
            helpsiteurl = MyIni.ReadValue("HELP", "SITE")
            If helpsiteurl = "" Then
                helpsiteurl = "http://www.vendorsite.example"
            End If

            ' The fallback matches an entry of allclass's full list.
            _formatavs = MyIni.ReadValue("OTHS", "FORMATAVS")
            If _formatavs = "" Then
                _formatavs = "AV/H/"
            End If

            _formatave = MyIni.ReadValue("OTHS", "FORMATAVE")
            ' No fallback here: an empty value later makes allclass return only its short list.
            _cmdtip = MyIni.ReadValue("OTHS", "CMDTIP")

            MyIni = Nothing
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds a late-bound COM Scripting.Dictionary mapping syllable keys to integer values.
    ''' </summary>
    Public Sub InitDictinary()
        ' Needs the COM scripting runtime registered on the machine; each call replaces d with a
        ' new dictionary, so repeating the Add calls never hits a duplicate key.
        d = CreateObject("Scripting.Dictionary")
        ' Keys are added in alphabetical order and their values rise with them, from -20319 here
        ' to -10254 for the last key. With the dictionary's default binary comparison, lookups
        ' must match the key's case exactly.
        d.Add("A", -20319)
        d.Add("Ai", -20317)
        d.Add("An", -20304)
        d.Add("Ang", -20295)
        d.Add("Ao", -20292)
        d.Add("Ba", -20283)
        d.Add("Bai", -20265)
        d.Add("Ban", -20257)
        d.Add("Bang", -20242)
        d.Add("Bao", -20230)
        d.Add("Bei", -20051)
        d.Add("Ben", -20036)
        d.Add("Beng", -20032)
        d.Add("Bi", -20026)
        d.Add("Bian", -20002)
        d.Add("Biao", -19990)
        d.Add("Bie", -19986)
        d.Add("Bin", -19982)
        d.Add("Bing", -19976)
        d.Add("Bo", -19805)
        d.Add("Bu", -19784)
        d.Add("Ca", -19775)
        d.Add("Cai", -19774)
        d.Add("Can", -19763)
        d.Add("Cang", -19756)
        d.Add("Cao", -19751)
        d.Add("Ce", -19746)
        d.Add("Ceng", -19741)
        d.Add("Cha", -19739)
        d.Add("Chai", -19728)
        d.Add("Chan", -19725)
        d.Add("Chang", -19715)
        d.Add("Chao", -19540)
        d.Add("Che", -19531)
        d.Add("Chen", -19525)
        d.Add("Cheng", -19515)
        d.Add("Chi", -19500)
        d.Add("Chong", -19484)
        d.Add("Chou", -19479)
        d.Add("Chu", -19467)
        d.Add("Chuai", -19289)
        d.Add("Chuan", -19288)
        d.Add("Chuang", -19281)
        d.Add("Chui", -19275)
        d.Add("Chun", -19270)
        d.Add("Chuo", -19263)
        d.Add("Ci", -19261)
        d.Add("Cong", -19249)
        d.Add("Cou", -19243)
        d.Add("Cu", -19242)
        d.Add("Cuan", -19238)
        d.Add("Cui", -19235)
        d.Add("Cun", -19227)
        d.Add("Cuo", -19224)
        d.Add("Da", -19218)
        d.Add("Dai", -19212)
        d.Add("Dan", -19038)
        d.Add("Dang", -19023)
        d.Add("Dao", -19018)
        d.Add("De", -19006)
        d.Add("Deng", -19003)
        d.Add("Di", -18996)
        d.Add("Dian", -18977)
        d.Add("Diao", -18961)
        d.Add("Die", -18952)
        d.Add("Ding", -18783)
        d.Add("Diu", -18774)
        d.Add("Dong", -18773)
        d.Add("Dou", -18763)
        d.Add("Du", -18756)
        d.Add("Duan", -18741)
        d.Add("Dui", -18735)
        d.Add("Dun", -18731)
        d.Add("Duo", -18722)
        d.Add("E", -18710)
        d.Add("En", -18697)
        d.Add("Er", -18696)
        d.Add("Fa", -18526)
        d.Add("Fan", -18518)
        d.Add("Fang", -18501)
        d.Add("Fei", -18490)
        d.Add("Fen", -18478)
        d.Add("Feng", -18463)
        d.Add("Fo", -18448)
        d.Add("Fou", -18447)
        d.Add("Fu", -18446)
        d.Add("Ga", -18239)
        d.Add("Gai", -18237)
        d.Add("Gan", -18231)
        d.Add("Gang", -18220)
        d.Add("Gao", -18211)
        d.Add("Ge", -18201)
        d.Add("Gei", -18184)
        d.Add("Gen", -18183)
        d.Add("Geng", -18181)
        d.Add("Gong", -18012)
        d.Add("Gou", -17997)
        d.Add("Gu", -17988)
        d.Add("Gua", -17970)
        d.Add("Guai", -17964)
        d.Add("Guan", -17961)
        d.Add("Guang", -17950)
        d.Add("Gui", -17947)
        d.Add("Gun", -17931)
        d.Add("Guo", -17928)
        d.Add("Ha", -17922)
        d.Add("Hai", -17759)
        d.Add("Han", -17752)
        d.Add("Hang", -17733)
        d.Add("Hao", -17730)
        d.Add("He", -17721)
        d.Add("Hei", -17703)
        d.Add("Hen", -17701)
        d.Add("Heng", -17697)
        d.Add("Hong", -17692)
        d.Add("Hou", -17683)
        d.Add("Hu", -17676)
        d.Add("Hua", -17496)
        d.Add("Huai", -17487)
        d.Add("Huan", -17482)
        d.Add("Huang", -17468)
        d.Add("Hui", -17454)
        d.Add("Hun", -17433)
        d.Add("Huo", -17427)
        d.Add("Ji", -17417)
        d.Add("Jia", -17202)
        d.Add("Jian", -17185)
        d.Add("Jiang", -16983)
        d.Add("Jiao", -16970)
        d.Add("Jie", -16942)
        d.Add("Jin", -16915)
        d.Add("Jing", -16733)
        d.Add("Jiong", -16708)
        d.Add("Jiu", -16706)
        d.Add("Ju", -16689)
        d.Add("Juan", -16664)
        d.Add("Jue", -16657)
        d.Add("Jun", -16647)
        d.Add("Ka", -16474)
        d.Add("Kai", -16470)
        d.Add("Kan", -16465)
        d.Add("Kang", -16459)
        d.Add("Kao", -16452)
        d.Add("Ke", -16448)
        d.Add("Ken", -16433)
        d.Add("Keng", -16429)
        d.Add("Kong", -16427)
        d.Add("Kou", -16423)
        d.Add("Ku", -16419)
        d.Add("Kua", -16412)
        d.Add("Kuai", -16407)
        d.Add("Kuan", -16403)
        d.Add("Kuang", -16401)
        d.Add("Kui", -16393)
        d.Add("Kun", -16220)
        d.Add("Kuo", -16216)
        d.Add("La", -16212)
        d.Add("Lai", -16205)
        d.Add("Lan", -16202)
        d.Add("Lang", -16187)
        d.Add("Lao", -16180)
        d.Add("Le", -16171)
        d.Add("Lei", -16169)
        d.Add("Leng", -16158)
        d.Add("Li", -16155)
        d.Add("Lia", -15959)
        d.Add("Lian", -15958)
        d.Add("Liang", -15944)
        d.Add("Liao", -15933)
        d.Add("Lie", -15920)
        d.Add("Lin", -15915)
        d.Add("Ling", -15903)
        d.Add("Liu", -15889)
        d.Add("Long", -15878)
        d.Add("Lou", -15707)
        d.Add("Lu", -15701)
        d.Add("Lv", -15681)
        d.Add("Luan", -15667)
        d.Add("Lue", -15661)
        d.Add("Lun", -15659)
        d.Add("Luo", -15652)
        d.Add("Ma", -15640)
        d.Add("Mai", -15631)
        d.Add("Man", -15625)
        d.Add("Mang", -15454)
        d.Add("Mao", -15448)
        d.Add("Me", -15436)
        d.Add("Mei", -15435)
        d.Add("Men", -15419)
        d.Add("Meng", -15416)
        d.Add("Mi", -15408)
        d.Add("Mian", -15394)
        d.Add("Miao", -15385)
        d.Add("Mie", -15377)
        d.Add("Min", -15375)
        d.Add("Ming", -15369)
        d.Add("Miu", -15363)
        d.Add("Mo", -15362)
        d.Add("Mou", -15183)
        d.Add("Mu", -15180)
        d.Add("Na", -15165)
        d.Add("Nai", -15158)
        d.Add("Nan", -15153)
        d.Add("Nang", -15150)
        d.Add("Nao", -15149)
        d.Add("Ne", -15144)
        d.Add("Nei", -15143)
        d.Add("Nen", -15141)
        d.Add("Neng", -15140)
        d.Add("Ni", -15139)
        d.Add("Nian", -15128)
        d.Add("Niang", -15121)
        d.Add("Niao", -15119)
        d.Add("Nie", -15117)
        d.Add("Nin", -15110)
        d.Add("Ning", -15109)
        d.Add("Niu", -14941)
        d.Add("Nong", -14937)
        d.Add("Nu", -14933)
        d.Add("Nv", -14930)
        d.Add("Nuan", -14929)
        d.Add("Nue", -14928)
        d.Add("Nuo", -14926)
        d.Add("O", -14922)
        d.Add("Ou", -14921)
        d.Add("Pa", -14914)
        d.Add("Pai", -14908)
        d.Add("Pan", -14902)
        d.Add("Pang", -14894)
        d.Add("Pao", -14889)
        d.Add("Pei", -14882)
        d.Add("Pen", -14873)
        d.Add("Peng", -14871)
        d.Add("Pi", -14857)
        d.Add("Pian", -14678)
        d.Add("Piao", -14674)
        d.Add("Pie", -14670)
        d.Add("Pin", -14668)
        d.Add("Ping", -14663)
        d.Add("Po", -14654)
        d.Add("Pu", -14645)
        d.Add("Qi", -14630)
        d.Add("Qia", -14594)
        d.Add("Qian", -14429)
        d.Add("Qiang", -14407)
        d.Add("Qiao", -14399)
        d.Add("Qie", -14384)
        d.Add("Qin", -14379)
        d.Add("Qing", -14368)
        d.Add("Qiong", -14355)
        d.Add("Qiu", -14353)
        d.Add("Qu", -14345)
        d.Add("Quan", -14170)
        d.Add("Que", -14159)
        d.Add("Qun", -14151)
        d.Add("Ran", -14149)
        d.Add("Rang", -14145)
        d.Add("Rao", -14140)
        d.Add("Re", -14137)
        d.Add("Ren", -14135)
        d.Add("Reng", -14125)
        d.Add("Ri", -14123)
        d.Add("Rong", -14122)
        d.Add("Rou", -14112)
        d.Add("Ru", -14109)
        d.Add("Ruan", -14099)
        d.Add("Rui", -14097)
        d.Add("Run", -14094)
        d.Add("Ruo", -14092)
        d.Add("Sa", -14090)
        d.Add("Sai", -14087)
        d.Add("San", -14083)
        d.Add("Sang", -13917)
        d.Add("Sao", -13914)
        d.Add("Se", -13910)
        d.Add("Sen", -13907)
        d.Add("Seng", -13906)
        d.Add("Sha", -13905)
        d.Add("Shai", -13896)
        d.Add("Shan", -13894)
        d.Add("Shang", -13878)
        d.Add("Shao", -13870)
        d.Add("She", -13859)
        d.Add("Shen", -13847)
        d.Add("Sheng", -13831)
        d.Add("Shi", -13658)
        d.Add("Shou", -13611)
        d.Add("Shu", -13601)
        d.Add("Shua", -13406)
        d.Add("Shuai", -13404)
        d.Add("Shuan", -13400)
        d.Add("Shuang", -13398)
        d.Add("Shui", -13395)
        d.Add("Shun", -13391)
        d.Add("Shuo", -13387)
        d.Add("Si", -13383)
        d.Add("Song", -13367)
        d.Add("Sou", -13359)
        d.Add("Su", -13356)
        d.Add("Suan", -13343)
        d.Add("Sui", -13340)
        d.Add("Sun", -13329)
        d.Add("Suo", -13326)
        d.Add("Ta", -13318)
        d.Add("Tai", -13147)
        d.Add("Tan", -13138)
        d.Add("Tang", -13120)
        d.Add("Tao", -13107)
        d.Add("Te", -13096)
        d.Add("Teng", -13095)
        d.Add("Ti", -13091)
        d.Add("Tian", -13076)
        d.Add("Tiao", -13068)
        d.Add("Tie", -13063)
        d.Add("Ting", -13060)
        d.Add("Tong", -12888)
        d.Add("Tou", -12875)
        d.Add("Tu", -12871)
        d.Add("Tuan", -12860)
        d.Add("Tui", -12858)
        d.Add("Tun", -12852)
        d.Add("Tuo", -12849)
        d.Add("Wa", -12838)
        d.Add("Wai", -12831)
        d.Add("Wan", -12829)
        d.Add("Wang", -12812)
        d.Add("Wei", -12802)
        d.Add("Wen", -12607)
        d.Add("Weng", -12597)
        d.Add("Wo", -12594)
        d.Add("Wu", -12585)
        d.Add("Xi", -12556)
        d.Add("Xia", -12359)
        d.Add("Xian", -12346)
        d.Add("Xiang", -12320)
        d.Add("Xiao", -12300)
        d.Add("Xie", -12120)
        d.Add("Xin", -12099)
        d.Add("Xing", -12089)
        d.Add("Xiong", -12074)
        d.Add("Xiu", -12067)
        d.Add("Xu", -12058)
        d.Add("Xuan", -12039)
        d.Add("Xue", -11867)
        d.Add("Xun", -11861)
        d.Add("Ya", -11847)
        d.Add("Yan", -11831)
        d.Add("Yang", -11798)
        d.Add("Yao", -11781)
        d.Add("Ye", -11604)
        d.Add("Yi", -11589)
        d.Add("Yin", -11536)
        d.Add("Ying", -11358)
        d.Add("Yo", -11340)
        d.Add("Yong", -11339)
        d.Add("You", -11324)
        d.Add("Yu", -11303)
        d.Add("Yuan", -11097)
        d.Add("Yue", -11077)
        d.Add("Yun", -11067)
        d.Add("Za", -11055)
        d.Add("Zai", -11052)
        d.Add("Zan", -11045)
        d.Add("Zang", -11041)
        d.Add("Zao", -11038)
        d.Add("Ze", -11024)
        d.Add("Zei", -11020)
        d.Add("Zen", -11019)
        d.Add("Zeng", -11018)
        d.Add("Zha", -11014)
        d.Add("Zhai", -10838)
        d.Add("Zhan", -10832)
        d.Add("Zhang", -10815)
        d.Add("Zhao", -10800)
        d.Add("Zhe", -10790)
        d.Add("Zhen", -10780)
        d.Add("Zheng", -10764)
        d.Add("Zhi", -10587)
        d.Add("Zhong", -10544)
        d.Add("Zhou", -10533)
        d.Add("Zhu", -10519)
        d.Add("Zhua", -10331)
        d.Add("Zhuai", -10329)
        d.Add("Zhuan", -10328)
        d.Add("Zhuang", -10322)
        d.Add("Zhui", -10315)
        d.Add("Zhun", -10309)
        d.Add("Zhuo", -10307)
        d.Add("Zi", -10296)
        d.Add("Zong", -10281)
        d.Add("Zou", -10274)
        d.Add("Zu", -10270)
        d.Add("Zuan", -10262)
        d.Add("Zui", -10260)
        d.Add("Zun", -10256)
        d.Add("Zuo", -10254)
    End Sub

    ''' <summary>
    ''' Returns one entry per property named DriverName across every printer WMI reports.
    ''' </summary>
    Public Function EnumPrinters() As ArrayList

        Dim lsPrint As New ArrayList

        ' Win32_Printer lists every printer installed on the machine, not only the default one.
        Dim oSearcher As New ManagementObjectSearcher("SELECT * FROM Win32_Printer")

        Dim oPrintCollection As ManagementObjectCollection
        oPrintCollection = oSearcher.Get

        For Each oPrinter As ManagementObject In oPrintCollection

            For Each oMyPrintProperty As PropertyData In oPrinter.Properties

                Try

                    ' The driver name is collected, not the printer name, so two printers using
                    ' the same driver add the same text twice.
                    If oMyPrintProperty.Name = "DriverName" Then
                        lsPrint.Add(oMyPrintProperty.Value.ToString())
                    End If


                Catch Excep As Exception
                    ' A failing property, for example a DriverName whose Value is Nothing, shows a
                    ' message box and the loop continues with the next property.
                    MessageBox.Show(Excep.ToString())
                End Try

            Next

        Next
        Return lsPrint

    End Function
    ''' <summary>
    ''' Returns every paper size the default printer reports, followed by one custom size.
    ''' </summary>
    Public Function getpaper() As ArrayList
        Dim lsPaper As New ArrayList

        ' A new PrintDocument targets the default printer, so PaperSizes here reflects that
        ' printer only.
        Dim oPrintDocument As New PrintDocument

        Dim oSelectedPageSize As PaperSize
        ' PaperSize dimensions are in hundredths of an inch, so this is 1 by 2 inches.
        Dim mypapersize As New PaperSize("Custom Paper Size", 100, 200)

        oPrintDocument.DefaultPageSettings.PaperSize = mypapersize
        For i As Integer = 0 To oPrintDocument.PrinterSettings.PaperSizes.Count - 1
            oSelectedPageSize = oPrintDocument.PrinterSettings.PaperSizes(i)

            Debug.WriteLine(oSelectedPageSize.PaperName & "/" & oSelectedPageSize.RawKind)
            lsPaper.Add(oSelectedPageSize)
        Next
        ' The custom size is always appended last, even when the printer reports no sizes.
        lsPaper.Add(mypapersize)

        Return lsPaper
    End Function


    ''' <summary>
    ''' Writes cont as one line of text straight to a port device such as "LPT1", bypassing the
    ''' spooler.
    ''' </summary>
    Public Sub printbylpt(ByVal port As String, ByVal cont As String)     'LPT1
        Dim afile As IntPtr

        Try

            ' No sharing and OPEN_EXISTING: the port must already exist and not be held open by
            ' another process.
            afile = CreateFile(port, GENERIC_READ Or GENERIC_WRITE, 0&, 0&, OPEN_EXISTING, 0&, 0&)
            ' -1 is the handle CreateFile returns on failure; the method shows a message and
            ' returns without writing.
            If afile.ToInt32 = -1& Then
                MsgBox("没有连接打印机或者打印机端口不是LPT")
                Exit Sub
            End If
            If afile = 0 Then
                MsgBox("打印机连接成功!")
            End If
            ' Wraps the raw handle so ordinary stream writers can send bytes to the port.
            Dim FS As New FileStream(afile, FileAccess.ReadWrite)

            Dim SR As New StreamReader(FS)
            ' Text is encoded with the system ANSI code page before reaching the printer.
            Dim SW As New StreamWriter(FS, System.Text.Encoding.Default)
            SW.WriteLine(cont)
            ' Closing the writer flushes the text and closes the underlying stream and with it the
            ' port handle.
            SW.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the file's version string, or Nothing when the file is missing or has no version
    ''' resource.
    ''' </summary>
    Public Function Getcurversion(ByVal filepath As String) As String
        Try


            ' FileVersion is Nothing for files without version information; calling ToString on it
            ' throws and the Catch returns Nothing.
            Dim ver As String = FileVersionInfo.GetVersionInfo(filepath).FileVersion.ToString

            Return ver


        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Adds a year to short day-month text: input of five characters or fewer gets the current year
    ''' appended, or next year's when that date has already passed.
    ''' </summary>
    Public Function formatdate(ByVal dates As String) As String
        Dim outdate As String = ""

        ' Longer input, such as text that already carries a year, is returned unchanged.
        If dates.Length <= 5 Then
            outdate = dates & Now.Year
            ' DateValue parses using the current culture; text it cannot read throws, and nothing
            ' here catches it.
            If DateValue(outdate) < Today Then
                outdate = dates & Now.AddYears(1).Year
            End If
        Else
            outdate = dates
        End If

        Return outdate
    End Function
    ''' <summary>
    ''' Maps two-digit month text to an English three-letter abbreviation; "03" gives "MAR".
    ''' </summary>
    Public Function changemon(ByVal mm As String) As String
        ' Input outside "01" to "12", such as "3" without the leading zero, matches no case and
        ' the function returns Nothing.
        Select Case mm
            Case "01"
                changemon = "JAN"
            Case "02"
                changemon = "FEB"
            Case "03"
                changemon = "MAR"
            Case "04"
                changemon = "APR"
            Case "05"
                changemon = "MAY"
            Case "06"
                changemon = "JUN"
            Case "07"
                changemon = "JUL"
            Case "08"
                changemon = "AUG"
            Case "09"
                changemon = "SEP"
            Case "10"
                changemon = "OCT"
            Case "11"
                changemon = "NOV"
            Case "12"
                changemon = "DEC"
        End Select
    End Function
    ''' <summary>
    ''' Converts text laid out as two-digit day, three-letter month and optional year into
    ''' year-MM-DD order.
    ''' </summary>
    Public Function anadate(ByVal idates As String, Optional ByVal needforword As Boolean = True) As String
        ' Fixed positions: characters 1–2 are the day, 3–5 the month and 6–7 the year, so "15AUG"
        ' splits into "15", "AUG" and "".
        Dim mon As String = Mid(idates, 3, 3)
        Dim day As String = Mid(idates, 1, 2)
        Dim year As String = Mid(idates, 6, 2)
        ' When no year text follows the month, the current four-digit year is used.
        If year = "" Then

            year = Now.Year
        End If
        ' An unrecognised month abbreviation, including lowercase "aug", returns the input
        ' unchanged.
        Select Case mon


            Case "JAN"
                mon = "01"
            Case "FEB"
                mon = "02"
            Case "MAR"
                mon = "03"
            Case "APR"
                mon = "04"
            Case "MAY"
                mon = "05"
            Case "JUN"
                mon = "06"
            Case "JUL"
                mon = "07"
            Case "AUG"
                mon = "08"
            Case "SEP"
                mon = "09"
            Case "OCT"
                mon = "10"
            Case "NOV"
                mon = "11"
            Case "DEC"
                mon = "12"

            Case Else
                Return idates
        End Select

        ' Whichever branch runs, the result has the form year-MM-DD; "15AUG" gives the current
        ' year followed by "-08-15", and a two-character year from the input is kept as two
        ' digits.
        If (Val(Now.Month) - Val(mon) = 1) Then
            Return year & "-" & mon & "-" & day
        ElseIf (Val(Now.Month) - Val(mon) > 1) And (year = "") And needforword Then
            year = Now.AddDays(365)
            Return year & "-" & mon & "-" & day
        ElseIf (Val(Now.Month) = 1) And (Val(mon) = 12) And (year = "") And needforword Then
            year = Now.AddDays(365)
            Return year & "-" & mon & "-" & day
        Else

            Return year & "-" & mon & "-" & day
        End If
    End Function

    ''' <summary>
    ''' Like anadate, but always returns a four-digit year and moves dates that have already passed
    ''' to the following year.
    ''' </summary>
    Public Function anadatenew(ByVal idates As String, Optional ByVal needforword As Boolean = True) As String
        Dim mon As String = Mid(idates, 3, 3)
        Dim day As String = Mid(idates, 1, 2)
        Dim year As String = Mid(idates, 6, 2)
        If year = "" Then
            year = Now.Year
        ElseIf year.Length = 2 Then
            Dim nowyear As String = Now.Year
            ' When the two digits equal the current year's first two digits, the whole current
            ' year is used instead of prefix plus digits.
            If Left(nowyear, 2) = year Then
                year = nowyear
            Else
                year = Left(nowyear, 2) & year

            End If
        End If
        Select Case mon


            Case "JAN"
                mon = "01"
            Case "FEB"
                mon = "02"
            Case "MAR"
                mon = "03"
            Case "APR"
                mon = "04"
            Case "MAY"
                mon = "05"
            Case "JUN"
                mon = "06"
            Case "JUL"
                mon = "07"
            Case "AUG"
                mon = "08"
            Case "SEP"
                mon = "09"
            Case "OCT"
                mon = "10"
            Case "NOV"
                mon = "11"
            Case "DEC"
                mon = "12"

            Case Else
                ' Unrecognised year text returns the input unchanged.
                Return idates
        End Select

        Dim tempstr As String = year & "-" & mon & "-" & day


        ' DateValue follows the current culture; text it cannot parse throws to the caller.
        If DateValue(tempstr) < Today() Then
            ' Assigning a Date to a String uses the culture's date format, so this result no
            ' longer has the year-MM-DD layout.
            tempstr = CDate(tempstr).AddYears(1)
        End If

        Return tempstr

    End Function
    ''' <summary>
    ''' Turns year/month/day or year-month-day text into two-digit day plus month abbreviation;
    ''' "year-3-7" gives "07MAR" and the year is dropped.
    ''' </summary>
    Public Function enadate(ByVal idates As String) As String
        Dim mydates() As String
        ' "/" wins when present; otherwise the text is split on "-". Fewer than three parts throws
        ' at index 1 or 2.
        If InStr(idates, "/") > 0 Then
            mydates = Split(idates, "/")
        Else
            mydates = Split(idates, "-")
        End If
        Dim myyear As String
        Dim mymonth As String
        Dim mymonthno As Integer
        Dim mymonthst As String
        Dim myday As String
        myyear = mydates(0)
        mymonthno = Val(mydates(1))
        mymonth = ""
        myday = mydates(2)
        ' Val ignores leading zeros, so "03" and "3" both give MAR; a month outside 1 to 12
        ' returns the input unchanged.
        Select Case mymonthno

            Case 1
                mymonth = "JAN"
            Case 2
                mymonth = "FEB"
            Case 3
                mymonth = "MAR"
            Case 4
                mymonth = "APR"
            Case 5
                mymonth = "MAY"
            Case 6
                mymonth = "JUN"
            Case 7
                mymonth = "JUL"
            Case 8
                mymonth = "AUG"
            Case 9
                mymonth = "SEP"
            Case 10
                mymonth = "OCT"
            Case 11
                mymonth = "NOV"
            Case 12
                mymonth = "DEC"
            Case Else
                Return idates


        End Select

        ' Only one-digit days are padded; longer day text such as "007" is used as is.
        If myday.Length = 1 Then
            myday = "0" & myday
        End If
        mymonthst = myday & mymonth

        Return mymonthst
    End Function
    ''' <summary>
    ''' Expands a ticket number with a short range suffix into every ticket in the range, each as a
    ''' three-character prefix, a hyphen and ten digits.
    ''' </summary>
    Public Function GetConTkt(ByVal tnumber As String) As ArrayList
        ' This local list hides the module-level lists field, so allclass's list is not touched.
        Dim lists As New ArrayList
        Dim ptnumber As String
        ' The first three characters are kept as the prefix of every result; input shorter than
        ' three characters makes Right below throw.
        ptnumber = Left(tnumber, 3)
        Dim splitpoint As Integer
        Dim mystart As String
        Dim mycontent As String
        ' The hyphen after the prefix is optional: "123-4567890198" and "1234567890198" both leave
        ' "4567890198…" in mystart.
        If Mid(tnumber, 4, 1) = "-" Then
            mystart = Right(tnumber, Len(tnumber) - 4)

        Else

            mystart = Right(tnumber, Len(tnumber) - 3)
        End If

        ' A hyphen marks the range end, else a slash; with neither, text longer than ten digits is
        ' split after the tenth digit.
        splitpoint = InStr(mystart, "-")
        If splitpoint = 0 Then
            splitpoint = InStr(mystart, "/")

            If splitpoint = 0 And mystart.Length > 10 Then
                splitpoint = 11
            End If
        End If


        If splitpoint > 0 Then
            ' mycontent holds the range-end digits after the separator, e.g. "02" from
            ' "4567890198-02".
            mycontent = Mid(mystart, splitpoint + 1, Len(mystart) - splitpoint)
            mystart = Left(mystart, 10)

            Dim lennumber As Integer
            Dim mname As String
            Dim mno As String


            Dim mycontentnum As String
            lennumber = Len(mycontent)
            ' The end digits replace the same number of trailing digits of the start: with "02",
            ' mname is "98" and mno is "45678901".
            mname = Right(mystart, lennumber)
            mno = Left(mystart, Len(mystart) - lennumber)


            ' A smaller suffix means the range wrapped past a multiple of 10^n, so the prefix is
            ' incremented: "98" to "02" gives end 4567890202. Equal-length digit strings compare
            ' in numeric order here.
            If mycontent < mname Then
                mycontent = (Val(mno) + 1) & mycontent
            Else
                mycontent = mno & mycontent
            End If

            Dim numberstart As Long
            Dim numberend As Long

            ' Val reads digits only up to the first non-digit, so stray letters shorten the
            ' number.
            numberstart = CLng(Val(mystart))
            numberend = CLng(Val(mycontent))

            ' An end below the start runs no iterations and returns an empty list; 4567890198 to
            ' 4567890202 yields five tickets.
            For i As Long = numberstart To numberend
                mycontentnum = i.ToString

                ' Long drops leading zeros, so numbers are padded back to ten digits: 12345
                ' becomes "0000012345".
                If mycontentnum.Length < 10 Then
                    For k As Integer = mycontentnum.Length To 9
                        mycontentnum = "0" & mycontentnum
                    Next

                End If

                mycontentnum = ptnumber & "-" & mycontentnum

                lists.Add(mycontentnum)
            Next
        Else
            ' Without a range, a single ticket is returned with its number cut to ten digits.
            If mystart.Length > 10 Then
                lists.Add(ptnumber & "-" & Left(mystart, 10))

            Else
                lists.Add(ptnumber & "-" & mystart)
            End If
        End If

        Return lists
    End Function

    ''' <summary>
    ''' Reads a fixed value under HKLM\SOFTWARE through the late-bound WScript.Shell object.
    ''' </summary>
    Public Function redreg() As String
        ' Any error, such as a missing value, skips the Return and the function yields Nothing.
        On Error Resume Next
        Dim WShell

        WShell = CreateObject("wscript.shell")

        Return WShell.regread("HKLM\SOFTWARE\GARMETOSERVER\reginfo")
    End Function
    ''' <summary>
    ''' Writes A to the same registry value that redreg reads; errors, including lack of rights to
    ''' write under HKLM, are ignored.
    ''' </summary>
    Public Function writereg(ByVal A As String) As String
        On Error Resume Next
        Dim WShell
        WShell = CreateObject("Wscript.Shell")
        ' The function result is never assigned, so callers always get Nothing and cannot tell
        ' whether the write succeeded.
        WShell.RegWrite("HKLM\SOFTWARE\GARMETOSERVER\reginfo", A)
    End Function
    ''' <summary>
    ''' Inserts one marker character at the caret in Wingdings 3, then returns to the normal font
    ''' for text typed afterwards.
    ''' </summary>
    Public Sub AppendTextTrg(ByVal rtbox As RichtextboxEx)
        ' Collapsing the selection keeps the inserted character from replacing selected text.
        rtbox.SelectionLength = 0
        ' The font set here applies to the character inserted next, so this must come before the
        ' message below.
        rtbox.SelectionFont = New Font("Wingdings 3", _fontsize)

        ' &H102 is WM_CHAR; wParam 125 is "}", which the control inserts as if typed, in the font
        ' just selected.
        SendMessage(rtbox.Handle, &H102, 125, 0)
        rtbox.SelectionFont = New Font(nowfont, _fontsize)

    End Sub

    ''' <summary>
    ''' Appends txt to rtbox, or reformats rtbox when txt is empty, so every "}" in the text is
    ''' drawn in Wingdings 3 and the text around it in font f0. The result is built by editing RTF
    ''' strings.
    ''' </summary>
    Public Sub ReplaceTrg(ByVal rtbox As RichtextboxEx, ByVal txt As String)
        Dim newRTE As RichtextboxEx
        Dim newRTEstr As String

        ' True when the font table lacks a Wingdings 3 entry at f1 but has the f0 entry, i.e.
        ' rtbox's current RTF has no marker font yet.
        If InStr(rtbox.Rtf, "{\f1\fnil\fcharset2 Wingdings 3;}") = 0 And InStr(rtbox.Rtf, "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}") > 0 Then
            ' With text to add, the content is copied into a scratch control so the merged RTF is
            ' built off screen and assigned to rtbox once.
            If txt <> "" Then
                newRTE = New RichtextboxEx
                newRTE.Font = New Font(nowfont, _fontsize)
                newRTE.LanguageOption = RichTextBoxLanguageOptions.UIFonts
                newRTE.ForeColor = Color.FromArgb(Val(_fontcolor))
                Debug.WriteLine("1 " & Now & " " & Now.Millisecond)

                ' Copying through Rtf keeps the existing formatting; the timestamps before and
                ' after only trace timing in debug output.
                newRTE.Rtf = rtbox.Rtf
                Debug.WriteLine("2 " & Now & " " & Now.Millisecond)

                newRTEstr = newRTE.Rtf
                ' Removes the final paragraph mark so the appended text continues on the last line
                ' instead of after an empty one.
                newRTEstr = newRTEstr.Replace("\par" & vbCrLf & "}", "}")


                newRTE.Rtf = newRTEstr


                ' A second scratch box renders txt alone in the configured font and colour, giving
                ' RTF for the new text only.
                Dim newRTEb As New RichTextBox
                newRTEb.Font = New Font(nowfont, _fontsize)
                newRTEb.LanguageOption = RichTextBoxLanguageOptions.UIFonts
                newRTEb.AppendText(txt)
                newRTEb.ForeColor = Color.FromArgb(Val(_fontcolor))

                ' Same font-table test as above, applied to the RTF of the new text.
                If InStr(newRTEb.Rtf, "{\f1\fnil\fcharset2 Wingdings 3;}") = 0 And InStr(newRTEb.Rtf, "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}") > 0 Then
                    Dim newRTEtmpstr As String
                    ' Adds a Wingdings 3 entry as f1 right after the f0 entry so that \f1 in the
                    ' body refers to it; Replace starts at 1, replaces every match and is
                    ' case-sensitive.
                    newRTEtmpstr = Replace(newRTEb.Rtf, "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}", "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}{\f1\fnil\fcharset2 Wingdings 3;}", 1, -1, CompareMethod.Binary)
                    ' Each escaped brace becomes \f1\}\f0 , switching to Wingdings 3 for the brace
                    ' and back for what follows: "AB\}C" becomes "AB\f1\}\f0 C".
                    newRTEtmpstr = Replace(newRTEtmpstr, "\}", "\f1\}\f0 ")
                    ' Where a brace was already preceded by \f1, the previous step doubles the
                    ' switch; this collapses it back to one.
                    newRTEtmpstr = Replace(newRTEtmpstr, "\f1\f1\}", "\f1\}")
                    newRTEb.Rtf = newRTEtmpstr
                Else
                    ' When the generated RTF already lists Wingdings 3 as f0, the roles are
                    ' swapped, so the brace is wrapped with \f0 and the text after it returns to
                    ' \f1.
                    If InStr(newRTEb.Rtf, "{\f0\fnil\fcharset2 Wingdings 3;}") > 0 Then
                        newRTEb.Rtf = Replace(newRTEb.Rtf, "\}", "\f0\}\f1 ")
                        newRTEb.Rtf = Replace(newRTEb.Rtf, "\f0\f0\}", "\f0\}")
                    Else
                        newRTEb.Rtf = Replace(newRTEb.Rtf, "\}", "\f1\}\f0 ")
                        newRTEb.Rtf = Replace(newRTEb.Rtf, "\f1\f1\}", "\f1\}")
                    End If
                End If

                ' Placing the caret at the end and setting SelectedRtf appends the new formatted
                ' text after the existing content.
                newRTE.SelectionStart = newRTE.TextLength
                ' Assigning SelectedRtf merges font tables, so the body's font numbers may be
                ' renumbered to match the combined table.
                newRTE.SelectedRtf = newRTEb.Rtf


                newRTEstr = newRTE.Rtf
                newRTEstr = newRTEstr.Replace("\par" & vbCrLf & "}", "}")
                Debug.WriteLine(Now & " " & Now.Millisecond)
                ' One assignment replaces rtbox's whole content with the merged result, so it
                ' redraws once.
                rtbox.Rtf = newRTEstr
                Debug.WriteLine(Now & " " & Now.Millisecond)
            Else
                If InStr(rtbox.Rtf, "{\f1\fnil\fcharset2 Wingdings 3;}") = 0 And InStr(rtbox.Rtf, "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}") > 0 Then
                    Dim rtbstr As String

                    rtbstr = Replace(rtbox.Rtf, "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}", "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}{\f1\fnil\fcharset2 Wingdings 3;}", 1, -1, CompareMethod.Binary)
                    ' Drops every exact "\cf0\fs32\par" sequence; a paragraph end with other
                    ' colour or size codes is left as is.
                    rtbstr = Replace(rtbstr, "\cf0\fs32\par", "")
                    rtbstr = Replace(rtbstr, "\}", "\f1\}\f0 ")
                    rtbstr = Replace(rtbstr, "\f1\f1\}", "\f1\}")
                    rtbox.Rtf = rtbstr

                Else
                    If InStr(rtbox.Rtf, "{\f0\fnil\fcharset2 Wingdings 3;}") > 0 Then
                        rtbox.Rtf = Replace(rtbox.Rtf, "\}", "\f0\}\f1 ")
                        rtbox.Rtf = Replace(rtbox.Rtf, "\f0\f0\}", "\f0\}")
                    Else
                        rtbox.Rtf = Replace(rtbox.Rtf, "\}", "\f1\}\f0 ")
                        rtbox.Rtf = Replace(rtbox.Rtf, "\f1\f1\}", "\f1\}")
                    End If

                End If
                newRTEstr = rtbox.Rtf
                ' The longer pattern with the trailing line break is removed first; doing the
                ' shorter one first would leave that line break after the closing brace.
                newRTEstr = newRTEstr.Replace("\par" & vbCrLf & "}" & vbCrLf, "}")
                newRTEstr = newRTEstr.Replace("\par" & vbCrLf & "}", "}")
                rtbox.Rtf = newRTEstr
                ' Moves the caret to the end so typing continues after the rewritten content.
                rtbox.SelectionStart = rtbox.TextLength
            End If

        Else
            Debug.WriteLine(Now & " " & Now.Millisecond)
            ' This branch runs when rtbox already has the Wingdings 3 entry at f1 or lacks the f0
            ' entry.
            If txt <> "" Then
                Dim rtbstr As RichTextBox

                rtbstr = New RichTextBox
                rtbstr.Font = New Font(nowfont, _fontsize)
                rtbstr.LanguageOption = RichTextBoxLanguageOptions.UIFonts
                ' Only the new text is rendered and rewritten here; rtbox's existing RTF is left
                ' alone.
                rtbstr.AppendText(txt)
                rtbstr.ForeColor = Color.FromArgb(Val(_fontcolor))


                If InStr(rtbstr.Rtf, "{\f1\fnil\fcharset2 Wingdings 3;}") = 0 And InStr(rtbstr.Rtf, "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}") > 0 Then
                    Dim tempstr As String
                    tempstr = Replace(rtbstr.Rtf, "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}", "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}{\f1\fnil\fcharset2 Wingdings 3;}", 1, -1, CompareMethod.Binary)
                    tempstr = Replace(tempstr, "\}", "\f1\}\f0 ")
                    tempstr = Replace(tempstr, "\f1\f1\}", "\f1\}")
                    rtbstr.Rtf = tempstr
                Else
                    If InStr(rtbstr.Rtf, "{\f0\fnil\fcharset2 Wingdings 3;}") > 0 Then
                        rtbstr.Rtf = Replace(rtbstr.Rtf, "\}", "\f0\}\f1 ")
                        rtbstr.Rtf = Replace(rtbstr.Rtf, "\f0\f0\}", "\f0\}")
                    Else

                        rtbstr.Rtf = Replace(rtbstr.Rtf, "\}", "\f1\}\f0 ")

                        rtbstr.Rtf = Replace(rtbstr.Rtf, "\f1\f1\}", "\f1\}")

                    End If

                End If

                ' Passes the plain text, its rewritten RTF with the final paragraph mark removed,
                ' and the current end position to InsertRtf.
                rtbox.InsertRtf(txt, Replace(rtbstr.Rtf, "\par" & vbCrLf & "}", "}"), rtbox.TextLength)
            Else
                ' With no text to add, rtbox's own RTF is rewritten in place using the same
                ' brace-wrapping steps.
                If InStr(rtbox.Rtf, "{\f1\fnil\fcharset2 Wingdings 3;}") = 0 And InStr(rtbox.Rtf, "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}") > 0 Then
                    Dim rtbstr As String


                    rtbstr = Replace(rtbox.Rtf, "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}", "{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}{\f1\fnil\fcharset2 Wingdings 3;}", 1, -1, CompareMethod.Binary)
                    rtbstr = Replace(rtbstr, "\cf0\fs32\par", "")
                    rtbstr = Replace(rtbstr, "\}", "\f1\}\f0 ")
                    rtbstr = Replace(rtbstr, "\f1\f1\}", "\f1\}")
                    rtbox.Rtf = rtbstr

                Else
                    If InStr(rtbox.Rtf, "{\f0\fnil\fcharset2 Wingdings 3;}") > 0 Then


                        rtbox.Rtf = Replace(rtbox.Rtf, "\}", "\f0\}\f1 ")
                        rtbox.Rtf = Replace(rtbox.Rtf, "\f0\f0\}", "\f0\}")

                    Else

                        rtbox.Rtf = Replace(rtbox.Rtf, "\}", "\f1\}\f0 ")

                        rtbox.Rtf = Replace(rtbox.Rtf, "\f1\f1\}", "\f1\}")

                    End If

                End If
                newRTEstr = rtbox.Rtf
                ' Same order as above: the pattern with the trailing line break is stripped before
                ' the shorter one.
                newRTEstr = newRTEstr.Replace("\par" & vbCrLf & "}" & vbCrLf, "}")
                newRTEstr = newRTEstr.Replace("\par" & vbCrLf & "}", "}")
                rtbox.Rtf = newRTEstr


                rtbox.SelectionStart = rtbox.TextLength
            End If
            Debug.WriteLine(Now & " " & Now.Millisecond)
        End If


    End Sub

    ''' <summary>
    ''' Returns the text between the first "&lt;TKT&gt;" and the first "&lt;/TKT&gt;", or the whole
    ''' input when no usable pair exists.
    ''' </summary>
    Public Function GetXcdContent(ByVal xcdcontent As String) As String
        If InStr(xcdcontent, "<TKT>") > 0 Then
            Dim tempstr As String = ""
            Dim startpos As Integer
            Dim endpos As Integer
            startpos = InStr(xcdcontent, "<TKT>")
            endpos = InStr(xcdcontent, "</TKT>")
            ' A missing closing tag gives endpos 0, and a closing tag before the opening one also
            ' fails this test; both return the input unchanged.
            If endpos > startpos Then
                ' The 5 skips the opening tag's length: in "x<TKT>abc</TKT>y", startpos is 2,
                ' endpos 10, and Mid from 7 for 3 characters gives "abc".
                tempstr = Mid(xcdcontent, startpos + 5, endpos - startpos - 5)
            Else
                Return xcdcontent
            End If

            Return tempstr
        Else
            Return xcdcontent
        End If
    End Function
End Module
