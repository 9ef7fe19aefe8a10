Module modMain

    ''' <summary>
    ''' Shared by every tariffed call that returns a recordset. It is created once, then closed and
    ''' reopened on each such call.
    ''' </summary>
    Private rsAddCall As ADODB.Recordset

    ''' <summary>
    ''' When ReadParams is True, Parameters.Refresh fetches the parameter list from the server,
    ''' which costs an extra round trip.
    ''' </summary>
    Public Function NewCommand(ByVal cn As ADODB.Connection, ByVal ProcName As String, ByVal ReadParams As Boolean) As ADODB.Command

        Dim cmd As New ADODB.CommandClass
        cmd.ActiveConnection = cn
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        cmd.CommandText = ProcName
        NewCommand = cmd
        If ReadParams Then NewCommand.Parameters.Refresh()

    End Function

    ''' <summary>Обработка End call</summary>
    ''' <param name="cmdAddCall">коммандный объект</param>
    ''' <param name="ModuleEvents">Интерфейс для обработки результата</param>
    ''' <param name="pLastRecordset">Вторая таблица (результат запроса) возвращенная хранимой процедурой</param>
    ''' <returns>	Обработанный звонок если значение положительно</returns>
    ''' <remarks>ADDCALL, Dispatcher: первая таблица здесь пустая(нет столбцов), выход рекордсет 
    ''' ADDCALL, Tariff1: первая таблица - выходные данные расчета звонка, пользователю выходная таблица присутствует 
    ''' </remarks>
    Public Function SendCallToServer(ByVal cmdAddCall As ADODB.Command, _
                                      ByVal ModuleEvents As abIPBXModule4.iPBXModuleEvents, _
                                      ByRef pLastRecordset As ADODB.Recordset) As Long

        Dim res As Long
        Dim rs As ADODB.Recordset = Nothing
        SendCallToServer = 0

        Try

            ' Cleared so that a call id left from an earlier execution of the same command is not
            ' read back as this call's id.
            cmdAddCall.Parameters("@callid").Value = DBNull.Value
            ' Untariffed calls always raise AfterNewCall, even for a zero or negative id. Tariffed
            ' calls raise events only when the id is positive.
            If Not cmdAddCall.Parameters("@tariff").Value Then
                If cmdAddCall.Parameters("@returncall").Value Then
                    rs = cmdAddCall.Execute(, , ADODB.CommandTypeEnum.adCmdStoredProc)
                    res = rs.Fields(0).Value
                    rs.Close()
                Else
                    cmdAddCall.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords + ADODB.CommandTypeEnum.adCmdStoredProc)
                    res = cmdAddCall.Parameters("@callid").Value
                End If
                ModuleEvents.AfterNewCall(res)
            Else
                If cmdAddCall.Parameters("@returncall").Value Then
                    If rsAddCall Is Nothing Then
                        rsAddCall = New ADODB.Recordset()
                        rsAddCall.CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
                        rsAddCall.CursorType = ADODB.CursorTypeEnum.adOpenStatic
                        rsAddCall.LockType = ADODB.LockTypeEnum.adLockReadOnly
                    End If
                    rs = rsAddCall
                    If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then
                        rs.Close()
                    End If
                    rs.Open(cmdAddCall)   'выполняем   2-я таблица
                    res = rs.Fields(0).Value
                Else
                    cmdAddCall.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords + ADODB.CommandTypeEnum.adCmdStoredProc)

                    res = cmdAddCall.Parameters("@callid").Value
                End If

                ' When no recordset was requested, rs is Nothing, so pLastRecordset becomes
                ' Nothing. It is set before AfterBillingComplete is raised.
                If res > 0 Then
                    ModuleEvents.AfterNewCall(res)
                    pLastRecordset = rs
                    ModuleEvents.AfterBillingComplete()

                End If
            End If
            SendCallToServer = res
        Catch
            ' Passed on, so the caller records the error and does not count the call, even if an
            ' event was already raised.
            Throw
        End Try
    End Function


End Module
