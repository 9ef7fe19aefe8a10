using System;
using System.Data;
using System.Windows.Forms;
using System.Data.SqlTypes;

/// <summary>
/// Математические операции платежной информации.
/// </summary>
static class ValueConverter {

	/// <summary>
	/// Разница между двумя временными отметками.
	/// </summary>
	/// <param name="time">Время вызова.</param>
	/// <param name="time2">Анализируемое время.</param>
	static public object SubtractDates(object time, object time2) {
		object retValue;
		try {
            // A missing argument gives null and a database NULL gives DBNull.Value. A value that
            // is not a DateTime is caught and also gives null.
            if (time == null || time2 == null) return null;
            if (time == DBNull.Value || time2 == DBNull.Value) return DBNull.Value;
			DateTime timeT = (DateTime)time, time2t = (DateTime)time2;
			retValue = timeT.Subtract(time2t);
		} catch {
			retValue = null;
		}
		return retValue;
	}

	/// <summary>
	/// Разница между двумя цифровыми объектами.
	/// </summary>
	/// <param name="value1">Анализируемое значение.</param>
	/// <param name="value2">Вычитаемое.</param>
	static public object SubtractDecimals(object value1, object value2) {
		if (value1 == null || value2 == null) return null;
		if (value1 == DBNull.Value || value2 == DBNull.Value) return DBNull.Value;
		// Unboxing needs exact decimals; a boxed int or double throws InvalidCastException here.
		return (decimal)value1 - (decimal)value2;
	}

	/// <summary>
	/// Разница между двумя объектами интегрального типа - секунды.
	/// </summary>
	/// <param name="value1">Анализируемое значение.</param>
	/// <param name="value2">Вычитаемое.</param>
	static public object DifferenceAsTimeSpan(object value1, object value2) {
		if (value1 == null || value2 == null) return null;
		if (value1 == DBNull.Value || value2 == DBNull.Value) return DBNull.Value;
		// Values are seconds, as numbers or numeric strings. Example: 125 and 65 give 00:01:00,
		// and a smaller first value gives a negative span.
		return new TimeSpan(0, 0, Convert.ToInt32(value1) - Convert.ToInt32(value2));
	}

	/// <summary>
	/// Преобрзование объекта к типу Дата.
	/// </summary>
	/// <param name="value">Преобразуемый объект.</param>
	/// <param name="format">Формат (формат хранения) даты.</param>
	/// <returns>Объект типа DateTime с указанными параметрами даты.</returns>
	static public DateTime ParseDate(object value, enumDateFormat format) {
		// Unparsable text yields the SQL Server minimum datetime; a null value throws.
		if (value.GetType() == typeof(DateTime)) return (DateTime)value;
		DateTime dateTime;
		if (DateTime.TryParse(value.ToString(), out dateTime)) return dateTime;
		return SqlDateTime.MinValue.Value;
	}

	/// <summary>
	/// Преобразование объекта к типу Время.
	/// </summary>
	/// <param name="value">Преобразуемый объект.</param>
	/// <param name="format">Формат (формат хранения) времени.</param>
	/// <returns>Объект типа DateTime с указанным временем и нулевой датой.</returns>
	static public DateTime ParseTime(object value, enumTimeFormat format) {
		try {
			if (value.GetType() == typeof(DateTime)) return (DateTime)value;
			// Pads undelimited times, so "93005" becomes "093005" and reads as 09:30:05. Delimited
			// text goes to DateTime.Parse, which gives it today's date.
			string time = ((string)value).PadLeft(6, '0');
			DateTime timeField;
			if (format == enumTimeFormat.NoDelimiters)
				timeField = new DateTime(1, 1, 1, Convert.ToInt32(time.Substring(0, 2)), Convert.ToInt32(time.Substring(2, 2)), Convert.ToInt32(time.Substring(4, 2)));
			else timeField = DateTime.Parse(time);
			return timeField;
		} catch {
			// Any failure, including a non-string value, gives DateTime.MinValue.
			DateTime dt; dt = new DateTime(0);
			return dt;
		}
	}

	/// <summary>
	/// Смена временной отметки DateTime.
	/// </summary>
	/// <param name="dateField">Объект типа DateTime.</param>
	/// <param name="timeField">Объект DateTime, временная компонента которого является источником.</param>
	/// <returns></returns>
	public static DateTime CombineDateAndTime(DateTime dateField, DateTime timeField) {
		// Milliseconds and Kind of both inputs are dropped.
		return new DateTime(dateField.Year, dateField.Month, dateField.Day, timeField.Hour, timeField.Minute, timeField.Second);
	}

	///<summary>
	/// Преобразование значения к секундах.
	///</summary>
	///<param name="value">Преобразуемый объект.</param>
	///<param name="format">Формат (формат хранения) длительности.</param>
	public static int ParseDurationSeconds(object value, enumDurationFormat format) {
		int seconds;
		try {
			seconds = 0;
			DateTime time = DateTime.MinValue;
			if (format == enumDurationFormat.Auto) {
				// Auto reads a plain integer as seconds first, so "90" is 90 seconds. "00:01:30"
				// gives its time of day, 90, and any date part is discarded.
				if (int.TryParse(value.ToString(), out seconds)) return seconds;

				if (DateTime.TryParse(value.ToString(), out time))
					return (int)time.TimeOfDay.TotalSeconds;
				// Other text falls to the standard branch, which reads only a boxed DateTime.
				format = enumDurationFormat.Standard;
			}

            if (format == enumDurationFormat.SecondsCount)
            {
				// Requires a string; other types throw and end as 0.
				int.TryParse((string)value, out seconds);
			} else { // Формат хранения - стандартный.
				try {
					if (value != DBNull.Value)
                        seconds = (int)((DateTime)value).TimeOfDay.TotalSeconds;
				} catch {
				}
			}
		} catch {
			seconds = 0;
		}
		// 0 also means unreadable input.
		return (int)seconds;
	}

	/// <summary>
	/// Возвращает значение "Исходная" из доступного значения в поле исходного номера записи.
	/// </summary>
	static public string GetOriginatorNumber(DataRow row, CompareProfile profile) {
		string origNumber;
		try {
			origNumber = row[profile.OriginatorColumn].ToString();
			// Values of five characters or fewer are returned without normalising.
			origNumber = (origNumber.Length > 5) ? NormalizePhoneNumber(origNumber, profile) : origNumber;
		} catch {
			origNumber = String.Empty;
		}
		return origNumber;
	}
	public static string GetNormalizedNumber(DataRow row, string fieldname, CompareProfile profile) {
		string origNumber;
		try {
			origNumber = NormalizePhoneNumber(row[fieldname], profile);
		} catch {
			origNumber = String.Empty;
		}
		return origNumber;
	}

	/// <summary>
	/// Приведение номера к полному виду по префиксам и кодам профиля.
	/// </summary>
	/// <param name="value">Исходный номер.</param>
	/// <param name="profile">Текущий профиль настройки параметров расчета.</param>
	public static string NormalizePhoneNumber(object value, CompareProfile profile) {
		string number = value.ToString();
		// Only the first matching prefix applies, so the order of PrefixesList decides between
		// overlapping prefixes.
		foreach (NumberPrefix prefix in profile.PrefixesList) {
			if (number.StartsWith(prefix.Prefix)) {
				number = (prefix.ReplaceTo + number.Remove(0, prefix.Prefix.Length)).Trim();
				break;
			}
		}
		if (number.StartsWith("+")) return number;
		// If stored numbers omit the long-distance code, any number longer than seven characters
		// gets it and then takes a long-distance branch below.
		if (!profile.NumberIncludeLongDistance && number.Length > 7) {
			number = profile.LongDistanceCode + number;
		}
		// A number that matches both the international and the long-distance code is treated as
		// international.
		if (number.StartsWith(profile.InternationalCode)) {
			number = "+" + number.Substring(profile.InternationalCode.Length);
		} else if (number.StartsWith(profile.LongDistanceCode + "2")) {
			number = profile.CountryCode + profile.RegionCode + number.Substring(profile.LongDistanceCode.Length + 1);
		} else if (number.StartsWith(profile.LongDistanceCode)) {
			number = profile.CountryCode + number.Substring(profile.LongDistanceCode.Length);
		} else {
			number = profile.CountryCode + profile.CityCode + number;
		}
		return number;
	}

	/// <summary>
	/// Проверяет, что значение задано, и возвращает пустую строку.
	/// </summary>
	static internal string ToStringOrEmpty(object value) {
		object src = value;
		src.ToString();
		return "";
	}

	/// <summary>
	/// Строковое значение если DbNull.
	/// </summary>
	/// <param name="value">Проверемое значение.</param>
	/// <param name="@default">Значение по умолчанию.</param>
	static internal string CoalesceString(String value, string @default) {
		String source = value;
		if (Convert.IsDBNull(source)) return @default; else return (string)value;
	}

	/// <summary>
	/// Любое значение - если DbNull.
	/// </summary>
	/// <param name="value">Проверемое значение.</param>
	/// <param name="@default">Значение по умолчанию.</param>
	static internal object CoalesceValue(object value, object @default) {
		object source = value;
		// Only DBNull is replaced; a null reference passes through.
		if (Convert.IsDBNull(source)) return @default; else return value;
	}

	/// <summary>
	/// Любое значение - или "-" если DBNull.
	/// </summary>
	/// <param name="value">Проверемое значение.</param>
	static internal object ValueOrDash(object value) {
		object source = value;
		if (Convert.IsDBNull(source)) return "-"; else return value;
	}

	/// <summary>
	/// Типизированное значение поля.
	/// </summary>
	/// <param name="row">Строка исходного набора</param>
	/// <param name="fieldname">Имя колонки</param>
	/// <param name="type">Требуемый тип</param>
	/// <returns></returns>
	static internal object GetConvertedValue(DataRow row, string fieldname, Type type) {
		object result;
		try {
			// A missing column or a failed conversion gives DBNull.Value.
			result = Convert.ChangeType(GetFieldValue(row, fieldname), type);
		} catch {
			result = DBNull.Value;
		}
		return result;
	}
	static internal object GetFieldValue(DataRow row, string fieldname) {
		object result;
		try {
			result = row[fieldname];
		} catch {
			result = DBNull.Value;
		}
		return result;
	}

	/// <summary>
	/// Получение даты вызова.
	/// </summary>
	/// <param name="row">Строка набра данных.</param>
	/// <param name="profile">Текущий профиль настройки параметров расчета.</param>
	static internal DateTime GetDate(DataRow row, CompareProfile profile) {
		DateTime st;
		try {
			DateTime calculated = ParseDate(row[profile.DateTimeColumn], profile.DateTimeFormat);
			st = calculated;
		} catch (Exception) {
			// Here the fallback is DateTime.MinValue, unlike the SQL minimum ParseDate returns for
			// unparsable text.
			st = DateTime.MinValue;
		}
		return st;
	}

	/// <summary>
	/// Получение времени вызова.
	/// </summary>
	/// <param name="row">Строка исходного набора.</param>
	/// <param name="profile">Текущий профиль настройки параметров расчета.</param>
	static internal DateTime GetTime(DataRow row, CompareProfile profile) {
		DateTime st;
		try {
			// Unless hours, minutes and seconds are in separate columns, an empty time column
			// means the time comes from the date column's value.
			if (profile.TimeColumn.Length == 0 && profile.TimeFormat != enumTimeFormat.SeparateColumns)
			{
				DateTime calculated = GetDate(row, profile);
				st = calculated;
			} else if (profile.TimeFormat == enumTimeFormat.SeparateColumns) {
				object[] value = { row[profile.TimeHourColumn], ":", row[profile.TimeMinuteColumn], ":", row[profile.TimeSecondColumn] };
				DateTime calculated = ParseTime(String.Concat(value), enumTimeFormat.Auto);
				st = calculated;
			} else {
				st = ParseTime(row[profile.TimeColumn], profile.TimeFormat);
			}
		} catch {
			st = new DateTime(0);
		}
		return st;
	}

	/// <summary>
	/// Получение стоимости вызова.
	/// </summary>
	/// <param name="row">Строка исходного набора.</param>
	/// <param name="profile">Текущий профиль настройки параметров расчета.</param>
	static internal decimal GetCost(DataRow row, CompareProfile profile) {
		decimal st;
		try {
			// The profile's separator is replaced as one substring by the culture's currency
			// decimal separator. Example: with "." and a culture using ",", "12.50" reads as 12.5.
			string delimiter = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator;
			if (!String.IsNullOrEmpty(profile.CostColumn))
			{
				decimal calculated = Convert.ToDecimal(row[profile.CostColumn].ToString().Replace(profile.CostDelimiters, delimiter));
				st = calculated;
			} else {
				decimal calculated = new decimal(0);
				st = calculated;
			}
		} catch { // Здесь - для невалидных значений поля стоимости.
			// A bad cost reads as 0, the same as an absent cost column.
			st = new decimal(0);
		}
		return st;
	}

	/// <summary>
	/// Получение значения из строки результирующего набора, соответствующего заданному индексу колонки.
	/// </summary>
	/// <param name="row">Строка результирующего набора.</param>
	/// <param name="index">Индекс колонки для колторой требуется значение.</param>
	static internal object GetColumnValue(DataRow row, int index) {
		object st;
		try {
			// A negative index means no column; an out-of-range index also yields DBNull.Value
			// through the catch.
			if (0 > index)
			{
				System.DBNull calculated = System.DBNull.Value;
				st = calculated;
			} else {
				object calculated = row[index];
				st = calculated;
			}
		} catch {
			System.DBNull tmp = System.DBNull.Value;
			st = tmp;
		}
		return st;
	}
}
