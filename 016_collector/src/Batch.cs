/*
 * Collects typed, sized field entries under an identifier. Each added entry raises a count and a
 * running byte total, which the getters read back, and the weight is derived from the entries.
 */
using System;
using System.Collections;

public sealed class Batch
{
    private IpfixSetWrapper formatHeader;
    private ArrayList format;
    private UInt16 length;

    public Batch(UInt16 template_id)
    {
        formatHeader.Reserved1 = template_id;
        format = new ArrayList();
    }
    public void AddEntry(FieldType type, UInt16 size)
    {
        TaggedSizeBlock block = default(TaggedSizeBlock);
        block.Tag = type;
        block.Size = size;
        format.Add(block);
        length += size;
        formatHeader.Reserved2++;
    }
    public ArrayList GetEntries()
    {
        return format;
    }
    public UInt16 GetPrimaryCount()
    {
        return formatHeader.Reserved1;
    }
    public UInt16 GetSecondaryCount()
    {
        return formatHeader.Reserved2;
    }
    /// <summary>
    /// Starts at 8, then adds 8 for each enterprise entry and 4 for any other entry; one enterprise
    /// entry and two plain entries give 8+8+4+4 = 24.
    /// </summary>
    public UInt16 ComputeWeight()
    {
        UInt16 weight = 8;
        foreach (TaggedSizeBlock block in format)
        {
            if (block.IsEnterprise())
                weight += 8;
            else
                weight += 4;
        }
        return weight;
    }
    public UInt16 GetTotalSize()
    {
        return length;
    }
}
