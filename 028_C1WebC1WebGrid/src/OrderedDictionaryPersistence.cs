using System;
using System.Collections;
using System.Collections.Specialized;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace C1.Web.C1WebGrid
{
  /// <summary>
  ///<para>This class provides methods that serialize IOrderedDictionary type instances of
  /// DataKeys and OldValuesList into ArrayLists and rebuild IOrderedDictionary instances
  /// back from the ArrayLists (for postback and viewstate persistency).</para>
  /// </summary>
  internal static class OrderedDictionaryPersistence
  {
    ///<summary>
    ///<para>Takes an ArrayList of stored pairs of Key-Value of a dictionary and rebuilds the dictionary from those values.</para>
    ///</summary>
    ///<param name="orderedDictionary">IOrderedDictionary to be rebuilt from serialized collection.</param>
    ///<param name="itemsCollection">The collection of pairs of DataKeys and corresponding DataKeys values.</param>
    public static void Restore(IOrderedDictionary orderedDictionary, ArrayList itemsCollection)
    {
      // With a null argument nothing is cleared or changed.
      if(orderedDictionary != null && itemsCollection != null)
      {
        orderedDictionary.Clear();

        for(int i = 0; i < itemsCollection.Count; i++)
        {
          // Each element must be a Pair, as Save writes it; any other element gives null and Add
          // throws.
          Pair pair = itemsCollection[i] as Pair;

          // Add throws on duplicate keys, so the saved list must hold unique keys.
          orderedDictionary.Add(pair.First, pair.Second);
        }
      }
    }

    ///<summary>
    ///<para>Stores all of the DataKeys or NewValues or OldValues of a DataItem in an IOrderedDictionary
    /// as an ArrayList collection of pairs of DataKeys and DataKeys values.</para>
    ///</summary>
    ///<returns>Returns an ArrayList that represents an IOrderedDictionary of automatic key-values.</returns>
    public static ArrayList Save(IOrderedDictionary orderedDictionary)
    {
      ArrayList collection = new ArrayList();

      if (orderedDictionary != null)
      {
        // Capacity matches the entry count, and the entry order is kept so Restore rebuilds the
        // same order.
        collection = new ArrayList(orderedDictionary.Count);

        foreach (DictionaryEntry entry in orderedDictionary)
        {
					collection.Add(new Pair(entry.Key, entry.Value));
        }
      }
      return collection;
    }
  }
}
