using System;
using System.Collections.Generic;
using System.Text;
using norbevia.util;
using Norbevia;
using Norbevia.DataBase.Jalnodex;


namespace norbevia.convert
{
    /// <summary>
    /// Contract for a converter that owns one command keyword and its records, turns them into
    /// command text on export, and reads them back on import.
    /// </summary>
    public interface INorbeviaConverter
    {
        /// <summary>
        /// 清除
        /// </summary>
        void Clear();

        //属性，由该Converter处理的MGT命令
        String Command { get; set; }
        //属性，附文字描述
        String Desciption { get; set; }
        //属性，几何数表达式
        String Expression { get; set; }
        //属性，取得DataPool
        NorbeviaDataPool DataPool { get; }

        /// <summary>
        /// 加入Data
        /// </summary>
        /// <returns>DataID</returns>
        int AddData(IJalnodexObject data);
                
        /// <summary>
        /// 更改数据
        /// </summary>
        int UpdateData(IJalnodexObject data);

        /// <summary>
        /// 是否存在Data
        /// </summary>
        bool ExitData(int ID);

        /// <summary>
        /// 根据ForeignRef，寻找MgtData
        /// </summary>
        bool FindByForeign(String foreignId, out IJalnodexObject item);

        /// <summary>
        /// 做一些处理或更改当前的记录状态
        /// </summary>
        void UpdateStatus(int ID, MemberStatus status);

        /// <summary>
        /// 寻找Data
        /// </summary>
        IJalnodexObject FindData(int ID);

        /// <summary>
        /// 据IJalnodexObject寻找Data
        /// </summary>
        int FindData(IJalnodexObject item);

        /// <summary>
        /// 移除Data
        /// </summary>
        bool RemoveData(int ID);
        /// <summary>
        /// 移除data
        /// </summary>
        void RemoveData(IJalnodexObject data);

        /// <summary>
        /// 取得最大的Id
        /// </summary>
        int GetMaxId();

        /// <summary>
        /// 输出mgt却别命令
        /// </summary>
        void ExportModel(ref StringBuilder updateBuilder);
                
        /// <summary>
        /// 从mgt读入指令并保存
        /// </summary>
        int ImportModel(ref List<String> arrLine, int startIndex);
    }
}
