/*
 * Caches rows from a stored procedure grouped by an integer key. It resolves a key, limit and
 * retries triple to an id, inserting a new row when none matches, and it drops ids from the cache.
 * LoadEntries rebuilds the whole cache under a lock, GetOrCreateEntryId reads the cache and adds
 * to it after an insert, and RemoveEntries removes matching items under the same lock. A lookup
 * returns the Count() of the matching SessionInfo, and removal compares against that same value.
 */
using System;
using System.Linq;
using System.Text;
using System.Data;
using System.Collections;
using System.Data.SqlClient;
using System.Net.Sockets;
using System.Collections.Generic;

public sealed class RateCache	{

    /// <summary>
    /// The key is result column 1, and each list holds every row that shares it, in the order read.
    /// </summary>
    private SortedList<int, List<SessionInfo>> entries  = new SortedList<int, List<SessionInfo>>()   ;

    public RateCache()  { }

    public int LoadEntries (SqlConnection connection) {
        int key     = -1;
        int retries = -1;

        DateTime validFrom, validTo;

        List<SessionInfo> list = null;

        const string storedProcName = "CC_SPLoad_QoS";

        int returnCode = 0;

        lock (this.entries) {
            try {
                this.entries.Clear ();

                SqlConnection connLink = connection;

                SqlCommand command = new SqlCommand (storedProcName, connLink);
                command.CommandType = System.Data.CommandType.StoredProcedure;

                using (SqlDataReader reader = command.ExecuteReader ()) {
                    while (reader.Read ())  {
                        // Rows with a NULL key are skipped without error.
                        if (reader[1] != DBNull.Value) {
                            key = reader.GetInt32 (1);

                            // Missing optional columns get fallbacks: no retries gives -1, no
                            // start gives DateTime.MinValue and no end gives DateTime.MaxValue.
                            if (!DBNull.Value.Equals (reader[6]))
                                retries = reader.GetInt32 (6);
                            else
                                retries = -1;

                            if (!DBNull.Value.Equals (reader[3]))
                                validFrom = reader.GetDateTime (3);
                            else
                                validFrom = DateTime.MinValue;

                            if (!DBNull.Value.Equals (reader[4]))
                                validTo = reader.GetDateTime (4);
                            else
                                validTo = DateTime.MaxValue;

                            if (this.entries.TryGetValue (key, out list)) {
                                // Columns 0, 2, 5 and 7 are read without a NULL check, so a NULL
                                // there throws and the catch returns 1 with the rows read so far.
                                list.Add (new SessionInfo (reader.GetInt32 (0), key, reader.GetInt32 (2), validFrom, validTo, reader.GetString (5), retries, reader.GetDecimal (7)));
                            } else {
                                list = new List<SessionInfo>();

                                list.Add (new SessionInfo (reader.GetInt32 (0), key, reader.GetInt32 (2), validFrom, validTo, reader.GetString (5), retries, reader.GetDecimal (7)));

                                this.entries.Add (key, list);
                            }
                        }
                    }

                    reader.Close();
                }
            } catch {
                returnCode = 1;
            }
        }

        return returnCode;
    }


    public int GetOrCreateEntryId (int key, int limit, int retries, SqlConnection connection) {
        int id = -1;

        List<SessionInfo> list = null;

        // search for the key we got here
        if (this.entries.TryGetValue (key, out list)) {
            // The first entry whose Limit() and Retries() both match wins; a missing key or no
            // match leaves id at -1.
            foreach (SessionInfo info in list) {
                if (info.Limit () == limit && info.Retries () == retries) {
                    id = info.Count ();
                    break;
                }
            }
        }

        // not found, so create a new one
        if (id == -1) {
            try {
                SqlCommand command = new SqlCommand("CC_SPInsert_Qos", connection);
                command.CommandType = System.Data.CommandType.StoredProcedure;

                // The key, limit and retries are sent as @switchID, @timeGroupID and @direction.
                command.Parameters.Add(new SqlParameter("@switchID", SqlDbType.Int));
                command.Parameters["@switchID"].Value = key;
                command.Parameters.Add(new SqlParameter("@timeGroupID", SqlDbType.Int));
                command.Parameters["@timeGroupID"].Value = limit;
                command.Parameters.Add(new SqlParameter("@direction", SqlDbType.Int));
                // A retries value of 0 is sent as a database NULL rather than as 0.
                if (retries == 0)
                    command.Parameters["@direction"].Value = DBNull.Value;
                else
                    command.Parameters["@direction"].Value = retries;
                command.Parameters.Add(new SqlParameter("@switchQoSID", SqlDbType.Int));
                command.Parameters["@switchQoSID"].Direction = ParameterDirection.ReturnValue;

                // The connection is opened only when it is closed, so an open one is reused; the
                // method does not close it afterwards.
                if (connection.State != ConnectionState.Open)
                    connection.Open();

                command.ExecuteNonQuery();

                // The new id is the procedure's return value.
                id = Convert.ToInt32(command.Parameters["@switchQoSID"].Value);

                if (this.entries.TryGetValue (key, out list)) {
                    // The new entry is cached under the key with a fixed validity from 1900-01-01
                    // to 3000-01-01 and a decimal of 1, and the key's list is created when it is
                    // absent.
                    list.Add (new SessionInfo (id, key, limit, new DateTime (1900, 1, 1, 0, 0, 0), new DateTime (3000, 1, 1, 0, 0, 0), StringResolver.DecodeString (-1350746704), retries, 1m));
                } else {
                    list = new List<SessionInfo>();
                    list.Add (new SessionInfo (id, key, limit, new DateTime (1900, 1, 1, 0, 0, 0), new DateTime (3000, 1, 1, 0, 0, 0), StringResolver.DecodeString (-1350746704), retries, 1m));
                    this.entries.Add (key, list);
                }
            } catch (Exception ex) {
                // On failure nothing is cached and -1 is returned.
                Logger.LogException ("Error saving TrafDirType in DB.", ex);
            }
        }

        return id;
    }


    /// <summary>
    /// Removes cached items for the key whose Count() equals id; an unknown key does nothing,
    /// exceptions are swallowed and the database is not touched.
    /// </summary>
    public void RemoveEntries (int key, int id) {
        lock (this.entries) {
            try {
                List<SessionInfo> list = null;

                // search for the key we got here
                if (this.entries.TryGetValue (key, out list)) {
                    for (int i = 0; i < list.Count; ++i) {
                        if (list[i].Count () == id)
                            list.RemoveAt (i);
                    }
                }
            } catch {
            }
        }
    }
}
