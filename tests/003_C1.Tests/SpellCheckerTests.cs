/*
 * Runs the spell checker on literal text and checks the reported errors, their offsets, the
 * suggestions and whether a word is accepted. It also checks how the ignore options change what is
 * reported, and loads a password-protected main dictionary built in a temp file. The last test
 * uses a user dictionary file shared by two checkers, so each test builds its own C1SpellChecker.
 */
using System.IO;
using System.Text;
using Xunit;

namespace C1.Web.Editor.Tests
{
	public class SpellCheckerTests
	{
		[Fact]
		public void CheckTextFindsMisspeltAndRepeatedWordsWithSuggestions()
		{
			C1SpellChecker spell = new C1SpellChecker();
			CharRangeList errors = spell.CheckText("This is a tset of the the brwon fox");

			Assert.Equal(3, errors.Count);
			Assert.Equal("tset", errors[0].Text);
			// "This is a " is 10 characters long, so the misspelt word starts at offset 10.
			Assert.Equal(10, errors[0].Start);
			Assert.False(errors[0].Duplicate);
			Assert.Equal("the", errors[1].Text);
			Assert.True(errors[1].Duplicate);
			// The first "the" starts at offset 18 and is accepted; only the repeat at 22 ("tset "
			// ends at 18, "the " at 22) is reported, with Duplicate set.
			Assert.Equal(22, errors[1].Start);
			Assert.Contains("test", spell.GetSuggestions("tset"));
			Assert.Contains("brown", spell.GetSuggestions(errors[2].Text));
			Assert.True(spell.CheckWord("walked"));
		}

		[Fact]
		public void IgnoreOptionsSkipTagsUrlsNumbersAndMixedCase()
		{
			C1SpellChecker spell = new C1SpellChecker();
			string text = "<b class=zzq>the</b> www.zzq.com 123zzq ZzQq ZZQ";
			CharRangeList errors = spell.CheckText(text);
			// With the default options only the all-caps ZZQ is reported, so the tag text, the
			// URL, the word with digits and the mixed-case word are all skipped.
			Assert.Single(errors);
			Assert.Equal("ZZQ", errors[0].Text);

			spell.Options.Ignore = IgnoreOptions.All;
			Assert.Empty(spell.CheckText(text));
			spell.Options.Ignore = IgnoreOptions.None;
			// With nothing ignored, every piece of the same string is checked and the count rises
			// from one error to ten.
			Assert.Equal(10, spell.CheckText(text).Count);
		}

		[Fact]
		public void PasswordProtectedDictionaryIsRefusedWithTheWrongPassword()
		{
			string path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".dct");
			// The dictionary gets one password-protected word list of two lines; the WordCount of
			// 4 and the acceptance of "quokkas" below show that the trailing s adds each stem's
			// plural.
			DictionaryFile zip = new DictionaryFile(path, true);
			zip.Password = "secret";
			zip.Entries.AddStream(new MemoryStream(Encoding.UTF8.GetBytes("zebra s\nquokka s\n")), "animals.words");

			C1SpellChecker spell = new C1SpellChecker();
			spell.MainDictionary.FileName = path;
			spell.MainDictionary.Password = "wrong";
			// A wrong password makes EnsureLoaded return false and leaves the dictionary in the
			// InvalidPassword state, and a later call with the right password still loads it.
			Assert.False(spell.MainDictionary.EnsureLoaded());
			Assert.Equal(DictionaryState.InvalidPassword, spell.MainDictionary.State);

			spell.MainDictionary.Password = "secret";
			Assert.True(spell.MainDictionary.EnsureLoaded());
			Assert.Equal(4, spell.MainDictionary.WordCount);
			Assert.True(spell.CheckWord("quokkas"));
		}

		[Fact]
		public void UserDictionaryAddsRemovesSavesAndLoads()
		{
			string path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Custom.dct");
			Directory.CreateDirectory(Path.GetDirectoryName(path));
			C1SpellChecker spell = new C1SpellChecker();
			spell.UserDictionary.FileName = path;
			Assert.False(spell.CheckWord("melbedor"));
			Assert.True(spell.UserDictionary.AddWord("melbedor"));
			Assert.True(spell.UserDictionary.AddWord("rentelin"));
			Assert.True(spell.CheckWord("melbedor"));
			Assert.True(spell.UserDictionary.RemoveWord("rentelin"));

			// A second checker reading the same file accepts the added word and rejects the
			// removed one, so AddWord and RemoveWord write the file with no separate save call.
			C1SpellChecker other = new C1SpellChecker();
			other.UserDictionary.FileName = path;
			Assert.True(other.CheckWord("melbedor"));
			Assert.False(other.CheckWord("rentelin"));
		}
	}
}
