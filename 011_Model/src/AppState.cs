/// <summary>
/// Текущее состояние и параметры настройки программы.
/// </summary>
public static class AppState {
	/// <summary>
	/// Текущие настройки программы.
	/// </summary>
	public static ConfigurationProfile Profile;
	public static ActiveSelection Source;
	public static string Status;

	private static string profileName;
	/// <summary>
	/// The static constructor gives sessionKey no value, so GetSessionKey returns null until
	/// SetSessionKey runs.
	/// </summary>
	private static string sessionKey;

	static AppState() {
		Profile = new ConfigurationProfile();
		// Source stays null until a selection is assigned.
		Source = null;
		Status = "";
		profileName = "default";
	}

	public static string GetSessionKey() {
		return sessionKey;
	}

	public static void SetSessionKey(string value) {
		sessionKey = value;
	}

	/// <summary>
	/// Имя текущего профиля.
	/// </summary>
	/// <remarks>
	/// Значение по умолчанию &quot;default&quot;.
	/// </remarks>
	public static string GetProfileName() {
		return profileName;
	}

	public static void SetProfileName(string value) {
		profileName = value;
	}
}
