using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace C1.Web.Editor
{
	#region --- WordList
	/// <summary>
	/// Provides a strongly typed collection of unique strings.
	/// </summary>
	/// <remarks>
	/// You can use methods such as Add, Clear, Insert, and Remove.
	/// The use of WordList is intended mostly to specify such things as the Ignore list.
	/// </remarks>
	public class WordList : System.Collections.ObjectModel.KeyedCollection<int, string> {
		private C1SpellChecker _spell;

		internal WordList(C1SpellChecker spell) {
			_spell = spell;
		}

		protected override void ClearItems() {
			// Clear if not empty
			if (Count > 0) {
				base.ClearItems();
				OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
			}
		}

		protected override void InsertItem(int index, string item) {
			// Duplicates are dropped without any notice, which keeps the items unique.
			if (!Contains(item)) {
				base.InsertItem(index, item);
				OnListChanged(new ListChangedEventArgs(ListChangedType.ItemAdded, index));
			}
		}

		protected override void RemoveItem(int index) {
			base.RemoveItem(index);
			OnListChanged(new ListChangedEventArgs(ListChangedType.ItemDeleted, index));
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		protected override void SetItem(int index, string item) {
			// Replacing an item in place is blocked, so changes happen only through add and
			// remove.
			throw new NotSupportedException("Cannot change items in the list.");
		}

		protected override int GetKeyForItem(string item) {
			// The key is the string's hash code, so two different strings with the same hash code
			// clash as keys.
			return item.GetHashCode();
		}

		/// <summary>
		/// This is a hook with no body; the change notices above go nowhere.
		/// </summary>
		private void OnListChanged(ListChangedEventArgs e) {
		}
	}
	#endregion

	#region --- WordDictionary

	/// <summary>
	/// Provides a strongly typed dictionary of strings. WordDictionary is intended
	/// mostly to specify such things as the AutoReplace dictionary.
	/// </summary>
	public class WordDictionary : System.Collections.Generic.Dictionary<string, string> { }
	#endregion
}
