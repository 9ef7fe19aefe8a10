using System;
using System.Text;
using System.Collections.Generic;

/*
 *
 * A filter object for flow packagets
 * Checks if a flow passes the filter with based on port-number.
 * 
 */

namespace collector.Filters
{
  /// <summary>
  /// Filters flows by source and destination port. Each side matches single ports or inclusive
  /// ranges, and SrcAndDst decides how the two sides are combined.
  /// </summary>
  [Serializable]
  public class FlowPortFilter // Filter member
  {
    #region members //--

    private List<long> lsSrcPort; // List of src-ports
    private List<long> lsDstPort; // List of dst-ports
    /// <summary>
    /// Each pair holds the lowest port in Key and the highest in Value, both included. A pair with
    /// Key greater than Value matches nothing.
    /// </summary>
    private List<KeyValuePair<long, long>> lsSrcRanges;
    private List<KeyValuePair<long, long>> lsDstRanges;

    /// <summary>
    /// When true, both sides must pass. When false, one passing side is enough.
    /// </summary>
    private bool SrcAndDst;
    private bool NOTsrc;		// run not for src
    private bool NOTdst;		// run not for dst

    #endregion

    #region FlowPortFilter //--

    public FlowPortFilter() 
    {
    }

    /// <summary>
    /// The lists are kept as passed in, not copied. Null lists behave like empty ones.
    /// </summary>
    public FlowPortFilter(List<long> srcPorts, List<long> dstPorts, List<KeyValuePair<long, long>> srcRanges, List<KeyValuePair<long, long>> dstRanges, 
      bool notSrc, bool notDst, bool srcANDdst)
    {
      lsSrcPort = srcPorts;
      lsDstPort = dstPorts;
      lsSrcRanges = srcRanges;
      lsDstRanges = dstRanges;

      NOTsrc = notSrc;
      NOTdst = notDst;
      SrcAndDst = srcANDdst;
    }

    /// <summary>
    /// Read-only here, unlike the address filter. The mode can only be set through the constructor.
    /// </summary>
    public bool SrcANDDst
    {
      get { return SrcAndDst; }
    }

    /// <summary>
    /// Returns whether the filter is empty.
    /// </summary>
    public bool IsEmpty
    {
      get
      {
        // Empty means no ports and no ranges on either side. The negation flags are not
        // considered.
        if (GetDisplayFilterString() == string.Empty) return true;
        return false;
      }
    }

    #endregion

    #region IsValid //--

    /// <summary>
    /// Checks if flow port pair in the flow is passing the filter.
    /// </summary>
    /// <param name="srcPortNumber">Src port number from flow</param>
    /// <param name="dstPortNumber">Dst port number from flow</param>
    public bool IsValid(int srcPortNumber, int dstPortNumber)
    {
      bool srcCheck = CheckPort(srcPortNumber, lsSrcPort, lsSrcRanges, NOTsrc); //Checks the src-port
      bool dstCheck = CheckPort(dstPortNumber, lsDstPort, lsDstRanges, NOTdst); //Checks the dst-port

      // AND mode: one failing side rejects the flow.
      if (this.SrcAndDst == true)
      {
        if (srcCheck == false || dstCheck == false) return false;
      }

      // OR mode: the flow is rejected only when both sides fail.
      if (this.SrcAndDst == false)
      {
        if (srcCheck == false && dstCheck == false) return false;
      }

      return true;
    }

    #endregion

    #region GetFilterStringForPorts //--

    /// <summary>
    /// Returns a human readable filter string with the src Ports.
    /// </summary>
    public string GetFilterStringForSrcPorts()
    {
      List<string> ret = new List<string>();

      if (this.lsSrcPort != null && this.lsSrcPort.Count > 0)
      {
        foreach (long port in this.lsSrcPort) ret.Add(port.ToString());
      }

      if (this.lsSrcRanges != null && this.lsSrcRanges.Count > 0)
      {
        foreach (KeyValuePair<long, long> pair in this.lsSrcRanges) ret.Add(String.Format("[{0} - {1}]", pair.Key, pair.Value));
      }

      if (ret.Count > 0)
      {
        // "Not " is only added when the side has entries.
        if (this.NOTsrc == true) return "Not " + string.Join(@",", ret.ToArray());
        return string.Join(@",", ret.ToArray());
      }

      return string.Empty;
    }

    /// <summary>
    /// Returns a human readable filter string with the dst Ports.
    /// </summary>
    public string GetFilterStringForDstPorts()
    {
      List<string> ret = new List<string>();

      if (this.lsDstPort != null && this.lsDstPort.Count > 0)
      {
        foreach (long port in this.lsDstPort) ret.Add(port.ToString());
      }

      if (this.lsDstRanges != null && this.lsDstRanges.Count > 0)
      {
        foreach (KeyValuePair<long, long> pair in this.lsDstRanges) ret.Add(String.Format("[{0} - {1}]", pair.Key, pair.Value));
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
      string src = GetFilterStringForSrcPorts();
      string dst = GetFilterStringForDstPorts();

      if (src == string.Empty && dst == string.Empty) return string.Empty;

      // The side strings are computed again for the output.
      return String.Format("Src: {0}, Dst: {1}", GetFilterStringForSrcPorts(), GetFilterStringForDstPorts());
    }

    #endregion

    #region GetXml

    /// <summary>
    ///	<FlowPortFilter>
    ///	  <SrcPort></SrcPort>
    /// <DstPort></DstPort>
    ///	</FlowPortFilter>
    /// </summary>
    public string GetXml()
    {
      StringBuilder xml = new StringBuilder();

      xml.AppendLine("<FlowPortFilter>");
      xml.AppendLine("  <SrcPort>");
      // Port strings are written into the element unescaped.
      xml.AppendLine(GetFilterStringForSrcPorts());
      xml.AppendLine("  </SrcPort>");
      xml.AppendLine("  <DstPort>");
      xml.AppendLine(GetFilterStringForDstPorts());
      xml.AppendLine("  </DstPort>");
      xml.AppendLine(String.Format("  <SrcAndDst>{0}</SrcAndDst>", SrcAndDst));
      xml.AppendLine("</FlowPortFilter>");

      return xml.ToString();
    }

    #endregion

    #region CheckPort //--

    /// <param name="PortNumber">number to check if passes</param>
    /// <param name="NOT">Negated filter.</param>
    private bool CheckPort(int PortNumber, List<long> ports, List<KeyValuePair<long, long>> ranges, bool NOT)
    {
      bool match = false;

      // A side with no ports and no ranges matches every port. Otherwise the port must be listed
      // or fall within a range.
      if ((ports == null || ports.Count <= 0) && (ranges == null || ranges.Count <= 0))
      {
        match = true;
      }
      else
      {
        // The int port is widened to long to compare against the long list.
        if (ports != null && ports.Contains(PortNumber))
        {
          match = true;
        }
      }

      if (ranges != null && ranges.Count > 0)
      {
        for (int i = 0; i < ranges.Count; i++)
        {
          // Both bounds are inclusive. A port equal to Key or to Value matches.
          if (PortNumber >= ranges[i].Key && PortNumber <= ranges[i].Value) { match = true; break; }
        }
      }

      // Negation is applied last. A negated side with no entries rejects every port.
      if (NOT == true) return !match;
      return match;
    }

    #endregion
  }
}
