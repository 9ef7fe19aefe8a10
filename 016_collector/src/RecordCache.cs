using System;
using System.Runtime.CompilerServices;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.IO.Compression;
using System.Net.NetworkInformation;
using System.Net.Sockets;

/// <summary>
/// Class for querying Domain names from NF Indentifier table with Interfaces id for V9.
/// </summary>
public sealed class RecordCache
{
    /// <summary>
    /// Exception is declared as public to allow the same to be called outside the class
    /// </summary>
    public Exception LastException;

    /// <summary>
    /// List of Domain names along with start date and end date for each interface is declared as dictionary.
    /// Domain name IP is used as key for this dictionary
    /// </summary>
    private SortedList<uint, List<Subscription>> domainNames = new SortedList<uint, List<Subscription>>();

    /// <summary>
    /// The variable is used to store server id for all predefined methods which uses server id as the main querying parameter
    /// </summary>
    private string serverId = "3";

    /// <summary>
    /// This function is used as the get accessor method for serverId private data member so that the private data member will not be set or get 
    /// directly from outside the class
    /// <typeparam name="ServerId">serverId is of type string</typeparam>
    /// </summary>
    /// <returns>serverId is returned</returns>

    public string GetFilterValue()
    {
        return serverId;
    }
    /// <summary>
    /// This function is used as set accessor method for serverId private data member so that the private data member will not be set or get 
    /// directly from outside the clas 
    /// Side Effect             : serverId is set to the variable send through the input
    /// </summary>
    /// <param name="value">serverId value is taken as the input and stored to the variable called ServerId</param>
    /// <returns>no value is returned</returns>
    public void SetFilterValue(string value)
    {
        serverId = value;
    }

    /// <summary>
    /// This function is used to get domain name, interface id, start date and end dates from NF Identifier table.
    /// Using this values Domain name dictionary is populated
    /// Side Effect             :   All existing values in Domain name dictionary is cleared and new values will be inserted
    /// </summary>
    /// <param name="cnn">cnn parameter is used to hanlde MS SQL connection object</param>
    /// <returns>
    ///     0 is returned if the Domain names are fetched successfully
    ///     1 is returned, if any exception is raised
    ///</returns>
    public int LoadRecords(SqlConnection cnn)
    {
        List<Subscription> tempDomainRsr = null;
        uint domainNameIP = 0;
        int srcid = 0;
        long tempFlag = 0;
        DateTime time, netflowAnalyserStartTime, tempStart, tempEnd;

        try
        {
            lock (domainNames)
            {
                // Clearing happens under the lock before the query, so a failed load leaves the
                // list empty, not stale. FindRecord does not take this lock.
                domainNames.Clear();
                DataTable dsDomain = new DataTable();
                string query = "USP_PH_GetIdentifierDetailForSettings";

                SqlCommand cmd1 = new SqlCommand(query, cnn);
                cmd1.CommandType = CommandType.StoredProcedure;
                // The filter value goes into the procedure as a string, whatever was set through
                // SetFilterValue.
                cmd1.Parameters.AddWithValue("@SERVERID", serverId);

                SqlDataAdapter da = new SqlDataAdapter(cmd1);
                da.Fill(dsDomain);

                foreach (DataRow dr in dsDomain.Rows)
                {
                    // Column 5 must hold a dotted address string. The keys are the 32-bit form
                    // produced by the helper.
                    domainNameIP = NetworkByteHelper.IpStringToUInt32(dr[5].ToString());
                    srcid = (int)dr[0];
                    netflowAnalyserStartTime = (DateTime)dr[7];
                    tempStart = (DateTime)dr[8];

                    // Clamp the window start to the later of column 3 and column 7, so no
                    // subscription starts before that start time.
                    if (DateTime.Compare((DateTime)dr[3], netflowAnalyserStartTime) > 0)
                        time = (DateTime)dr[3];
                    else
                        time = netflowAnalyserStartTime;


                    // Clamp the window end to the earlier of column 4 and column 8. If column 4 is
                    // later than column 8, column 8 wins.
                    if (DateTime.Compare((DateTime)dr[4], tempStart) > 0)
                        tempEnd = tempStart;
                    else
                        tempEnd = (DateTime)dr[4];


                    // Rows whose clamped window is empty (start after end) are skipped. An equal
                    // start and end still counts as a one-instant window.
                    if (DateTime.Compare(time, tempEnd) <= 0)
                    {

                        // The first row for an address gets the flag value 0. Every later row for
                        // the same address gets 1.
                        if (domainNames.TryGetValue(domainNameIP, out tempDomainRsr))
                        {
                            tempFlag = 1;
                            tempDomainRsr.Add(new Subscription(srcid, (int)dr[1], (int)dr[2], (int)dr[6], time, tempEnd, tempFlag));
                            tempDomainRsr = null;
                        }
                        else
                        {
                            tempFlag = 0;
                            tempDomainRsr = new List<Subscription>();
                            tempDomainRsr.Add(new Subscription(srcid, (int)dr[1], (int)dr[2], (int)dr[6], time, tempEnd, tempFlag));
                            domainNames.Add(domainNameIP, tempDomainRsr);
                            tempDomainRsr = null;
                        }
                    }

                }

                return 0;
            }
        }
        catch (Exception ex)
        {
            // Any failure, including a bad cast of a column, stops the load midway. The rows read
            // so far stay in the list.
            LastException = ex;
            return 1;
        }
    }
    /// <summary>
    /// This function returns srcid, interfaceid and structuretype by passing domain name ip and flow end time
    /// </summary>
    /// <param name="domainName">domainName parameter is of type unsigned int as 32bit decimal format of domain name IP is given as input</param>
    /// <param name="interfaceId"> interfaceId is of type int </param>
    /// <param name="endTime"> endTime is of datatype DateTime</param>
    /// <returns>return value 
    /// <ul><li><strong>A data object is returned</strong>, with details from NF Identifier for the domain name ip given as input, when a match in found</li>
    /// <li><strong>null</strong>, when no match is is not found</li></ul></returns>
    public Subscription FindRecord(uint domainName, int interfaceId, DateTime endTime)
    {
        List<Subscription> tempDomainRsr = null;
        Subscription tempDomainName = null;

        try
        {
            if (domainNames.TryGetValue(domainName, out tempDomainRsr))
            {


                foreach (Subscription temp in tempDomainRsr)
                {

                    // The first entry matching both the interface and the time wins. Later
                    // overlapping entries for the same address are never returned.
                    if (temp.Rank == interfaceId && temp.IsActiveOn(endTime))
                    {
                        // A new object is returned, so callers never hold a reference to an entry
                        // in the cached list.
                        tempDomainName = (new Subscription(temp.Id, temp.Rank, temp.Level, temp.GetKind(), temp.StartDate, temp.EndDate, temp.Limit));
                        break;

                    }
                }

            }
        }
        catch (Exception ex)
        {
            // An exception here is recorded and null is returned, the same as no match.
            LastException = ex;
        }

        return tempDomainName;
    }
}
