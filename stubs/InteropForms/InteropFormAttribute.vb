' Stand-in for the Interop Forms Toolkit's InteropForm attribute (the toolkit runtime is not to be had): it marks
' a form for which the toolkit would generate a COM wrapper; 010's forms carry it. Added for 010.

''' <summary>
''' Marks a form that a COM host may open through the toolkit.
''' </summary>
<AttributeUsage(AttributeTargets.Class, Inherited:=False)>
Public NotInheritable Class InteropFormAttribute
    Inherits Attribute
End Class
