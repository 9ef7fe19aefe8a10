''' <summary>
''' The example host's calls as the applet tests make them (compiled into each of them as a linked file).
''' </summary>
Friend Module HostCalls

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
