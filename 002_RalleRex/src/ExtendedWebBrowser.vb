' Adds to the WinForms WebBrowser a NewWindow3 notification from the underlying browser COM
' object, which carries the target URL and can be cancelled. CreateSink hooks a
' WebBrowserExtendedEvents sink to the ActiveX instance's DWebBrowserEvents2 connection point.
' DetachSink unhooks it before the base class detaches. The sink wraps each call in event args,
' raises NewWindowWithTaget, and writes Cancel back through the ByRef parameter.
Option Strict On
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Windows.Forms
Imports System.Security.Permissions

Public Class ExtendedWebBrowser
    Inherits WebBrowser

    Private cookie As AxHost.ConnectionPointCookie
    Private events As WebBrowserExtendedEvents

    Protected Overrides Sub CreateSink()
        MyBase.CreateSink()

        events = New WebBrowserExtendedEvents(Me)
        cookie = New AxHost.ConnectionPointCookie(ActiveXInstance, events, GetType(DWebBrowserEvents2))
    End Sub

    Protected Overrides Sub DetachSink()
        If cookie IsNot Nothing Then
            cookie.Disconnect()
            cookie = Nothing
        End If
        MyBase.DetachSink()
    End Sub

    Public Event NewWindowWithTaget As EventHandler(Of WebBrowserExtendedNavigatingEventArgs)

    Protected Sub OnNewWindow3(ByVal url As String, ByVal e As WebBrowserExtendedNavigatingEventArgs)
        RaiseEvent NewWindowWithTaget(Me, e)
    End Sub

    <ComImport(), Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden)> _
    Public Interface DWebBrowserEvents2

        ''' <summary>
        ''' The dispatch id has to match the browser's NewWindow3 event, or the sink's method is
        ''' never called.
        ''' </summary>
        <DispId(273)> _
        Sub NewWindow3(ByVal pDisp As Object, ByRef cancel As Boolean, ByRef flags As Object, ByRef hostURL As Object, ByRef URL As Object)

    End Interface

    Private Class WebBrowserExtendedEvents
        Inherits System.Runtime.InteropServices.StandardOleMarshalObject
        Implements DWebBrowserEvents2


        Private _Browser As ExtendedWebBrowser
        Public Sub New(ByVal browser As ExtendedWebBrowser)
            _Browser = browser
        End Sub

        Public Sub NewWindow3(ByVal pDisp As Object, ByRef cancel As Boolean, ByRef flags As Object, ByRef hostURL As Object, ByRef URL As Object) Implements DWebBrowserEvents2.NewWindow3
            Dim e2 As New WebBrowserExtendedNavigatingEventArgs(CStr(URL))
            e2.Cancel = cancel
            _Browser.OnNewWindow3(CStr(URL), e2)
            ' The browser reads the ByRef cancel flag, so a handler that sets Cancel stops the new
            ' window from opening.
            cancel = e2.Cancel
        End Sub

    End Class

End Class
