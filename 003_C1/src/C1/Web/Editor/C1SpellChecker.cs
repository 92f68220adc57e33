using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using System.Windows.Forms;
using C1.Util.Localization;

namespace C1.Web.Editor
{
	/// <summary>
	/// Represents a method that handles the <see cref="C1SpellChecker.AutoReplace"/> event.
	/// </summary>
	/// <param name="sender">Value representing the object that is calling this method.</param>
	/// <param name="e"><see cref="AutoReplaceEventArgs"/> that contains information about the spelling error.</param>
	public delegate void AutoReplaceEventHandler(object sender, AutoReplaceEventArgs e);

	/// <summary>
	/// Represents a method that handles the <see cref="C1SpellChecker.BadWordFound"/> event.
	/// </summary>
	/// <param name="sender">Value representing the object that is calling this method.</param>
	/// <param name="e"><see cref="BadWordEventArgs"/> that contains information about the spelling error.</param>
	public delegate void BadWordEventHandler(object sender, BadWordEventArgs e);

	/// <summary>
	/// Provides spell-checking services.
	/// </summary>
	/// <remarks>
	/// <para>Use the <see cref="C1SpellChecker.CheckText(string)"/> method to find the spelling errors in a string,
	/// and <see cref="C1SpellChecker.GetSuggestions(string)"/> to get suggested spellings for a word.</para>
	/// 
	/// <para>
	/// This class can handle two types of spell-checking dictionaries: 
	/// <list type="number">
	/// <item> A binary hash-coded dictionary. These dictionaries are fast, accurate, and compact, which makes it possible to 
	/// use large ones (100,000 words)
	/// without noticeable delays. This type of spell-checking dictionary is normally
	/// accessed though the <see cref="MainDictionary"/>
	/// object. </item>
	/// <item>User dictionaries that contain simple lists of words (normally a few hundred). 
	/// This type of spell-checking
	/// dictionary can be modified by the user to accommodate jargon, specific brand names, or other terms not 
	/// found in the default spell-checking dictionary. Use <see cref="UserDictionary"/> class to work with user dictionaries.</item>
	/// </list>
	/// </para>
	/// </remarks>
	/// <seealso cref="SpellDictionary"/>
	/// <seealso cref="UserDictionary"/>
	/// <seealso cref="WordList"/>
	public class C1SpellChecker : Component, ISupportInitialize
	{
		private SpellDictionary _dictMain;
		private UserDictionary _dictUser;
		private ISpellDictionary _dictCustom;
		private ISpellParser _parser;
		private SpellOptions _options;
		private SpellSuggester _suggester;

		private bool _initializing;
		private WordList _ignore;
		private WordDictionary _autoReplace;
		private char[] _urlChars;

		/// <summary>
		/// Initializes a new instance of the <see cref="C1SpellChecker"/> class.
		/// </summary>
		public C1SpellChecker()
		{
			Init();
		}

		void ISupportInitialize.BeginInit()
		{
			// Between BeginInit and EndInit, Enabled reports false, so no dictionary loads while
			// the properties are still being set.
			_initializing = true;
		}

		void ISupportInitialize.EndInit()
		{
			_initializing = false;
		}

		private void Init()
		{
			// The following array contains characters that indicate that a word is a URL.
			if (_urlChars == null)
				_urlChars = ":\\/.?=".ToCharArray();

			// Initialize the lists and dictionaries.
			_ignore = new WordList(this);
			_autoReplace = new WordDictionary();
			_options = new SpellOptions(this);
			_suggester = new SpellSuggester(this);
			_dictMain = new SpellDictionary(this);
			_dictUser = new UserDictionary(this);
		}

		#region Properties

		/// <summary>
		/// Gets a value that indicates whether the main spelling dictionary has been loaded.
		/// </summary>
		[Browsable(false)]
		[C1Description("Enabled", "Gets a value that indicates whether the main spelling dictionary has been loaded.")]
		public bool Enabled
		{
			get
			{
				// Enabled also loads the main dictionary on first access, so reading it can take
				// time.
				if (_initializing || DesignMode) return false;
				return _dictMain.EnsureLoaded();
			}
		}

		/// <summary>
		/// Gets a <see cref="SpellOptions"/> object that specifies spell-checking options.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[C1Description("Options", "Gets a SpellOptions object that specifies spell-checking options.")]
		public SpellOptions Options
		{
			get { return _options; }
		}

		/// <summary>
		/// Gets the main dictionary used for spell-checking.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[C1Description("MainDictionary", "Gets the main dictionary used for spell-checking.")]
		public SpellDictionary MainDictionary
		{
			get { return _dictMain; }
		}

		/// <summary>
		/// Gets the user dictionary used for spell-checking.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[C1Description("UserDictionary", "Gets the user dictionary used for spell-checking.")]
		public UserDictionary UserDictionary
		{
			get { return _dictUser; }
		}

		/// <summary>
		/// Gets or sets a custom spell-checking dictionary.
		/// </summary>
		/// <remarks>
		/// This property is handy if the application already has a spell-checking dictionary as
		/// an array, hashtable, dictionary, or another kind of object. The custom dictionary must be
		/// an object that implements the <see cref="ISpellDictionary"/> interface.
		/// </remarks>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[C1Description("CustomDictionary", "Gets or sets a custom spell-checking dictionary.")]
		[Browsable(false)]
		public ISpellDictionary CustomDictionary
		{
			get { return _dictCustom; }
			set
			{
				if (_dictCustom != value)
				{
					_dictCustom = value;
				}
			}
		}

		/// <summary>
		/// Gets or sets a custom spell-checking parser.
		/// </summary>
		/// <remarks>
		/// If you specify a custom parser, it should implement the <see cref="ISpellParser"/> interface.
		/// </remarks>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[C1Description("CustomParser", "Gets or sets a custom spell-checking parser.")]
		[Browsable(false)]
		public ISpellParser CustomParser
		{
			get { return _parser; }
			set
			{
				if (_parser != value)
				{
					_parser = value;
				}
			}
		}

		/// <summary>
		/// Gets the list of words to ignore during spell-checking.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[C1Description("IgnoreList", "Gets the list of words to ignore during spell-checking.")]
		[Browsable(false)]
		public WordList IgnoreList
		{
			get { return _ignore; }
		}

		/// <summary>
		/// Gets the dictionary of automatic replacements used during spell-checking.
		/// </summary>
		/// <remarks>
		/// AutoReplace is a hashtable that maps one set of strings to another set of replacements.
		/// This lets you specify common misspellings of words and have the program correct them automatically.
		/// An example is spelling "teh" as "the," where previously it was an error, but now corrections are made automatically.
		/// </remarks>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[C1Description("AutoReplaceList", "Gets the dictionary of automatic replacements used during spell-checking.")]
		[Browsable(false)]
		public WordDictionary AutoReplaceList
		{
			get { return _autoReplace; }
		}

		#endregion

		/// <summary>
		/// Returns the list of spelling errors in the specified string.
		/// </summary>
		/// <param name="text">String to spell-check.</param>
		/// <param name="start">Character position at which to start the spell-check.</param>
		/// <param name="length">Maximum number of characters to spell-check.</param>
		/// <returns><see cref="CharRangeList"/> describing each spelling error in the string.</returns>
		public CharRangeList CheckText(string text, int start, int length)
		{
			CharRangeList errors = new CharRangeList();

			int begin = start;

			// Parsing always starts at 0 so that word boundaries and the previous word are
			// correct; words that end before begin are parsed but not reported.
			start = 0;

			if (Enabled)
			{
				string previousWord = null;
				int end = begin + length;

				while (start <= end)
				{
					// A custom parser, when set, replaces the built-in word splitter.
					CharRange error = _parser != null ? _parser.GetNextWord(text, start, Options.Ignore, previousWord) : 
						CharRange.GetNextWord(text, start, Options.Ignore, previousWord);

					if (error == null || error.Start > end)
					{
						break;
					}

					// The test is inclusive, so a word ending exactly at begin is still checked.
					if (error.End >= begin)
					{
						// First, check duplicate words; a repeated word is always flagged.
						if (error.Duplicate)
						{
							errors.Add(error);
						}
						else if (!CheckWord(error.Text))
						{
							bool ok = false;

							// Next, some words are considered OK if they have a period following them. Here, 
							// we specifically check for known abbreviations for which there may be a follow-on period.
							int next = error.Start + error.Text.Length;
							// Accepts abbreviations stored with their period, for example "etc."
							// when the text holds "etc" followed by a dot.
							if (next < text.Length && text[next] == '.' && CheckWord(error.Text + '.')) { ok = true; }

							if (!ok) { errors.Add(error); }
						}
					}

					// Every parsed word, good or bad, becomes the previous word, so the next
					// occurrence of any word is checked as a repeat.
					start = error.Start + error.Text.Length;
					previousWord = error.Text;
				}
			}

			return errors;
		}

		/// <summary>
		/// Returns the list of spelling errors in the specified string.
		/// </summary>
		/// <param name="text">String to spell-check.</param>
		/// <param name="start">Character position at which to start the spell-check.</param>
		/// <returns><see cref="CharRangeList"/> describing each spelling error in the string.</returns>
		public CharRangeList CheckText(string text, int start)
		{
			// Maximum number of characters is string length
			return CheckText(text, start, text.Length);
		}

		/// <summary>
		/// Returns the list of spelling errors in the specified string.
		/// </summary>
		/// <param name="text">String to spell-check.</param>
		/// <returns><see cref="CharRangeList"/> containing information about each potential spelling error in the string.</returns>
		public CharRangeList CheckText(string text)
		{
			// Start is zero, maximum number of characters is string length
			return CheckText(text, 0, text.Length);
		}

		/// <summary>
		/// Reports whether a word is in a spelling dictionary.
		/// </summary>
		/// <param name="word">Word to spell-check.</param>
		/// <returns><see langword="true"/> if the spell-checker recognizes the word as a valid spelling.</returns>
		/// <remarks>
		/// Note that spell-check will return true for words that are in the ignore list.
		/// To examine if a word is in this list, simply check for its existence in the <see cref="IgnoreList"/> property:
		/// <code>
		/// bool isIgnored = spell.IgnoreList.Contains(word);
		/// </code>
		/// </remarks>
		public virtual bool CheckWord(string word)
		{
			if (CustomParser != null)
			{
				// Let the custom parser filter the word
				word = CustomParser.FilterWord(word);
			}

			if (string.IsNullOrEmpty(word))
			{
				return true;
			}

			// The order is main, user, custom, ignore list and then the pattern exceptions; the
			// first match wins.
			if (_dictMain.Contains(word))
			{
				return true;
			}

			if (_dictUser.Contains(word))
			{
				return true;
			}

			if (_dictCustom != null)
			{
				if (_dictCustom.Contains(word))
				{
					return true;
				}
			}

			if (_ignore.Contains(word))
			{
				return true;
			}

			// Returns true if text matches any of the exception patterns...
			if (ShouldIgnore(word))
			{
				return true;
			}

			return false;
		}

		/// <summary>
		/// Returns suggested spellings for the specified word, in an array of strings.
		/// </summary>
		/// <param name="word">Word to get suggestions for.</param>
		/// <param name="maxCount">Maximum number of suggestions to return.</param>
		/// <returns>Array of string suggestions.</returns>
		public string[] GetSuggestions(string word, int maxCount)
		{
			return _suggester.Suggest(word, maxCount);
		}

		/// <summary>
		/// Returns suggested spellings for the specified word, in an array of strings. 
		/// </summary>
		/// <remarks>
		/// The maximum number of suggestions returned is 15.
		/// </remarks>
		/// <param name="word">Word to get suggestions for.</param>
		/// <returns>Array of string suggestions.</returns>
		public string[] GetSuggestions(string word)
		{
			return GetSuggestions(word, 15);
		}

		/// <summary>
		/// The order of these passes decides which suggestions fill the maxCount places first.
		/// </summary>
		private void GetDefaultChanges(string word, List<string> suggestions, int maxCount)
		{
			// Check for a word that contains a captialization error
			ModifyCase(word, suggestions, maxCount);

			// Check for a word that contains a missing or extraneous character
			ModifyCharacters(word, suggestions, maxCount);

			// Check for a word that contains an apostophe error
			ModifyApostrophe(word, suggestions, maxCount);

			// Check for a word that contains a wrong character
			ModifyReplacement(word, suggestions, maxCount);

			// Check for a word that contains transposed characters
			ModifyTransposition(word, suggestions, maxCount);

			// Check for a word that's missing a space and is actually two words
			ModifySplit(word, suggestions, maxCount);
		}

		private void ModifyCase(string word, List<string> suggestions, int maxCount)
		{
			// Only a lowercase first letter is tried; word has to be non-empty, or char.IsLower
			// throws.
			if (char.IsLower(word, 0))
			{
				string w = char.ToUpper(word[0]) + word.Substring(1);
				AddUnique(w, suggestions, maxCount);
			}
		}

		// Swap all adjacent characters; for example, change "working" to "wokring".
		private void ModifyTransposition(string word, List<string> suggestions, int maxCount)
		{
			int len = word.Length;

			char[] chars = new char[len];
			word.CopyTo(0, chars, 0, len);

			for (int i = 0; i < len - 1; i++)
			{
				// Only characters of the same case are swapped, so "Hte" never becomes "tHe". The
				// swap is undone after each try.
				if (char.IsLower(chars[i]) == char.IsLower(chars[i + 1]))
				{
					char t = chars[i];
					chars[i] = chars[i + 1];
					chars[i + 1] = t;

					AddUnique(new string(chars), suggestions, maxCount);

					t = chars[i];
					chars[i] = chars[i + 1];
					chars[i + 1] = t;
				}
			}
		}

		// Delete a character from the word; for example, change "spilled" to "spiled".
		private void ModifyCharacters(string word, List<string> suggestions, int maxCount)
		{
			// Delete a character.
			int len = word.Length;

			// Words of one or two characters are never shortened, so no one-letter suggestions
			// come from here.
			if (len > 2)
			{
				for (int i = 0; i < len; i++)
				{
					StringBuilder sb = new StringBuilder(len);
					sb.Append(word.Substring(0, i));
					sb.Append(word.Substring(i + 1));

					AddUnique(sb.ToString(), suggestions, maxCount);
				}
			}
		}

		// Insert the apostrophe in the word; for example, change "arent" to "aren't".
		private void ModifyApostrophe(string word, List<string> suggestions, int maxCount)
		{
			int len = word.Length;

			// Positions run from 0 to len inclusive, so both ends are tried; each position tries
			// an apostrophe and then the letters a to z.
			for (int i = 0; i <= len; i++)
			{
				StringBuilder sb = new StringBuilder(len + 1);

				sb.Append(word.Substring(0, i));
				sb.Append('\'');
				sb.Append(word.Substring(i));

				AddUnique(sb.ToString(), suggestions, maxCount);

				// Also try inserting each letter at this position
				for (char c = 'a'; c <= 'z'; c++)
				{
					sb = new StringBuilder(len + 1);

					sb.Append(word.Substring(0, i));
					sb.Append(c);
					sb.Append(word.Substring(i));

					AddUnique(sb.ToString(), suggestions, maxCount);
				}
			}
		}

		// Change a character; for example, "speling" to "spelling".
		private void ModifyReplacement(string word, List<string> suggestions, int maxCount)
		{
			int len = word.Length;

			char[] chars = new char[len];
			word.CopyTo(0, chars, 0, len);

			for (int i = 0; i < len; i++)
			{
				char c = chars[i]; // Save for later

				// Keep the case of uppercase letters.
				int diff = char.IsLetter(c) && char.IsUpper(c) ? (byte)'A' - (byte)'a' : 0;

				// Try every other letter of the alphabet
				for (char j = 'a'; j <= 'z'; j++)
				{
					// To save processing time, skip the char we're changing
					if (j == c)
					{
						continue;
					}

					chars[i] = (char)(j + diff);

					AddUnique(new string(chars), suggestions, maxCount);
				}

				// Put the original letter back
				chars[i] = c;
			}
		}

		// Split one word into two words; for example, "thecat" to "the cat"
		private void ModifySplit(string word, List<string> suggestions, int maxCount)
		{
			int len = word.Length;
			// Only words of five or more characters are split, and every split position leaves
			// each half at least one character long.
			if (len > 4)
			{
				for (int i = 1; i < len - 1; i++)
				{
					string firstHalf = word.Substring(0, i);
					if (CheckWord(firstHalf))
					{
						string secondHalf = word.Substring(i);
						if (CheckWord(secondHalf))
						{
							string result = string.Format("{0} {1}", firstHalf, secondHalf);
							// Don't allow duplicates
							if (suggestions.Count < maxCount && !suggestions.Contains(result))
							{
								suggestions.Add(result);
							}
						}
					}
				}
			}
		}

		// Only add a suggested change to the list if it's not a duplicate and it's a valid word
		private void AddUnique(string suggestion, List<string> suggestions, int maxCount)
		{
			// The limit is tested first, so CheckWord, the costly step, runs only while there is
			// room.
			if (suggestions.Count < maxCount &&
				!suggestions.Contains(suggestion) &&
				CheckWord(suggestion))
			{
				suggestions.Add(suggestion);
			}
		}

		internal bool ShouldIgnore(string text)
		{
			IgnoreOptions ignore = Options.Ignore;

			// HTML tag exception
			if ((ignore & IgnoreOptions.HtmlTags) != 0)
			{
				// text has to be non-empty; CheckWord guarantees this before calling.
				if (text[0] == '<')
				{
					return true;
				}
			}

			// URL or path exception
			if ((ignore & IgnoreOptions.Urls) != 0)
			{
				int j = text.IndexOfAny(_urlChars);
				// A URL character counts only when it is not the last character, so "word." or
				// "word?" is still checked.
				if (j > -1 && j < (text.Length - 1))
				{
					return true;
				}
			}

			int numDigits = 0, numUpper = 0, numLower = 0, numOther = 0;
			int len = text.Length;
			for (int i = 0; i < len; i++)
			{
				// See comparisons below
				if (char.IsDigit(text, i)) { ++numDigits; }
				else if (char.IsUpper(text, i)) { ++numUpper; }
				else if (char.IsLower(text, i)) { ++numLower; }
				else { ++numOther; }
			}

			// All digits
			if ((numDigits + numOther) == len)
			{
				// Return true because a word that is all digits or digits plus nonalphabetic characters 
				// doesn't make sense in any spell-checking situation.
				return true;
			}

			// Numbers containing digits (and potentially non-alpha characters)
			if ((ignore & IgnoreOptions.Numbers) != 0 && numDigits > 0)
			{
				return true;
			}

			// UPPER CASE words
			if ((ignore & IgnoreOptions.UpperCase) != 0 && (numUpper + numOther) == len)
			{
				return true;
			}

			// MiXeD CaSe words
			if ((ignore & IgnoreOptions.MixedCase) != 0 && numUpper > 0 && numLower > 0)
			{
				// Only ignore if lower case occurs at the beginning or if
				// there is more than one uppercase letter
				if (char.IsLower(text, 0) || numUpper > 1)
				{
					return true;
				}
			}

			// Not an exception
			return false;
		}
		#region event

		/// <summary>
		/// Occurs when a bad word is found in a control being checked.
		/// </summary>
		/// <remarks>
		/// You can use the event to handle all errors manually.
		/// </remarks>
		public event BadWordEventHandler BadWordFound;

		/// <summary>
		/// Raises the <see cref="BadWordFound"/> event.
		/// </summary>
		/// <param name="e">
		/// Provides a <see cref="BadWordEventArgs"/> object that contains information
		/// about the document and spelling error.
		/// </param>
		public virtual void OnBadWordFound(BadWordEventArgs e)
		{
			if (BadWordFound != null)
				BadWordFound(this, e);
		}

		/// <summary>
		/// Occurs when an automatic replacement is about to be made.
		/// </summary>
		/// <remarks>
		/// The automatic replacements are controlled by the <see cref="AutoReplaceList"/> property.
		/// It is a hashtable containing words and their replacements.
		/// <para><b>Note</b> that the AutoReplace event fires before the replacement is made, and you can override
		/// the replacement word with whatever else you want to replace it with.</para>
		/// </remarks>
		public event AutoReplaceEventHandler AutoReplace;

		/// <summary>
		/// Raises the <see cref="AutoReplace"/> event.
		/// </summary>
		/// <param name="e">
		/// Provides a <see cref="AutoReplaceEventArgs"/> object that contains information
		/// about the document and the automatic spelling replacement.
		/// </param>
		public virtual void OnAutoReplace(AutoReplaceEventArgs e)
		{
			if (AutoReplace != null)
				AutoReplace(this, e);
		}
		#endregion
	}
}
