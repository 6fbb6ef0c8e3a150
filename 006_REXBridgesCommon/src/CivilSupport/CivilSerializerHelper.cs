/*
 * Splits a stream into byte chunks for AutoCAD binary-chunk entries and writes a stream back out
 * to a temporary file. The public keys and DescriptionLength are the names and sizes
 * CivilSerializerNET uses when it stores and reads bridge data.
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;
using System.IO;
using Autodesk.AutoCAD.Runtime;

namespace REX.Bridges.Common.CivilSupport
{
    public class CivilSerializerHelper
    {
        /// <summary>
        /// Upper bound for one chunk. For example, a 300-byte stream gives ceil(300 / 127) = 3
        /// chunks of 127, 127 and 46 bytes.
        /// </summary>
        private static int MAX_DATA_SIZE = 127;
        private static int BUFFER_SIZE = 1024;
        
        public static string BridgeKey = "SerializebrinoZaOBjectData";
        public static string BridgeSourceRevit = "BridgeCreatedInRevit";
        public static string BridgeSourceCivil = "BridgeCreatedInCivil";
        public static string ObjectIdentifier = "ObjectGUID";
        public static string RoadKey = "SerializedRoadInfo";
        /// <summary>
        /// Matches the four XData values written by SaveBridgeDescription.
        /// </summary>
        public static int DescriptionLength = 4;

        public CivilSerializerHelper()
        {            
        }

        public static byte[][] ChunkStream(Stream stream)
        {
            // The decimal cast keeps the division from truncating before the ceiling is taken.
            int byteContainerCount = (int)Math.Ceiling((decimal)stream.Length / MAX_DATA_SIZE);
            byte[][] byteContainer = new byte[byteContainerCount][];

            //Reset the position to be safe
            stream.Position = 0;
            int countBytes = 0;
            int index = 0;
            int length = (int)stream.Length;
            int bytesRead = 0;
            
            // chunk the bytes
            while (length > 0)
            {
                int size = MAX_DATA_SIZE;
                if (size > length) { size = length; }

                byte[] buffer = new byte[size];
                bytesRead = stream.Read(buffer, 0, size);

                // A read of zero bytes ends the loop early, leaving any remaining array slots
                // null.
                if (bytesRead == 0) { break; }

                byteContainer[index] = buffer;
                index++;
                length -= bytesRead;
                countBytes += bytesRead;
            }

            return byteContainer;
        }

        public static string SaveStreamToFile(Stream stream)
        {
            // GetTempFileName already returns the full path of a newly created empty file, so
            // Combine returns it unchanged.
            string fileName = Path.Combine(Path.GetTempPath(), Path.GetTempFileName());
            stream.Position = 0;

            Stream outputStream = File.OpenWrite(fileName);
            byte[] buffer = new byte[BUFFER_SIZE];

            int bytesRead;
            while ((bytesRead = stream.Read(buffer, 0, BUFFER_SIZE)) > 0)
            {
                outputStream.Write(buffer, 0, bytesRead);
            }

            outputStream.Close();
            // Both streams are closed, so the caller's stream cannot be read again after this
            // call.
            stream.Close();
            return fileName;
        }        
    }
}
