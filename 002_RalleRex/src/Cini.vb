Imports System.IO
Imports System.Text

''' <summary>
''' Reads and writes one INI file: [SECTION] lines and KEY=VALUE lines under them, in the
''' system's ANSI code page (Encoding.Default), with names compared case-insensitively.
''' A missing file reads as empty; writing creates it.
''' </summary>
Public Class Cini
    Private Shared ReadOnly filelock As New Object
    Private ReadOnly _path As String

    Public Sub New(ByVal path As String)
        _path = path
    End Sub

    ''' <summary>The value of key in section, or "" when either is absent.</summary>
    Public Function ReadValue(ByVal section As String, ByVal key As String) As String
        Dim lines As List(Of String) = ReadLines()
        Dim start As Integer = FindSection(lines, section)
        If start < 0 Then Return ""
        Dim i As Integer = FindKey(lines, start, key)
        If i < 0 Then Return ""
        Return lines(i).Substring(lines(i).IndexOf("="c) + 1).Trim()
    End Function

    ''' <summary>Sets key in section to value, adding the section and key when absent.</summary>
    Public Sub WriteValue(ByVal section As String, ByVal key As String, ByVal value As Object)
        SyncLock filelock
            Dim lines As List(Of String) = ReadLines()
            Dim text As String = key & "=" & If(value Is Nothing, "", value.ToString())
            Dim start As Integer = FindSection(lines, section)
            If start < 0 Then
                lines.Add("[" & section & "]")
                lines.Add(text)
            Else
                Dim i As Integer = FindKey(lines, start, key)
                If i >= 0 Then
                    lines(i) = text
                Else
                    Dim last As Integer = start
                    While last + 1 < lines.Count AndAlso Not IsSection(lines(last + 1))
                        last += 1
                    End While
                    While last > start AndAlso lines(last).Trim() = ""
                        last -= 1
                    End While
                    lines.Insert(last + 1, text)
                End If
            End If
            File.WriteAllLines(_path, lines, Encoding.Default)
        End SyncLock
    End Sub

    ''' <summary>Fills list with the section names in file order; an empty array when none.</summary>
    Public Sub ReadSections(ByRef list() As String)
        list = ReadLines().Where(AddressOf IsSection).Select(Function(l) l.Trim().Trim("["c, "]"c)).ToArray()
    End Sub

    ''' <summary>Removes section and its keys; nothing happens when it is absent.</summary>
    Public Sub RemoveSection(ByVal section As String)
        SyncLock filelock
            Dim lines As List(Of String) = ReadLines()
            Dim start As Integer = FindSection(lines, section)
            If start < 0 Then Return
            Dim count As Integer = 1
            While start + count < lines.Count AndAlso Not IsSection(lines(start + count))
                count += 1
            End While
            lines.RemoveRange(start, count)
            File.WriteAllLines(_path, lines, Encoding.Default)
        End SyncLock
    End Sub

    Private Function ReadLines() As List(Of String)
        SyncLock filelock
            If Not File.Exists(_path) Then Return New List(Of String)
            Return New List(Of String)(File.ReadAllLines(_path, Encoding.Default))
        End SyncLock
    End Function

    Private Shared Function IsSection(ByVal line As String) As Boolean
        Dim t As String = line.Trim()
        Return t.StartsWith("[") AndAlso t.EndsWith("]")
    End Function

    Private Shared Function FindSection(ByVal lines As List(Of String), ByVal section As String) As Integer
        Return lines.FindIndex(Function(l) IsSection(l) AndAlso String.Equals(l.Trim().Trim("["c, "]"c), section, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Function FindKey(ByVal lines As List(Of String), ByVal start As Integer, ByVal key As String) As Integer
        For i As Integer = start + 1 To lines.Count - 1
            If IsSection(lines(i)) Then Exit For
            Dim eq As Integer = lines(i).IndexOf("="c)
            If eq > 0 AndAlso String.Equals(lines(i).Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function
End Class
