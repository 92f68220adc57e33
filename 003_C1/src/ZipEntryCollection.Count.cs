/// <summary>
/// The rest of the collection: the number of entries in the zip file.
/// </summary>
internal partial class ZipEntryCollection
{
	public int Count
	{
		get { return _zip.EntryList.Count; }
	}
}
