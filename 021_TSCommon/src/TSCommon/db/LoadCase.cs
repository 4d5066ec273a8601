/*
 * An empty ObjectData subclass for load cases; it holds no data of its own.
 */
using TSCommon.TSBasePool; 

namespace TSCommon.db
{
    public class LoadCase : ObjectData
    {
        public LoadCase()
        {

        }
    }
}
