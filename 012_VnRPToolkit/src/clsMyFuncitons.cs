/*
 * Trims a string and reduces each run of spaces to a single space.
 */
using System;
using System.IO.Compression;
using System.Windows.Forms;

using System.Xml.XPath;

namespace VnRPToolkit
{
    public class clsMyFuncitons
    {
        private string eraseSpaces(string lstrSessionId)
        {
            String str = lstrSessionId.Trim().Replace("  ", " ");
            // Repeats until the length stops changing, so four spaces become two, then one.
            while (str.Length != lstrSessionId.Length)
            {
                lstrSessionId = str;
                str = lstrSessionId.Trim().Replace("  ", " ");
            }
            return str;
        }
    }
}
