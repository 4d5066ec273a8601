using System;
using System.Collections.Generic;
using System.Text;

namespace norbevia.convert
{
    /// <summary>
    /// Pool of records keyed by the model reference text for one command keyword; sub-pools hang
    /// off a record's reference and are looked up by reference plus command.
    /// </summary>
    public interface IRefRecordPool
    {
        /// <summary>
        /// 清除
        /// </summary>
        void Clear();

        //属性，由该DataPool处理的MGT命令
        String Command { get; set; }
        //属性，记录名称
        String RecordNote { get; }
        //属性，记录集
        Dictionary<String, RefRecord> DataPool { get; }
    
        /// <summary>
        /// 加入子池
        /// </summary>
        void AddSubPool(String jalnodexRef, IRefRecordPool subPool);

        /// <summary>
        /// 移除子池
        /// </summary>
        void RemoveSubPool(String jalnodexRef, IRefRecordPool subPool);

        /// <summary>
        /// 寻找子池
        /// </summary>
        IRefRecordPool FindSubPool(String jalnodexRef, String command);

        /// <summary>
        /// 清除子池
        /// </summary>
        void ClearSubPool(String key);

        /// <summary>
        /// 清除所有子池
        /// </summary>
        void ClearAllSubPool();

        /// <summary>
        /// 加入一条数据
        /// </summary>
        bool AddData(RefRecord data);

        /// <summary>
        /// 加入一条数据
        /// </summary>
        bool AddData(String JalnodexRef, String AppRef);
        /// <summary>
        /// Same as the two-argument overload with a foreign reference also kept, so
        /// FindByForeign-style lookups can reach the record.
        /// </summary>
        bool AddData(String JalnodexRef, String AppRef, String ForeignRef);

             
        /// <summary>
        /// 更改数据
        /// </summary>
        bool UpdateData(RefRecord data);

        /// <summary>
        /// 寻找Data
        /// </summary>
        bool ExitData(String jalnodexRef);

        /// <summary>
        /// 寻找Data
        /// </summary>
        bool FindData(String jalnodexRef, ref RefRecord record);
        

        /// <summary>
        /// 寻找Data
        /// </summary>
        bool FindDataRange(String jalnodexRef, out List<RefRecord> recordList);

        /// <summary>
        /// 移除Data
        /// </summary>
        void RemoveData(String jalnodexRef);

        /// <summary>
        /// 移除Data
        /// </summary>
        void RemoveData(RefRecord data);

       
        /// <summary>
        /// 输出mgt却别命令
        /// </summary>
        void Serialize(ref StringBuilder modelBuilder);
                
        /// <summary>
        /// 从mgt读入指令并保存
        /// </summary>
        void Deserialize(String[] arrLine, ref int index);
    }
}
