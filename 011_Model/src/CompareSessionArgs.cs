using System.Data;

internal sealed partial class CompareSession
{
    public sealed partial class CompareProgressArgs
    {
        public CompareProgressArgs(CompareProgressKind result, DataSet data, CompareProfile masterProfile, CompareProfile slaveProfile)
        {
            Result = result;
            Data = data;
            MasterProfile = masterProfile;
            SlaveProfile = slaveProfile;
        }

        /// <summary>How a compare ended: results made, or an error (ErrorMessage holds its text).</summary>
        public enum CompareProgressKind
        {
            Success,
            Error
        }
    }

    public sealed partial class CompareStatusArgs
    {
        /// <summary>A status text with no progress value (-1 hides the bar).</summary>
        public CompareStatusArgs(string message) : this(message, -1)
        {
        }

        public CompareStatusArgs(string message, int percent)
        {
            SetMessage(message);
            SetPercent(percent);
        }
    }
}
