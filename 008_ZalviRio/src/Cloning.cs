/*
 * Makes a deep copy of an object graph by serializing it with BinaryFormatter into memory and
 * reading it back; every object reached must be serializable.
 */
namespace ZalviRio
{
    // Imports

    /// <summary>
    /// Cloning
    /// </summary>
    public class Cloning
    {
        public static object DeepClone(object oOriginalObject)
        {
            if (oOriginalObject == null)
                return null;                

            System.IO.MemoryStream oMemoryStream = new System.IO.MemoryStream();
            System.Runtime.Serialization.Formatters.Binary.BinaryFormatter oFormatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            oFormatter.Context = new System.Runtime.Serialization.StreamingContext(System.Runtime.Serialization.StreamingContextStates.Clone);
            oFormatter.Serialize(oMemoryStream, oOriginalObject);
            // Rewinds the stream so Deserialize starts at the first byte written.
            oMemoryStream.Position = 0;
            return oFormatter.Deserialize(oMemoryStream);
        }
    }
}
