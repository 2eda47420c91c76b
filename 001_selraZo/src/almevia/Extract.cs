/*
 * Forwards ppt and pptx extraction through an interface to static extractor methods, and defines a
 * bytes-plus-status result type.
 */
namespace almevia
{
    /// <summary>
    /// As a struct, a default instance holds null for both fields.
    /// </summary>
    public struct CallResult
    {
        private byte[] rxml;
        private string status;
        public byte[] Rxml
        {
            get { return rxml; }
            set { rxml = value; }
        }
        public string Status
        {
            get { return status; }
            set { status = value; }
        }
    }

    public class Extract : selraZo.IExtract1
    {
        public byte[] extractppt(string path, string thRoot, float full_width)
        {
            // Forwards all arguments unchanged and returns the extractor's bytes.
            return selraZo.Extractor.extract(path, thRoot, full_width);
        }
        public byte[] extractpptx(string path, string thRoot, float full_width)
        {
            // Same forwarding, but to extractEx.
            return selraZo.Extractor.extractEx(path, thRoot, full_width);
        }
    }
}
