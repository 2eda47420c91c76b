namespace selraZo.Properties
{
    /// <summary>
    /// The library's settings: keys of the slide entries and the statuses written to the reply.
    /// </summary>
    internal sealed class Settings
    {
        public static readonly Settings Default = new Settings();

        /// <summary>Key of the large thumbnail's path, relative to the thumbnail root.</summary>
        public string VAL_KEY_ABS
        {
            get { return "thumb"; }
        }

        /// <summary>Key of the small thumbnail's path, relative to the thumbnail root.</summary>
        public string VAL_KEY_SMALL
        {
            get { return "thumb_small"; }
        }

        public string VAL_OK
        {
            get { return "OK"; }
        }

        public string VAL_EMPTY
        {
            get { return ""; }
        }

        /// <summary>The status of a shape read without a problem: the one globs holds.</summary>
        public string MSG_OK
        {
            get { return globs.MSG_OK; }
        }

        /// <summary>Key of a slide's notes text: the one the reply is written from.</summary>
        public string PPTATTRIB_NOTES
        {
            get { return globs.NV_KEY_NOTESTEXT; }
        }
    }
}
