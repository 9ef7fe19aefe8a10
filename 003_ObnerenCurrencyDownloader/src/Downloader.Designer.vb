Namespace My.Resources

    ''' <summary>
    ''' Log and message texts of the downloader (Downloader.resx).
    ''' </summary>
    Friend Module Downloader

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Obneren.CurrencyDownloader.Downloader", GetType(Downloader).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Private Function GetText(ByVal name As String) As String
            Return ResourceManager.GetString(name, Culture)
        End Function

        Friend ReadOnly Property CANNOTLOADPAGE() As String
            Get
                Return GetText("CANNOTLOADPAGE")
            End Get
        End Property

        Friend ReadOnly Property ConfigNotFound() As String
            Get
                Return GetText("ConfigNotFound")
            End Get
        End Property

        Friend ReadOnly Property DeleteItemQuestion() As String
            Get
                Return GetText("DeleteItemQuestion")
            End Get
        End Property

        Friend ReadOnly Property ErrorConnectingDB() As String
            Get
                Return GetText("ErrorConnectingDB")
            End Get
        End Property

        Friend ReadOnly Property ErrorSavingRate() As String
            Get
                Return GetText("ErrorSavingRate")
            End Get
        End Property

        Friend ReadOnly Property INVALIDURL() As String
            Get
                Return GetText("INVALIDURL")
            End Get
        End Property

        Friend ReadOnly Property LogError() As String
            Get
                Return GetText("LogError")
            End Get
        End Property

        Friend ReadOnly Property LogUpdateCurrency() As String
            Get
                Return GetText("LogUpdateCurrency")
            End Get
        End Property

        Friend ReadOnly Property LogUpdateRatesComplete() As String
            Get
                Return GetText("LogUpdateRatesComplete")
            End Get
        End Property

    End Module

End Namespace
