/*
 * Builds SqlCommand objects for stored procedures on a given connection and can fill in their
 * parameter list from the server.
 */
using System.Net.Sockets;
using System.Data;
using System.Data.SqlClient;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;


public sealed class StoredProcedureFactory
    {
    public StoredProcedureFactory ()
        {
        }

    
    // stored procedures //

    // stored proc - partials
    public static SqlCommand CreateStoredProcedureCommand (SqlConnection sqlConnection, string spName, bool detectParameters)
        {
        string storedProc    = spName;               // SP name
        SqlConnection connLink = sqlConnection;

        SqlCommand command   = new SqlCommand (storedProc, connLink);
        command.CommandType  = System.Data.CommandType.StoredProcedure;

        // DeriveParameters asks the server for the procedure's parameters and needs the connection
        // to be open already.
        if (detectParameters)
            SqlCommandBuilder.DeriveParameters (command);

        return command;
        }
    }
