using System;
using System.Text;
using System.Collections.Generic;

/*
 * 
 * The IP filter will search for matching IPs in its member.
 * the memebers are two lists for src and dst IPs and 2 lists for IP ranges in CIDR notation
 * 
 */

namespace collector.Filters
{
  /// <summary>
  /// Filters flows by source and destination address. Each side is checked on its own against
  /// single addresses and ranges, and the two results are then combined by SrcAndDst.
  /// </summary>
  [Serializable]
  public class FlowIPAddressFilter
  {
    #region members //--

    private List<long> lsSrcIp; // List of src IPs
    private List<long> lsDstIp; // List of dst IPs
    private List<RuleNetwork> lsSrcNet; // List of src IP-ranges
    private List<RuleNetwork> lsDstNet; // List of dst IP-ranges

    /// <summary>
    /// When true, both sides must pass. When false, one passing side is enough.
    /// </summary>
    private bool SrcAndDst;
    private bool NOTsrc;		// run not for src
    private bool NOTdst;		// run not for dst

    #endregion

    #region FlowIPAddressFilter //--

    public FlowIPAddressFilter()
    {
    }

    /// <summary>
    /// The lists are kept as passed in, not copied. Any of them may be null, which CheckIP treats
    /// like an empty list.
    /// </summary>
    public FlowIPAddressFilter(List<long> srcIPs, List<long> dstIPs, List<RuleNetwork> srcIPRanges, List<RuleNetwork> dstIPRanges, bool notSrc, bool notDst, bool srcANDdst)
    {
      lsSrcIp = srcIPs;
      lsDstIp = dstIPs;
      lsSrcNet = srcIPRanges;
      lsDstNet = dstIPRanges;

      NOTsrc = notSrc;
      NOTdst = notDst;
      SrcAndDst = srcANDdst;
    }

    public bool SrcANDDst
    {
      get { return SrcAndDst; }
      set { SrcAndDst = value; }
    }

    /// <summary>
    /// Returns whether the filter is empty.
    /// </summary>
    public bool IsEmpty
    {
      get
      {
        // A filter counts as empty only when neither side has any address or range. The NOT flags
        // play no part, so a negated filter with no entries still reports empty.
        if (GetDisplayFilterString() == string.Empty) return true;
        return false;
      }
    }

    #endregion

    #region IsValid //--

    /// <summary>
    /// Checks if the IP pair is passing the filter in the flow.
    /// </summary>
    /// <param name="srcHost">src from flow</param>
    /// <param name="dstHost">dst from flow</param>
    public bool IsValid(long srcHost, long dstHost)
    {
      bool srcCheck = CheckIP(srcHost, lsSrcIp, lsSrcNet, NOTsrc); // Checks src-ip
      bool dstCheck = CheckIP(dstHost, lsDstIp, lsDstNet, NOTdst); // Checks dst-ip

      // AND mode: one failing side rejects the flow.
      if (SrcAndDst == true)
      {
        if (srcCheck == false || dstCheck == false) return false;
      }

      // OR mode: the flow is rejected only when both sides fail.
      if (SrcAndDst == false)
      {
        if (srcCheck == false && dstCheck == false) return false;
      }

      return true;
    }

    #endregion

    #region CheckIP //--

    /// <summary>
    /// Checks if ip is passing the filter with ips and ranges.
    /// </summary>
    private bool CheckIP(long ip, List<long> ips, List<RuleNetwork> ranges, bool NOT)
    {
      // A side with no addresses and no ranges matches everything. Ranges can only turn a miss
      // into a match, never a match into a miss.
      bool match = false;

      if (ips == null || ips.Count <= 0)
      {
        match = (ranges == null || ranges.Count <= 0);
      }
      else
      {
        if (ips.Contains(ip)) match = true;
      }

      if (ranges != null && ranges.Count > 0)
      {
        // Stops at the first range that contains the address. The order of ranges does not change
        // the result.
        for (int i = 0; i < ranges.Count; i++)
        {
          if (ranges[i].IsInRange(ip))
          {
            match = true;
            break;
          }
        }
      }

      // Negation is applied after lists and ranges are combined. A negated side with no entries
      // therefore rejects every address.
      if (NOT == true) return !match;
      return match;
    }

    #endregion

    #region GetFilterStringForSrcIPs //--

    /// <summary>
    /// Returns a human readable filter string with the src IPs.
    /// </summary>
    public string GetFilterStringForSrcIPs()
    {
      List<string> ret = new List<string>();

      if (this.lsSrcIp != null && this.lsSrcIp.Count > 0)
      {
        // Addresses are written as their plain numbers, not in dotted form.
        foreach (long ip in this.lsSrcIp) ret.Add(ip.ToString());
      }

      if (this.lsSrcNet != null && this.lsSrcNet.Count > 0)
      {
        foreach (RuleNetwork rn in this.lsSrcNet) ret.Add(String.Format("[{0} - {1}]", rn.GetFromIp(), rn.GetToIp()));
      }

      if (ret.Count > 0)
      {
        // The "Not " prefix appears only when the side has entries. With no entries the result is
        // empty even if the side is negated.
        if (this.NOTsrc == true) return "Not " + string.Join(@",", ret.ToArray());
        return string.Join(@",", ret.ToArray());
      }

      return string.Empty;
    }

    #endregion

    #region GetFilterStringForDstIPs //--

    /// <summary>
    /// Returns a human readable filter string with the dst IPs.
    /// </summary>
    public string GetFilterStringForDstIPs()
    {
      List<string> ret = new List<string>();

      if (this.lsDstIp != null && this.lsDstIp.Count > 0)
      {
        foreach (long ip in this.lsDstIp) ret.Add(ip.ToString());
      }

      if (this.lsDstNet != null && this.lsDstNet.Count > 0)
      {
        foreach (RuleNetwork rn in this.lsDstNet) ret.Add(String.Format("[{0} - {1}]", rn.GetFromIp(), rn.GetToIp()));
      }

      if (ret.Count > 0)
      {
        if (this.NOTdst == true) return "Not " + string.Join(@",", ret.ToArray());
        return string.Join(@",", ret.ToArray());
      }

      return string.Empty;
    }

    #endregion

    #region GetDisplayFilterString //--

    /// <summary>
    /// Returns a human readable filter string with the filter information.
    /// </summary>
    public string GetDisplayFilterString()
    {
      string src = GetFilterStringForSrcIPs();
      string dst = GetFilterStringForDstIPs();

      if (src == string.Empty && dst == string.Empty) return string.Empty;

      // Each side string is rebuilt here, so the output matches the values checked above.
      return String.Format("Src: {0}, Dst: {1}", GetFilterStringForSrcIPs(), GetFilterStringForDstIPs());
    }

    #endregion

    #region GetXml //--

    /// <summary>
    ///	<FlowIPFilter>
    ///	  <SrcIP></SrcIP>
    /// <DstIP></DstIP>
    /// <SrcAndDst></SrcAndDst>
    ///	</FlowIPFilter>
    /// </summary>
    public string GetXml()
    {
      StringBuilder xml = new StringBuilder();

      xml.AppendLine("<FlowIPFilter>");
      xml.AppendLine("  <SrcIP>");
      // The side strings go into the element unescaped, each on a line of its own.
      xml.AppendLine(GetFilterStringForSrcIPs());
      xml.AppendLine("  </SrcIP>");
      xml.AppendLine("  <DstIP>");
      xml.AppendLine(GetFilterStringForDstIPs());
      xml.AppendLine("  </DstIP>");
      // Booleans are formatted as "True" or "False".
      xml.AppendLine(String.Format("  <SrcAndDst>{0}</SrcAndDst>", SrcAndDst));
      xml.AppendLine("</FlowIPFilter>");
      
      return xml.ToString();
    }

    #endregion
  }
}
