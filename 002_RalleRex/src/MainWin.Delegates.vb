' Declares, inside the partial MainWin form, a set of Sub delegate types whose signatures take
' strings, integers, browser objects, WBA values or controls and return nothing. The file holds
' only signatures; any work is done by the methods bound to these types.
Imports System.Management

Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

#Region "名字定义"

    ''' <summary>
    ''' Private delegates here can be used only inside MainWin, while the Public ones are nested
    ''' types that other code can name as MainWin.webdataCallBack and so on.
    ''' </summary>
    Private Delegate Sub showtipcallback(ByVal s As String)
    Private Delegate Sub openurlgpcallback(ByVal wba As WBA)

    Public Delegate Sub checkvipcallback(ByVal username As String)



    Public Delegate Sub webdataCallBack(ByVal recstr As String)

    Public Delegate Sub webnavCallBack(ByVal ad As String)

    Private Delegate Sub showwebresultcallback(ByVal policystr As String)

    Public Delegate Sub showwebwinCallBack(ByVal wb As ExtendedWebBrowser, ByVal url As String)

    ''' <summary>
    ''' openurlc, openurllccc and openurlgpcallback share one signature but remain separate delegate
    ''' types.
    ''' </summary>
    Private Delegate Sub openurlc(ByVal wba As WBA)
    Private Delegate Sub openurllccc(ByVal wba As WBA)

    Public Delegate Sub showwebwinaCallBack(ByVal wbo As WBA)

    Public Delegate Sub showwebwinbCallBack(ByVal wb As WebBrowser)

    Private Delegate Sub transferkeycallback(ByVal num As Integer)

    Private Delegate Sub showtool(ByVal sender As Object)

    Public Delegate Sub focusobjectCALLBACK(ByVal wb As WebBrowser)


    Private Delegate Sub showagentratecallback(ByVal policystr As String)


    Public Delegate Sub showmsgboxCallBack(ByVal info As String)

    Public Delegate Sub rsaddlineCallBack(ByVal cl As String)

    Public Delegate Sub inidetrcallback(ByVal detrdata As String)

    Public Delegate Sub inidetrpcallback(ByVal detrpdata As String)

    Public Delegate Sub recoverbutCallBack(ByVal cmdcount As String)


    Public Delegate Sub changeselstartCallBack(ByVal c As RichtextboxEx)

    Public Delegate Sub addtktnoCallBack(ByVal tktnolist As ListView, ByVal tktno As String, ByVal tktcontent As String)

    ''' <summary>
    ''' The ProgressBar travels as an argument, so one signature serves any progress bar.
    ''' </summary>
    Public Delegate Sub showprocessCallBack(ByVal process As Integer, ByVal p As ProgressBar)

#End Region


End Class
