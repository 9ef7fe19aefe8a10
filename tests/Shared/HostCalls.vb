''' <summary>
''' The example host's calls as the applet tests make them (compiled into each of them as a linked file).
''' </summary>
Friend Module HostCalls

    ''' <summary>The example host with its settings file (beside the test dll) pointed at this server.</summary>
    Friend Function HostOn(ByVal server As String) As AppletHost.HostForm
        Dim settingsFile As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(settingsFile, IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppletHost.xml")).Replace("127.0.0.1,1433;", server & ";"))
        HostOn = AppletHost.HostForm.Create(settingsFile)
        IO.File.Delete(settingsFile)
    End Function

    ''' <summary>Runs the host's call, closing the message boxes the applet opens (as the user would).</summary>
    Friend Function Dismissing(Of T)(ByVal host As Form, ByVal hostCall As Func(Of T)) As T
        Using closer As New Timer With {.Interval = 300}
            AddHandler closer.Tick, Sub()
                                        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot host).ToList()
                                            f.Close()
                                        Next
                                    End Sub
            closer.Start()
            Return hostCall()
        End Using
    End Function
End Module
