// Stand-in for the maker's RenleTro.Utility library (Misc.RemoveIllegalCharsInFileName):
// only the members 002..005 call. No registry serves the original.
using System.IO;
using System.Text;

namespace RenleTro.Utility
{
    public static class Misc
    {
        /// <summary>Replaces every character not allowed in a file name with Replacement.</summary>
        public static string RemoveIllegalCharsInFileName(string FileName, string Replacement)
        {
            if (FileName == null) return null;
            char[] illegal = Path.GetInvalidFileNameChars();
            StringBuilder sb = new StringBuilder(FileName.Length);
            foreach (char c in FileName)
            {
                if (System.Array.IndexOf(illegal, c) >= 0) sb.Append(Replacement);
                else sb.Append(c);
            }
            return sb.ToString();
        }
    }
}
