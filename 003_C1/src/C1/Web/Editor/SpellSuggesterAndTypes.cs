/*
 * Generates spelling suggestions by making single edits to a lowercased word: swapping neighbours,
 * inserting, deleting or replacing a letter, or splitting it in two. Only candidates the spell
 * checker accepts are kept, recased to the input's case style. A custom word list keeps words as
 * dictionary keys and reads or writes them one per line in UTF-8. A web control writes a one-cell
 * table whose id is built from a prefix and shows placeholder labels in design mode. The rest
 * declares enums and interfaces used by the editor, its dialogs and the spell checker.
 */
using System.Collections.Generic;
using C1.Web.Editor;

/// <summary>
/// Every field below is per-call state that Suggest overwrites at its start, so two overlapping
/// Suggest calls on one instance would mix their buffers and results.
/// </summary>
internal class SpellSuggester {
    C1SpellChecker _spell;
    string _originalWord;
    int _textLength;
    int _wordsToSuggestCount;
    /// <summary>
    /// A scratch buffer that every generator fills from _originalWord before it builds a candidate.
    /// It is one slot longer than the word so that TryAddLetter's candidate fits.
    /// </summary>
    char[] _normalizedWord;
    CaseStyle _currentWordCaseMode;
    char[] _originalWordLetters;
    /// <summary>
    /// Holds results in the order they are found. AddToSuggestion and each generator loop stop
    /// adding once _wordsToSuggestCount is reached.
    /// </summary>
    List<string> _words;
    internal SpellSuggester(C1SpellChecker spell) {
        _spell = spell;
        _words = new List<string>();
    }
    /// <summary>
    /// The order of the generator calls sets the order of the results. For example, "teh" with
    /// count 5 tries "Teh", then swaps such as "eth" and "the", then inserts, deletions and
    /// replacements. Only words that CheckWord accepts are kept.
    /// </summary>
    public string[] Suggest(string text, int count) {
        _currentWordCaseMode = GetWordCaseMode(text);
        _textLength = text.Length;
        _wordsToSuggestCount = count;
        _normalizedWord = new char[text.Length + 1];
        _words.Clear();
        // All candidates are built from a lowercase copy, and the case style found above is put
        // back on each one by ApplyCaseStyle.
        _originalWord = (_currentWordCaseMode == CaseStyle.AllLower) ? text : text.ToLower();
        _originalWordLetters = GetInterestingLetters();
        // Only an all-lowercase word gets a capitalised variant, added with allowDuplicate true so
        // it keeps that case and is not re-cased by ApplyCaseStyle.
        SetNormalizedWord();
        TryToSwapLetters();
        TryAddLetter();
        TryRemoveSuperfluosLetters();
        TryModifyLetterInPlacees();
        TryAddSpace();
        // The fallback pass with the extended letter set runs only when the first pass found too
        // few words. Candidates it shares with the first pass are dropped by the duplicate check
        // in AddToSuggestion.
        if (_words.Count < _wordsToSuggestCount) {
            _originalWordLetters = GetAllIntersetingLetters();
            TryAddLetter();
            TryModifyLetterInPlacees();
        }
        // The results are copied out and the list is cleared, so the instance holds no results
        // between calls.
        string[] words = _words.ToArray();
        _words.Clear();
        return words;
    }
    void SetNormalizedWord() {
        if (_currentWordCaseMode == CaseStyle.AllLower) {
            _originalWord.CopyTo(0, _normalizedWord, 0, _textLength);
            _normalizedWord[0] = char.ToUpper(_normalizedWord[0]);
            AddToSuggestion(_normalizedWord, _textLength, true);
        }
    }
    void TryToSwapLetters() {
        // Each iteration recopies the original word, so each candidate has exactly one swap. For
        // "abc" the loop yields "bac", then "acb".
        for (int currentPosition = 0; currentPosition < _textLength - 1; currentPosition++) {
            _originalWord.CopyTo(0, _normalizedWord, 0, _textLength);
            // Only two lowercase characters, or two non-lowercase characters, are swapped. Since
            // the word is already lowercased, a letter is never swapped with a digit.
            if (char.IsLower(_normalizedWord[currentPosition]) == char.IsLower(_normalizedWord[currentPosition + 1])) {
                char currentLetter = _normalizedWord[currentPosition];
                _normalizedWord[currentPosition] = _normalizedWord[currentPosition + 1];
                _normalizedWord[currentPosition + 1] = currentLetter;
                AddToSuggestion(_normalizedWord, _textLength, false);
                if (_words.Count >= _wordsToSuggestCount) {
                    return;
                }
            }
        }
    }
    void TryRemoveSuperfluosLetters() {
        // Deletion runs only for words of three or more characters, so every candidate keeps at
        // least two.
        if (_textLength > 2) {
            for (int currentPosition = _textLength - 1; currentPosition >= 0; currentPosition--) {
                // The prefix before currentPosition and the suffix after it are copied next to
                // each other, which drops one character. For "catt" at position 3 this gives
                // "cat".
                _originalWord.CopyTo(0, _normalizedWord, 0, currentPosition);
                _originalWord.CopyTo(currentPosition + 1, _normalizedWord, currentPosition, _textLength - currentPosition - 1);
                AddToSuggestion(_normalizedWord, _textLength - 1, false);
                if (_words.Count >= _wordsToSuggestCount) {
                    return;
                }
            }
        }
    }
    void TryAddLetter() {
        // Every letter is tried at every gap from the end back to the front, including before the
        // first character. For "ct", inserting 'a' at position 1 gives "cat".
        for (int currentPosition = _textLength; currentPosition >= 0; currentPosition--) {
            foreach (char currentLetter in _originalWordLetters) {
                _originalWord.CopyTo(0, _normalizedWord, 0, currentPosition);
                _normalizedWord[currentPosition] = currentLetter;
                _originalWord.CopyTo(currentPosition, _normalizedWord, currentPosition + 1, _textLength - currentPosition);
                AddToSuggestion(_normalizedWord, _textLength + 1, false);
                if (_words.Count >= _wordsToSuggestCount) {
                    return;
                }
            }
        }
    }
    void TryModifyLetterInPlacees() {
        for (int currentPosition = _textLength - 1; currentPosition >= 0; currentPosition--) {
            foreach (char currentLetter in _originalWordLetters) {
                // A letter is never replaced with itself, since that would only rebuild the
                // original word.
                if (currentLetter != _originalWord[currentPosition]) {
                    _originalWord.CopyTo(0, _normalizedWord, 0, _textLength);
                    _normalizedWord[currentPosition] = currentLetter;
                    AddToSuggestion(_normalizedWord, _textLength, false);
                    if (_words.Count >= _wordsToSuggestCount) {
                        return;
                    }
                }
            }
        }
    }
    void TryAddSpace() {
        // Splits start at 2 and stop before the last character, so each part has at least two
        // characters. For "inthe" the splits tried are "in"/"the" and "int"/"he".
        if (_textLength >= 4 && _words.Count < _wordsToSuggestCount) {
            for (int currentPosition = 2; currentPosition < _textLength - 1; currentPosition++) {
                string left = _originalWord.Substring(0, currentPosition);
                if (_spell.CheckWord(left)) {
                    string right = _originalWord.Substring(currentPosition);
                    if (_spell.CheckWord(right)) {
                        // Each half is recased on its own, so a TitleCase input "Inthe" yields "In
                        // The". These suggestions skip AddToSuggestion, so the joined string is
                        // neither checked for duplicates nor looked up as a whole.
                        string suggestion = string.Format("{0} {1}", ApplyCaseStyle(left), ApplyCaseStyle(right));
                        _words.Add(suggestion);
                        if (_words.Count >= _wordsToSuggestCount) {
                            return;
                        }
                    }
                }
            }
        }
    }
    /// <summary>
    /// The filters run in this order: the cap, equality with the lowercase original (compared
    /// before recasing), recasing, duplicates, then the dictionary lookup. allowDuplicate only
    /// skips the recasing; the duplicate check still applies.
    /// </summary>
    void AddToSuggestion(char[] word, int wordLength, bool allowDuplicate) {
        if (_words.Count >= _wordsToSuggestCount) {
            return;
        }
        string newWord = new string(word, 0, wordLength);
        if (newWord == _originalWord) {
            return;
        }
        if (!allowDuplicate) {
            newWord = ApplyCaseStyle(newWord);
        }
        if (_words.Contains(newWord)) {
            return;
        }
        if (!_spell.CheckWord(newWord)) {
            return;
        }
        _words.Add(newWord);
    }
    /// <summary>
    /// Only letters are counted. "HELLO" gives AllUpper, "hello" gives AllLower and "Hello" gives
    /// TitleCase. "HeLlo", "hELLO", and text with no letters such as "123" give Mixed.
    /// </summary>
    CaseStyle GetWordCaseMode(string text) {
        int letterCount = 0;
        int upperCaseLetterCount = 0;
        bool isFirstLetterCapitalized = false;
        foreach (char c in text) {
            if (char.IsLetter(c)) {
                letterCount++;
                if (char.IsUpper(c)) {
                    upperCaseLetterCount++;
                    if (letterCount == 1) {
                        isFirstLetterCapitalized = true;
                    }
                }
            }
        }
        CaseStyle result = CaseStyle.Mixed;
        if (letterCount > 0) {
            if (upperCaseLetterCount == letterCount) {
                result = CaseStyle.AllUpper;
            } else if (upperCaseLetterCount == 0) {
                result = CaseStyle.AllLower;
            } else {
                if (upperCaseLetterCount == 1) {
                    if (isFirstLetterCapitalized) {
                        result = CaseStyle.TitleCase;
                    }
                }
            }
        }
        return result;
    }
    /// <summary>
    /// AllLower and Mixed leave the lowercase candidate unchanged. text[0] requires a non-empty
    /// string, and each caller here passes at least two characters.
    /// </summary>
    string ApplyCaseStyle(string text) {
        switch (_currentWordCaseMode) {
            case CaseStyle.AllUpper:
                text = text.ToUpper();
                break;
            case CaseStyle.TitleCase:
                text = char.ToUpper(text[0]) + text.Substring(1);
                break;
        }
        return text;
    }
    char[] GetInterestingLetters() {
        return DefaultLetters;
    }
    char[] GetAllIntersetingLetters() {
        return ExtendedLetters;
    }
    /// <summary>
    /// These letter sets are static and shared by all instances. The default set drives the first
    /// pass and the extended set drives the fallback pass in Suggest.
    /// </summary>
    static char[] DefaultLetters = AlphabetData.GetLowerCaseLetters().ToCharArray();
    static char[] ExtendedLetters = AlphabetData.GetExtendedLetters().ToCharArray();
    enum CaseStyle {
        AllUpper = 0,
        AllLower = 1,
        TitleCase = 2,
        Mixed = 3
    }
}
/// <summary>
/// Used as a set of words: each key maps to true, and keys use the default case-sensitive string
/// comparison.
/// </summary>
internal class CustomDictionary : Dictionary<string, bool> {
    /// <summary>
    /// The word is trimmed before it is stored. Null, empty, whitespace-only and already-present
    /// words are rejected, so true means a new key was added.
    /// </summary>
    public bool AddWord(string word) {
        if (!string.IsNullOrEmpty(word)) {
            word = word.Trim();
            if (word.Length > 0 && !this.ContainsKey(word)) {
                Add(word, true);
                return true;
            }
        }
        return false;
    }
    /// <summary>
    /// Matches the word as given or its lowercase form. A stored "hello" therefore matches "Hello",
    /// but a stored "Hello" does not match "hello".
    /// </summary>
    public bool ContainsWord(string word) {
        return (ContainsKey(word) || ContainsKey(word.ToLower()));
    }
    /// <summary>
    /// Lines are added to any words already present, not in place of them. Every line passes
    /// through AddWord, so blank lines and repeats are skipped.
    /// </summary>
    public DictionaryState LoadFromFile(UserDictionary spellCheckerUserDictionary, string filePath, string filePassword) {
        if (string.IsNullOrEmpty(filePath) || !System.IO.File.Exists(filePath)) {
            return DictionaryState.FileNotFound;
        }
        try {
            using (System.IO.StreamReader sr = new System.IO.StreamReader(filePath, System.Text.Encoding.UTF8)) {
                while (!sr.EndOfStream) {
                    AddWord(sr.ReadLine());
                }
            }
        }
        catch {
            return DictionaryState.InvalidFileFormat;
        }
        return DictionaryState.Loaded;
    }
    public void SaveToFile(string filePath) {
        System.Collections.Generic.List<string> words = new System.Collections.Generic.List<string>();
        foreach (string word in this.Keys) {
            words.Add(word);
        }
        // Keys are sorted with the default string comparison and written one per line, overwriting
        // the file. Unlike loading, exceptions here reach the caller.
        words.Sort();
        using (System.IO.StreamWriter sw = new System.IO.StreamWriter(filePath, false, System.Text.Encoding.UTF8)) {
            foreach (string word in words) {
                sw.WriteLine(word);
            }
        }
    }
}
internal class PathSelectorControl : System.Web.UI.WebControls.WebControl {
    ExtendedItemStyle _elementStyle;
    internal PathSelectorControl(string prefix) {
        this.IdPrefix = prefix;
    }
    public ExtendedItemStyle ItemStyle {
        get {
            if (_elementStyle == null) {
                _elementStyle = new ExtendedItemStyle();
                // If view-state tracking has already started, the new style starts tracking too,
                // so changes made to it after creation are saved.
                if (IsTrackingViewState) {
                    ((System.Web.UI.IStateManager)_elementStyle).TrackViewState();
                }
            }
            return _elementStyle;
        }
    }
    internal string IdPrefix {
        get {
            // Kept in ViewState so the prefix set in the constructor survives postbacks.
            return (string)ViewState["IDPrefix"];
        }
        set {
            ViewState["IDPrefix"] = value;
        }
    }
    protected override void Render(System.Web.UI.HtmlTextWriter writer) {
        // Attributes added before RenderBeginTag land on the table element. A prefix of "Editor1"
        // gives the id "Editor1_PathSelector".
        StyleHelper.AddAttribute(writer, System.Web.UI.HtmlTextWriterAttribute.Id, IdPrefix + "_PathSelector");
        if (!Width.IsEmpty) {
            StyleHelper.AddStyleAttribute(writer, System.Web.UI.HtmlTextWriterStyle.Width, Width.ToString());
        }
        if (!Height.IsEmpty) {
            StyleHelper.AddStyleAttribute(writer, System.Web.UI.HtmlTextWriterStyle.Height, Height.ToString());
        }
        ItemStyle.AddAttributesToRender(writer, this);
        writer.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Table);
        writer.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Tr);
        writer.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Td);
        // At run time the cell is left empty. In design mode it holds three bordered placeholder
        // labels, the last on a yellow background.
        if (DesignMode) {
            string labelStyle = "BORDER-RIGHT: #383838 1px solid;PADDING-RIGHT: 2px;" + "\tBORDER-TOP: #383838 1px solid;" + "\tPADDING-LEFT: 2px;" + "\tBORDER-LEFT: #383838 1px solid;" + "\tBORDER-BOTTOM: #383838 1px solid;" + "\tBACKGROUND-COLOR: white;";
            string demoLabelStyle = "BORDER-RIGHT: #383838 1px solid;PADDING-RIGHT: 2px;" + "\tBORDER-TOP: #383838 1px solid;" + "\tPADDING-LEFT: 2px;" + "\tBORDER-LEFT: #383838 1px solid;" + "\tBORDER-BOTTOM: #383838 1px solid;" + "\tBACKGROUND-COLOR: yellow;";
            if (DesignMode) {
                writer.Write("<label style=\"" + labelStyle + "\">");
                writer.Write("&lt;path&gt;");
                writer.Write("</label>");
                writer.Write("<label style=\"" + labelStyle + "\">");
                writer.Write("&lt;selector&gt;");
                writer.Write("</label>");
                writer.Write("<label style=\"" + demoLabelStyle + "\">");
                writer.Write("&lt;demo&gt;");
                writer.Write("</label>");
            }
        }
        // Closes td, tr and table in the reverse of their opening order.
        writer.RenderEndTag();
        writer.RenderEndTag();
        writer.RenderEndTag();
    }
}
internal enum CompressionLevel {
    NoCompression = 0,
    BestSpeed = 1,
    BestCompression = 9,
    DefaultCompression = -1
}
internal enum Priority {
    Low = 0,
    Medium = 1,
    High = 2
}
/// <summary>
/// The running checksum goes in and the updated value comes out, so calls can be chained over a
/// buffer range given by offset and count.
/// </summary>
internal interface IChecksumCalculator {
    long ComputeChecksum(long checksum, byte[] buffer, int offset, int count);
}
internal interface IStringTransformer {
    string Transform(string value);
}
internal interface IClientObjectProvider {
    object Value();
}
internal interface ICommandHandler {
    void Execute(PropertyBuilderDialog dialog);
    void Execute();
}

namespace C1.Web.Editor {
    public enum C1WebDialogPosition {
        Default = 0,
        CenterPage = 1,
        CenterParent = 2,
        Manual = 3
    }
    public enum ChildrenAlignEnum {
        Near = 0,
        Center = 1,
        Far = 2
    }
    /// <summary>
    /// Apart from NotSet and Default, the member names follow CSS cursor keywords, with underscores
    /// in place of hyphens.
    /// </summary>
    public enum CursorStyleEnum {
        NotSet = 0,
        Default = 1,
        crosshair = 2,
        help = 3,
        move = 4,
        pointer = 5,
        progress = 6,
        text = 7,
        wait = 8,
        n_resize = 9,
        ne_resize = 10,
        e_resize = 11,
        se_resize = 12,
        s_resize = 13,
        sw_resize = 14,
        w_resize = 15,
        nw_resize = 16
    }
    [System.Flags]
    public enum DialogCaptionControlsSet {
        None = 0,
        Icon = 1,
        CloseButton = 2,
        MaximizeButton = 4,
        MinimizeButton = 8,
        ReloadButton = 16,
        RestoreButton = 32,
        /// <summary>
        /// All is 31, the sum of Icon through ReloadButton, so it does not include RestoreButton
        /// (32).
        /// </summary>
        All = 31
    }
    public enum DialogLanguage {
        Automatic = 0,
        Dutch = 1,
        English = 2,
        French = 3,
        German = 4,
        Italian = 5,
        Portuguese = 6,
        Spanish = 7
    }
    public enum DictionaryState {
        Empty = 0,
        Loaded = 1,
        FileNotFound = 2,
        InvalidFileFormat = 3,
        InvalidPassword = 4
    }
    public enum DockStyleEnum {
        None = 0,
        Top = 1,
        Bottom = 2,
        Left = 3,
        Right = 4,
        Fill = 5
    }
    public enum EditorMode {
        WYSIWYG = 0,
        Code = 1,
        Split = 2
    }
    public interface IC1Style {
        void CopyFrom(object aStyle);
        void MergeWith(object aStyle);
        void Reset();
    }
    public interface IC1UrlResolutionService {
        string ResolveClientUrlOrResource(string relativeUrl);
    }
    public interface ISpellDictionary {
        bool Contains(string word);
    }
    public interface ISpellParser {
        CharRange GetNextWord(string text, int start, IgnoreOptions ignore, string previousWord);
        string FilterWord(string word);
    }
    [System.Flags]
    public enum IgnoreOptions {
        None = 0,
        Numbers = 1,
        UpperCase = 2,
        MixedCase = 4,
        Urls = 8,
        HtmlTags = 16,
        /// <summary>
        /// Default is 29, which is Numbers + MixedCase + Urls + HtmlTags (1+4+8+16), leaving out
        /// UpperCase. All is 31 and sets every flag.
        /// </summary>
        Default = 29,
        All = 31
    }
    public enum PositionTypeEnum {
        Docked = 0,
        UnDocked = 1
    }
    [System.Flags]
    public enum ToolBarsSet {
        None = 0,
        Common = 1,
        Style = 2,
        Formatting = 4,
        TableEditing = 8,
        HTMLElements = 16,
        EditorMode = 32,
        /// <summary>
        /// All is 63, the sum of all six toolbar flags.
        /// </summary>
        All = 63
    }
}
