using System;
using System.Linq;
using System.Collections.Generic;
public sealed class InputParser
{
    public InputParser()

    {

    }

    private static char[] invalidPathChars = new char[] { '*', '+', '=' , '@', '#', '$', '%', '^', '&', '.', ',', ':', ';', '[', ']', '{', '}', '~', '|', '\'', '"' };
    // return list of key values, in the form of ranges
    public static List<KeyValuePair<string, string>> ParsePairs(string source)
    {
        List<KeyValuePair<string, string>> list = new List<KeyValuePair<string, string>>();

        if (!string.IsNullOrEmpty(source))
        {
            // A comma selects this branch; the entries are then split on ',', so "1-5,7"
            // gives the entries "1-5" and "7".
            if (source.Contains(",")) // multiple entries
            {
                string[] temp = source.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                if (temp.Length > 0)
                {
                    foreach (string s in temp)
                    {
                        if (s.Contains("-")) // a range
                        {
                            // RemoveEmptyEntries drops empty pieces, so "-5" or "5-" gives one
                            // piece and is skipped, while "1-2-3" keeps only "1" and "2".
                            string[] val = s.Split(new char[] { '-' }, StringSplitOptions.RemoveEmptyEntries);
                            if (val.Length > 1)
                            {
                                list.Add(new KeyValuePair<string, string>(val[0].Trim(), val[1].Trim()));
                            }
                        }
                    }
                }
            }
            else
            {

                // single entry
                string trimmed = source.Trim();
                if (trimmed.Contains("-")) // a range
                {
                    string[] val = trimmed.Split(new char[] { '-' }, StringSplitOptions.RemoveEmptyEntries);
                    if (val.Length > 1)
                    {
                        list.Add(new KeyValuePair<string, string>(val[0].Trim(), val[1].Trim()));
                    }
                }
            }
        }

        return list;
    }

    
    // return list of strings for the single entries, ranges are skipped
    public static List<string> ParseNames(string source)
    {
        List<string> list = new List<string>();

        if (!string.IsNullOrEmpty(source))
        {
            if (source.Contains(",")) // multiple entries
            {
                string[] temp = source.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                if (temp.Length > 0)
                {
                    foreach (string s in temp)
                    {
                        // A whitespace-only entry survives the split and is added as "" after
                        // trimming.
                        if (!s.Contains("-")) // not a range
                        {
                            list.Add(s.Trim());
                        }
                    }
                }
            }
            else
            {
                if (!source.Contains("-")) // not a range
                {
                    list.Add(source.Trim());
                }
            }
        }

        return list;
    }

    // split a list of strings into single numbers and ranges
    public static void ParseNumbers(List<string> inputList, out List<long> singlesOut, out List<KeyValuePair<Int64, Int64>> rangesOut)
    {

        singlesOut = new List<long>();

        rangesOut = new List<KeyValuePair<Int64, Int64>>();

        foreach (string str in inputList)
        {
            if (str.Contains("-"))
            {
                // Splits on every '-', so "-5" leaves an empty first part and Int64.Parse throws
                // FormatException; "1-2-3" keeps only 1 and 2.
                rangesOut.Add(new KeyValuePair<Int64, Int64>(Int64.Parse(str.Split('-')[0]), Int64.Parse(str.Split('-')[1])));
            }
            else
                singlesOut.Add(Int64.Parse(str));
        }
    }
    // single entries as numbers
    public static List<long> ListPortsByStr(List<string> inputList)
    {
        List<long> list = new List<long>();
        foreach (string str in inputList)
            list.Add(long.Parse(str));
        return list;
    }

    // ranges as (from, to) numbers; an end in dotted form is an IPv4 address, any other a plain number
    public static List<KeyValuePair<long, long>> ListCIDRsByIPRanges(List<KeyValuePair<string, string>> ranges)
    {
        List<KeyValuePair<long, long>> list = new List<KeyValuePair<long, long>>();
        foreach (KeyValuePair<string, string> range in ranges)
            list.Add(new KeyValuePair<long, long>(ParseBound(range.Key), ParseBound(range.Value)));
        return list;
    }

    private static long ParseBound(string value)
    {
        return value.Contains(".") ? IpAddressHelper.ParseIpv4(value) : long.Parse(value);
    }

    /// <summary>
    /// Checks for illegal UNC Characters
    /// </summary>
    /// <param name="path">Path to check</param>
    /// <returns>True if no illegal characters were found, otherwise false</returns>
    public static bool IsValidToken(string path)
    {
        // A null path throws here. Trim removes only surrounding whitespace, and '.' is in the
        // set, so any dotted name returns false.
        if (path.Trim().IndexOfAny(invalidPathChars) != -1) return false;
        return true;
    }

}
