''' <summary>
''' Queries a late-bound settings object set up for one PBX; a false setting 205 or 206 clears route
''' or gateway support respectively, otherwise the caller's flags stay as passed.
''' </summary>
Class PBXAbstract
	Public Shared Sub FindPBXFeatureSupported(PBXID As Integer, AppSettings As tsSettingsModule.SetupSettings, ByRef IsRoutesSupported As Boolean, ByRef IsGatewaysSupported As Boolean)
		Dim SettingsModule As Object = CreateObject(StringResolver.DecodeString(1237647593), String.Empty)
		SettingsModule.TransferParams(AppSettings.SettingsConnection, AppSettings.ApplicationPath)
		SettingsModule.SetPBXAccessConnectionID(PBXID)
		If Not SettingsModule.GetSettings(205) Then
			IsRoutesSupported = False
		End If
		If Not SettingsModule.GetSettings(206) Then
			IsGatewaysSupported = False
		End If
	End Sub
End Class
