// Stand-in for the maker's RFID library, namespace NApex: NApexTag, the base of application-defined
// (non-EPC, toggle bit set) tags such as 001's QuataRen96. Only the members 001 calls are here.
using System;
using System.Collections.Generic;
using RenleTro.RFID.EPCglobal.TDS;

namespace NApex
{
    /// <summary>
    ///     A non-EPC tag whose data bits are numbered from NumBits-1 (first bit of the first data word) down to 0,
    ///     with named fields over bit ranges.
    /// </summary>
    public abstract class NApexTag : NonEPCTag
    {
        /// <summary>Prefix of the tag URI: prefix + tag type + ":" + encoding string.</summary>
        public const string UriNApexTagTypePrefix = "urn:napex:tag:";

        protected int mNumBits;

        protected NApexTag()
        {
        }

        protected NApexTag(int NumBits, byte AFI)
        {
            InitNApexTag(NumBits, Functions.EncodeProtocolControl(Functions.WordsForNumBits(NumBits), true, AFI),
                new ushort[Functions.WordsForNumBits(NumBits)]);
        }

        protected void InitNApexTag(int NumBits, ushort Gen2PC, ushort[] EPCData)
        {
            mNumBits = NumBits;
            mProtocolControl = Gen2PC;
            mEPCData = new ushort[Functions.WordsForNumBits(NumBits)];
            Array.Copy(EPCData, mEPCData, Math.Min(EPCData.Length, mEPCData.Length));
        }

        public override string GetTagUriString()
        {
            return UriNApexTagTypePrefix + _UriTagType + ":" + GetEncodingString();
        }

        private bool GetBit(int Bit)
        {
            int pos = mEPCData.Length * 16 - 1 - Bit; // bit position counted from the first bit of the first word
            return (mEPCData[pos / 16] & (0x8000 >> (pos % 16))) != 0;
        }

        private void SetBit(int Bit, bool Value)
        {
            int pos = mEPCData.Length * 16 - 1 - Bit;
            if (Value) mEPCData[pos / 16] |= (ushort)(0x8000 >> (pos % 16));
            else mEPCData[pos / 16] &= (ushort)~(0x8000 >> (pos % 16));
        }

        private void CheckRange(string Name, int MSB, int LSB)
        {
            if (LSB < 0 || MSB < LSB || MSB >= mNumBits || MSB - LSB >= 64)
                throw new ArgumentOutOfRangeException(Name, string.Format("Bits {0}..{1} are not within {2} data bits.", MSB, LSB, mNumBits));
        }

        private static ulong MaxFor(int MSB, int LSB)
        {
            return MSB - LSB == 63 ? ulong.MaxValue : (1UL << (MSB - LSB + 1)) - 1;
        }

        protected ulong GetEPCField(string Name, int MSB, int LSB)
        {
            CheckRange(Name, MSB, LSB);
            ulong v = 0;
            for (int b = MSB; b >= LSB; b--) v = (v << 1) | (GetBit(b) ? 1UL : 0UL);
            return v;
        }

        /// <summary>Field value, throwing EPCFieldOutOfRangeException when it lies outside Min..Max.</summary>
        protected ulong GetEPCField(string Name, int MSB, int LSB, ulong Min, ulong Max)
        {
            ulong v = GetEPCField(Name, MSB, LSB);
            if (v < Min || v > Max) throw new EPCFieldOutOfRangeException(_EncodingScheme, Name, v, Min, Max);
            return v;
        }

        /// <summary>Character field: CharBits bits per character, trailing zero characters dropped, then decoded.</summary>
        protected string GetEPCField(string Name, int MSB, int LSB, int CharBits, Func<byte[], string> Decode)
        {
            var chars = new List<byte>();
            for (int hi = MSB; hi - CharBits + 1 >= LSB; hi -= CharBits) chars.Add((byte)GetEPCField(Name, hi, hi - CharBits + 1));
            while (chars.Count > 0 && chars[chars.Count - 1] == 0) chars.RemoveAt(chars.Count - 1);
            return Decode(chars.ToArray());
        }

        protected void SetEPCField(string Name, int MSB, int LSB, ulong Value)
        {
            SetEPCField(Name, MSB, LSB, 0UL, MaxFor(MSB, LSB), Value);
        }

        /// <summary>Sets the field, throwing EPCFieldOutOfRangeException when Value lies outside Min..Max or the field width.</summary>
        protected void SetEPCField(string Name, int MSB, int LSB, ulong Min, ulong Max, ulong Value)
        {
            CheckRange(Name, MSB, LSB);
            Max = Math.Min(Max, MaxFor(MSB, LSB));
            if (Value < Min || Value > Max) throw new EPCFieldOutOfRangeException(_EncodingScheme, Name, Value, Min, Max);
            for (int b = LSB; b <= MSB; b++, Value >>= 1) SetBit(b, (Value & 1) != 0);
        }

        /// <summary>Character field: the encoded bytes, CharBits bits each, padded with zero characters.</summary>
        protected void SetEPCField(string Name, int MSB, int LSB, int CharBits, Func<string, byte[]> Encode, string Value)
        {
            byte[] bytes = Encode(Value);
            int count = (MSB - LSB + 1) / CharBits;
            if (bytes.Length > count) throw new EPCFieldInvalidException(_EncodingScheme, Name, Value, "too long");
            for (int i = 0; i < count; i++)
            {
                int hi = MSB - i * CharBits;
                SetEPCField(Name, hi, hi - CharBits + 1, i < bytes.Length ? bytes[i] : 0UL);
            }
        }

        protected bool IsEPCFieldInRange(string Name, int MSB, int LSB, ulong Min, ulong Max)
        {
            ulong v = GetEPCField(Name, MSB, LSB);
            return v >= Min && v <= Max;
        }
    }
}
