using System;

/// <summary>
/// Class to hold rows of DataFlow Stored procedure
/// </summary>
public sealed class Measurement
{
    /// <summary>
    /// Flow_StartTime is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private DateTime Flow_StartTime;
    /// <summary>
    /// Flow_DurationInSec is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private int Flow_DurationInSec;
    /// <summary>
    /// OctetCount is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private decimal OctetCount;
    /// <summary>
    /// SrcInterfaceIndex is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private int SrcInterfaceIndex;

    /// <summary>
    /// This constructor is used to set Flow_StartTime, Flow_DurationInSec, OctetCount and SrcInterfaceIndex to private data memeber variables
    /// </summary>
    /// <param name="tempFlow_StartTime">Flow_StartTime is set to private variable</param>
    /// <param name="tempFlow_DurationInSec">Flow_DurationInSec is set to private variable</param>
    /// <param name="tempOctetCount">OctetCount is set to private variable</param>
    /// <param name="SrcInterfaceIndex">SrcInterfaceIndex is set to private variable</param>
    public Measurement(DateTime tempFlow_StartTime, int tempFlow_DurationInSec, decimal tempOctetCount, int SrcInterfaceIndex)
    {
        // The values are stored unchanged. The duration is in whole seconds, and the octet count
        // is a decimal, so large counts do not overflow.
        this.Flow_StartTime = tempFlow_StartTime;
        this.Flow_DurationInSec = tempFlow_DurationInSec;
        this.OctetCount = tempOctetCount;
        this.SrcInterfaceIndex = SrcInterfaceIndex;
    }

    /// <summary>
    /// This function returns the Flow_StartTime of a given object
    /// </summary>
    /// <param name="Flow_StartTime">no parameters are necessary while getting itme</param>
    /// <returns><strong>Flow_StartTime</strong> of the current object is returned</returns>
    public DateTime GetTimestamp()
    {
        return this.Flow_StartTime;
    }

    /// <summary>
    /// This function returns the Flow_DurationInSec Id of a given object
    /// </summary>
    /// <param name="Flow_DurationInSec">no parameters are necessary while getting value</param>
    /// <returns><strong>Flow_DurationInSec</strong> of the current object is returned</returns>
    public int GetSequence()
    {
        // Returns the duration in seconds, despite the method name.
        return this.Flow_DurationInSec;
    }

    /// <summary>
    /// This function returns the OctetCount of the given object
    /// </summary>
    /// <param name="OctetCount">no parameters are necessary while getting OctetCount value</param>
    /// <returns><strong>OctetCount</strong> of the current object is returned</returns>
    public decimal GetValue()
    {
        // Returns the octet count.
        return this.OctetCount;
    }

    /// <summary>
    /// This function returns the SrcInterfaceIndex of the given object
    /// </summary>
    /// <param name="SrcInterfaceIndex">no parameters are necessary while getting SrcInterfaceIndex value</param>
    /// <returns><strong>SrcInterfaceIndex</strong> of the current object is returned</returns>
    public int GetQuality()
    {
        // Returns the source interface index, despite the method name.
        return this.SrcInterfaceIndex;
    }
}
