' Answers the AppDomain's ResourceResolve event from a lookup table built from a constant string.
' RegisterResolver must run first to attach the handler. On each event, the table is built once
' under a lock. The requested name is then matched exactly, and the matching entry's assembly is
' loaded lazily and cached. Lookup misses, and calls not made from this assembly, return Nothing,
' so the runtime treats the resource as unresolved.
Imports System.Reflection

Friend Module ResourceAssemblyResolver
    Private ReadOnly ThisAssembly As Assembly = GetType(ResourceAssemblyResolver).Assembly
    Private AssemblyLookup As Dictionary(Of String, AssemblyEntry)

    Friend Sub RegisterResolver()
        AddHandler AppDomain.CurrentDomain.ResourceResolve, AddressOf OnResourceResolve
    End Sub

    Private Function OnResourceResolve(ByVal sender As Object, ByVal e As ResolveEventArgs) As Assembly
        InitAssemblyLookupTable()

        Dim lookup = AssemblyLookup
        Dim assy As AssemblyEntry = Nothing

        ' Keys use ordinal comparison, so e.Name must match a stored key exactly, including case.
        If Not lookup.TryGetValue(e.Name, assy) Then
            Return Nothing
        End If

        If Not SafeToReferenceAssemblyLoadFromOtherAssembly() Then
            Return Nothing
        End If

        Return assy.GetAssembly
    End Function

    Private Sub InitAssemblyLookupTable()
        If AssemblyLookup Is Nothing Then
            SyncLock ThisAssembly
                If AssemblyLookup Is Nothing Then
                    ' Items are split on ':'. Within an item, the text before the first '|' is the
                    ' assembly to load, and each later '|' part becomes a key for it. For example,
                    ' "Formatter, Version=…|Formatter" maps the key "Formatter" to that full name.
                    ' Items with no '|', such as the ObjectListView and ZedGraph ones, add no key.
                    Const AssemblyData = "tsAdmApplets, Version=1.0.1.0, Culture=neutral, PublicKeyToken=null|tsAdmApplets:Formatter, Version=1.0.1.0, Culture=neutral, PublicKeyToken=null|Formatter:IBReminderServiceSetup, Version=1.0.1.0, Culture=neutral, PublicKeyToken=null|IBReminderServiceSetup:ICSharpCode.SharpZipLib, Version=0.86.0.518, Culture=neutral, PublicKeyToken=1b03e6acf1164f73|System.Windows.Forms.DataVisualization, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089:ObjectListView, Version=2.5.1.21018, Culture=neutral, PublicKeyToken=b1c5bf581481bcd4:ZedGraph, Version=5.1.6.31358, Culture=neutral, PublicKeyToken=02a83cbd123fcd60"
                    Dim lookup As New Dictionary(Of String, AssemblyEntry)(65, StringComparer.Ordinal)
                    For Each assemblyItem In AssemblyData.Split(":"c)
                        Dim assemblyItems = assemblyItem.Split("|"c)
                        Dim lzl = New AssemblyEntry(assemblyItems(0))
                        For i = 1 To assemblyItems.Length - 1
                            ' Add throws on a duplicate key, so every key in the string must be
                            ' unique.
                            lookup.Add(assemblyItems(i), lzl)
                        Next
                    Next
                    ' The table is published only once it is complete, so the unlocked check in
                    ' the outer If never sees a half-built dictionary.
                    AssemblyLookup = lookup
                End If
            End SyncLock
        End If
    End Sub

    Private Function SafeToReferenceAssemblyLoadFromOtherAssembly() As Boolean
        Try
            ' Index 2 skips frame 0, which is this method, and frame 1, which is
            ' OnResourceResolve, so only the callers above the handler are examined.
            Dim stackTrace = New StackTrace().GetFrames()
            ' Assembly.Load to an external assembly can override a previous Assembly.Load of internal assembly leading to stack overflow. 
            ' We only perform Assembly.Load from our own assemblies.
            For idx = 2 To stackTrace.Length - 1
                If stackTrace(idx).GetMethod().Module.Assembly Is ThisAssembly Then
                    Return True
                End If
            Next
            Return False
        Catch
            ' If things go bad with the security stack or the stackFrame, we allow the assembly to load.
            Return True
        End Try
    End Function

    Private Class AssemblyEntry
        Private ReadOnly assemblyName As String
        Private loadedAssembly As Assembly

        Friend Sub New(ByVal name As String)
            assemblyName = name
        End Sub

        Friend Function GetAssembly() As Assembly
            If loadedAssembly Is Nothing Then
                SyncLock Me
                    If loadedAssembly Is Nothing Then
                        ' Loads at most once per entry. Later calls return the cached assembly
                        ' without taking the lock.
                        loadedAssembly = Assembly.Load(assemblyName)
                    End If
                End SyncLock
            End If
            Return loadedAssembly
        End Function
    End Class
End Module
