/*
 * Declares a byte-backed enumeration whose three named values are 0, 1 and 2.
 */
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Calrevo.Controls
{
    public enum VSTabControlStyle : byte
    {
        TabControl = 0,
        Outlook = 1,
        Toolbox = 2
    }
}
