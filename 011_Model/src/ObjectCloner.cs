using System;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

public static class ObjectCloner
{
    /// <summary>
    /// Returns a deep copy of the given object, made by
    /// serializing it to memory and reading it back.
    /// The type of T must be serializable, otherwise an
    /// ArgumentException is thrown.
    /// </summary>
    public static T DeepCopy<T>(T source)
    {
        // Only the declared type is checked, so a null of a non-serializable type still throws.
        // Member objects must also be serializable or Serialize fails.
        if (!typeof(T).IsSerializable)
            throw new ArgumentException("The type must be serializable.", "source");

        if (object.ReferenceEquals(source, null))
            return default(T);

        IFormatter formatter = new BinaryFormatter();

        Stream stream = new MemoryStream();
        using (stream)
        {
            formatter.Serialize(stream, source);

            // Rewinds the stream so it is read back from the start.
            stream.Seek(0, SeekOrigin.Begin);
            return (T)formatter.Deserialize(stream);
        }
    }
}
