/*
 * Holds one image buffer with its size, pixel format, timestamps and a validity flag. SetInfo
 * fills every field and rechecks validity against the buffer length. Transfer hands the buffer to
 * another frame and empties this one, so one array moves between frames instead of being copied.
 */
using System;

namespace TorneRo
{
    public class VideoFrame
    {
        public VideoFrame()
        {
            Image = null;
            Width = 0;
            Height = 0;
            _timestamp = 0;
            IsValid = false;
            ReferenceTime = 0;
            Subtype = Guid.Empty;
        }

        public void SetInfo(Byte[] imgData, int width, int height, long timeStamp, bool isValid, long referenceTime, Guid subtype, bool isUtc)
        {
            Image = null;
            Image = imgData;
            Width = width;
            Height = height;
            _timestamp = timeStamp;
            IsValid = isValid;
            ReferenceTime = referenceTime;
            Subtype = subtype;
            IsUtc = isUtc;

            // The caller's flag can only be lowered here. A null buffer, or a Y800 or BGR24 buffer
            // whose length does not match, marks the frame invalid, while other subtypes keep the
            // flag as given; for example, a 640x480 BGR24 frame needs 921,600 bytes.
            if (IsValid)
            {
                if (imgData == null)
                {
                    IsValid = false;
                }
                else
                {
                    if (subtype == VideoFormatGuid.Y800)
                    {
                        IsValid = Width * Height == Image.Length;
                    }
                    else if (subtype == VideoFormatGuid.BGR24)
                    {
                        IsValid = Width * Height * 3 == Image.Length;
                    }
                }
            }
        }

        /// <summary>
        /// The array reference is passed, not copied, and afterwards this frame has no image and is
        /// invalid, though Width, Height and the timestamps remain.
        /// </summary>
        public void Transfer(VideoFrame other)
        {
            other.SetInfo(Image, Width, Height, _timestamp, IsValid, ReferenceTime, Subtype, IsUtc);
            Image = null;
            IsValid = false;
            Subtype = Guid.Empty;
        }

        public Byte[] Image 
        { 
            get; 
            private set; 
        }

        public Int32 Width 
        { 
            get; 
            private set;
        }

        public Int32 Height
        {
            get;
            private set;
        }

        public Int64 Timestamp
        {
            get
            {
                // When IsUtc is set, the stored value is read as milliseconds of DateTime ticks (1
                // ms = 10,000 ticks), shifted to local time on every read and returned in
                // milliseconds again.
                if(!IsUtc)
                    return _timestamp;
                else {
                    DateTime dN = new DateTime(_timestamp * 10000, DateTimeKind.Utc);
                    dN = dN.ToLocalTime();

                    return dN.Ticks / 10000;
                }
            }

            set
            {
                _timestamp = value;
            }
        }

        public Boolean IsValid
        { 
            get; 
            set; 
        }

        public Int64 ReferenceTime
        {
            get;
            private set;
        }

        public Guid Subtype
        {
            get;
            private set;
        }

        public Boolean IsUtc {
            get;
            private set;
        }


        private long _timestamp;
    }
}
