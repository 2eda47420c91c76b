/*
 * Bundles a float array and a text string into one value.
 */
namespace selraZo
{
	struct SmartArtEntry
	{
		public float[] OffExt { get; set; }
		public string sText { get; set; }
    }
}
