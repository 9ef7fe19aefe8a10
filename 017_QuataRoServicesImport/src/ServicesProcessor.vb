' Runs an import on a background thread. The named script is compiled once with the connection
' string and PBXID, then given each file in Files in order. Progress and failures are reported
' through events raised on that worker thread. Host errors set a cancel flag, which the next
' ItemAdded turns into a Cancel for the script, and Stop also aborts the thread. ProcessComplete
' fires at the end of every run, with False after any exception or cancel request.
Imports System.Reflection
Imports System.Threading

<Obfuscation(Exclude:=True)> _
Public Class ServicesProcessor
    Public Property Files As New List(Of String)
    Public Property ScriptName As String = ""
    Public Property ConnectionString As String = ""
    Public Property PBXID As Integer

    Private ActiveThread As Thread


#Region "     Events     "
    ''' <summary>
    ''' Set by Stop or by any host error, and cleared by Start.
    ''' </summary>
    Private p_CancelRequested As Boolean

    Public Event FileStarted(Filename As String, FileIndex As Integer, FileCount As Integer)
    Public Event CallAdded()
    Public Event FileProgress(Percent As UInt16)
    Public Event ProcessError(ex As Exception)
    Public Event ProcessComplete(IsSuccess As Boolean)

    Private p_IsProcessing As Boolean = False
    Public ReadOnly Property IsProcessing As Boolean
        Get
            Return p_IsProcessing
        End Get
    End Property

    Private Sub Script_ItemAdded(ByRef Cancel As Boolean)
        ' Errors thrown by CallAdded handlers are ignored, so the cancel check below still runs.
        On Error Resume Next
        RaiseEvent CallAdded()
        If p_CancelRequested Then Cancel = True
    End Sub

    Private Sub li_Error(Number As Integer, Description As String)
        RaiseEvent ProcessError(New Exception(Description))
        p_CancelRequested = True
    End Sub


#End Region

    Public Sub [Stop]()
        p_CancelRequested = True

        ActiveThread.Abort()
    End Sub

    Public Sub Start()
        p_IsProcessing = True
        p_CancelRequested = False
        ' Event handlers therefore run on this new thread, not on the caller's.
        ActiveThread = New Thread(AddressOf pStartProcess)
        ActiveThread.Start()
    End Sub

    Private Sub pStartProcess()
        ' Scripts are kept as .vb sources in the ImportServices folder next to the executable,
        ' named by ScriptName.
        Dim fn As String = AddSlash(My.Application.Info.DirectoryPath) & "ImportServices\" & ScriptName & ".vb"
        Dim IsError As Boolean = False

        Try
            Dim si As New VbNetScripting

            si.Init(IO.File.ReadAllText(fn, System.Text.Encoding.Default), ConnectionString, PBXID)
            AddHandler si.CallAdded, AddressOf Script_ItemAdded
            AddHandler si.ScriptError, AddressOf li_Error

            Dim FileIndex As Integer = 0

            For Each f As String In Files
                FileIndex += 1
                RaiseEvent FileStarted(f, FileIndex, Files.Count)

                si.ProcessFromFile(f)
            Next
        Catch ex As Threading.ThreadAbortException
            RaiseEvent ProcessError(New Exception(My.Resources.ImportServices.OperationCancelled))
        Catch ex As Exception
            RaiseEvent ProcessError(ex)
            IsError = True
        Finally
            p_IsProcessing = False

            ' A cancel request marks the run as failed even when no exception escaped, including
            ' after Stop has aborted the thread.
            If p_CancelRequested Then
                IsError = True
            End If

            RaiseEvent ProcessComplete(Not IsError)

            ' Sets PBXID back to 0 after every run, so callers must set it again before the next
            ' Start.
            Me.PBXID = Nothing

        End Try
    End Sub


    Private Sub si_ScriptError(ErrorNumber As Integer, ErrorMessage As String)
        MessageBox.Show(ErrorMessage)
    End Sub
End Class
