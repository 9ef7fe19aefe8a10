/*
 * Keeps a calendar of special days for each time group and classifies any date as a day type.
 * LoadFromDatabase replaces the whole table with the rows of a stored procedure. GetDayType then
 * looks a date up in three steps: as an exact date, as a yearly entry stored under year 3000, and
 * finally by weekday. Both methods work on the public HolidayTable, which callers can also reach
 * directly.
 */
using System;
using System.Linq;
using System.Data;
using System.Collections;
using System.Diagnostics;
using System.Net.Sockets;
using System.Data.SqlClient;
using System.Collections.Generic;



public sealed class DayTypeCalendar
    {

    /// <summary>
    /// The outer key is the time group id from result column 2; each inner list maps a date from
    /// column 0 to the day-type byte from column 1.
    /// </summary>
    public SortedList<int, SortedList<DateTime, byte>> HolidayTable = new SortedList<int, SortedList<DateTime, byte>>();

    public DayTypeCalendar ()
        {            
        }


    // Read from SQL and fill structures
    public int LoadFromDatabase (SqlConnection connection)
        {
        SqlDataReader reader = null;

        const string storedProcName = "CC_Client_getForwarderTimeGroupCalendar"; // stored procedure name

        try
            {
            // The table is cleared first, so it is empty when the procedure returns no rows, and a
            // failure part way through leaves only the rows read so far.
            this.HolidayTable.Clear ();

            SqlConnection connLink = connection;

            SqlCommand command = new SqlCommand (storedProcName, connLink);
            command.CommandType = System.Data.CommandType.StoredProcedure;

            reader = command.ExecuteReader();

            while (reader.Read())
                {
                SortedList<DateTime, byte> dtbd;

                if (this.HolidayTable.TryGetValue(reader.GetInt32(2), out dtbd))
                    {
                    // SortedList.Add throws on a date already present for the group, so a
                    // duplicate row ends the load through the catch with result 1.
                    dtbd.Add (reader.GetDateTime(0), reader.GetByte(1));;
                    }
                else
                    {
                    dtbd = new SortedList<DateTime, byte>();

                    dtbd.Add (reader.GetDateTime(0), reader.GetByte(1));

                    this.HolidayTable.Add(reader.GetInt32(2), dtbd);

                    dtbd = null;
                    }
                }

            reader.Close();
            }
        catch(Exception ex)
            {
            if (reader != null)
                reader.Close();

            Debug.Print ("End GeoIp.Load " + ex.Message);

            return 1;
            }

        return 0;
        }


    // get day-type
    public byte GetDayType (DateTime day, int timeGroupId)
        {
        byte ret = 0;
        SortedList<DateTime, byte> dtbd;

        // An unknown time group gives 0, without the weekday fallback used below.
        if (!this.HolidayTable.TryGetValue(timeGroupId, out dtbd))
            {
            return ret;
            }

        if (dtbd == null)
            {
            return ret;
            }

        // Keys compare as full DateTime values, so a day that carries a time of day matches only
        // an entry with that same time.
        if (dtbd.TryGetValue (day, out ret))
            {
            return ret;
            }

        // Yearly entries are stored under year 3000, so 2024-12-25 is looked up as 3000-12-25;
        // February 29 becomes February 28, because 3000 is not a leap year.
        DateTime repeatDay = day.AddYears(3000 - day.Year);

        if (dtbd.TryGetValue (repeatDay, out ret))
            {
            return ret;
            }


        // if not determined, the day type follows the day of week

        if (day.DayOfWeek == DayOfWeek.Saturday)
            {
            return 2;
            }

        if (day.DayOfWeek == DayOfWeek.Sunday)
            {
            return 3;
            }

        return 1;
        }
    }
