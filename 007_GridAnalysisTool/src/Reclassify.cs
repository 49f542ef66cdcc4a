/*
 * Declares an empty `Reclassify` class with no members.
 */
using System.Windows.Forms;
using MapWinGIS;


namespace GridAnalysisTool
{
    class Reclassify
    {
    }
}
