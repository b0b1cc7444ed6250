/*
 * Subclasses EntryHeader, adding no fields, overrides or logic beyond a public constructor.
 */
namespace App.Zip.Headers
{
	internal class PlainHeaderMarker : EntryHeader
	{
		public PlainHeaderMarker()
		{
		}
	}
}
