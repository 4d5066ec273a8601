/*
 * Maps int keys to double values on a DictionaryBase, whose overrides reject keys that are not
 * exactly Int32 and values that are not exactly Double. Add replaces an existing key, and DeepCopy
 * and Read build entries through it. GetStartPosition followed by GetNextKey or GetNextAssoc calls
 * walks the entries through one shared enumerator. Write and Read store a count followed by
 * key/value pairs.
 */
namespace BELSAZO.Common.Types
{
  using System;
  using System.IO;
  using System.Collections;

  public class T_Double_Map : DictionaryBase
  {
    /// <summary>
    /// Created only by GetStartPosition on a non-empty map, so that call must come first, and only
    /// one walk runs at a time.
    /// </summary>
    private System.Collections.IDictionaryEnumerator iEn;

    #region Indexer
    public double this[int key]
    {
        get
        {
            // A missing key yields null, and unboxing null to double throws, so check Contains
            // first.
            return (double)Dictionary[key];
        }
        set
        {
            Dictionary[key] = value;
        }
    }

      public ICollection Keys
      {
          get
          {
              return Dictionary.Keys;
          }
      }

      public ICollection Values
      {
          get
          {
              return Dictionary.Values;
          }
      }

    #endregion

    #region Methods
    public void Add(int key, double value)
    {
        // Removing first makes Add insert-or-replace instead of throwing on a duplicate key.
        if (Dictionary.Contains(key))
        {
            Dictionary.Remove(key);
        }
        Dictionary.Add(key, value);
    }

      public bool Contains(int key)
      {
          return Dictionary.Contains(key);
      }

      public void Remove(int key)
      {
          Dictionary.Remove(key);
      }

    public int GetStartPosition()
    {
        if (this.Count == 0)
            return 0;

        this.iEn = this.Dictionary.GetEnumerator();

        iEn.Reset();

        return 1; //ºñ¾îÀÖÁö ¾ÊÀ» ¶§´Â ¹«Á¶°Ç 1À» ¸®ÅÏ 
    }

    /// <summary>
    /// rPos drops to 0 on the same call that returns the last entry, as in GetNextAssoc.
    /// </summary>
    public void GetNextKey(ref int rPos, ref int Key)
    {
        if (this.iEn.MoveNext())
        {
            rPos++;

            Key = (int)this.iEn.Key;

            if (rPos > this.Count)
                rPos = 0;
        }
        else
            rPos = 0;
    }

    /// <summary>
    /// Example with 3 entries: rPos starts at 1 and the calls move it to 2, 3, then 4, which
    /// exceeds Count and becomes 0. The last entry is still returned on that final call. Changing
    /// the map mid-walk makes the next MoveNext throw.
    /// </summary>
    public void GetNextAssoc(ref int rPos, ref int Key, ref double Data)
    {
        if (this.iEn.MoveNext())
        {
            rPos++;

            Key = (int)this.iEn.Key;
            Data = (double)this.iEn.Value;

            if (rPos > this.Count)
                rPos = 0;
        }
        else
            rPos = 0;
    }

    /// <summary>
    /// Merges rather than replaces: shared keys take map's value, other keys stay, and the result
    /// is always true.
    /// </summary>
    public bool DeepCopy(T_Double_Map map)
    {
      foreach (int key in map.Keys)
      {
        this.Add(key, map[key]);
      }

      return true;
    }

    public T_Double_Map DeepCopy()
    {
      T_Double_Map ret = new T_Double_Map();
      foreach (int key in this.Keys)
      {
        ret.Add(key, this[key]);
      }

      return ret;
    }

      /// <summary>
      /// A key repeated in the stream keeps its last value, because Add replaces. Two entries take
      /// 4 + 2 × (4 + 8) = 28 bytes.
      /// </summary>
      public static T_Double_Map Read(BinaryReader myBinaryReader)
      {
          Int32 count = myBinaryReader.ReadInt32();

          T_Double_Map retSet = new T_Double_Map();

          for (int i = 0; i < count; i++)
          {
              Int32 key = myBinaryReader.ReadInt32();

              retSet.Add(key, myBinaryReader.ReadDouble());
          }

          return retSet;
      }

      /// <summary>
      /// ÀüÃ¼¸¦ Write ÇÑ´Ù.
      /// </summary>
      /// <param name="myBinaryWriter"></param>
      public void Write(BinaryWriter myBinaryWriter)
      {
          myBinaryWriter.Write((Int32)this.Count);

          foreach (int key in this.Keys)
          {
              myBinaryWriter.Write(key);
              myBinaryWriter.Write(this[key]);
          }
      }
    #endregion

    #region Overrides
    //InsertÇÒ ¶©ºí¸¶´Ù ¼öÇàÀÌ ¹æ¹®
    protected override void OnInsert(Object key, Object value)
    {
      if (key.GetType() != System.Type.GetType("System.Int32"))
        throw new ArgumentException("key must be of type Int32.", "key");
    }


    protected override void OnRemove(Object key, Object value)
    {
      if (key.GetType() != System.Type.GetType("System.Int32"))
        throw new ArgumentException("key must be of type Int32.", "key");
    }

    protected override void OnSet(Object key, Object oldValue, Object newValue)
    {
      if (key.GetType() != System.Type.GetType("System.Int32"))
        throw new ArgumentException("key must be of type Int32.", "key");
    }

    protected override void OnValidate(Object key, Object value)
    {
      if (key.GetType() != System.Type.GetType("System.Int32"))
        throw new ArgumentException("key must be of type Int32.", "key");
      if (value.GetType() != System.Type.GetType("System.Double"))
        throw new ArgumentException("value must be of type Double.", "value");
    }
    #endregion
  }
}
