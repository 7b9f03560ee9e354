/*
 * Plain data classes for the make/model reply: MMCResult holds a status and a list of MMCResponse,
 * each with an image record and MMCLabel entries. The HTTP path fills them from the server's JSON,
 * while the TCP path builds one by hand.
 */
using System;
using System.Collections.Generic;

namespace MMC 
{
    [Serializable]
    public class MMCImage
    {
        public string _user;
        public string _detector;
        public string _mode;
        public string _imageId;
        public string OBJECT_FOUND_STATUS;
    }

    [Serializable]
    public class MMCLabel
    {
        /// <summary>
        /// The connector reads Category and Confidence from the color reply, while make, model,
        /// ColorCategory and ColorConfidence carry the merged result.
        /// </summary>
        public string Category;
        public string Confidence;
        public string LabelID;
        public string catid;
        public string catFrequency;
        public string partition;
        public string detector_type;
        public string year_range;
        public string label_id;
        public string s_year;
        public string l_year;
        public List<string> PATH;
        public string model;
        public List<string> years;
        public string CategoryId;
        public string make;
        public string ColorCategory;
        public string ColorConfidence;
    }

    [Serializable]
    public class MMCResponse
    {
        public MMCImage image;
        public List<MMCLabel> labels;
    }

    [Serializable]
    public class MMCResult
    {
        public string status;
        public List<MMCResponse> response;
    }
}
