' Example import script: one call per line of a CSV file whose first line is the header
'   Date,Time,Duration,Originator,Terminator,Dialnumber,RecType
' Date as yyyy-MM-dd, Time as HH:mm:ss, Duration in seconds, RecType the call record type (2: incoming).
' Each call goes to the database through the host's AddCallItem.
Imports System.IO
Imports System.Globalization
Imports QuataRo.ServicesImport

Public Class CallsScript
    Implements IScript

    Private Host As IScriptHost

    Public Sub Init(ByVal host As IScriptHost) Implements IScript.Init
        Me.Host = host
    End Sub

    Public Sub Main(ByVal Parameters As Object) Implements IScript.Main
        Dim lines() As String = File.ReadAllLines(CStr(Parameters))
        For i As Integer = 1 To lines.Length - 1
            If lines(i).Trim().Length = 0 Then Continue For
            Dim f() As String = Host.SplitCSV(lines(i), ",")
            ' A line that cannot be read is skipped, and the file goes on.
            Dim callDate As Date, duration As Integer, recType As Integer
            If f.Length < 7 OrElse Not Date.TryParseExact(f(0) & " " & f(1), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, callDate) _
                OrElse Not Integer.TryParse(f(2), duration) OrElse Not Integer.TryParse(f(6), recType) Then Continue For
            Host.AddCallItem(recType, callDate, duration, f(3), f(4), f(5))
            If Host.IsCancelling Then Exit For
        Next
    End Sub
End Class
