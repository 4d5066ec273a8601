/*
 * Reads nothing on import and writes nothing on export: both overrides are empty, so rigid-link
 * lines are ignored and no rigid-link data reach the output.
 */
using System;
using System.Collections.Generic;
using System.Text;
using norbevia.convert;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;
namespace Norbevia.Convert.Etabs
{
    /// <summary>
    /// 刚性连接调整系数转换
    /// </summary>
    public class RigidLinkConverter : AbsEtabsConverter
    {
       bool bHadWriteHeader = false; 
        protected override void ImportData(List<string> arrLine)
        {
        }
        
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
        }
        
    }
}
