/*
 * Keeps CLine objects in an ArrayList with typed Add, Remove, Contains, indexed lookup and array
 * copy; Remove and Contains compare by reference.
 */
using System;
using System.Collections;

namespace Tapi2Lib
{
    // LineCollection implements a collection of CLine objects.

    public sealed class LineCollection:IEnumerable
    {
        private ArrayList lines;
        
        internal LineCollection()
        {
            lines = new ArrayList();
        }

        /// <summary>
        /// numberLines only sets the initial capacity; the collection starts empty.
        /// </summary>
        internal LineCollection(int numberLines)
        {
            lines = new ArrayList(numberLines);
        }


        public System.Collections.IEnumerator GetEnumerator()
        {
            return lines.GetEnumerator();
        }

        public void Add(CLine line)
        {
            lines.Add(line);
        }

        public int  Count
        {
            get{return lines.Count ;}
        }
        public void Clear()
        {
            lines.Clear();
        }
        public void Remove(CLine line)
        {
            
            lines.Remove(line);

        }
        public bool Contains(CLine line)
        {
            return lines.Contains(line);
        }
        /// <summary>
        /// Valid indexes are 0 to Count - 1, so an empty collection rejects every index; the check
        /// throws ArgumentOutOfRangeException naming the index.
        /// </summary>
        public CLine Item( int index)
        {
            if(index < 0 || index > lines.Count -1)
                throw new ArgumentOutOfRangeException("index",index, 
                    "Needs to between 0 and count -1" );
            return (CLine)lines[index];
        }
        public CLine[] ToArray()
        {
            return (CLine[])lines.ToArray(typeof(CLine));
        }

  




    }
}
