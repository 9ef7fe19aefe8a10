/// <summary>
/// Class to hold rows of Count table
/// </summary>
public sealed class LineItem
{
    /// <summary>
    /// Count Id is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private int entryId;
    /// <summary>
    /// Interface Id is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private int interfaceId;
    /// <summary>
    /// Threshold is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private decimal Threshold;



    /// <summary>
    /// This constructor is used to set entry Id,interface Id and Threshold  to private data memeber variables
    /// </summary>
    /// <param name="entryId">entryId is set to private variable</param>
    /// <param name="interfaceId">interfaceId is set to private variable</param>
    /// <param name="Threshold">Threshold is set to private variable</param>
    public LineItem(int entryId, int interfaceId, decimal Threshold)
    {
        // The values are stored unchanged. The class has no setters, so an instance is fixed after
        // construction.
        this.entryId = entryId;
        this.interfaceId = interfaceId;
        this.Threshold = Threshold;
    }

    /// <summary>
    /// This function returns the Entry Id of a ut object
    /// </summary>
    /// <param name="EntryId6">no parameters are necessary while getting Entry Id value</param>
    /// <returns><strong>Entry Id</strong> of the current object is returned</returns>
    public int GetNumber()
    {
        return this.entryId;
    }


    /// <summary>
    /// This function returns the Interface Id of a ut object
    /// </summary>
    /// <param name="InterfaceId6">no parameters are necessary while getting Interface Id value</param>
    /// <returns><strong>Interface Id</strong> of the current object is returned</returns>
    public int GetOrdinal()
    {
        // Returns the interface id, despite the method name.
        return this.interfaceId;
    }

    /// <summary>
    /// This function returns the Threshold of a ut object
    /// </summary>
    /// <param name="threshold">no parameters are necessary while getting threshold value</param>
    /// <returns><strong>threshold</strong> of the current object is returned</returns>
    public decimal GetAmount()
    {
        // Returns the threshold as a decimal, with no rounding.
        return this.Threshold;
    }
}
