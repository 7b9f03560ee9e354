/*
 * Request sent on the TCP path: MMCPetition carries the image bytes, the plate corners, the
 * Frontal/Read type and the character height, and goes through BinaryFormatter, which needs
 * [Serializable].
 */
using System;

namespace MMCServer.MMC {
    [Serializable]
    public class MMCPetition : IMMCPetition {
        public byte[] Image { get; private set; }
        public int[]  PlatePosition  { get; private set; }
        public ImageType Type { get; private set; }
        public int   CharHeight { get; private set; }
   
        public MMCPetition (byte[] image, int[] position, ImageType type, int charHeight) {
            Image        = image;
            PlatePosition = position; 
            Type         = type;
            CharHeight   = charHeight;
        }
    }

    public interface IMMCPetition {
         byte[] Image { get; }
         int[]  PlatePosition { get; }
         ImageType Type { get; }
         int   CharHeight { get; }
    }

    /// <summary>
    /// The numeric values 0 and 1 are the only ones the connector's token parsing accepts.
    /// </summary>
    [Serializable]
    public enum ImageType {
        Frontal,
        Read
    }

}
