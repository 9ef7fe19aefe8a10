/// <summary>
/// Class to hold rows of device table
/// </summary>
public sealed class RecordHeader
{
    /// <summary>
    /// Device Id is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private int deviceId;
    /// <summary>
    /// Device Name is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private string deviceName;
    /// <summary>
    /// Structure Id is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private int deviceStrId;
    /// <summary>
    /// Device Op Id is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private int DeviceOpId;
    /// <summary>
    /// Device Is Active is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private bool deviceIsActive;
    /// <summary>
    /// Device Pair Id is declared as private to restrict the data memebers to get set or get directly from outside the class.
    /// </summary>
    private int DevicePairId;

    /// <summary>
    /// This constructor is used to set Device Id, Device Name, Device Structure Id, Device Observation Points Id, Device Is Active and Device Pair Structure Id to private data memeber variables
    /// </summary>
    /// <param name="deviceId">deviceId is set to private variable</param>
    /// <param name="deviceName">deviceName is set to private variable</param>
    /// <param name="deviceStrId">deviceStrId is set to private variable</param>
    /// <param name="DeviceOpId">DeviceOpId is set to private variable</param>
    /// <param name="deviceIsActive">deviceIsActive is set to private variable</param>
    /// <param name="DevicePairId">DevicePairId is set to private variable</param>
    public RecordHeader(int deviceId, string deviceName, int deviceStrId, int DeviceOpId, bool deviceIsActive, int DevicePairId)
    {
        // The values are stored as given and are never validated or changed afterwards. The getter
        // names do not match the fields they return.
        this.deviceId = deviceId;
        this.deviceName = deviceName;
        this.deviceStrId = deviceStrId;
        this.DeviceOpId = DeviceOpId;
        this.deviceIsActive = deviceIsActive;
        this.DevicePairId = DevicePairId;
    }

    /// <summary>
    /// This function returns the Device Id of a given object
    /// </summary>
    /// <param name="DeviceId">no parameters are necessary while getting device id value</param>
    /// <returns><strong>Device Id</strong> of the current object is returned</returns>
    public int GetId()
    {
        // Returns the device id passed to the constructor.
        return this.deviceId;
    }

    /// <summary>
    /// This function returns the Device Name of a given object
    /// </summary>
    /// <param name="DeviceName">no parameters are necessary while getting device Name value</param>
    /// <returns><strong>Device Name</strong> of the current object is returned</returns>
    public string GetLabel()
    {
        return this.deviceName;
    }

    /// <summary>
    /// This function returns the Device_STR_ID of the current ut object
    /// </summary>
    /// <param name="deviceStrId">no parameters are necessary while getting device structure id value</param>
    /// <returns><strong>Device St Id</strong> of the current object is returned</returns>
    public int GetWidth()
    {
        // Returns the structure id, despite the method name.
        return this.deviceStrId;
    }

    /// <summary>
    /// This function returns the Device OP_Id of the current ut object
    /// </summary>
    /// <param name="deviceOpId">no parameters are necessary while getting device observation points id value</param>
    /// <returns><strong>Device Op Id</strong> of the current object is returned</returns>
    public int GetHeight()
    {
        // Returns the observation point id, despite the method name.
        return this.DeviceOpId;
    }

    /// <summary>
    /// This function returns the Device Is Active of the current ut object
    /// </summary>
    /// <param name="deviceIsActive">no parameters are necessary while getting device Is Active value</param>
    /// <returns><strong>Device Is Active</strong> of the current object is returned</returns>
    public bool GetIsEnabled()
    {
        return this.deviceIsActive;
    }

    /// <summary>
    /// This function returns the Device Pair Structure Id of the current ut object
    /// </summary>
    /// <param name="DevicePairId">no parameters are necessary while getting device pair structure id value</param>
    /// <returns><strong>Device Pair Id</strong> of the current object is returned</returns>
    public int GetLevel()
    {
        // Returns the pair id, despite the method name.
        return this.DevicePairId;
    }
}
