using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using norbevia.util;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Base of the converters: one command block of the model text and the pool of its records.
    /// The pool is keyed by the record (its CompareTo decides what is the same record) and holds
    /// the record ID as value.
    /// </summary>
    public abstract class AbsNorbeviaConverter : INorbeviaConverter
    {
        /// <summary>
        /// Version of the file being read, e.g. "8.9.0". Set by the service before the converters
        /// run; GetVersion turns it into 890.
        /// </summary>
        public static string JalnodexVersion = AppPathService.DefaultJalnodexVersion;

        protected string command;
        protected string desciption;
        protected string expression;
        protected NorbeviaDataPool dataPool;
        protected int nMaxId;

        protected AbsNorbeviaConverter(string command, string desciption, string expression)
        {
            this.command = command;
            this.desciption = desciption;
            this.expression = expression;
            dataPool = new NorbeviaDataPool();
            nMaxId = 0;
        }

        public string Command { get { return command; } set { command = value; } }

        public string Desciption { get { return desciption; } set { desciption = value; } }

        public string Expression { get { return expression; } set { expression = value; } }

        public NorbeviaDataPool DataPool { get { return dataPool; } }

        /// <summary>
        /// Reads one record from its lines (ReadLineCount of them) into the pool.
        /// </summary>
        protected abstract void ImportData(StringCollection lineStrList);

        /// <summary>
        /// Writes one record.
        /// </summary>
        protected abstract void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder);

        protected virtual void ConvertUnit(ref IJalnodexObject data)
        {
        }

        /// <summary>
        /// Number of lines of the record that starts at startIndex.
        /// </summary>
        protected virtual int ReadLineCount(ref List<string> arrLine, int startIndex)
        {
            return 1;
        }

        protected virtual bool IsStartLine(string lineStr)
        {
            return lineStr.Length > 0 && lineStr.StartsWith(command);
        }

        protected virtual bool IsEndLine(string lineStr)
        {
            return lineStr.StartsWith("*");
        }

        /// <summary>
        /// "8.9.0" gives 890, "8.3.6" gives 836.
        /// </summary>
        protected int GetVersion()
        {
            return int.Parse(JalnodexVersion.Replace(".", "").Trim(), CultureInfo.InvariantCulture);
        }

        protected int GetNewId()
        {
            return nMaxId + 1;
        }

        public int GetMaxId()
        {
            return nMaxId;
        }

        /// <summary>
        /// Finds the block's start line from startIndex, then reads its records up to the next
        /// command line, skipping comments and empty lines. Returns the index of the last line
        /// read, so a caller going on from there meets the line that ended the block.
        /// </summary>
        public virtual int ImportModel(ref List<string> arrLine, int startIndex)
        {
            int nIndex = startIndex;
            while (nIndex < arrLine.Count && !IsStartLine(arrLine[nIndex].Trim()))
            {
                nIndex++;
            }

            for (nIndex++; nIndex < arrLine.Count; nIndex++)
            {
                string lineStr = arrLine[nIndex].Trim();
                if (lineStr.Length == 0 || lineStr.StartsWith(";"))
                {
                    continue;
                }
                if (IsEndLine(lineStr))
                {
                    break;
                }

                int nCount = ReadLineCount(ref arrLine, nIndex);
                StringCollection lineStrList = new StringCollection();
                for (int i = 0; i < nCount && nIndex + i < arrLine.Count; i++)
                {
                    lineStrList.Add(arrLine[nIndex + i]);
                }
                ImportData(lineStrList);
                nIndex += nCount - 1;
            }

            return Math.Min(nIndex, arrLine.Count) - 1;
        }

        /// <summary>
        /// Writes the command line, the expression (a comment naming the fields) and each record
        /// in pool order. An empty pool writes nothing.
        /// </summary>
        public virtual void ExportModel(ref StringBuilder modelBuilder)
        {
            if (dataPool.Count > 0)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), "{0}  ; {1}\n", command, desciption);
                modelBuilder.Append(expression + "\n");
                foreach (IJalnodexObject item in dataPool.Keys)
                {
                    ExportData(item, ref modelBuilder);
                }
                modelBuilder.Append("\n");
            }
        }

        public virtual void Clear()
        {
            dataPool.Clear();
            nMaxId = 0;
        }

        /// <summary>
        /// A record without ID (0 or less) gets the next free one. A record the pool already holds
        /// is not added again: its ID is returned.
        /// </summary>
        public virtual int AddData(IJalnodexObject data)
        {
            if (data == null)
            {
                return -1;
            }
            if (data.ID <= 0)
            {
                data.ID = GetNewId();
            }

            try
            {
                dataPool.Add(data, data.ID);
                nMaxId = Math.Max(nMaxId, data.ID);
                return data.ID;
            }
            catch (ArgumentException)
            {
                return FindData(data);
            }
        }

        /// <summary>
        /// Replaces the record with the same ID, or adds it.
        /// </summary>
        public int UpdateData(IJalnodexObject data)
        {
            RemoveData(data.ID);
            return AddData(data);
        }

        public bool ExitData(int ID)
        {
            return FindData(ID) != null;
        }

        public bool FindByForeign(string foreignId, out IJalnodexObject item)
        {
            foreach (IJalnodexObject data in dataPool.Keys)
            {
                if (data.ForeignID == foreignId)
                {
                    item = data;
                    return true;
                }
            }
            item = null;
            return false;
        }

        public void UpdateStatus(int ID, MemberStatus status)
        {
            IJalnodexObject data = FindData(ID);
            if (data != null)
            {
                data.Status = status;
            }
        }

        public virtual IJalnodexObject FindData(int ID)
        {
            return dataPool.GetObjectByValue(ID);
        }

        /// <summary>
        /// ID of the pooled record that compares equal to item, or -1.
        /// </summary>
        public virtual int FindData(IJalnodexObject item)
        {
            return dataPool.ContainsKey(item) ? dataPool[item] : -1;
        }

        public virtual bool RemoveData(int ID)
        {
            IJalnodexObject data = FindData(ID);
            if (data == null)
            {
                return false;
            }
            RemoveData(data);
            return true;
        }

        public virtual void RemoveData(IJalnodexObject data)
        {
            dataPool.Remove(data);
        }
    }
}
