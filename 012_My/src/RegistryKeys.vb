''' <summary>Registry keys the program reads (under HKEY_LOCAL_MACHINE).</summary>
Module RegistryKeys
    ''' <summary>Its default value names the UI culture, as for the other Obneren programs.</summary>
    Public Const REG_IS4_SUBKEY As String = "SOFTWARE\QuataRo\Obneren\Culture"
End Module
