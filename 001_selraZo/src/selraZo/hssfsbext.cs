/*
 * Holds the shared constants, interop declarations and small types for extracting text from
 * presentations. The constants cover file extensions, long-path prefixes, output XML names,
 * name-value keys, and the Open XML URIs and XPath strings used to find SmartArt text.
 * waitStopEvent blocks its calling thread until a named global event is signalled, then sets the
 * static stopExtracting flag. That flag is the only mutable state in the class.
 */
using System;

namespace selraZo
{
	struct ExtractResult
	{
		public string Text { get; set; }
		public string Status { get; set; }
	}

	public static class globs
	{
		public const string MSG_OK = "OK";
		public const string EXT_THUMB = ".png";
		public const string EXT_PPT = ".ppt";
		public const string EXT_PPS = ".pps";
		// A path under the network root: this prefix is dropped before ROOT_UNC goes in front.
		public const string WNP_PREFIX = @"\\";
		/// <summary>
		/// The Win32 long-path form for network shares.
		/// </summary>
		public const string ROOT_UNC = @"\\?\UNC";
		// The Win32 long-path prefix, which lets a path run past MAX_PATH.
		public const string LONG_PATH_PREFIX = @"\\?\";

		public const string XML_ROOT = "presentation";
		public const string XML_SLIDE = "slide";
		public const string XML_POSITION = "position";
		public const string XML_ID = "id";
		public const string XML_TEXT = "text";
		public const string XML_NOTES = "notes";
		public const string XML_THUMB = "thumb";
		public const string XML_THUMB_SMALL = "thumb_small";
		public const string XML_ATTR_PATH = "path";
		public const string XML_ATTR_STATUS = "status";
		public const string XML_ATTR_AUTHOR = "author";
		public const string XML_ATTR_CATEGORY = "category";
		public const string XML_ATTR_COMMENTS = "comments";
		public const string XML_ATTR_COMPANY = "company";
		public const string XML_ATTR_KEYWORDS = "keywords";
		public const string XML_ATTR_MANAGER = "manager";
		public const string XML_ATTR_CONTENTSTATUS = "contentstatus";
		public const string XML_ATTR_SUBJECT = "subject";
		public const string XML_ATTR_TITLE = "title";

		public const string NV_KEY_POSITION = "position";
		public const string NV_KEY_ID = "id";
		public const string NV_KEY_TEXT = "text";
		public const string NV_KEY_NOTESTEXT = "notestext";

		/// <summary>
		/// Open XML relationship type URIs; REL_DIAGDATA marks the link from a slide part to its
		/// SmartArt diagram data part.
		/// </summary>
		public const string REL_OFFICE_DOC = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument";
		public const string REL_SLIDE = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/slide";
		public const string REL_DIAGDATA = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/diagramData";
		/// <summary>
		/// Bound to the p prefix in the XPath strings below, and NS_A_MAIN to the a prefix.
		/// </summary>
		public const string NS_A_P = "http://schemas.openxmlformats.org/presentationml/2006/main";
		public const string NS_A_MAIN = "http://schemas.openxmlformats.org/drawingml/2006/main";
		public const string NS_RELS = "http://schemas.openxmlformats.org/officeDocument/2006/relationships";
		// The prefix under which NS_RELS_DGRAM is registered for the XPath expressions below.
		public const string NS_DGRAM = "dgm";
		public const string NS_RELS_DGRAM = "http://schemas.openxmlformats.org/drawingml/2006/diagram";
		/// <summary>
		/// Selects every graphicFrame holding dgm:relIds, which marks a SmartArt frame; the p, a
		/// and dgm prefixes must be registered in the namespace manager first.
		/// </summary>
		public const string XPATH_DGRM = "//p:graphicFrame[a:graphic/a:graphicData/dgm:relIds]";
		public const string XPATH_GRAPHIC = "a:graphic";
		public const string XPATH_GRAPHIC_DATA = "a:graphicData";
		public const string XPATH_REL_IDS = "dgm:relIds";
		/// <summary>
		/// Matches every a:t text run at any depth.
		/// </summary>
		public const string XPATH_TXT = "//a:t";
		/// <summary>
		/// The dgm:relIds attribute whose value is the relationship id of the diagram data part.
		/// </summary>
		public const string ATTR_DM = "dm";

		[System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint = "CreateEvent")]
		public static extern IntPtr CreateEvent(IntPtr eventAttributes,
						bool manualReset,
						bool initialState,
						string name);

		[System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint = "WaitForSingleObject")]
		public extern static long WaitForSingleObject(IntPtr handle,
					uint timeOut);

		[System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint = "CloseHandle")]
		public static extern IntPtr CloseHandle(IntPtr handle);

		/// <summary>
		/// Starts false and is set to true only by waitStopEvent, never reset.
		/// </summary>
		public static bool stopExtracting;

		public static void waitStopEvent()
		{
			// Auto-reset and initially unsignalled. The Global\ prefix gives every session one
			// shared name, and a call on an existing event returns a handle to it.
			IntPtr ev = globs.CreateEvent(IntPtr.Zero, false, false, @"Global\sbexteventMSPub");

			// Wait until the event is signalled
			uint dwTimeout = UInt32.MaxValue; // infinite
			// The return value is ignored, and this wait consumes the auto-reset signal.
			globs.WaitForSingleObject(ev, dwTimeout);

			// Stop extracting any further files
			stopExtracting = true;
		}
	}

	/// <summary>
	/// Both methods take a path, a root string and a width, and return a byte array.
	/// </summary>
	public interface IExtract1
	{
		byte[] extractppt(string path, string thRoot, float full_width);
		byte[] extractpptx(string path, string thRoot, float full_width);
	}
}
