' Stand-in for the Interop Forms Toolkit's InteropToolbox (the toolkit runtime is not to be had).
' garvoRio's My.InteropToolbox holds one instance and calls no member of it, so it has none.

''' <summary>
''' The toolbox object a part hands to its COM host; one per part, made once.
''' </summary>
Public Class InteropToolbox
End Class
