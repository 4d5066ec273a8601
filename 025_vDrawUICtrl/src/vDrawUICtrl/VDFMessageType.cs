/*
 * Numbers the message kinds: the four mouse kinds take 0 to 3, while key, time, COORCHANGE and
 * PROBARPERC take 100 to 400 in steps of 100.
 */
namespace vDrawUICtrl
{
    using System.Windows.Forms;
    using VDrawI5;

    public enum VDFMessageType
    {
        VDF_MOUSE_DOWN    = 0,
        VDF_MOUSE_MOVE    = 1,
        VDF_MOUSE_DBCLICK = 2,
        VDF_MOUSE_UP      = 3,
        VDF_KEY_DOWN      = 100,
        VDF_TIME          = 200,
        VDF_COORCHANGE    = 300,
        VDF_PROBARPERC    = 400,
    }

}
