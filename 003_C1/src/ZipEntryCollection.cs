using System;
using System.Collections;
using System.Globalization;
using System.IO;

/// <summary>
/// Collection of files and folders in the compressed file.
/// </summary>
internal partial class ZipEntryCollection : ICollection
{
	#region Fields
	DictionaryFile _zip;

	#endregion

	#region Constructors
	/// <summary>
	/// Overloaded constructor. Hide the default constructor. 
	/// <see cref="ZipEntryCollection"/> constructor. 
	/// </summary>
	internal ZipEntryCollection(DictionaryFile zip)
	{
		_zip = zip;
	}
	#endregion
	#region Interface Implement
	bool ICollection.IsSynchronized
	{
		get { return _zip.EntryList.IsSynchronized; }
	}

	object ICollection.SyncRoot
	{
		get { return _zip.EntryList.SyncRoot; }
	}

	void ICollection.CopyTo(Array array, int index)
	{
		_zip.EntryList.CopyTo(array, index);
	}

	IEnumerator IEnumerable.GetEnumerator()
	{
		return _zip.EntryList.GetEnumerator();
	}

	int ICollection.Count
	{
		get { return _zip.EntryList.Count; }
	}
	#endregion
	#region Properties
	/// <summary>
	/// Gets item at index in collection.
	/// </summary>
	public ZipEntry this[int index]
	{
		get
		{
			return (ZipEntry)_zip.EntryList[index];
		}
	}

	/// <summary>
	/// Gets <see cref="ZipEntry"/> for entryName. 
	/// </summary>
	/// <param name="entryName">Name of contained file or directory. 
	/// Each directory must be separated with slash. For example: 
	/// "folder1/folder2/file_name.extension".
	/// </param>
	public ZipEntry this[string entryName]
	{
		get
		{
			int index = IndexOfName(entryName);
			if (index >= 0)
			{
				return this[index];
			}
			return null;
		}
	}
	#endregion
	#region Methods
	/// <summary>
	/// Gets existing of specified entry.
	/// </summary>
	/// <param name="entryName">Name of contained file or directory. 
	/// Each directory must be separated with slash. For example: 
	/// "folder1/folder2/file_name.extension".
	/// </param>
	public bool Contains(string entryName)
	{
		if (IndexOfName(entryName) >= 0)
		{
			return true;
		}
		return false;
	}
	/// <summary>
	/// Gets existing of specified entry.
	/// </summary>
	/// <param name="entry">The <see cref="ZipEntry"/></param>
	public bool ContainsEntry(ZipEntry entry)
	{
		if (IndexOf(entry) >= 0)
		{
			return true;
		}
		return false;
	}
	/// <summary>
	/// Gets zero-base index of specified entry.
	/// </summary>
	/// <param name="entryName">Name of contained file or directory. 
	/// Each directory must be separated with slash. For example: 
	/// "folder1/folder2/file_name.extension".
	/// </param>
	/// <returns>Zero-based index or negative -1 value if not found.</returns>
	public int IndexOfName(string entryName)
	{
		// The comparison ignores case, so only the first entry that differs only in case can be
		// found.
		for (int i = 0; i < Count; i++)
		{
			string name = this[i].GetFileName();
			if (string.Compare(entryName, name,
				true, CultureInfo.InvariantCulture) == 0)
			{
				return i;
			}
		}
		return -1;
	}
	/// <summary>
	/// Gets zero-base index of specified entry in collection.
	/// </summary>
	/// <param name="entry">The <see cref="ZipEntry"/></param>
	public int IndexOf(ZipEntry entry)
	{
		return _zip.EntryList.IndexOf(entry);
	}
	/// <summary>
	/// Adds a file to the zip file.
	/// </summary>
	public void AddFile(string fileName)
	{
		AddFileWithLevels(fileName, 0);
	}
	/// <summary>
	/// Adds several files to the zip file.
	/// </summary>
	public void AddFiles(string[] fileNames)
	{
		foreach (string fileName in fileNames)
		{
			AddFileWithLevels(fileName, 0);
		}
	}
	/// <summary>
	/// Adds a file keeping the given number of parent folders in the entry name.
	/// </summary>
	public void AddFileWithLevels(string fileName, int levels)
	{
		string entryName = BuildEntryName(fileName, levels);
		AddFileAs(fileName, entryName);
	}
	/// <summary>
	/// Adds a file to the zip file under the given entry name.
	/// </summary>
	public void AddFileAs(string fileName, string entryName)
	{
		string message;
		// The comparison ignores case, which matches paths on Windows file systems.
		if (string.Compare(fileName, _zip.FileName, true, CultureInfo.InvariantCulture) == 0)
		{
			message = C1.Util.Localization.C1Localizer.GetString("Can't add a zip file to itself.");
			throw new ArgumentException(message);
		}
		bool isFile = File.Exists(fileName);
		// Directory.Exists is checked only when no file exists, so a path is never taken as both.
		bool isDirectory = !isFile && Directory.Exists(fileName);
		if (!isFile && !isDirectory)
		{
			string notFound = C1.Util.Localization.C1Localizer.GetString("File not found: '{0}'.");
			notFound = string.Format(notFound, fileName);
			throw new FileNotFoundException(notFound);
		}
		_zip.AddFile(fileName, entryName);
	}
	/// <summary>
	/// Adds the content of a stream under the given entry name.
	/// </summary>
	public void AddStream(Stream stream, string entryName)
	{
		_zip.AddStream(stream, entryName);
	}
	/// <summary>
	/// Adds all files of a directory and its subdirectories.
	/// </summary>
	public void AddDirectory(string path)
	{
		AddDirectory(path, "*.*", true, 0);
	}
	/// <summary>
	/// Adds the files of a directory and its subdirectories that match the pattern.
	/// </summary>
	public void AddDirectory(string path, string searchPattern)
	{
		AddDirectory(path, searchPattern, true, 0);
	}
	/// <summary>
	/// Adds the files of a directory that match the pattern.
	/// </summary>
	public void AddDirectory(string path, string searchPattern, bool recursive)
	{
		AddDirectory(path, searchPattern, recursive, 0);
	}
	private void AddDirectory(string path, string searchPattern, bool recursive, int levels)
	{
		string[] files = Directory.GetFiles(path, searchPattern);
		string[] directories = Directory.GetDirectories(path);
		// A folder below the top level with no matching files and no subfolders is still added, so
		// empty folders are kept in the archive.
		if (files.Length == 0 && directories.Length == 0 && levels > 0)
		{
			AddFileWithLevels(path, levels - 1);
		}
		foreach (string file in files)
		{
			AddFileWithLevels(file, levels);
		}
		if (recursive)
		{
			foreach (string directory in directories)
			{
				// Each level of nesting adds one parent folder to the entry names below it.
				AddDirectory(directory, searchPattern, true, levels + 1);
			}
		}
	}
	/// <summary>
	/// Extracts all entries to the given folder.
	/// </summary>
	public void ExtractAll(string destination)
	{
		string entryName, directory, fileName;
		// Appending "." and normalizing with a trailing separator stops a sibling folder such as
		// "out2" from matching the prefix "out".
		string basePath = Path.GetFullPath(Path.Combine(destination, "."));
		if (!basePath.EndsWith(Path.DirectorySeparatorChar.ToString()))
		{
			basePath += Path.DirectorySeparatorChar;
		}
		foreach (ZipEntry entry in (IEnumerable)this)
		{
			entryName = entry.GetFileName();
			directory = Path.Combine(destination, Path.GetDirectoryName(entryName));
			fileName = Path.GetFileName(entryName);
			string fullTarget = Path.GetFullPath(Path.Combine(directory, fileName));
			// Entries whose names contain ".." or rooted paths resolve outside the destination and
			// are rejected before anything is written.
			if (!fullTarget.StartsWith(basePath, StringComparison.OrdinalIgnoreCase))
			{
				string message = C1.Util.Localization.C1Localizer.GetString("Entry path is outside the destination folder.");
				throw new ZipException(message, entryName);
			}
			if (!Directory.Exists(directory))
			{
				Directory.CreateDirectory(directory);
			}
			ExtractEntry(entry.GetFileName(), Path.Combine(directory, fileName));
		}
	}
	/// <summary>
	/// Removes the entry at the given index.
	/// </summary>
	public void RemoveAt(int index)
	{
		_zip.RemoveEntryAt(index);
	}
	/// <summary>
	/// Removes the entry with the given name.
	/// </summary>
	public void Remove(string entryName)
	{
		// An unknown name gives index -1, which is passed on to the owner's Remove.
		RemoveAt(IndexOfName(entryName));
	}
	/// <summary>
	/// Removes the entries at the given indexes.
	/// </summary>
	public void RemoveIndexes(int[] indexes)
	{
		_zip.RemoveEntries(indexes);
	}
	/// <summary>
	/// Removes the entries with the given names.
	/// </summary>
	public void RemoveNames(string[] entryNames)
	{
		int[] indexes = new int[entryNames.Length];
		for (int i = 0; i < entryNames.Length; i++)
		{
			// Unknown names add -1 to the index list, which is passed on as it is.
			indexes[i] = IndexOfName(entryNames[i]);
		}
		RemoveIndexes(indexes);
	}
	/// <summary>
	/// Extracts the entry at the given index to a file.
	/// </summary>
	public void ExtractEntry(int index, string fileName)
	{
		if (string.Compare(fileName, _zip.FileName, true, CultureInfo.InvariantCulture) == 0)
		{
			string message = C1.Util.Localization.C1Localizer.GetString("Can't extract entry over parent zip file.");
			throw new ArgumentException(message, fileName);
		}
		// Also catches -1 from failed name lookups in the overloads that look up names.
		if (index < 0 || index >= Count)
		{
			string message = C1.Util.Localization.C1Localizer.GetString("Invalid index or entry name.");
			throw new IndexOutOfRangeException(message);
		}
		_zip.ExtractEntryAt(index, fileName);
	}
	/// <summary>
	/// Extracts the entry with the given name to a file.
	/// </summary>
	public void ExtractEntry(string entryName, string fileName)
	{
		ExtractEntry(IndexOfName(entryName), fileName);
	}
	/// <summary>
	/// Extracts the entry at the given index next to the zip file.
	/// </summary>
	public void ExtractEntry(int index)
	{
		// Without a zip file name the entry is extracted into the current directory.
		string fileName = _zip.FileName.Length > 0 ? Path.GetDirectoryName(_zip.FileName) : string.Empty;
		if (fileName.Length > 0)
		{
			fileName = string.Concat(fileName, Path.DirectorySeparatorChar);
		}
		fileName += Path.GetFileName(_zip.Entries[index].GetFileName());
		ExtractEntry(index, fileName);
	}
	/// <summary>
	/// Extracts the entry with the given name next to the zip file.
	/// </summary>
	public void ExtractEntry(string entryName)
	{
		ExtractEntry(IndexOfName(entryName));
	}
	/// <summary>
	/// Opens a stream for the entry with the given name.
	/// </summary>
	public Stream OpenEntry(string entryName, bool create)
	{
		return _zip.OpenEntry(entryName, create);
	}
	/// <summary>
	/// Builds the entry name of a file keeping the given number of parent folders.
	/// </summary>
	internal static string BuildEntryName(string fileName, int levels)
	{
		string entryName = Path.GetFileName(fileName);
		DirectoryInfo directory = new DirectoryInfo(fileName);
		for (int i = 0; i < levels; i++)
		{
			// Each pass prepends one parent folder name. For example, with levels 1 "C:\a\b\f.txt"
			// gives "b\f.txt", which NormalizeZipEntryName later turns into "b/f.txt".
			entryName = string.Format("{0}{1}{2}", directory.Parent.Name, Path.DirectorySeparatorChar, entryName);
			directory = directory.Parent;
		}
		return entryName;
	}
	#endregion
}
