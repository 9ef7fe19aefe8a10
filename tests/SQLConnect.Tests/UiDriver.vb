Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs a modal window on an STA thread and plays steps against the open forms from a timer on
''' that thread.
''' </summary>
Public Class UiDriver
    Public Const Server As String = "127.0.0.1,1433"
    Public Const Login As String = "sa"
    Public Const Password As String = "StandIn#2026"

    Public Shared Function ServerName() As String
        Return If(Environment.GetEnvironmentVariable("OBNEREN_SQL_SERVER"), Server)
    End Function

    ''' <summary>
    ''' Shows the window with show(); each tick calls step(); the run fails after the timeout.
    ''' </summary>
    Public Shared Sub Run(ByVal show As Action, ByVal [step] As Action, Optional ByVal timeoutSeconds As Integer = 60)
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Dim timer As New System.Windows.Forms.Timer With {.Interval = 200}
                                AddHandler timer.Tick, Sub()
                                                           Try
                                                               [step]()
                                                           Catch ex As Exception
                                                               failure = ex
                                                               timer.Stop()
                                                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                                                   f.Close()
                                                               Next
                                                           End Try
                                                       End Sub
                                timer.Start()
                                Try
                                    show()
                                Catch ex As Exception
                                    If failure Is Nothing Then failure = ex
                                End Try
                                timer.Stop()
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        If Not t.Join(timeoutSeconds * 1000) Then Throw New TimeoutException("the window did not close")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Public Shared Function FindControl(ByVal parent As Control, ByVal name As String) As Control
        For Each c As Control In parent.Controls
            If c.Name = name Then Return c
            Dim found = FindControl(c, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The open message box, or Nothing.</summary>
    Public Shared Function MessageBoxForm() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
    End Function

    ''' <summary>The texts that a message box holds (its message is in a private field).</summary>
    Public Shared Function MessageBoxText(ByVal box As Form) As String
        Dim texts = box.GetType.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).
            Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box)))
        Return box.Text & "|" & String.Join("|", texts)
    End Function
End Class
