/// <summary>
/// Текущее состояние и параметры настройки программы.
/// </summary>
public static class AppState {
	/// <summary>
	/// Текущие настройки программы (the configuration loaded by Program and saved on close).
	/// </summary>
	public static ConfigurationProfile Instance;
	/// <summary>
	/// Имя текущего профиля (configuration file name without extension); default "default".
	/// </summary>
	public static string Properties;
	/// <summary>
	/// The PBX of the last database load; its codes describe the database side of a compare.
	/// </summary>
	public static ActiveSelection LastPBX;
	/// <summary>
	/// Connection string of the last database load; the compare runs on it.
	/// </summary>
	public static string LastPBXconnection;
	public static string LastCompareProfileName;
	public static string Status;

	/// <summary>
	/// The static constructor gives sessionKey no value, so GetSessionKey returns null until
	/// SetSessionKey runs.
	/// </summary>
	private static string sessionKey;

	static AppState() {
		Instance = new ConfigurationProfile();
		// LastPBX stays null until a selection is assigned.
		LastPBX = null;
		Status = "";
		Properties = "default";
	}

	public static string GetSessionKey() {
		return sessionKey;
	}

	public static void SetSessionKey(string value) {
		sessionKey = value;
	}
}
