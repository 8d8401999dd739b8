// Stand-in for the maker's RFID library, namespace RenleTro.RFID.EPCglobal.TDS (EPC Tag Data Standard
// encodings and their factory). Only the members that 001 and 003 call are here.
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace RenleTro.RFID.EPCglobal.TDS
{
    /// <summary>An EPC memory bank content: Gen2 protocol control word plus the EPC data words.</summary>
    public abstract class EPCEncoding
    {
        protected ushort mProtocolControl;
        protected ushort[] mEPCData = new ushort[0];

        public ushort ProtocolControl { get { return mProtocolControl; } }

        public byte AFI { get { return Functions.GetAFIFromPC(mProtocolControl); } }

        public ushort[] GetEPCData() { return (ushort[])mEPCData.Clone(); }

        /// <summary>Four hex digits of the PC word, a dot, then the data words.</summary>
        public string GetHexStringFull()
        {
            return mProtocolControl.ToString("X4") + "." + RenleTro.Utility.ArrayEx.AsString(mEPCData, "X4", "");
        }

        public abstract string GetTagUriString();

        public abstract string GetEncodingString();

        protected abstract string _EncodingScheme { get; }

        protected abstract string _UriTagType { get; }

        public override string ToString() { return GetHexStringFull(); }
    }

    /// <summary>An encoding whose PC toggle bit is set (the AFI names the application, not an EPC header).</summary>
    public abstract class NonEPCTag : EPCEncoding
    {
    }

    /// <summary>EPC scheme SGTIN-96. This stand-in parses no EPC-scheme tags, so no instance is ever made.</summary>
    public abstract class SGTIN96 : EPCEncoding
    {
    }

    public abstract class NonEPCTagSubFactory
    {
        public abstract bool IsValidAFI(byte AFI);
        public abstract bool IsValidTagEncoding(string Uri);
        public abstract NonEPCTag Create(ushort Gen2PC, ushort[] EPCData);
        public abstract NonEPCTag Create(int NumBits, ushort Gen2PC, ushort[] EPCData);
        public abstract NonEPCTag ParseTagEncodingUri(string Uri);
    }

    public static class NonEPCTagFactory
    {
        internal static readonly List<NonEPCTagSubFactory> SubFactories = new List<NonEPCTagSubFactory>();

        public static void Register(NonEPCTagSubFactory SubFactory)
        {
            lock (SubFactories)
            {
                if (!SubFactories.Contains(SubFactory)) SubFactories.Add(SubFactory);
            }
        }

        /// <summary>The first registered sub-factory accepting the AFI creates the tag; null when none does.</summary>
        internal static NonEPCTag Create(ushort Gen2PC, ushort[] EPCData)
        {
            if (!Functions.GetNSIToggleBitFromPC(Gen2PC) || EPCData.Length != Functions.GetNumWordsFromPC(Gen2PC)) return null;
            foreach (NonEPCTagSubFactory f in SubFactories.ToArray())
            {
                if (f.IsValidAFI(Functions.GetAFIFromPC(Gen2PC)))
                {
                    NonEPCTag tag = f.Create(Gen2PC, EPCData);
                    if (tag != null) return tag;
                }
            }
            return null;
        }

        internal static NonEPCTag ParseTagEncodingUri(string Uri)
        {
            foreach (NonEPCTagSubFactory f in SubFactories.ToArray())
            {
                if (f.IsValidTagEncoding(Uri)) return f.ParseTagEncodingUri(Uri);
            }
            return null;
        }
    }

    public static class EPCEncodingFactory
    {
        /// <summary>"PPPP.DDDD...": PC word, a dot (optional), then the data words, all hex. Tag is left as it was on failure.</summary>
        public static bool TryParseHex(string Hex, ref EPCEncoding Tag)
        {
            if (Hex == null) return false;
            Match m = Regex.Match(Hex.Trim(), @"^([0-9A-Fa-f]{4})\.?((?:[0-9A-Fa-f]{4})*)$");
            if (!m.Success) return false;
            ushort pc = Convert.ToUInt16(m.Groups[1].Value, 16);
            string d = m.Groups[2].Value;
            ushort[] data = new ushort[d.Length / 4];
            for (int i = 0; i < data.Length; i++) data[i] = Convert.ToUInt16(d.Substring(i * 4, 4), 16);
            return Assign(() => NonEPCTagFactory.Create(pc, data), ref Tag);
        }

        /// <summary>Raw URI as in the TDS: "urn:epc:raw:LEN.xAFI.xHEX" (toggle bit set) or "urn:epc:raw:LEN.xHEX".</summary>
        public static bool TryParseRawUri(string RawUri, ref EPCEncoding Tag)
        {
            if (RawUri == null) return false;
            Match m = Regex.Match(RawUri.Trim(), @"^(?i)urn:epc:raw:(?-i)([0-9]{1,4})\.(?:[xX]([0-9A-Fa-f]{2})\.)?[xX]([0-9A-Fa-f]+)$");
            if (!m.Success || !m.Groups[2].Success) return false; // no AFI: an EPC scheme, which this stand-in does not parse
            int numBits = int.Parse(m.Groups[1].Value);
            string d = m.Groups[3].Value;
            int words = numBits / 16;
            if (numBits % 16 != 0 || words == 0 || words > 31 || d.Length != words * 4) return false;
            ushort[] data = new ushort[words];
            for (int i = 0; i < words; i++) data[i] = Convert.ToUInt16(d.Substring(i * 4, 4), 16);
            ushort pc = Functions.EncodeProtocolControl(words, true, Convert.ToByte(m.Groups[2].Value, 16));
            return Assign(() => NonEPCTagFactory.Create(pc, data), ref Tag);
        }

        /// <summary>Hex, raw URI or a registered tag URI.</summary>
        public static bool TryParse(string Str, ref EPCEncoding Tag)
        {
            if (Str == null) return false;
            return TryParseHex(Str, ref Tag) || TryParseRawUri(Str, ref Tag)
                || Assign(() => NonEPCTagFactory.ParseTagEncodingUri(Str.Trim()), ref Tag);
        }

        private static bool Assign(Func<EPCEncoding> make, ref EPCEncoding Tag)
        {
            EPCEncoding t;
            try { t = make(); }
            catch (Exception) { return false; }
            if (t == null) return false;
            Tag = t;
            return true;
        }
    }

    public static class EPCMemory
    {
        /// <summary>Orders by PC word, then data words; null first.</summary>
        public static int Compare(EPCEncoding v1, EPCEncoding v2)
        {
            if (ReferenceEquals(v1, v2)) return 0;
            if (v1 == null) return -1;
            if (v2 == null) return 1;
            int c = v1.ProtocolControl.CompareTo(v2.ProtocolControl);
            ushort[] a = v1.GetEPCData(), b = v2.GetEPCData();
            for (int i = 0; c == 0 && i < Math.Min(a.Length, b.Length); i++) c = a[i].CompareTo(b[i]);
            return c != 0 ? c : a.Length.CompareTo(b.Length);
        }
    }

    /// <summary>Gen2 PC word: length in words in bits 15-11, NSI toggle bit 8, AFI in bits 7-0.</summary>
    public static class Functions
    {
        public static ushort EncodeProtocolControl(int NumWords, bool Toggle, byte AFI)
        {
            return (ushort)(((NumWords & 0x1F) << 11) | (Toggle ? 0x100 : 0) | AFI);
        }

        public static int WordsForNumBits(int NumBits) { return (NumBits + 15) / 16; }

        public static byte GetAFIFromPC(ushort PC) { return (byte)(PC & 0xFF); }

        public static int GetNumWordsFromPC(ushort PC) { return PC >> 11; }

        public static bool GetNSIToggleBitFromPC(ushort PC) { return (PC & 0x100) != 0; }
    }

    public class EPCUriInvalidException : FormatException
    {
        public EPCUriInvalidException(string EncodingScheme, string Uri)
            : base(string.Format("'{1}' is not a valid {0} URI.", EncodingScheme, Uri)) { }
    }

    public class EPCFieldInvalidException : ArgumentException
    {
        public EPCFieldInvalidException(string EncodingScheme, string FieldName, object Value, string Reason = null)
            : base(string.Format("{0} field {1} value '{2}' is invalid{3}.", EncodingScheme, FieldName,
                Value is byte[] ? BitConverter.ToString((byte[])Value) : Value, Reason == null ? "" : " (" + Reason.Trim() + ")")) { }
    }

    public class EPCFieldOutOfRangeException : ArgumentOutOfRangeException
    {
        public EPCFieldOutOfRangeException(string EncodingScheme, string FieldName, object Value, object Min, object Max)
            : base(FieldName, Value, string.Format("{0} field {1} must be from {2} to {3}.", EncodingScheme, FieldName, Min, Max)) { }
    }
}
