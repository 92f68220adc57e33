using System;
using System.Collections.Generic;

namespace C1.Web.C1WebGrid
{
  /// <summary>
  /// Gives each registered key its own block of 2041 ids. Blocks start at 100, 2141, 4182, and so
  /// on, and stay at or below short.MaxValue.
  /// </summary>
  internal class ClassIdAllocator
  {
    private const Int16 _minImpInt = short.MaxValue;
    private const Int16 _minIndxInt = 100;
    private const Int16 _indInt = 2041;

    private Dictionary<string, IdSequence> _indexTupleMap;
    private Int16 _actTupNum = 1;
    public ClassIdAllocator()
    {
      _indexTupleMap = new Dictionary<string, IdSequence>();
    }

    public void Register(string key)
    {
      if (_indexTupleMap.ContainsKey(key))
      {
        IdSequence tup = _indexTupleMap[key];
        // Registering a key again restarts its ids from the start of its block.
        tup.Reset();
      }
      else if (_actTupNum * _indInt + _minIndxInt <= _minImpInt)
      {
        _indexTupleMap.Add(key, new IdSequence((Int16)(_minIndxInt + (_actTupNum - 1) * (_indInt))));
        _actTupNum++;
      }
    }

    public Int16 GetId(string key)
    {
      if (_indexTupleMap.ContainsKey(key))
      {
        IdSequence tup = _indexTupleMap[key];
        return tup.Next;
      }
      // -1 means the key is unregistered; Next also returns -1 once a block is used up.
      return -1;
    }

    private class IdSequence
    {
      private Int16 _childIndx;
      private Int16 _childNr;
      public IdSequence(Int16 childIndx)
      {
        _childIndx = childIndx;
        Reset();
      }
      public Int16 Next
      {
        get
        {
          if (_childNr >= _indInt)
          {
            return -1;
          }
          return (Int16)(_childIndx + _childNr++);
        }
      }
      public void Reset()
      {
        _childNr = 0;
      }
    }

  }
}
