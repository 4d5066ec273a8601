/*
 * Holds a name fixed at construction and exposes it read-only, while ToString yields empty text
 * and Getimage fills a local ImageList with six system icons turned into bitmaps.
 */
using System.Windows.Forms;
using System.Drawing;

namespace Norbevia.Hub.Service
{
    public class ExpIconDesc
    {
        string name;

        public ExpIconDesc(string strName)
        {
            name = strName;
        }

        public string Name
        {
            get
            {
                return name;
            }
        }

        public override string ToString()
        {
            return "";
        }

        public void Getimage()
        {
            ImageList icons = new ImageList();
            // The order of the adds sets each icon's index in the list, from Warning at 0 to
            // Question at 5.
            icons.Images.Add(SystemIcons.Warning.ToBitmap());
            icons.Images.Add(SystemIcons.Application.ToBitmap());
            icons.Images.Add(SystemIcons.Asterisk.ToBitmap());
            icons.Images.Add(SystemIcons.Error.ToBitmap());
            icons.Images.Add(SystemIcons.Information.ToBitmap());
            icons.Images.Add(SystemIcons.Question.ToBitmap());
        }
    }
}
