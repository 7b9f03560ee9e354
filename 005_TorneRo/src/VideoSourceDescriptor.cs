/*
 * Pairs a display label with a source type and input kind, or a label with a stream protocol, for
 * the lookup tables in VideoSourceData. Equality and hashing use only the enum value, so two
 * descriptors with different labels but the same type count as equal.
 */
using System;

namespace TorneRo
{
    public class VideoSourceDescriptor
    {
        public String Description { get; private set; }
        public EnumSourceType SourceType { get; private set; }
        public EnumSourceInputConfig InputConfig { get; private set; }

        public VideoSourceDescriptor(String desc, EnumSourceType sourceType, EnumSourceInputConfig inputConfig)
        {
            Description = desc;
            SourceType = sourceType;
            InputConfig = inputConfig;
        }

        public override String ToString()
        {
            return Description;
        }

        /// <summary>
        /// Description and InputConfig are ignored, and a null or non-descriptor argument returns
        /// false.
        /// </summary>
        public override Boolean Equals(Object obj)
        {
            VideoSourceDescriptor vsd = obj as VideoSourceDescriptor;
            if(vsd == null)
            {
                return false;
            }

            return SourceType == vsd.SourceType;
        }

        /// <summary>
        /// Hashes the same field Equals compares, so equal descriptors always land in the same hash
        /// bucket.
        /// </summary>
        public override Int32 GetHashCode()
        {
            return SourceType.GetHashCode();
        }

    }

    public class StreamProtocolDescriptor
    {
        public String Description { get; private set; }
        public EnumStreamProtocol StreamProtocol { get; private set; }

        public StreamProtocolDescriptor(String desc, EnumStreamProtocol streamProtocol)
        {
            Description = desc;
            StreamProtocol = streamProtocol;
        }

        public override String ToString()
        {
            return Description;
        }

        /// <summary>
        /// Matches on StreamProtocol alone and ignores Description, as VideoSourceDescriptor.Equals
        /// does.
        /// </summary>
        public override Boolean Equals(Object obj)
        {
            StreamProtocolDescriptor vsd = obj as StreamProtocolDescriptor;
            if (vsd == null)
            {
                return false;
            }

            return StreamProtocol == vsd.StreamProtocol;
        }

        public override Int32 GetHashCode()
        {
            return StreamProtocol.GetHashCode();
        }

    }
}
