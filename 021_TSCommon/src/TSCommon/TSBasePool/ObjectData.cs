/*
 * Empty base type; TSPool stores and returns every value typed as ObjectData.
 */
namespace TSCommon.TSBasePool
{
    public class ObjectData
    {
        public ObjectData()
        {
        }
	}
}
