/*
 * Loads per-id readings (a stamp and a weight) from a stored procedure into memory, then cuts an
 * amount into consecutive buckets weighted by those readings. LoadSamples must run first: it
 * refills the shared _Samples map that BuildBuckets only reads. When an id has no readings, or
 * none at or after the start position, BuildBuckets returns one bucket with ratio 1.
 */
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;

public sealed class BucketBuilder
{
	/// <summary>
	/// Readings grouped by id, kept in reader order and rebuilt from scratch by each LoadSamples
	/// call.
	/// </summary>
	private SortedList<int, List<Reading>> _Samples = new SortedList<int, List<Reading>>();

	public BucketBuilder()
	{
	}

	/// <summary>
	/// Loads the samples of every id.
	/// </summary>
	/// <returns>0 if successful. Otherwise, 1.</returns>
	public int LoadSamples(SqlConnection connection)
	{
		SqlDataReader reader = null;
		string procedureName = StringResolver.DecodeString(-1350746855);
		int id = 0;
		List<Reading> samples = null;

		try
		{
			// The map is cleared before the query, so a failed load leaves it empty or partly
			// filled rather than holding the previous data.
			_Samples.Clear();

			SqlCommand cmd = new SqlCommand(procedureName, connection);
			cmd.CommandType = CommandType.StoredProcedure;

			reader = cmd.ExecuteReader();

			while (reader.Read())
			{
				id = reader.GetInt32(0);

				if (_Samples.TryGetValue(id, out samples))
				{
					samples.Add(new Reading(id, (ulong)reader.GetInt64(1), (float)reader.GetDouble(2)));
				}
				else
				{
					samples = new List<Reading>();
					samples.Add(new Reading(id, (ulong)reader.GetInt64(1), (float)reader.GetDouble(2)));
					_Samples.Add(id, samples);
				}
			}
		}
		catch
		{
			// Any failure, from executing the command to reading a row, is reported only as return
			// value 1.
			return 1;
		}
		finally
		{
			if (reader != null)
				reader.Close();
		}

		return 0;
	}

	/// <summary>
	/// Splits the given amount in buckets following the samples of the id from the start position.
	/// </summary>
	public List<RankedItem> BuildBuckets(int id, ulong start, ulong remaining)
	{
		ulong offset;
		List<Reading> samples = null;
		SortedList<ulong, double> selected = new SortedList<ulong, double>();
		SortedList<ulong, double> all = new SortedList<ulong, double>();
		List<RankedItem> result = new List<RankedItem>();
		RankedItem item;

		if (_Samples.TryGetValue(id, out samples))
		{
			foreach (Reading sample in samples)
			{
				// A duplicate stamp for one id is traced and dropped, so the first reading with
				// that stamp wins and SortedList.Add never sees a duplicate key.
				if (all.ContainsKey(sample.GetStamp()))
				{
					Trace.WriteLine(StringResolver.DecodeString(-1350746763) + sample.GetStamp() + StringResolver.DecodeString(-1350746990) + sample.GetWeight() + StringResolver.DecodeString(-1350746998));
				}
				else
				{
					all.Add(sample.GetStamp(), (double)sample.GetWeight());
				}
			}

			foreach (KeyValuePair<ulong, double> kvp in all)
			{
				if (kvp.Key >= start)
					selected.Add(kvp.Key, kvp.Value);
			}

			if (selected.Count > 0)
			{
				for (int i = 0; i < selected.Count; i++)
				{
					// Offsets are measured from a moving start. With start 10, remaining 100 and
					// stamps 10, 30 and 200, the buckets are 0 at the weight of 10, then 20 at the
					// weight of 30, then the last 80 at the weight of 200, and the loop breaks.
					offset = selected.Keys[i] - start;

					if (offset <= remaining)
					{
						item = new RankedItem();
						item.SetCount(offset);
						item.SetRatio(selected.Values[i]);
						result.Add(item);

						remaining -= offset;
						start += offset;
					}
					else
					{
						item = new RankedItem();
						item.SetCount(remaining);
						item.SetRatio(selected.Values[i]);
						result.Add(item);

						remaining = 0;
						break;
					}
				}

				// This is reached only when every selected stamp fit; the leftover gets ratio 1.
				if (remaining > 0)
				{
					item = new RankedItem();
					item.SetCount(remaining);
					item.SetRatio(1d);
					result.Add(item);
				}
			}
			else
			{
				item = new RankedItem();
				item.SetCount(remaining);
				item.SetRatio(1d);
				result.Add(item);
			}
		}
		else
		{
			item = new RankedItem();
			item.SetCount(remaining);
			item.SetRatio(1d);
			result.Add(item);
		}

		return result;
	}
}
