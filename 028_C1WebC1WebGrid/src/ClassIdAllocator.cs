/*
 * Hands out short integer IDs from fixed, non-overlapping blocks, one block per registered key.
 * Register assigns the next free block of 2041 IDs starting at 100, or rewinds an existing key's
 * block. GetId then returns successive IDs from that block, or -1 when the key is unknown or its
 * block is used up.
 */
using System;
using System.Collections.Generic;

namespace C1.Web.C1WebGrid
{
  internal class ClassIdAllocator
  {
    private const Int16 _maxId = short.MaxValue;
    private const Int16 _firstId = 100;
    private const Int16 _blockSize = 2041;

    private Dictionary<string, IdSequence> _sequences;
    private Int16 _nextBlock = 1;
    public ClassIdAllocator()
    {
      _sequences = new Dictionary<string, IdSequence>();
    }

    public void Register(string key)
    {
      if (_sequences.ContainsKey(key))
      {
        IdSequence sequence = _sequences[key];
        sequence.Reset();
      }
      else if (_nextBlock * _blockSize + _firstId <= _maxId)
      {
        _sequences.Add(key, new IdSequence((Int16)(_firstId + (_nextBlock - 1) * (_blockSize))));
        _nextBlock++;
      }
    }

    public Int16 GetId(string key)
    {
      if (_sequences.ContainsKey(key))
      {
        IdSequence sequence = _sequences[key];
        return sequence.Next;
      }
      return -1;
    }

    private class IdSequence
    {
      private Int16 _start;
      private Int16 _used;
      public IdSequence(Int16 start)
      {
        _start = start;
        Reset();
      }
      public Int16 Next
      {
        get
        {
          if (_used >= _blockSize)
          {
            return -1;
          }
          return (Int16)(_start + _used++);
        }
      }
      public void Reset()
      {
        _used = 0;
      }
    }

  }
}
