/*
 * Observer contract an AutoAddRowGrid calls with a row range when rows are deleted, selected or
 * pasted.
 */
using System.Windows.Forms;
using Syncfusion.Windows.Forms.Grid;

namespace Norbevia.Hub.Service
{
    public interface IAutoGridObserve
    {
        void OnDeleteRow(AutoAddRowGrid sender, int nFrom, int nTo);

        bool OnSelectRowChanged(AutoAddRowGrid sender, int nFrom, int nTo);

        bool OnPasteRow(AutoAddRowGrid sender, int nRowFrom, int nRowTo);
    }
}
