/*
 * Collects the calling cards that `lineGetTranslateCaps` reports, each held as a `CallingCard`
 * record whose fields only this assembly can set. The list grows through `Add`, and the collection
 * itself exposes no way to read it back.
 */
using System;
using System.Collections;

namespace Tapi2Lib
{
    // CallingCardCollection implements a collection of CallingCard objects (lineGetTranslateCaps).
    public sealed class CallingCardCollection
    {
        private ArrayList cards;

        internal CallingCardCollection()
        {
            cards = new ArrayList();
        }

        /// <summary>
        /// Sizes the list up front for the card count the caller already knows; `Add` can still go
        /// beyond that count.
        /// </summary>
        internal CallingCardCollection(int numberCards)
        {
            cards = new ArrayList(numberCards);
        }

        public void Add(CallingCard card)
        {
            cards.Add(card);
        }

    }

    /// <summary>
    /// Holds one card's data as the caller filled it in; the fields are internal, so only code in
    /// this assembly writes or reads them.
    /// </summary>
    public class CallingCard
    {
        internal int permanentCardID;
        internal string name;
        internal int numberDigits;
        internal string sameAreaDialingRule;
        internal string longDistanceDialingRule;
        internal string internationalDialingRule;
        internal CTapi.LineCardOption options;
    }
}
