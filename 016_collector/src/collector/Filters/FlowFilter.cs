/*
 * Decides whether a flow record passes a combination of three sub-filters, one on addresses, one
 * on ports and one on protocols, and converts that combination between XML and text. ParseSettings
 * walks an XML node and rebuilds each sub-filter from the section that names it. TestPacket
 * accepts a record when all three sub-filters are empty, or when none of the checks rejects it.
 * GetData writes the sub-filters back as an XML fragment, and GetDisplayData writes them as
 * readable lines. The XmlInclude attributes let XmlSerializer handle the three sub-filter types.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using System.Collections.Generic;
using collector.Filters;


namespace collector.Filters
{
    [Serializable()]
    [XmlInclude(typeof(FlowProtocolFilter))]
    [XmlInclude(typeof(FlowIPAddressFilter))]
    [XmlInclude(typeof(FlowPortFilter))]
    public class FlowFilter
    {
        private FlowIPAddressFilter _hostFilter;
        private FlowPortFilter _portFilter;
        private FlowProtocolFilter _protocolFilter;

        /// <summary>
        /// XmlSerializer needs this public parameterless constructor. It fills every sub-filter
        /// with an empty instance, so IsEmpty and TestPacket meet no null on a fresh object.
        /// </summary>
        public FlowFilter()
        {
            HostFilter = new FlowIPAddressFilter();
            PortFilter = new FlowPortFilter();
            ProtocolFilter = new FlowProtocolFilter();
        }
        #region filter items
        /// <summary>
        /// The setters accept null, which is why IsEmpty, GetData and GetDisplayData guard against
        /// it.
        /// </summary>
        public FlowIPAddressFilter HostFilter { get { return _hostFilter; } set { _hostFilter = value; } }
        public FlowPortFilter PortFilter { get { return _portFilter; } set { _portFilter = value; } }
        public FlowProtocolFilter ProtocolFilter { get { return _protocolFilter; } set { _protocolFilter = value; } }

        #endregion

        #region main logic
        public bool IsEmpty()
        {
            // A null sub-filter throws inside the try and makes the result false. So a filter with
            // any sub-filter set to null never counts as empty.
            try
            {
                return HostFilter.IsEmpty && PortFilter.IsEmpty
                    && ProtocolFilter.IsEmpty;
            }
            catch { return false; }
        }

        public bool TestPacket(SessionRecord rec)
        {
            while (true)
            {
                // When every sub-filter is empty, all records pass without any sub-filter being
                // asked.
                if (IsEmpty())
                {
                    return true;
                }

                // Checks run in the order protocol, host, port, and the first one returning false
                // rejects the record. An exception from a check, including one from a null
                // sub-filter, is swallowed, and that check counts as passed.
                try
                {
                    if (!ProtocolFilter.IsValid(rec.GetDirection())) return false;
                }
                catch { }

                try
                {
                    if (!HostFilter.IsValid(rec.TranslatedClientAddress, rec.TranslatedServerAddress)) return false;
                }
                catch { }

                try
                {
                    if (!PortFilter.IsValid(rec.GetLocalPort(), rec.GetRemotePort())) return false;
                }
                catch { }
                // Reached only when no check rejected the record.
                return true;
            }
        }

        #endregion

        #region xml settings
        public void ParseSettings(XmlNode filterNode)
        {
            // Children are matched by exact, case-sensitive element name, and other elements are
            // skipped. Each recognised section replaces only its own sub-filter, so an absent
            // section leaves the existing one in place, and a repeated section lets the later one
            // win.
            foreach (XmlNode xn in filterNode)
            {
                switch (xn.Name)
                {
                    case "IPs":
                        {
                            ParseIPs(xn);
                            break;
                        }
                    case "Ports":
                        {
                            ParsePorts(xn);
                            break;
                        }
                    case "Protocols":
                        {
                            ParseProtocols(xn);
                            break;
                        }
                    case "Options":
                        {
                            ParseOptions(xn);
                            break;
                        }
                }
            }
        }

        private void ParseDevices(XmlNode xnDevices)
        {
        }

        private void ParseInterfaces(XmlNode xnInterfaces)
        {
        }

        private void ParseIPs(XmlNode xnIPs)
        {
            // Any exception is caught at the end and logged. HostFilter is assigned only after
            // every child has been read, so on failure it keeps its previous value.
            try
            {
                List<long> srcIPs = new List<long>();
                List<long> dstIPs = new List<long>();

                List<RuleNetwork> srcNetworks = new List<RuleNetwork>();
                List<RuleNetwork> dstNetworks = new List<RuleNetwork>();

                // The lists and flags live outside the loop. Two Src elements therefore add to the
                // same lists, and an inverted flag set by either one stays set.
                bool srcInverted = false, dstInverted = false, both = true;

                List<string> ips = new List<string>();
                List<KeyValuePair<string, string>> ipranges = new List<KeyValuePair<string, string>>();

                List<KeyValuePair<long, long>> cidr;

                foreach (XmlNode xn in xnIPs)
                {
                    switch (xn.Name)
                    {
                        case "Src":
                            string source = (xn.InnerText).Trim();
                            // A leading "!" inverts the source side, and Replace then strips every
                            // "!" from the text before parsing.
                            if (source.StartsWith("!"))
                            {
                                srcInverted = true;
                                source = source.Replace("!", string.Empty);
                            }
                            ips = InputParser.ParseNames(source);
                            foreach (string ip in ips)
                            {
                                // A token with a slash becomes a network. Any other token must be
                                // a plain integer, or long.Parse throws and ends the whole parse.
                                if (ip.Contains("/"))
                                {
                                    srcNetworks.Add(new RuleNetwork(ip));
                                }
                                else
                                {
                                    srcIPs.Add(long.Parse(ip));
                                }
                            }
                            // Ranges in the same text go through ListCIDRsByIPRanges, and each
                            // resulting key/value pair is added as one more source network.
                            ipranges = InputParser.ParsePairs(source);
                            cidr = InputParser.ListCIDRsByIPRanges(ipranges);
                            foreach (KeyValuePair<long, long> keyval in cidr)
                            {
                                srcNetworks.Add(new RuleNetwork(keyval.Key, keyval.Value));
                            }
                            break;
                        case "Dst":
                            string destination = (xn.InnerText).Trim();
                            if (destination.StartsWith("!"))
                            {
                                dstInverted = true;
                                destination = destination.Replace("!", string.Empty);
                            }
                            ips = InputParser.ParseNames(destination);
                            foreach (string ip in ips)
                            {
                                if (ip.Contains("/"))
                                {
                                    dstNetworks.Add(new RuleNetwork(ip));
                                }
                                else
                                {
                                    dstIPs.Add(long.Parse(ip));
                                }
                            }
                            ipranges = InputParser.ParsePairs(destination);
                            cidr = InputParser.ListCIDRsByIPRanges(ipranges);
                            foreach (KeyValuePair<long, long> keyval in cidr)
                            {
                                dstNetworks.Add(new RuleNetwork(keyval.Key, keyval.Value));
                            }

                            break;
                        case "Options":
                            if (xn.Attributes["associated_with"] != null)
                            {
                                // The value "both" gives true and any other value gives false. A
                                // missing attribute keeps the default of true.
                                both = xn.Attributes["associated_with"].Value == "both" ? true : false;
                            }
                            break;
                    }
                }

                // The sub-filter is built once from everything gathered across all children.
                HostFilter = new FlowIPAddressFilter(srcIPs, dstIPs, srcNetworks, dstNetworks,
                    srcInverted, dstInverted, both);
            }
            catch (Exception ex) { Logger.LogException("ParseIPs", ex); }

        }

        private void ParsePorts(XmlNode xnPorts)
        {
            // Unlike ParseIPs, each Src or Dst element replaces the lists from an earlier one
            // instead of adding to them, so only the last element of each kind counts. On failure,
            // PortFilter keeps its previous value.
            try
            {
                List<long> sourcePorts = new List<long>();
                List<long> destPorts = new List<long>();
                List<KeyValuePair<long, long>> sourceRanges = new List<KeyValuePair<long, long>>();
                List<KeyValuePair<long, long>> destRanges = new List<KeyValuePair<long, long>>();

                bool srcInverted = false, dstInverted = false, both = true;
                List<string> ports = new List<string>();
                List<KeyValuePair<string, string>> ipranges = new List<KeyValuePair<string, string>>();

                foreach (XmlNode xn in xnPorts)
                {
                    switch (xn.Name)
                    {
                        case "Src":
                            string source = (xn.InnerText).Trim();
                            if (source.StartsWith("!"))
                            {
                                srcInverted = true;
                                source = source.Replace("!", string.Empty);
                            }
                            // Single ports come from ListPortsByStr over the parsed names, and
                            // ranges come from ParsePairs through ListCIDRsByIPRanges.
                            sourcePorts = InputParser.ListPortsByStr(InputParser.ParseNames(source));
                            sourceRanges = InputParser.ListCIDRsByIPRanges(InputParser.ParsePairs(source));
                            break;
                        case "Dst":
                            string destination = (xn.InnerText).Trim();
                            if (destination.StartsWith("!"))
                            {
                                dstInverted = true;
                                destination = destination.Replace("!", string.Empty);
                            }
                            destPorts = InputParser.ListPortsByStr(InputParser.ParseNames(destination));
                            destRanges = InputParser.ListCIDRsByIPRanges(InputParser.ParsePairs(destination));
                            break;
                        case "Options":
                            if (xn.Attributes["associated_with"] != null)
                            {
                                both = xn.Attributes["associated_with"].Value == "both";
                            }
                            break;
                    }
                }

                PortFilter = new FlowPortFilter(sourcePorts, destPorts, sourceRanges, destRanges, srcInverted,
                    dstInverted, both);
            }
            catch (Exception ex) { Logger.LogError("Exception in FilterClass: ParsePorts"); Logger.LogException(string.Empty, ex); }

        }

        private void ParseProtocols(XmlNode xnProtocols)
        {
            try
            {
                // The whole inner text is read as one list, with no Src/Dst split and no "!"
                // inversion. On failure, ProtocolFilter keeps its previous value.
                List<long> protocols = InputParser.ListPortsByStr(InputParser.ParseNames(xnProtocols.InnerText.Trim()));
                List<KeyValuePair<long, long>> protocolRanges = InputParser.ListCIDRsByIPRanges(InputParser.ParsePairs(xnProtocols.InnerText));

                ProtocolFilter = new FlowProtocolFilter(protocols, protocolRanges);
            }
            catch (Exception ex) { Logger.LogError("Exception in FilterClass: ParseProtocols"); Logger.LogCaught(ex); }
        }

        private void ParseOptions(XmlNode xnOptions)
        {
        }
        #endregion

        #region Get and Load

        public string GetData()
        {
            System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder();
            // The sub-filter fragments are wrapped in a Filters element with version 1.0, each on
            // its own line. A null sub-filter is left out rather than written empty.
            stringBuilder.AppendLine("<Filters version=\"1.0\">");
            if (HostFilter != null) stringBuilder.AppendLine(HostFilter.GetXml());
            if (PortFilter != null) stringBuilder.AppendLine(PortFilter.GetXml());
            if (ProtocolFilter != null) stringBuilder.AppendLine(ProtocolFilter.GetXml());
            // A decoded resource line goes after the sub-filters and before the closing tag.
            stringBuilder.AppendLine(StringResolver.DecodeString(-1350752344));
            stringBuilder.AppendLine("</Filters>");
            return stringBuilder.ToString();
        }

        public string GetDisplayData()
        {
            System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder();
            // Each non-empty display string becomes one line ending in CRLF, including the last
            // line; with only the port filter showing "X", the result is "X\r\n".
            // GetDisplayFilterString is called twice for each shown sub-filter, once to test it
            // and once to append it.
            if (HostFilter != null && HostFilter.GetDisplayFilterString() != string.Empty)
            {
                stringBuilder.AppendFormat("{0}\r\n", HostFilter.GetDisplayFilterString());
            }
            if (PortFilter != null && PortFilter.GetDisplayFilterString() != string.Empty)
            {
                stringBuilder.AppendFormat("{0}\r\n", PortFilter.GetDisplayFilterString());
            }
            if (ProtocolFilter != null && ProtocolFilter.GetDisplayFilterString() != string.Empty)
            {
                stringBuilder.AppendFormat("{0}\r\n", ProtocolFilter.GetDisplayFilterString());
            }

            // With nothing appended, the result is string.Empty.
            return stringBuilder.Length > 0 ? stringBuilder.ToString() : string.Empty;
        }
        #endregion

    }
}
