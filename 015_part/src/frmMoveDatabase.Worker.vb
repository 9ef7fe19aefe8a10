Partial Class frmMoveDatabase

    Partial Public Class MoveDatabaseWorker

        ''' <summary>
        ''' Starts Move on its own thread, so the form stays responsive; Move reports back through
        ''' the form's Invoke.
        ''' </summary>
        Public Sub BeginPerform()
            _typeRunner = New Threading.Thread(AddressOf Move)
            _typeRunner.IsBackground = True
            _typeRunner.Start()
        End Sub

    End Class

End Class
