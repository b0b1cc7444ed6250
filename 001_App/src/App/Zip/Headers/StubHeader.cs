/*
 * Subclasses EntryHeader with only an empty public constructor, adding no behavior.
 */
namespace App.Zip.Headers
{
	internal class StubHeader : EntryHeader
	{
		public StubHeader()
		{
		}
	}
}
