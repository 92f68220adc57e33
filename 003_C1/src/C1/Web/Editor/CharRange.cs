using System;
using System.Collections.Generic;

namespace C1.Web.Editor
{
	/// <summary>
	/// Describes a word found in a piece of text.
	/// </summary>
	public class CharRange
	{
		internal const char SingleQuoteChar = '\'';
		internal const char BacktickChar = '`';
		internal const char RightSingleQuoteChar = '’';
		internal const string UrlDelimiters = ":\\/.?=";

		private int _start;
		private string _text;
		private bool _duplicate;

		/// <summary>
		/// Initializes a new instance of the <see cref="CharRange"/> class.
		/// </summary>
		/// <param name="text">Text of the range.</param>
		/// <param name="start">Position of the range in the source text.</param>
		/// <param name="duplicate">Whether the word repeats the previous word.</param>
		public CharRange(string text, int start, bool duplicate)
		{
			_text = text;
			_start = start;
			_duplicate = duplicate;
		}

		/// <summary>
		/// Gets the text of the range.
		/// </summary>
		public string Text
		{
			get { return _text; }
		}

		/// <summary>
		/// Gets the position of the range in the source text.
		/// </summary>
		public int Start
		{
			get { return _start; }
		}

		/// <summary>
		/// Gets the length of the range.
		/// </summary>
		public int Length
		{
			get
			{
				if (!string.IsNullOrEmpty(_text))
				{
					return _text.Length;
				}
				return 0;
			}
		}

		/// <summary>
		/// Gets the position just after the end of the range.
		/// </summary>
		public int End
		{
			get { return _start + Length; }
		}

		/// <summary>
		/// Gets whether the word repeats the previous word.
		/// </summary>
		public bool Duplicate
		{
			get { return _duplicate; }
		}

		/// <summary>
		/// Determines whether the specified object describes the same range.
		/// </summary>
		public override bool Equals(object obj)
		{
			// Equal when start, duplicate flag and text all match; the hash code is still the
			// default reference hash, so two equal ranges can hash differently in a dictionary or
			// set.
			CharRange other = obj as CharRange;
			return other != null && other.Start == Start && other.Duplicate == Duplicate && other.Text == Text;
		}

		/// <summary>
		/// Returns a hash code for the range.
		/// </summary>
		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		/// <summary>
		/// Returns a range that includes the whitespace next to the given error.
		/// </summary>
		/// <remarks>
		/// If the word is followed by a non-whitespace character, the preceding whitespace is included;
		/// otherwise the trailing whitespace is included.
		/// </remarks>
		public static CharRange ExpandOverWhitespace(string text, CharRange error)
		{
			int start = error.Start;
			int length = error.Text.Length;
			int end = start + length;

			// If a non-space character follows the word, take the whitespace before it, so that
			// deleting the range leaves one space between neighbours; otherwise take the
			// whitespace after it. For "a bad, b" with "bad" at 2, the range becomes " bad" at 1.
			if (end < text.Length && !char.IsWhiteSpace(text, end))
			{
				for (int i = start - 1; i >= 0 && char.IsWhiteSpace(text, i); i--)
				{
					start--;
					length++;
				}
			}
			else
			{
				for (; end < text.Length && char.IsWhiteSpace(text, end); end++)
				{
					length++;
				}
			}

			// Duplicate is always false here because the range covers whitespace and is not a
			// parsed word.
			return new CharRange(text.Substring(start, length), start, false);
		}

		/// <summary>
		/// Returns whether the character can be part of a word.
		/// </summary>
		public static bool IsWordCharacter(char c)
		{
			// Apostrophes, backticks and right single quotes count as word characters, so "don't"
			// stays one word; trailing ones are trimmed later in GetNextWord.
			return char.IsLetterOrDigit(c) || c == '_' || c == SingleQuoteChar || c == BacktickChar || c == RightSingleQuoteChar;
		}

		/// <summary>
		/// Returns the next word in the text, starting at the given position.
		/// </summary>
		/// <param name="text">Text to parse.</param>
		/// <param name="start">Position at which to start.</param>
		/// <param name="ignore">Kinds of content to skip.</param>
		/// <param name="previousWord">Previous word, used to detect repeated words.</param>
		/// <returns>The next word, or <see langword="null"/> if there is none.</returns>
		public static CharRange GetNextWord(string text, int start, IgnoreOptions ignore, string previousWord)
		{
			bool ignoreHtml = (ignore & IgnoreOptions.HtmlTags) != 0;
			bool ignoreUrls = (ignore & IgnoreOptions.Urls) != 0;
			int length;
			string word;
			int textLength = text.Length;

			// Skip to the first letter or digit
			for (; start < textLength && !char.IsLetterOrDigit(text, start); start++)
			{
				// With markup skipping on, a tag or entity restarts the scan after it and passes a
				// null previous word, so a word on each side of a tag is never flagged as
				// repeated.
				if (ignoreHtml)
				{
					if (text[start] == '<')
					{
						int tagEnd = FindTagEnd(text, start);
						if (tagEnd > -1)
						{
							return GetNextWord(text, tagEnd + 1, ignore, null);
						}
					}
					else if (text[start] == '&')
					{
						int entityEnd = text.IndexOf(';', start);
						if (entityEnd > -1)
						{
							length = entityEnd - start + 1;
							word = text.Substring(start, length);
							// Only a run without whitespace counts as an entity; "& then;" is
							// treated as text and the scan goes on.
							if (!ContainsWhiteSpace(word))
							{
								return GetNextWord(text, entityEnd + 1, ignore, null);
							}
						}
					}
				}

				// Any separator other than a plain space, such as a comma or newline, breaks the
				// repeated-word check, so "the, the" is not flagged.
				if (text[start] != ' ')
				{
					previousWord = null;
				}
			}

			if (start >= textLength)
			{
				return null;
			}

			int end = start;
			// End points at the last word character. The loop stops one short of the text length
			// so that end + 1 is always a valid index.
			while (end < textLength - 1 && IsWordCharacter(text[end + 1]))
			{
				end++;
			}

			// A word followed by a URL delimiter such as ':' or '/' is taken together with the
			// rest of the address, up to its last word character, and is never marked as a
			// duplicate.
			if (ignoreUrls && end < textLength - 1 && UrlDelimiters.IndexOf(text[end + 1]) > -1)
			{
				int urlEnd = FindUrlEnd(text, textLength, end + 1);
				if (urlEnd > -1)
				{
					length = urlEnd - start + 1;
					word = text.Substring(start, length);
					return new CharRange(word, start, false);
				}
			}

			// Drop trailing characters that are not letters or digits
			int last = end;
			// Trailing quotes and underscores are trimmed back to the last letter or digit, so
			// "dogs'" yields "dogs". At least one character always remains, because the scan
			// started on a letter or digit.
			while (last > start && !char.IsLetterOrDigit(text, last))
			{
				last--;
			}

			length = last - start + 1;
			word = text.Substring(start, length);
			// Repeated words are compared without regard to case, so "The the" is flagged.
			bool duplicate = previousWord != null && string.Compare(word, previousWord, true) == 0;
			return new CharRange(word, start, duplicate);
		}

		/// <summary>
		/// Returns the word at the given position in the text.
		/// </summary>
		/// <param name="text">Text to parse.</param>
		/// <param name="pos">Character position.</param>
		/// <param name="ignore">Kinds of content to skip.</param>
		/// <returns>The word at the position, or <see langword="null"/> if there is none.</returns>
		public static CharRange GetWordAt(string text, int pos, IgnoreOptions ignore)
		{
			if (pos < 0 || pos >= text.Length)
			{
				return null;
			}

			// Start parsing at the beginning of the line
			int start = pos;
			// Scanning starts from the line break, or from 0, because parsing from the middle of a
			// word would give a wrong word start.
			while (start > 0 && text[start] != '\r' && text[start] != '\n')
			{
				start--;
			}

			CharRange range;
			do
			{
				range = GetNextWord(text, start, ignore, null);
				if (range == null || range.Start > pos)
				{
					return null;
				}
				// Stops at the first word whose end reaches pos, so a position just past a word
				// still returns that word.
				start = range.End;
			}
			while (start < pos);

			return range;
		}

		private static bool ContainsWhiteSpace(string text)
		{
			for (int i = 0; i < text.Length; i++)
			{
				if (char.IsWhiteSpace(text, i))
				{
					return true;
				}
			}
			return false;
		}

		private static int FindTagEnd(string text, int start)
		{
			// A "<script>" tag skips to the start of the closing tag. The scan then resumes inside
			// "</script>" and skips that tag at its own '>'.
			if (string.Compare(text, start, "<script>", 0, 8, true) == 0)
			{
				return text.IndexOf("</script>", start, StringComparison.InvariantCultureIgnoreCase);
			}
			if (string.Compare(text, start, "<!--", 0, 4, true) == 0)
			{
				// Comments are not skipped, so their text is checked like normal text.
				return -1;
			}
			return text.IndexOf(">", start, StringComparison.InvariantCultureIgnoreCase);
		}

		private static int FindUrlEnd(string text, int textLength, int start)
		{
			int last = -1;
			for (int i = start; i < textLength; i++)
			{
				char c = text[i];
				if (IsWordCharacter(c))
				{
					last = i;
				}
				else if (UrlDelimiters.IndexOf(c) <= -1)
				{
					break;
				}
			}
			return last;
		}
	}

	/// <summary>
	/// Provides a list of <see cref="CharRange"/> objects.
	/// </summary>
	public class CharRangeList : List<CharRange>
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="CharRangeList"/> class.
		/// </summary>
		public CharRangeList()
		{
		}

		/// <summary>
		/// Adds a new range to the list.
		/// </summary>
		public void Add(string word, int start, bool duplicate)
		{
			base.Add(new CharRange(word, start, duplicate));
		}

		/// <summary>
		/// Returns the range that contains the given character position.
		/// </summary>
		public CharRange GetRangeFromPosition(int charPosition)
		{
			int index = GetRangeIndexFromPosition(charPosition);
			if (index >= 0)
			{
				return base[index];
			}
			return null;
		}

		/// <summary>
		/// Returns the index of the range that contains the given character position, or -1.
		/// </summary>
		public int GetRangeIndexFromPosition(int charPosition)
		{
			for (int i = 0; i < Count; i++)
			{
				CharRange range = base[i];
				if (range.Start > charPosition)
				{
					break;
				}
				// The test is inclusive, so a position equal to a range's end, just after the
				// word, still belongs to that range.
				if (charPosition <= range.Start + range.Text.Length)
				{
					return i;
				}
			}
			return -1;
		}

		/// <summary>
		/// Determines whether the specified object holds the same ranges.
		/// </summary>
		public override bool Equals(object obj)
		{
			CharRangeList other = obj as CharRangeList;
			if (other == null || other.Count != Count)
			{
				return false;
			}
			for (int i = 0; i < Count; i++)
			{
				if (!other[i].Equals(base[i]))
				{
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// Returns a hash code for the list.
		/// </summary>
		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
	}
}
