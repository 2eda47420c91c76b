using System;
using System.Drawing;
using System.Runtime.InteropServices;
using ApplicationException = System.ApplicationException;
using Bitmap = System.Drawing.Bitmap;
using Color = System.Drawing.Color;
using Rectangle = System.Drawing.Rectangle;
using NLog;

namespace selraZo
{
	struct ExtractResult
	{
		public string Text { get; set; }
		public string Status { get; set; }
	}

	public static class globs
	{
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
		/// Set once by waitStopEvent and never reset; extraction loops check it before starting
		/// another file.
		/// </summary>
		public static bool stopExtracting;

		public static void waitStopEvent()
		{
			// The "Global\" prefix puts the event in the session-wide namespace, so another
			// process in any session can open the same name and signal it. Auto-reset, initially
			// unsignalled.
			IntPtr ev = globs.CreateEvent(IntPtr.Zero, false, false, @"Global\sbexteventMSPub");

			// Wait until the event is signalled
			uint dwTimeout = UInt32.MaxValue; // infinite
			// Blocks the calling thread indefinitely, so run this on a background thread; the
			// handle is never closed here.
			globs.WaitForSingleObject(ev, dwTimeout);

			// Stop extracting any further files
			stopExtracting = true;
		}
	}

	public interface IExtract1
	{
		byte[] extractppt(string path, string thRoot, float full_width);
		byte[] extractpptx(string path, string thRoot, float full_width);
	}
}
