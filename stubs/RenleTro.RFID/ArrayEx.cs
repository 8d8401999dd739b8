// Stand-in for the maker's utility library, RenleTro.Utility.ArrayEx (array helpers). Only the members 001 calls are here.
using System;
using System.Linq;

namespace RenleTro.Utility
{
    public static class ArrayEx
    {
        public static T[] GetSubset<T>(T[] Source, int Start, int Length)
        {
            T[] r = new T[Length];
            Array.Copy(Source, Start, r, 0, Length);
            return r;
        }

        /// <summary>Each element formatted with Format, joined with Separator.</summary>
        public static string AsString<T>(T[] Source, string Format, string Separator) where T : IFormattable
        {
            return string.Join(Separator, Source.Select(x => x.ToString(Format, null)));
        }
    }
}
