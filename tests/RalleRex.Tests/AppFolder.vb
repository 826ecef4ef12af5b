Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' Runs the program as if its exe sat in a folder of the test's own. The program reads and writes
''' its files beside the exe, at Application.StartupPath, which Mono takes from the process's first
''' argument; Mono's embedding API sets that argument. Test classes run one at a time
''' (xunit.runner.json), and each that writes beside the exe makes a folder of its own, since an
''' earlier class deletes its folder when it ends.
''' </summary>
Public Module AppFolder
    <DllImport("__Internal")>
    Private Function mono_runtime_set_main_args(ByVal argc As Integer, ByVal argv As String()) As Integer
    End Function

    ''' <summary>A new folder with the files that the build puts beside the exe, made the exe's folder.</summary>
    Public Function Make() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "rallerex-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            If f.EndsWith(".ini") OrElse f.EndsWith(".html") Then File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        mono_runtime_set_main_args(1, {Path.Combine(dir, "RalleRex.exe")})
        Return dir
    End Function

    ''' <summary>Starts the program as Module1.Main does, on a thread of its own, and waits for its window.</summary>
    Public Function Start(ByVal ParamArray args() As String) As Thread
        ' What a fresh process has.
        RalleRex.Module1.NowMainWin = Nothing
        RalleRex.Module1.iddata = New Data.DataSet
        Dim t As New Thread(Sub() RalleRex.Module1.Main(args)) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        For i As Integer = 1 To 300
            Dim w As RalleRex.MainWin = RalleRex.Module1.NowMainWin
            If w IsNot Nothing AndAlso w.IsHandleCreated AndAlso w.Visible Then Exit For
            Thread.Sleep(100)
        Next
        Return t
    End Function

    ''' <summary>Polls find for up to 20 s; its first result that is not Nothing, else Nothing.</summary>
    Public Function WaitFor(Of T As Class)(ByVal find As Func(Of T)) As T
        For i As Integer = 1 To 400
            Dim found As T = find()
            If found IsNot Nothing Then Return found
            Thread.Sleep(50)
        Next
        Return Nothing
    End Function
End Module
