using System;

namespace norbevia.convert
{
    /// <summary>
    /// One reference record: the model's key of an object (JalnodexRef), the host program's
    /// reference of the same object (AppRef) and extra text kept with it (ForeignRef).
    /// </summary>
    public class RefRecord
    {
        public String JalnodexRef;
        public String AppRef;
        public String ForeignRef;

        public RefRecord(String jalnodexRef, String appRef, String foreignRef)
        {
            JalnodexRef = jalnodexRef;
            AppRef = appRef ?? String.Empty;
            ForeignRef = foreignRef ?? String.Empty;
        }
    }
}
