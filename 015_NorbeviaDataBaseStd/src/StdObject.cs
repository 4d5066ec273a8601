using System;
using System.Collections;
using System.Xml.Serialization;

namespace Norbevia.DataBase.Std
{
    /// <summary>
    /// Standard object class
    /// </summary>
    public class StdObject
    {
        /// <summary>
        /// A SortedList keeps its keys in ordinal order, so DynamicProps always lists properties
        /// sorted by name, not in insertion order.
        /// </summary>
        protected SortedList m_aDynamicProps = new SortedList();
        protected EAction m_eAction = EAction.None;
        protected Int64 m_lID = 0;

        /// <summary>
        /// Constructor
        /// </summary>
        public StdObject()
        {
        }

        /// <summary>
        /// Copy constructor
        /// </summary>
        /// <param name="data">Data to copy from</param>
        public StdObject(StdObject data)
        {
            // This goes through the DynamicProps array, so the copy gets its own list of entries
            // rather than sharing the source's SortedList.
            DynamicProps = data.DynamicProps;
            m_lID = data.ID;
            m_eAction = data.Action;
        }

        /// <summary>
        /// Get dynamic property
        /// </summary>
        /// <param name="strName">Dynamic property name</param>
        /// <returns>Dynamic property value</returns>
        public string GetProperty(string strName)
        {
            // Returns "" when the name is missing, when the stored value is null, or when the
            // value is not a string.
            string strProp = "";
            try
            {
                if (m_aDynamicProps.ContainsKey(strName))
                {
                    object oProp = m_aDynamicProps[strName];
                    if (oProp != null)
                        strProp = (string)oProp;
                }
            }
            catch
            {
                // Not a property
            }
            return strProp;
        }

        /// <summary>
        /// Get property as a long integer
        /// </summary>
        /// <param name="strName">Dynamic property name</param>
        /// <returns>Property value</returns>
        public long GetPropertyAsLong(string strName)
        {
            // Returns -1 when the name is missing, the value is null, or the text is not an
            // integer, so a stored "-1" looks the same as a failure.
            long lVal = -1;
            try
            {
                if (m_aDynamicProps.ContainsKey(strName))
                {
                    object oProp = m_aDynamicProps[strName];
                    if (oProp != null)
                    {
                        string strProp = (string)oProp;
                        lVal = int.Parse(strProp);
                    }
                }
            }
            catch
            {
                // Not a property or value mismatch
            }
            return lVal;
        }

        /// <summary>
        /// Reset action. Commonly used andafter performing a request
        /// </summary>
        public void ResetAction()
        {
            m_eAction = EAction.None;
        }

        /// <summary>
        /// Set a dynamic property to a certain value
        /// </summary>
        /// <param name="strName">Propery name</param>
        /// <param name="strValue">Property value</param>
        /// <returns>I/O status</returns>
        public long SetProperty(string strName, string strValue)
        {
            // Returns 0 on success and -1 if the list throws, for example on a null name. An
            // existing name is overwritten, not duplicated.
            long lRet = 0;
            try
            {
                if (m_aDynamicProps.ContainsKey(strName))
                    m_aDynamicProps[strName] = strValue;
                else
                    m_aDynamicProps.Add(strName, strValue);
            }
            catch
            {
                lRet = -1;
            }
            return lRet;
        }

        /// <summary>
        /// Action
        /// </summary>
        public EAction Action
        {
            get { return m_eAction; }
            set { m_eAction = value; }
        }

        /// <summary>
        /// Dynamic properties
        /// </summary>
        [XmlArray("DynamicProperties")]
        [XmlArrayItem("Property", typeof(SProperty))]
        public SProperty[] DynamicProps
        {
            get
            {
                // Builds a new array on every get, so changing the returned items does not change
                // the stored properties.
                SProperty[] aProps = new SProperty[m_aDynamicProps.Count];
                if (m_aDynamicProps.Count > 0)
                {
                    for (int nInd = 0; nInd < m_aDynamicProps.Count; nInd++)
                    {
                        aProps[nInd] = new SProperty
                        {
                            Name = ((string)m_aDynamicProps.GetKey(nInd)),
                            Value = ((string)m_aDynamicProps.GetByIndex(nInd))
                        };
                    }
                }
                return aProps;
            }
            set
            {
                // Add throws on a duplicate name, so the incoming array must hold unique names and
                // must not repeat a name that is already stored.
                foreach (SProperty oProp in value)
                {
                    m_aDynamicProps.Add(oProp.Name, oProp.Value);
                }
            }
        }

        /// <summary>
        /// Object ID
        /// </summary>
        public Int64 ID
        {
            get { return m_lID; }
            set { m_lID = value; }
        }
    }
}
