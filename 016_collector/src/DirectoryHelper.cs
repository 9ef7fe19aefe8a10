using System.IO.Compression;
using System.IO;


/// <summary>
/// This class provides the function that checks for the existence of a Directory and creates it when it is missing.
/// </summary>
internal sealed class DirectoryHelper
{
    /// <summary>
    /// Constructor for the declared class. No parameters are accepted.
    /// </summary>
    public DirectoryHelper()
    {

    }


    // Check Directory function

    /// <summary>
    /// Checks for the existence of the directory by taking in the full path as the input. The function creates the directory if it doesn't exist.
    /// Side Effect             :   Directory is created if not present.
    /// </summary>
    /// <param name="dir">DirectoryPath is of string type.</param>
    /// <returns>
    /// bool<br />
    ///     true, if directory exists or was created successfully
    ///     false, if an exception occurs.
    ///</returns>
    public static bool TryCreateDirectory(string dir)
    {
        try
        {
            // The existence check is only a shortcut, because CreateDirectory also succeeds on an
            // existing directory.
            if (!Directory.Exists(dir))
            {
                DirectoryInfo di = Directory.CreateDirectory(dir);
            }
            return true;
        }
        catch
        {
            // Any failure, such as an invalid path or missing rights, is reported only as false,
            // with no detail.
            return false;
        }


    }

}
