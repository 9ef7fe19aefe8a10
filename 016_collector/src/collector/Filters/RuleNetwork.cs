using System;

namespace collector.Filters
{
  /// <summary>
  /// Summary description for RuleNetwork.
  /// </summary>
  [Serializable()]
  public sealed class RuleNetwork : IComparable
  {
    #region Members //--

    /// <summary>
    /// The range is inclusive at both ends and is compared as plain numbers. fromIp is expected to
    /// be no greater than toIp, or no address will match.
    /// </summary>
    private long   fromIp;
    private long   toIp;
    private string description;

    #endregion

    #region RuleNetwork //--

    /// <summary>
    /// Default constructor
    /// </summary>
    public RuleNetwork() { }
    
    /// <summary>
    /// onstructor with from- and to-ip as long parameters.
    /// </summary>
    /// <param name="fromIp"></param>
    /// <param name="toIp"></param>
    public RuleNetwork(long fromIp, long toIp)
    {
      this.fromIp = fromIp;
      this.toIp = toIp;
    }

    /// <summary>
    /// Constructor with from- and to-ip as string.
    /// </summary>
    public RuleNetwork(string fromIp, string toIp)
    {
      // Both ends are parsed on their own. Nothing checks or reorders them.
      this.fromIp = IpAddressHelper.ParseIpv4(fromIp);
      this.toIp   = IpAddressHelper.ParseIpv4(toIp);
    }

    /// <summary>
    /// Constructor with CIDR network as string/
    /// </summary>
    public RuleNetwork(string cidrNetwork)
    {
      // The parser gives unsigned values. Widening them to long keeps every address non-negative,
      // so numeric order follows address order.
      uint ipfrom, ipto;
      IpAddressHelper.ParseCidr(cidrNetwork, out ipfrom, out ipto);

      this.fromIp = ipfrom;
      this.toIp   = ipto;
    }

    #endregion

    #region FromIp //--

    /// <summary>
    /// Gets the FromIp.
    /// </summary>
    public long GetFromIp()
    {
      return fromIp;
    }

    /// <summary>
    /// Sets the FromIp.
    /// </summary>
    public void SetFromIp(long value)
    {
      fromIp = value;
    }

    #endregion

    #region ToIp //--

    /// <summary>
    /// Gets the ToIp.
    /// </summary>
    public long GetToIp()
    {
      return toIp;
    }

    /// <summary>
    /// Sets the ToIp.
    /// </summary>
    public void SetToIp(long value)
    {
      toIp = value;
    }

    #endregion

    #region Description //--

    /// <summary>
    /// Gets the Description.
    /// </summary>
    public string GetDescription()
    {
      return description;
    }

    /// <summary>
    /// Sets the Description.
    /// </summary>
    public void SetDescription(string value)
    {
      description = value;
    }

    #endregion

    #region IsInRange //--

    /// <summary>
    /// Check if the ip address is in the network-range.
    /// </summary>
    public bool IsInRange(long ip)
    {
      // Inclusive check: an address equal to fromIp or toIp is in range.
      if (ip < this.fromIp) return false; // lower then from
      if (ip > this.toIp) return false; // higher then to

      return true;
    }

    #endregion

    #region ToString //--

    public override string ToString()
    {
      // Dotted text form, unlike the filters' display strings, which use the raw numbers.
      string fromIpString = IpAddressHelper.FormatIpv4(this.fromIp);
      string toIpString = IpAddressHelper.FormatIpv4(this.toIp);
      return String.Format("{0} - {1}", fromIpString, toIpString);
    }

    #endregion

    #region CompareTo //--

    /// <summary>
    /// Orders only by fromIp, ignoring toIp and the description. The argument is cast directly to
    /// RuleNetwork, so passing any other type throws.
    /// </summary>
    public int CompareTo(object obj)
    {
      long ipInt = ((RuleNetwork)obj).GetFromIp();

      // Equal fromIp values return 0, so networks sharing a start address are reported as equal.
      if (this.fromIp > ipInt) return 1;
      if (this.fromIp == ipInt) return 0;
      return -1;
    }

    #endregion
  }
}
