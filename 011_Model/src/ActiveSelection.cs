/*
 * Loads one record's name and dialing codes through the ab_mc_pbxdetails stored procedure, using
 * an integer id as the key. Each value is then exposed through a get/set pair. All loading happens
 * in the constructor, which opens and disposes its own connection. After that the object holds
 * only plain strings and the id. ToString returns the name, so an instance can be shown directly
 * in a list.
 */
using System.Data;
using System.Data.SqlClient;

public sealed class ActiveSelection
{
    private string name;
    private int id;
    private string longDistanceCode;
    private string internationalCode;
    private string regionalCode;
    private string areaCode;
    private string countryCode;

    /// <summary>
    /// If the procedure returns no row, every field keeps its default: strings stay null and the id
    /// stays 0, because SetId runs only inside the read branch.
    /// </summary>
    public ActiveSelection(int id, string connectionString)
    {
        using (SqlConnection connection = new SqlConnection(connectionString))
        {
            connection.Open();

            SqlCommand command = new SqlCommand("ab_mc_pbxdetails", connection);
            command.CommandType = CommandType.StoredProcedure;

            SqlParameter parameter = new SqlParameter("@id", SqlDbType.Int, 4);
            parameter.Value = id;
            command.Parameters.Add(parameter);

            using (SqlDataReader reader = command.ExecuteReader())
            {
                // Only the first returned row is read; any further rows are ignored.
                if (reader.Read())
                {
                    SetName(reader["Name"].ToString());
                    SetId(id);
                    SetLongDistanceCode(reader["LongDistanceCode"].ToString());
                    SetInternationalCode(reader["InternationalCode"].ToString());
                    SetRegionalCode(reader["RegionalCode"].ToString());
                    // The area code is not read from a column of its own; it gets the same value
                    // as the regional code loaded on the line above.
                    SetAreaCode(GetRegionalCode());
                    SetCountryCode(reader["CountryCode"].ToString());
                }
            }
        }
    }

    public string GetName()
    {
        return name;
    }

    public void SetName(string value)
    {
        name = value;
    }

    public int GetId()
    {
        return id;
    }

    public void SetId(int value)
    {
        id = value;
    }

    public string GetLongDistanceCode()
    {
        return longDistanceCode;
    }

    public void SetLongDistanceCode(string value)
    {
        longDistanceCode = value;
    }

    public string GetInternationalCode()
    {
        return internationalCode;
    }

    public void SetInternationalCode(string value)
    {
        internationalCode = value;
    }

    public string GetRegionalCode()
    {
        return regionalCode;
    }

    public void SetRegionalCode(string value)
    {
        regionalCode = value;
    }

    public string GetAreaCode()
    {
        return areaCode;
    }

    public void SetAreaCode(string value)
    {
        areaCode = value;
    }

    public string GetCountryCode()
    {
        return countryCode;
    }

    public void SetCountryCode(string value)
    {
        countryCode = value;
    }

    public override string ToString()
    {
        return GetName();
    }
}
