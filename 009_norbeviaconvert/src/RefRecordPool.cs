using System;
using System.Collections.Generic;
using System.Text;

namespace norbevia.convert
{
    /// <summary>
    /// Records of one command keyed by JalnodexRef, with sub-pools per record reference (for
    /// example the loads of one load case). In the record file a pool is its command line, one
    /// line per record (JalnodexRef, AppRef, ForeignRef) and each sub-pool between a *BEGINSUB
    /// line (with its reference and command) and *ENDSUB; fields are separated by tabs.
    /// </summary>
    public class RefRecordPool : IRefRecordPool
    {
        private const char Separator = '\t';

        private String command = String.Empty;
        private Dictionary<String, RefRecord> dataPool = new Dictionary<string, RefRecord>();
        private Dictionary<String, List<IRefRecordPool>> subPools = new Dictionary<string, List<IRefRecordPool>>();

        public String Command
        {
            get { return command; }
            set { command = value; }
        }

        public String RecordNote
        {
            get { return String.Format("{0}: {1}", command, dataPool.Count); }
        }

        public Dictionary<String, RefRecord> DataPool
        {
            get { return dataPool; }
        }

        public void Clear()
        {
            dataPool.Clear();
            subPools.Clear();
        }

        /// <summary>
        /// Replaces a sub-pool of the same command under that reference.
        /// </summary>
        public void AddSubPool(String jalnodexRef, IRefRecordPool subPool)
        {
            List<IRefRecordPool> pools;
            if (!subPools.TryGetValue(jalnodexRef, out pools))
            {
                pools = new List<IRefRecordPool>();
                subPools.Add(jalnodexRef, pools);
            }
            pools.RemoveAll(pool => pool.Command == subPool.Command);
            pools.Add(subPool);
        }

        public void RemoveSubPool(String jalnodexRef, IRefRecordPool subPool)
        {
            List<IRefRecordPool> pools;
            if (subPools.TryGetValue(jalnodexRef, out pools))
            {
                pools.Remove(subPool);
            }
        }

        /// <summary>
        /// Creates the sub-pool on first use.
        /// </summary>
        public IRefRecordPool FindSubPool(String jalnodexRef, String command)
        {
            List<IRefRecordPool> pools;
            if (subPools.TryGetValue(jalnodexRef, out pools))
            {
                IRefRecordPool found = pools.Find(pool => pool.Command == command);
                if (found != null)
                {
                    return found;
                }
            }
            RefRecordPool newPool = new RefRecordPool();
            newPool.Command = command;
            AddSubPool(jalnodexRef, newPool);
            return newPool;
        }

        public void ClearSubPool(String key)
        {
            subPools.Remove(key);
        }

        public void ClearAllSubPool()
        {
            subPools.Clear();
        }

        /// <summary>
        /// False, and the pool unchanged, when the reference is already recorded.
        /// </summary>
        public bool AddData(RefRecord data)
        {
            if (dataPool.ContainsKey(data.JalnodexRef))
            {
                return false;
            }
            dataPool.Add(data.JalnodexRef, data);
            return true;
        }

        public bool AddData(String JalnodexRef, String AppRef)
        {
            return AddData(new RefRecord(JalnodexRef, AppRef, String.Empty));
        }

        public bool AddData(String JalnodexRef, String AppRef, String ForeignRef)
        {
            return AddData(new RefRecord(JalnodexRef, AppRef, ForeignRef));
        }

        /// <summary>
        /// Replaces the record of that reference; false when there is none.
        /// </summary>
        public bool UpdateData(RefRecord data)
        {
            if (!dataPool.ContainsKey(data.JalnodexRef))
            {
                return false;
            }
            dataPool[data.JalnodexRef] = data;
            return true;
        }

        public bool ExitData(String jalnodexRef)
        {
            return dataPool.ContainsKey(jalnodexRef);
        }

        /// <summary>
        /// On a miss, record is left as it was.
        /// </summary>
        public bool FindData(String jalnodexRef, ref RefRecord record)
        {
            RefRecord found;
            if (dataPool.TryGetValue(jalnodexRef, out found))
            {
                record = found;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Every record whose reference starts with jalnodexRef.
        /// </summary>
        public bool FindDataRange(String jalnodexRef, out List<RefRecord> recordList)
        {
            recordList = new List<RefRecord>();
            foreach (RefRecord record in dataPool.Values)
            {
                if (record.JalnodexRef.StartsWith(jalnodexRef, StringComparison.Ordinal))
                {
                    recordList.Add(record);
                }
            }
            return recordList.Count > 0;
        }

        public void RemoveData(String jalnodexRef)
        {
            dataPool.Remove(jalnodexRef);
        }

        public void RemoveData(RefRecord data)
        {
            dataPool.Remove(data.JalnodexRef);
        }

        /// <summary>
        /// An empty pool writes nothing.
        /// </summary>
        public void Serialize(ref StringBuilder modelBuilder)
        {
            if (dataPool.Count == 0 && subPools.Count == 0)
            {
                return;
            }
            modelBuilder.Append(command).Append("\r\n");
            WriteBody(modelBuilder);
        }

        /// <summary>
        /// Looks for this pool's command line from index on and reads its block; index ends after
        /// the block. Blank entries are skipped.
        /// </summary>
        public void Deserialize(String[] arrLine, ref int index)
        {
            for (; index < arrLine.Length; index++)
            {
                if (arrLine[index].Trim() == command)
                {
                    index++;
                    ReadBody(arrLine, ref index);
                    return;
                }
            }
        }

        private void WriteBody(StringBuilder modelBuilder)
        {
            foreach (RefRecord record in dataPool.Values)
            {
                modelBuilder.Append(record.JalnodexRef).Append(Separator)
                    .Append(record.AppRef).Append(Separator)
                    .Append(record.ForeignRef).Append("\r\n");
            }
            foreach (KeyValuePair<String, List<IRefRecordPool>> pair in subPools)
            {
                foreach (IRefRecordPool subPool in pair.Value)
                {
                    modelBuilder.Append(JalnodexCommand.BEGINSUBFLAG).Append(Separator)
                        .Append(pair.Key).Append(Separator)
                        .Append(subPool.Command).Append("\r\n");
                    ((RefRecordPool)subPool).WriteBody(modelBuilder);
                    modelBuilder.Append(JalnodexCommand.ENDSUBFLAG).Append("\r\n");
                }
            }
        }

        /// <summary>
        /// Reads records and sub-pools up to "*ENDSUB" (read too) or the next command line (left
        /// for its own pool).
        /// </summary>
        private void ReadBody(String[] arrLine, ref int index)
        {
            while (index < arrLine.Length)
            {
                String line = arrLine[index];
                if (line.Trim().Length == 0)
                {
                    index++;
                    continue;
                }
                String[] fields = line.Split(Separator);
                if (fields[0] == JalnodexCommand.ENDSUBFLAG)
                {
                    index++;
                    return;
                }
                if (fields[0] == JalnodexCommand.BEGINSUBFLAG)
                {
                    index++;
                    RefRecordPool subPool = (RefRecordPool)FindSubPool(fields[1], fields[2]);
                    subPool.ReadBody(arrLine, ref index);
                    continue;
                }
                if (fields[0].StartsWith("*"))
                {
                    return;
                }
                dataPool[fields[0]] = new RefRecord(fields[0],
                    fields.Length > 1 ? fields[1] : String.Empty,
                    fields.Length > 2 ? fields[2] : String.Empty);
                index++;
            }
        }
    }
}
