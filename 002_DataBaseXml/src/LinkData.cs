namespace DataBaseXml
{
    /// <summary>
    /// 单元结点关联数据
    /// </summary>
    public class LinkData
    {
        /// <summary>
        /// 结点RefNO
        /// </summary>
        public string nodeRefNo { get; set; }

        /// <summary>
        /// 从属分支号
        /// </summary>
        public string belongBranch { get; set; }

        /// <summary>
        /// 是否为头元件
        /// </summary>
        public bool IsHead { get; set; }

        /// <summary>
        /// 构造函数
        /// </summary>
        public LinkData()
        {

        }



    }
}
