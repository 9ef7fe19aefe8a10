using System;
using System.Collections.Generic;
using System.Collections;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Data;
using System.Data.SqlClient;
using System.ServiceProcess;

/// <summary>
/// This class populates Observation Point Structure table
/// </summary>
public sealed class ProtocolMap
{
    /// <summary>
    /// Observation Point Structure table is declared as a private dictionary for holding observation point and its corresponding structure attributes
    /// </summary>
    private SortedList<int, int> opStrId = new SortedList<int, int>();

    /// <summary>
    /// Structure pair Id  table is declared as a private dictionary for holding Structure pair Id and its corresponding structure attributes
    /// </summary>
    private SortedList<int, int> strPairId = new SortedList<int, int>();

    /// <summary>
    /// This function queries and populates Observation Point Structure table
    /// Side Effect             :   ObservationPointStructurePairIdMap dictionary is populated with Observation Point and its corresponding structure attributes from a given observation point
    /// </summary>
    /// <param name="cnn">cnn parameter is used to hanlde MS SQL connection object</param>
    /// <returns>
    ///     0 is returned if the Observation Point Structures and its Pair Ids is fetched successfully
    ///     1 is returned, if any exception is raised
    ///</returns>
    public int LoadMappings(SqlConnection cnn)
    {
        SqlDataReader dsObPointStr = null;
        String query = "USP_PH_GetNetflowPairs";

        try
        {
            this.strPairId.Clear();
            // Both lists are cleared first, so a failed load leaves them partial, never a mix with
            // older data.
            this.opStrId.Clear();
            SqlCommand cmd2 = new SqlCommand(query, cnn);
            cmd2.CommandType = CommandType.StoredProcedure;

            dsObPointStr = cmd2.ExecuteReader();

            while (dsObPointStr.Read())
            {
                // A duplicate first column makes Add throw. The catch then returns 1, with both
                // lists only partly filled.
                opStrId.Add(dsObPointStr.GetInt32(0), dsObPointStr.GetInt32(1));
                strPairId.Add(dsObPointStr.GetInt32(0), dsObPointStr.GetInt32(2));
            }

            // The reader is closed explicitly because the connection is owned by the caller and
            // stays open.
            dsObPointStr.Close();

            return 0;
        }
        catch
        {
            if (dsObPointStr != null)
                dsObPointStr.Close();

            return 1;
        }


    }

    /// <summary>
    /// This function returns Observation Point Structure for the given Observation point
    /// </summary>
    /// <param name="OpId">OpId parameter is of type int used to get the Observation Point Structure</param>
    /// <returns>
    ///     Observation Point Structure is returned if present in dictionary
    ///     -1 is returned if the Observation Point Structure for the Observation point ins't present in the dictionary
    /// </returns>
    public int GetFirstValue(int OpId)
    {
        int val = -1;
        // A missing key gives -1, while GetSecondValue gives 0. Callers tell the two cases apart
        // by these different values.
        if (!opStrId.TryGetValue(OpId, out val))
            val = -1;
        return val;

    }

    /// <summary>
    /// This function returns Structure Pair Id for the given Observation point
    /// </summary>
    /// <param name="OpId">OpId parameter is of type int used to get the Structure Pair Id</param>
    /// <returns>
    ///     Structure Pair Id is returned if present in dictionary
    ///     0 is returned if the Structure Pair Id for the Observation point ins't present in the dictionary
    /// </returns>
    public int GetSecondValue(int OpId)
    {
        int val = 0;
        // The condition has no effect, because TryGetValue itself leaves 0 in val when the key is
        // absent.
        if (strPairId.TryGetValue(OpId, out val)) ;
        return val;

    }
}
