/*
 * Caches service headers read from a stored procedure and resolves a name to an id. LoadServices
 * rebuilds the list under a lock. GetOrCreateServiceId searches the cache and, on a miss, inserts
 * a row through a second procedure and adds it to the cache, so later calls for the same name skip
 * the database.
 */
using System;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Net.Sockets;
using System.Collections.Generic;
using System.Collections.Concurrent;


public sealed class ServiceCatalog    {

    private List<RecordHeader> services = new List<RecordHeader>();

    public ServiceCatalog () {
    }

    public int LoadServices (SqlConnection connection) {

	    string spName = StringResolver.DecodeString (-1350746376);  // stored procedure name

	    int ret = 0;

	    // Locking the list stops a concurrent reload from mixing its Clear and Add calls with this
	    // one; any exception returns 1 and keeps the rows read so far.
	    lock (this.services) {
		    try {
			    this.services.Clear ();

			    SqlCommand serverQuery = new SqlCommand (spName, connection);
			    serverQuery.CommandType = CommandType.StoredProcedure;

			    using (SqlDataReader dataReader = serverQuery.ExecuteReader()) {		// run query
				    while (dataReader.Read()) {
					    // Columns 0 to 5 are read in order, and a NULL in any of them throws and
					    // ends the load.
					    this.services.Add (new RecordHeader (dataReader.GetInt32 (0), dataReader.GetString (1), dataReader.GetInt32 (2), dataReader.GetInt32 (3), dataReader.GetBoolean (4), dataReader.GetInt32 (5)));
				        }
			        }
		        }
		    catch {
			    ret = 1;
		        }
	        }

	    return ret;
	}


    public int GetOrCreateServiceId (string name, SqlConnection connection) {

        int id = -1;

        foreach (RecordHeader header in this.services) {
            // Only headers created with height -3 count, names compare with case-sensitive ordinal
            // equality, and the first match wins.
            if (header.GetLabel () == name && header.GetHeight () == -3) {
                id = header.GetId ();
                break;
            }
        }

        if (id == -1) {
            try {
                string nameParam   = StringResolver.DecodeString (-1350746432);
                string heightParam = StringResolver.DecodeString (-1350746572);
                string idParam     = StringResolver.DecodeString (-1350746582);

                // The connection is not opened here, so the caller must pass one that is already
                // open.
                SqlCommand cmd = new SqlCommand (StringResolver.DecodeString (-1350746407), connection)   { CommandType = CommandType.StoredProcedure  };

                cmd.Parameters.Add (new SqlParameter (nameParam, SqlDbType.VarChar, 150));
                cmd.Parameters[nameParam].Value = name;
                cmd.Parameters.Add (new SqlParameter (heightParam, SqlDbType.Int));
                cmd.Parameters[heightParam].Value = -3;
                cmd.Parameters.Add (new SqlParameter (idParam, SqlDbType.Int));
                // The new id comes back as the procedure's return value and is read after
                // execution.
                cmd.Parameters[idParam].Direction = ParameterDirection.ReturnValue;

                cmd.ExecuteNonQuery ();

                id = Convert.ToInt32 (cmd.Parameters[idParam].Value);

                // The new header is cached with the same height of -3, so the next call for this
                // name finds it.
                this.services.Add (new RecordHeader (id, name, 1, -3, false, 0));
            } catch (Exception ex) {
                // On failure the id stays -1 and nothing is cached.
                Logger.LogException ("Error saving TrafDirType in DB.", ex);
            }
        }

        return id;
    }
}
