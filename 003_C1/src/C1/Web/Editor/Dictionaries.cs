using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Design;
using C1.Util.Localization;

namespace C1.Web.Editor {
	#region --- SpellDictionaryBase

	/// <summary>
	/// Provides a base class for specialized spell-checking dictionaries. When you create a new type of
	/// spell-checking dictionary, you can either implement the <see cref="ISpellDictionary"/> interface,
	/// or derive from this class.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public abstract class SpellDictionaryBase : ISpellDictionary {
		/// <summary>
		/// Stores the name of the file containing the dictionary.
		/// </summary>
		protected string m_fileName;

		/// <summary>
		/// Holds major dictionary state.
		/// </summary>
		protected DictionaryState m_state;

		/// <summary>
		/// Stores whether this dictionary is enabled (on) or disabled (off)
		/// for look-up (Contains).
		/// </summary>
		/// <remarks>
		/// True or False only tell whether the dictionary object is prepared
		/// to do look-ups; it does not tell whether a dictionary has actually
		/// been loaded.
		/// </remarks>
		protected bool m_enabled;

		/// <summary>
		/// Store the current instance of the C1SpellChecker control.
		/// </summary>
		protected C1SpellChecker m_spell;

		/// <summary>
		/// Reads the dictionary file and loads its entries into the dictionary
		/// data structure.
		/// </summary>
		/// <returns>True if the dictionary is successfully loaded; otherwise,
		/// False.</returns>
		protected abstract bool Load();

		/// <summary>
		/// Search this dictionary for the given word.
		/// </summary>
		/// <param name="word">Word to look for.</param>
		/// <returns>True if found; otherwise, False.</returns>
        /// <remarks>
        /// If the search is case-sensitive or not will depend on the type used to create 
        /// this dictionary.
        /// </remarks>
		public abstract bool Contains(string word);

		internal SpellDictionaryBase(C1SpellChecker spell) {
			m_spell = spell;
			m_enabled = true;
			m_fileName = string.Empty;
		}

		/// <summary>
		/// Gets or sets the name of the file that contains the dictionary.
		/// </summary>
		[DefaultValue("")]
		public virtual string FileName {
			get { return m_fileName; }
			set { m_fileName = value; }
		}

		/// <summary>
		/// Gets or sets a value that turns this dictionary on or off. When Enabled is False,
		/// the dictionary is not queried for a word.
		/// </summary>
		/// <remarks>Default value is True.</remarks>
		[DefaultValue(true)]
		public virtual bool Enabled {
			get { return m_enabled; }
			set { m_enabled = value; }
		}

		/// <summary>
		/// Gets the current state of the dictionary's loading mechanism.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public DictionaryState State {
			get { return m_state; }
			set { m_state = value; }
		}

		/// <summary>
		/// Returns a value that indicates whether the dictionary has been loaded. If it has 
		/// not been loaded, its data is read in from the file specified by <see cref="FileName"/>.
		/// </summary>
		/// <returns>True if the dictionary has been loaded; False if the load attempt fails.</returns>
		public bool EnsureLoaded() {
			if (State == DictionaryState.Empty && Enabled) {
				// Loading is skipped in the designer, so the state stays Empty and the result is
				// false there.
				if (m_spell.Site == null || !m_spell.Site.DesignMode)
					return Load();
			}
			return (State == DictionaryState.Loaded) && Enabled;
		}

		/// <summary>
		/// Returns a string representation of the current spell dictionary.
		/// </summary>
		public override string ToString() {
			// An empty file name shows as the built-in dictionary label.
			return string.Format("({0})", string.IsNullOrEmpty(FileName) ? "en-US Dictionary" : FileName);
		}

		/// <summary>
		/// Gets the file name and searches for an existing file in the executable folder, 
		/// the assembly folder and the system folder.
		/// </summary>
		/// <param name="mustExist">A <see cref="Boolean"/> indicating whether the file must exist.</param>
		/// <returns>A string representing the file name and path.</returns>
		protected string GetFileName(bool mustExist) {
			// See if we can find the specified file
			string file = FileName;

			if (string.IsNullOrEmpty(file)) {
				return string.Empty;
			}

			// A rooted path is used as given; relative names are tried in the startup folder, then
			// the assembly folder, then the system folder.
			if (Path.IsPathRooted(file)) {
				// Absolute path specified, so if we can find it use it...
				return mustExist && !File.Exists(file) ? string.Empty : file;
			}

            string appDir = Application.StartupPath;
			string path = Path.Combine(appDir, file);
			// When mustExist is false, the first candidate, the startup folder path, is returned
			// without any check.
			if (!mustExist || File.Exists(path)) {
				return path;
			}

            // Could be running from a web server
            appDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().CodeBase);
            if (appDir.StartsWith(@"file:\", StringComparison.OrdinalIgnoreCase))
            {
                // CodeBase is a file URI; once the directory is taken, the "file:\" prefix (six
                // characters) is removed to leave a plain path.
                appDir = appDir.Substring(6);
            }

			path = Path.Combine(appDir, file);
			if (!mustExist || File.Exists(path)) {
				return path;
			}

			appDir = Environment.SystemDirectory;
			path = Path.Combine(appDir, file);
			if (!mustExist || File.Exists(path)) {
				return path;
			}
			return string.Empty;
		}
	}
	#endregion

	#region --- SpellDictionary
	/// <summary>
	/// Implements a spell-checking dictionary using an indexed hash algorithm to store, maintain, and look up words.
	/// </summary>
	public class SpellDictionary : SpellDictionaryBase {
		private const string DEFAULT_FILE = "";

		internal string password;
		internal WordHashDictionary wordStore;

		internal List<string> suffixes;
		internal List<string> prefixes;

		internal SpellDictionary(C1SpellChecker spell)
			: base(spell) {
			suffixes = new List<string>();
			// Words ending in "'s" are found through their stem, as the remarks on Contains
			// describe.
			suffixes.Add("'s");
			prefixes = new List<string>();

			Enabled = true;
			FileName = DEFAULT_FILE;
			Password = string.Empty;
		}

		#region --- Properties

		/// <summary>
		/// Gets or sets the name of the file that contains the dictionary.
		/// </summary>
		[Description("Gets or sets the name of the file that contains the dictionary.")]
		[DefaultValue("")]
		public override string FileName {
			get { return base.FileName; }
			set {
				if (FileName != value) {
					base.FileName = value;
					// A new file name resets the state and drops the word store, so the next
					// lookup reloads.
					State = DictionaryState.Empty;
					wordStore = null;
				}
			}
		}

		/// <summary>
		/// Sets the password needed to load password-protected dictionaries.
		/// </summary>
		[Description("Sets the password needed to load password-protected dictionaries.")]
		[DefaultValue("")]
		public virtual string Password {
			get { return password; }
			set {
				if (password != value) {
					password = value;
					// A new password also forces a reload, because the store built with the old
					// password is no longer valid.
					m_state = DictionaryState.Empty;
					wordStore = null;
				}
			}
		}

		/// <summary>
		/// Gets number of words in this hash-coded dictionary.
		/// </summary>
		[Browsable(false)]
		public int WordCount {
			get {
				if (null == wordStore) {
					return 0;
				}

				return wordStore.Count;
			}
		}
		#endregion

		/// <summary>
		/// Searches this dictionary for the given word.
		/// </summary>
		/// <param name="word">Word to search for.</param>
		/// <remarks>Following are some examples of how this method works.
		/// Assume that "badword" is in the dictionary.
		/// Contains("badword") will return True.
		/// Contains("badword's") will return True if we've added the dictionary default.
		/// Contains("badwords") will return False.
		/// </remarks>
		/// <returns>True if the specified word is found; otherwise, False.</returns>
		public override bool Contains(string word) {
			if (!EnsureLoaded()) {
				return false;
			}
			if (string.IsNullOrEmpty(word)) {
				return true;
			}

			if (wordStore.ContainsWord(word)) {
				return true;
			}

			bool changed = false;

			// Normalize backticks to apostrophes
			if (word.IndexOf('`') > -1) {
				// Backticks and curly quotes are mapped to apostrophes, so "don`t" and "don’t"
				// match "don't".
				word = word.Replace('`', '\'');
				changed = true;
			}

			// Normalize right single quotes to apostrophes
			if (word.IndexOf('’') > -1) {
				word = word.Replace('’', '\'');
				changed = true;
			}

			// Remove prefix
			foreach (string p in prefixes) {
				// At most one prefix and one suffix are removed, and the stem is looked up only
				// when something changed, so an unchanged word is not looked up twice.
				if (word.StartsWith(p, StringComparison.InvariantCultureIgnoreCase)) {
					word = word.Substring(p.Length);
					changed = true;
					break;
				}
			}

			// Remove suffix
			foreach (string s in suffixes) {
				if (word.EndsWith(s, StringComparison.InvariantCultureIgnoreCase)) {
					word = word.Substring(0, word.Length - s.Length);
					changed = true;
					break;
				}
			}

			return (changed && wordStore.ContainsWord(word));
		}

		/// <summary>
		/// Loads a dictionary from a file into memory using a hash-type structure, which is the fastest, smallest,
		/// and most efficient way to load and search dictionaries. The hash-type structure
		/// also comes in a password-protected form.
		/// </summary>
		protected override bool Load() {
			this.m_state = DictionaryState.Empty;
			this.wordStore = null;

			string file = this.GetFileName(true);
			// A name that cannot be found fails without loading. An empty name goes on with an
			// empty path, which is handed to the loader.
			if (!string.IsNullOrEmpty(this.FileName) && string.IsNullOrEmpty(file)) {
				this.m_state = DictionaryState.FileNotFound;
				return false;
			}

			// Loaded stores are cached by path across all instances in a static table, so they
			// share one word store. The cache key does not include the password.
			lock (_dictionaries) {
				if (_dictionaries.ContainsKey(file)) {
					// No need to reload every dictionary instance
					this.State = DictionaryState.Loaded;
					this.wordStore = _dictionaries[file];
					return true;
				}
			}

			this.wordStore = new WordHashDictionary(150000);

			this.m_state = this.wordStore.LoadDictionary(this, file, this.password);
			if (m_state == DictionaryState.Loaded) {
				// Only successful loads are cached, so a failed load is tried again next time.
				lock (_dictionaries) {
					_dictionaries[file] = wordStore;
				}
			}

			return (this.m_state == DictionaryState.Loaded);
		}

		private static Dictionary<string, WordHashDictionary> _dictionaries = new Dictionary<string, WordHashDictionary>();
	}
	#endregion

	#region --- SpellOptions
	/// <summary>
	/// Specifies spell-checking options. These options can be
	/// set using <see cref="C1SpellChecker.Options"/>.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class SpellOptions {
		private C1SpellChecker _spell;
		private IgnoreOptions _ignore;
		private bool _autoComplete;
		private int _maxSuggestions;
		private bool _splitWords;
		private TextureBrush _brush;
		private Color _foreColor;
		private DialogLanguage _dialogLanguage;

		internal SpellOptions(C1SpellChecker spell) {
			_spell = spell;
			_ignore = IgnoreOptions.Default;
			_autoComplete = true;
			// Suggestion count, auto-complete and split-words are stored here but are not read
			// anywhere in this class.
			_maxSuggestions = 6;
			_splitWords = true;
			_foreColor = Color.Red;
			_dialogLanguage = DialogLanguage.Automatic;
		}

		#region --- Properties

		/// <summary>
		/// Gets or sets types of word to ignore during the spell-check.
		/// </summary>
		[DefaultValue(IgnoreOptions.Default)]
		[Editor(typeof(CheckedListBoxEditor), typeof(UITypeEditor))]
		[C1Description("Ignore", "Gets or sets types of word to ignore during the spell-check.")]
		public IgnoreOptions Ignore {
			get { return _ignore; }
			set {
				if (_ignore != value) {
					_ignore = value;
				}
			}
		}

		/// <summary>
		/// Gets or sets the language used when displaying the built-in spell dialog.
		/// </summary>
		[C1Description("DialogLanguage", "Gets or sets the language used when displaying the built-in spell dialog.")]
		[DefaultValue(DialogLanguage.Automatic)]
		public DialogLanguage DialogLanguage {
			get { return _dialogLanguage; }
			set { _dialogLanguage = value; }
		}

		/// <summary>
		/// Returns a string representation of the spell-checking options.
		/// </summary>
		public override string ToString() {
			return "(SpellOptions)";
		}
		#endregion

		#region --- internals

		internal string DialogCultureString {
			get {
				switch (DialogLanguage) {
					case DialogLanguage.Automatic:
						// Use current culture
						return System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName;
					case DialogLanguage.Dutch:
						return "nl";
					case DialogLanguage.English:
						return "en";
					case DialogLanguage.French:
						return "fr";
					case DialogLanguage.German:
						return "de";
					case DialogLanguage.Italian:
						return "it";
					case DialogLanguage.Portuguese:
						return "pt";
					case DialogLanguage.Spanish:
						return "es";
				}
				// Any other value gives null.
				return null;
			}
		}
		#endregion
	}
	#endregion

	#region --- UserDictionary

	/// <summary>
	/// Provides user-level settings for spell-checking. 
	/// </summary>
	/// <remarks>
	/// The user dictionary is updated every time a word is added. The best way to load a user dictionary is to
	/// make this change at design time.
	/// </remarks>
	public class UserDictionary : SpellDictionaryBase {
		private const string DEFAULT_FILE = "Custom.dct";

		private CustomDictionary m_list;              // stores words
		private string m_fileNameFull;  // full pathname specified or derived
		private Exception m_exception;	// exception from save attempt

		internal UserDictionary(C1SpellChecker spell)
			: base(spell) {
			m_list = new CustomDictionary();

			FileName = DEFAULT_FILE;
		}

		/// <summary>
		/// Gets or sets the name of the file that contains the dictionary.
		/// </summary>
		[DefaultValue(DEFAULT_FILE)]
		[Description("Gets or sets the name of the file that contains the dictionary.")]
		public override string FileName {
			get { return base.FileName; }
			set {
				if (value != FileName) {
					base.FileName = value;
					// Setting the name reloads at once, and the resolved path does not have to
					// exist, so a later save can create the file.
					m_fileNameFull = GetFileName(false);
					Load();
				}
			}
		}

		/// <summary>
		/// Adds a word to the user dictionary.
		/// </summary>
		/// <returns>Boolean value indicating whether the word was added.</returns>
		/// <remarks>
		/// Unless you omit the file name, the new word is immediately stored in the named user dictionary.
		/// The best way to load a user dictionary is to make this change at design time.
		/// </remarks>
		public bool AddWord(string word) {
			if (m_list.AddWord(word)) {
                // Every change writes the whole list to the file; the return value reports the
                // in-memory change, not whether the save worked.
                Save(); // for a production app, you might want to call this more sparingly
				return true;
			}
			return false;
		}

		/// <summary>
		/// Removes a word from the user dictionary.
		/// </summary>
		/// <returns>Boolean value indicating whether the word was removed.</returns>
		/// <remarks>
		/// Unless you omit the file name, the newly deleted word is immediately stored in the named user dictionary.
		/// The best way to load a user dictionary is to make this change at design time.
		/// </remarks>
		public bool RemoveWord(string word) {
			if (m_list.ContainsKey(word)) {
				m_list.Remove(word);
                Save(); // for a production app, you might want to call this more sparingly
				return true;
			}
			return false;
		}

		/// <summary>
		/// Clears the user dictionary.
		/// </summary>
		/// <remarks>
		/// Unless you omit the file name, the newly deleted word is immediately updated in the named user dictionary.
		/// The best way to load a custom user dictionary is to make this change at design time.
		/// </remarks>
		public void Clear() {
			m_list.Clear();

            Save(); // for a production app, you might want to call this more sparingly
		}

		/// <summary>
		/// Explicitly saves dictionary contents to a file. When using the <see cref="C1SpellChecker"/>
		/// component, you will probably want to add this type of support in code as well, so that changes
		/// made by users are saved immediately.
		/// </summary>
		public bool Save() {
			m_exception = null;

			try {
				m_list.SaveToFile(m_fileNameFull);
			} catch (Exception e) {
				// A save failure is stored rather than thrown, and Save then returns false.
				m_exception = e;
			}

			return (m_exception == null);
		}

		/// <summary>
		/// Loads a dictionary (word list) from a file into memory using a list.
		/// </summary>
		protected override bool Load() {
			m_state = DictionaryState.Empty;
			m_list.Clear();
			m_fileNameFull = string.Empty;

			if (string.IsNullOrEmpty(FileName)) {
				// No name, so nothing to load
				return false;
			}

			string fname = GetFileName(false);
			// The path may point to a file that does not exist; the dictionary still ends up
			// marked Loaded.
			m_list.LoadFromFile(this, fname, null);

			m_fileNameFull = fname;
			m_state = DictionaryState.Loaded;

			return true;
		}

		/// <summary>
		/// Searches this dictionary for the given word.
		/// </summary>
		/// <param name="word">Word to search for.</param>
		public override bool Contains(string word) {
			// Try to load if not working
			if (!EnsureLoaded()) {
				return false;
			}

			if (string.IsNullOrEmpty(word)) {
				return true;
			}

			if (m_list.ContainsWord(word)) {
				return true;
			}

			return false;
		}
	}
	#endregion
}
