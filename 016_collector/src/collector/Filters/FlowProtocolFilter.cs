using System;
using System.Text;
using System.Collections.Generic;

/*
 * 
 *  A filter object for flows
 *  Checks if a flow passes the filter with based on protocol number.
 * 
 */

namespace collector.Filters
{
  /// <summary>
  /// Filters flows by protocol number, using single values and inclusive ranges. There is no
  /// negation and only one side.
  /// </summary>
  [Serializable]
  public class FlowProtocolFilter
  {
    #region members //--

    private List<long> lsProtocols; // List of protocols (ID)
    /// <summary>
    /// Key is the lower bound and Value the upper bound, both inclusive.
    /// </summary>
    private List<KeyValuePair<long, long>> lsRanges;

    #endregion

    #region FlowProtocolFilter //--

    public FlowProtocolFilter() 
    { 
    }

    /// <summary>
    /// The lists are stored by reference. Null behaves like empty.
    /// </summary>
    public FlowProtocolFilter(List<long> protocolList, List<KeyValuePair<long, long>> protocolRangeList)
    {
      lsProtocols = protocolList;
      lsRanges = protocolRangeList;
    }

    #endregion

    #region IsEmpty //--

    /// <summary>
    /// Returns whether the filter is empty.
    /// </summary>
    public bool IsEmpty
    {
      get
      {
        // Empty when there are no protocols and no ranges, judged through the display string.
        if (GetDisplayFilterString() == string.Empty) return true;
        return false;
      }
    }

    #endregion

    #region IsValid //--

    /// <summary>
    /// Checks if the flow is passing the filter.
    /// </summary>
    /// <param name="protocolID">The ID of the protocol that should be checcked.</param>
    public bool IsValid(int protocolID)
    {
      bool match = false;

      // With no single protocols and no ranges listed, every protocol matches.
      if ((lsProtocols == null || lsProtocols.Count <= 0) && (lsRanges == null || lsRanges.Count <= 0)) // If the filterList contains no protocols and no ranges
      {
        match = true;
      }
      else
      {
        if (this.lsProtocols != null && this.lsProtocols.Contains(protocolID)) match = true;
      }

      if (this.lsRanges != null && this.lsRanges.Count > 0)
      {
        for (int i = 0; i < this.lsRanges.Count; i++)
        {
          // Example: the range [6 - 17] matches 6, 17 and everything in between.
          if (protocolID >= this.lsRanges[i].Key && protocolID <= this.lsRanges[i].Value)
          {
            match = true;
            break;
          }
        }
      }

      // This filter never inverts its result.
      return match;
    }

    #endregion

    #region GetFilterString //--

    /// <summary>
    /// Returns a string with the filter information.
    /// </summary>
    public string GetFilterString()
    {
      List<string> ret = new List<string>();

      if (this.lsProtocols != null && this.lsProtocols.Count > 0)
      {
        foreach (long protocol in this.lsProtocols) ret.Add(protocol.ToString());
      }

      if (this.lsRanges != null && this.lsRanges.Count > 0)
      {
        foreach (KeyValuePair<long, long> pair in this.lsRanges) ret.Add(String.Format("[{0} - {1}]", pair.Key, pair.Value));
      }

      // Plain numeric form, as used by GetXml.
      return string.Join(@",", ret.ToArray());;
    }

    #endregion

    #region GetDisplayFilterString //--

    /// <summary>
    /// Returns a human readable filter string with the filter information.
    /// </summary>
    public string GetDisplayFilterString()
    {
      List<string> ret = new List<string>();

      if (this.lsProtocols != null && this.lsProtocols.Count > 0)
      {
        // Names come from GetProtocolShortName, which returns the number itself. The display
        // string therefore matches GetFilterString.
        foreach (long protocol in this.lsProtocols) ret.Add(GetProtocolShortName(protocol));
      }

      if (this.lsRanges != null && this.lsRanges.Count > 0)
      {
        foreach (KeyValuePair<long, long> pair in this.lsRanges) ret.Add(String.Format("[{0} - {1}]", GetProtocolShortName(pair.Key), GetProtocolShortName(pair.Value)));
      }

      return string.Join(@",", ret.ToArray()); ;
    }

    #endregion

    #region GetXml //--

    /// <summary>
    ///	<FlowProtocolFilter>filter as string</FlowProtocolFilter>
    /// </summary>
    public string GetXml()
    {
      StringBuilder xml = new StringBuilder();

      xml.AppendLine("<FlowProtocolFilter>");
      // The filter text goes into the element unescaped, on a line of its own.
      xml.AppendLine(GetFilterString());
      xml.AppendLine("</FlowProtocolFilter>");

      return xml.ToString();
    }

    #endregion

    #region GetProtocolShortName //--

    /// <summary>
    /// Returns only the decimal number, with no name lookup.
    /// </summary>
    private string GetProtocolShortName(long ID)
    {
      return ID.ToString();
    }

    #endregion
  }
}
