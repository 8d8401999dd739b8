using System;
using System.Text.RegularExpressions;
using Microsoft.VisualBasic.CompilerServices;

using RenleTro.RFID.EPCglobal.TDS;
using RenleTro;
using RenleTro.Utility;

namespace RenroVo.QuataRen.TagStructure
{
    [CLSCompliant(false)]
    public class QuataRen96Factory : NonEPCTagSubFactory
    {
        protected static QuataRen96Factory mInstance;

        public static QuataRen96Factory Instance
        {
            get
            {
                return mInstance;
            }
        }

        static QuataRen96Factory()
        {
            mInstance = new QuataRen96Factory();
        }

        public static void Register()
        {
            NonEPCTagFactory.Register(mInstance);
        }

        /// <summary>
        ///     Test whether AFI is Valid for QuataRen96 tags
        /// </summary>
        /// <param name="AFI">Application Family ID to be tested.</param>
        /// <returns>True if AFI is Valid, otherwise false.</returns>
        public override bool IsValidAFI(byte AFI)
        {
            switch (AFI)
            {
                case 8:
                case 9:
                case 10:
                    {
                        return true;
                    }

                default:
                    {
                        return false;
                    }
            }
        }

        /// <summary>Tests whether Uri string is a valid QuataRen-96 tag encoding.</summary>
        /// <param name="Uri">Uri string to be tested..</param>
        /// <returns>True is Uri string is a valid QuataRen-96 tag encoding, otherwise false.</returns>
        public override bool IsValidTagEncoding(string Uri)
        {
            return Regex.IsMatch(Uri, QuataRen96.UriRegexPatternTag);
        }

        public override NonEPCTag Create(ushort Gen2PC, ushort[] EPCData)
        {
            return Create(-1, Gen2PC, EPCData);
        }

        /// <summary>
        ///     Create a QuataRen96 EPC Tag from EPC Protocol Control and EPC Data
        /// </summary>
        /// <param name="NumBits">Overall number of bits to define the QuataRen96 tag.</param>
        /// <param name="Gen2PC">EPC Protocol Control ushort.</param>
        /// <param name="EPCData">ushort array containing the EPC Data (does not include Application Family ID).</param>
        /// <returns>A new QuataRen96 Tag when valid else a Null pointer.  (This is like the TryParseTagEncodingURI approach without asking for a return bool).</returns>
        /// <remarks>
        ///     The NumBits parameter is not checked against the data; the constructor expects the data to match.
        /// </remarks>
        public override NonEPCTag Create(int NumBits, ushort Gen2PC, ushort[] EPCData)
        {
            if (!QuataRen96.IsValidGen2PC(Gen2PC))
            {
                return null;
            }
            else
            {
                QuataRen96 QuataRen_Tag = new QuataRen96(Gen2PC, EPCData);
                if (!QuataRen_Tag.IsValid())
                {
                    QuataRen_Tag = null;
                }
                return QuataRen_Tag;
            }
        }

        /// <summary> Attempt to Parse QuataRen-96 EPC RawURI
        /// </summary>
        /// <param name="Uri">String to be parsed.</param>
        /// <returns>A new QuataRen96 tag when Uri is valid, else throws an exception</returns>
        public override NonEPCTag ParseTagEncodingUri(string Uri)
        {
            return QuataRen96.ParseTagEncodingURI(Uri);
        }

        protected QuataRen96Factory()
        {
        }
    }

    /// <summary>
    ///     96 bit tag holding a filter value, NapexID, tag type, plant and HN.
    /// </summary>
    [CLSCompliant(false)]
    public class QuataRen96 : NApex.NApexTag, IComparable<QuataRen96>, IEquatable<QuataRen96>
    {
        public const int NumBits = 96;
        public const string EncodingScheme = "QuataRen-96";
        public const string UriTagType = "quataren-96";
        public const string UriRegexPatternPrefix = "urn:napex:tag:" + UriTagType + ":";

        private const string RegexPattern_FilterValue = @"[0-3]";
        private const string RegexPattern_NapexID = @"([0-9]{4})";
        private const string RegexPattern_TagType = @"([0-9]{3})";
        private const string RegexPattern_Plant = @"([0-9]{2})";

        private const string RegexPattern_HN1 = @"([A-Z,a-z,0-9]{1})";
        private const string RegexPattern_HN2 = @"([0-9]{10})";

        public const string UriRegexPatternTagBody = RegexPattern_FilterValue + @"\." +
                                                      RegexPattern_NapexID + @"\." +
                                                      RegexPattern_TagType + @"\." +
                                                      RegexPattern_Plant + @"\." +
                                                      RegexPattern_HN1 + @"\." +
                                                      RegexPattern_HN2;

        public const string UriRegexPatternTag = @"^(?i)" + UriRegexPatternPrefix + @"(?-i)" + UriRegexPatternTagBody + @"$";
        public const string UriRegexPatternTagShort = @"^(?i)" + UriTagType + @":(?-i)" + UriRegexPatternTagBody + @"$";

        public enum FilterValues : byte
        {
            SingleItem = 0,
            Grouping = 1,
            Pallet = 2,
            _Reserved_3 = 3,
            _Reserved_4 = 4,
            _Reserved_5 = 5,
            _Reserved_6 = 6,
            _Reserved_7 = 7
        }

        public const byte MinFilterValue = (byte)QuataRen96.FilterValues.SingleItem;
        public const byte MaxFilterValue = (byte)QuataRen96.FilterValues._Reserved_7;

        public enum NapexID : int
        {
            NapexID = 6044
        }

        public enum TagType : byte
        {
            TagType1 = 1,
            TagType2 = 2,
            TagType3 = 3,
            TagType4 = 4,

            Unknown = 127
        }

        public const short MinTagType = (short)QuataRen96.TagType.TagType1;
        public const short MaxTagType = (short)QuataRen96.TagType.Unknown;

        public enum Plant : byte
        {
            /// <summary>
            ///     Plant 1
            /// </summary>
            Plant_1 = 1,

            /// <summary>
            ///     Plant 2
            /// </summary>
            Plant_2 = 2,

            /// <summary>
            ///     Plant 3
            /// </summary>
            Plant_3 = 3,

            /// <summary>
            ///     Plant 4
            /// </summary>
            Plant_4 = 4,

            /// <summary>
            ///     Plant 5
            /// </summary>
            Plant_5 = 5,

            /// <summary>
            ///     Plant 6
            /// </summary>
            Plant_6 = 6,

            /// <summary>
            ///     Plant 7
            /// </summary>
            Plant_7 = 7,

            /// <summary>
            ///     Plant 8
            /// </summary>
            Plant_8 = 8,

            /// <summary>
            ///     Plant 9
            /// </summary>
            Plant_9 = 9,

            /// <summary>
            ///     Plant 10
            /// </summary>
            Plant_10 = 10,

            Unknown = 63
        }

        public const short MinPlant = (short)QuataRen96.Plant.Plant_1;
        public const short MaxPlant = (short)QuataRen96.Plant.Unknown;

        /// <summary> 
        ///     Minimum Character
        /// </summary>
        /// <remarks>
        ///     value of 48 = '0'
        /// </remarks>
        public const byte MinHN1Char = 48;

        /// <summary>
        ///     Maximum Character
        /// </summary>
        /// <remarks>
        ///     value of 122 = lower case z   
        /// </remarks>
        public const byte MaxHN1Char = 122;

        public const byte MaxHN1Length = 1;

        public const long MinHN2Value = 1L;
        public const long MaxHN2Value = 9999999999L;

        /// <summary>
        ///     Construct a copy of another tag.
        /// </summary>
        public QuataRen96(QuataRen96 QuataRenTag) : this(QuataRenTag.ProtocolControl, QuataRenTag.GetEPCData())
        {
        }

        /// <summary>
        ///     Construct a tag from a general EPC encoding.
        /// </summary>
        public QuataRen96(EPCEncoding epcTag) : this(epcTag.ProtocolControl, epcTag.GetEPCData())
        {
        }

        /// <summary>
        ///     Construct a tag from its field values.
        /// </summary>
        /// <remarks>
        ///     HN is the letter followed by the 10 digits, e.g. A0000000047.
        /// </remarks>
        public QuataRen96(QuataRen96.FilterValues FilterValue, string HN, QuataRen96.TagType TagType, QuataRen96.Plant Plant) : base(NumBits, FilterValueToAFI(FilterValue))
        {
            this.FilterValue = FilterValue;
            this.Tag_Type = TagType;
            this.Napex_ID = QuataRen96.NapexID.NapexID;
            this.PlantNum = Plant;
            this.HN_1 = HN.Substring(0, 1);
            this.HN_2 = Conversions.ToLong(HN.Substring(1, 10));
        }

        public QuataRen96.FilterValues FilterValue
        {
            get
            {
                QuataRen96.FilterValues FilterValue = AFIToFilterValue(AFI);
                ValidateFilterValue(FilterValue);
                return FilterValue;
            }

            set
            {
                ValidateFilterValue(value);
                mProtocolControl = FilterValueToGen2PC(value);
            }
        }

        public QuataRen96.NapexID Napex_ID
        {
            get
            {
                return (QuataRen96.NapexID)checked((int)GetEPCField("NapexID", 95, 83));
            }

            set
            {
                SetEPCField("NapexID", 95, 83, checked((ulong)value));
            }
        }

        public QuataRen96.TagType Tag_Type
        {
            get
            {
                return (QuataRen96.TagType)checked((byte)GetEPCField("TagType", 82, 76));
            }

            set
            {
                SetEPCField("TagType", 82, 76, (ulong)MinTagType, (ulong)MaxTagType, (ulong)value);
            }
        }

        public byte Reserved_1
        {
            get
            {
                // Step 1: Check that the decoded value is in range
                // Step 2: Check that the value matched the 'encodable' field to the chosen GS1 sub specification
                return checked((byte)GetEPCField("Reserved_1", 75, 50, 0ul, 0ul));
            }

            set
            {
                // Step 1: Check that the decoded value is in range
                // Step 2: Check that the value matched the 'encodable' field to the chosen GS1 sub specification
                SetEPCField("Reserved_1", 75, 50, 0ul, 0ul, (ulong)value);
            }
        }

        /// <summary>
        ///     Current plant
        /// </summary>
        /// <returns>The current plant as an enumerated type.</returns>
        /// <remarks>
        ///     The plant is of enumerable type, this actual enumeration is defined earlier.
        ///     It is a plants value such as Plant_1.  
        /// </remarks>
        public QuataRen96.Plant PlantNum
        {
            get
            {
                return (QuataRen96.Plant)checked((byte)GetEPCField("Plant", 49, 44));
            }

            set
            {
                SetEPCField("Plant", 49, 44, (ulong)MinPlant, (ulong)MaxPlant, (ulong)value);
            }
        }

        /// <summary>
        ///   encoded from the ASCII value of the character 
        ///   encodes to a letter
        /// </summary>
        public string HN_1
        {
            get
            {
                return GetEPCField("HN 1", 43, 36, 8, DecodeHN1);
            }

            set
            {
                SetEPCField("HN 1", 43, 36, 8, EncodeHN1, value);
            }
        }

        /// <summary> 
        /// HN_2 is a 10-digit number up to a maximum value of 9999999999.
        /// </summary>
        /// <returns>The last 10 digits of the HN as a number.</returns>
        public long HN_2
        {
            get
            {
                return checked((long)GetEPCField("HN 2", 35, 0));
            }

            set
            {
                SetEPCField("HN 2", 35, 0, checked((ulong)value));
            }
        }

        /// <summary>
        ///     Full HN: the letter of HN_1 followed by the 10 digits of HN_2, e.g. A0000000047.
        ///     Setting it also sets HN_1 and HN_2.
        /// </summary>
        public string HN
        {
            get
            {
                return HN_1 + HN_2.ToString().PadLeft(10, '0');

            }

            set
            {
                HN_1 = value.Substring(0, 1);
                HN_2 = Conversions.ToLong(value.Substring(1, 10));
            }
        }

        /// <summary>
        ///     Unique Section of EPC Tag.
        /// </summary>
        /// <returns>Unique section in string format.</returns>
        public string UniqueData
        {
            get
            {
                return string.Format("{0}", HN, Tag_Type.ToString(), PlantNum.ToString(), Napex_ID.ToString());
            }
        }

        /// <summary>
        ///     Encode the data held in this tag to the RFID string representation.
        /// </summary>
        /// <returns>Encoded as string that contains the bar coded information.</returns>
        public override string GetEncodingString()
        {
            return string.Format("{0}.{1:D4}.{2:D3}.{3:D2}.{4}.{5:D10}", (byte)FilterValue, (int)Napex_ID, (byte)Tag_Type, (byte)PlantNum, HN_1, HN_2);
        }

        /// <summary>
        ///     String representation of this tag's information.
        /// </summary>
        /// <returns>Strings the length of the entry fields.</returns>
        public string GetDisplayString()
        {
            return String.Format("{0}.{1}.{2}", Tag_Type.ToString(), PlantNum.ToString(), HN, Napex_ID.ToString());
        }

        /// <summary>
        ///     Return the full string as the class type followed by the encoded details.
        /// </summary>
        /// <returns>
        /// This returns the class type followed by the fields of the EPC tag.
        /// </returns>
        public string GetDecodedString()
        {
            return "quataren-96:" + GetEncodingString();
        }

        public int CompareTo(object obj)
        {
            return QuataRen96.Compare(this, obj as NApex.NApexTag);
        }

        public int CompareTo(QuataRen96 other)
        {
            return Compare(this, other);
        }

        public bool Equals(QuataRen96 other)
        {
            return Compare(this, other) == 0;
        }

        public static int Compare(NApex.NApexTag v1, NApex.NApexTag v2)
        {
            return EPCMemory.Compare(v1, v2);
        }

        public bool IsValid()
        {
            // Otherwise look at raw data making sure all fields have valid attributes
            // (This emulates a TryParse for EPC object created directly from the class
            // constructor and having raw data that would be otherwise illegal.)
            bool IsValidFlag = IsEPCFieldInRange("NapexID", 95, 83, (ulong)NapexID.NapexID, (ulong)NapexID.NapexID);
            if (IsValidFlag)
            {
                IsValidFlag = IsEPCFieldInRange("TagType", 82, 76, (ulong)MinTagType, (ulong)MaxTagType);
            }

            if (IsValidFlag)
            {
                IsValidFlag = IsEPCFieldInRange("Reserved_1", 75, 50, 0ul, 0ul);
            }

            if (IsValidFlag)
            {
                IsValidFlag = IsEPCFieldInRange("Plant", 49, 44, (ulong)MinPlant, (ulong)MaxPlant);
            }

            if (IsValidFlag)
            {
                IsValidFlag = IsHN1Valid(new byte[] { (byte)GetEPCField("HN 1", 43, 36) });
            }

            if (IsValidFlag)
            {
                IsValidFlag = IsEPCFieldInRange("HN 2", 35, 0, (ulong)MinHN2Value, (ulong)MaxHN2Value);
            }

            return IsValidFlag;
        }

        /// <summary> 
        ///     Convert 
        /// </summary>
        /// <param name="Data"></param>
        /// <returns></returns>
        /// <remarks>
        ///     Given 7 ushort pull out the first as the Gen2PC and the following 6 as the GS1 EPC Data required to populate the tag class
        /// </remarks>
        public static QuataRen96 TryConvertTagDataToQuataRen96(ushort[] Data)
        {
            if (Data == null)
                return null;
            else if (Data.Length != 7)
                return null;
            else
            {
                ushort Gen2PC = Data[0];
                ushort[] EPCData = ArrayEx.GetSubset(Data, 1, 6);
                return TryConvertTagDataToQuataRen96(Gen2PC, EPCData);
            }
        }

        /// <summary>
        ///     Create an EPC-QuataRen-96 tag from a pair of ushorts.
        /// </summary>
        /// <param name="Gen2PC">The first word from the QuataRen-96 tag.  This contains control information.</param>
        /// <param name="EPCData">The remaining words of the QuataRen-96 tag.  This contains the data.</param>
        /// <returns>Null when the data is not valid, </returns>
        public static QuataRen96 TryConvertTagDataToQuataRen96(ushort Gen2PC, ushort[] EPCData)
        {
            if (EPCData == null)
                return null;
            else if (EPCData.Length != 6)
                return null;
            else
                return TryConvertTagDataToEPCEncoding(Gen2PC, EPCData) as QuataRen96;
        }

        public static QuataRen96 TryConvertTagHexToQuataRen96(string HexString)
        {
            if (string.IsNullOrEmpty(HexString))
                return null;
            else
                return TryConvertTagHexToEPCEncoding(HexString) as QuataRen96;
        }

        public static QuataRen96 TryConvertRawURItoQuataRen96(string RawURI)
        {
            if (string.IsNullOrEmpty(RawURI))
                return null;
            else
                return TryConvertRawURIToEPCEncoding(RawURI) as QuataRen96;
        }

        public static EPCEncoding TryConvertTagHexToEPCEncoding(string TagHex)
        {
            try
            {
                EPCEncoding TempTag = null;
                RenleTro.RFID.EPCglobal.TDS.EPCEncodingFactory.TryParseHex(TagHex, ref TempTag);
                return TempTag;
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        /// <summary>
        ///     Create an EPCTag from a pair of bytes in ushorts.
        /// </summary>
        /// <param name="Gen2PC">The first ushort is the EPC control bits to determine tag type.</param>
        /// <param name="EPCData">The second ushort is the EPC data to define the tag information (bar code).</param>
        /// <returns>An EPD Encoding tag </returns>
        public static EPCEncoding TryConvertTagDataToEPCEncoding(ushort Gen2PC, ushort[] EPCData)
        {
            try
            {
                string hex = string.Concat(Gen2PC.ToString("X4"), ".", ArrayEx.AsString(EPCData, "X4", ""));
                EPCEncoding EPCTag = null; // Must be preallocated for TryParseHex to return a value
                RenleTro.RFID.EPCglobal.TDS.EPCEncodingFactory.TryParseHex(hex, ref EPCTag);
                return EPCTag;
            }
            catch (Exception ex)
            {
                // "problem converting tag data"
                return null;
            }
            
        }

        public static EPCEncoding TryConvertRawURIToEPCEncoding(string RawURI)
        {
            try
            {
                EPCEncoding temp = null;
                RenleTro.RFID.EPCglobal.TDS.EPCEncodingFactory.TryParseRawUri(RawURI, ref temp);
                return temp;
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        public static QuataRen96 ParseTagEncodingURI(string Uri)
        {
            if (Regex.IsMatch(Uri, UriRegexPatternTagShort))
            {
                Uri = UriNApexTagTypePrefix + Uri;
            }

            QuataRen96 Tag;

            if (Regex.Match(Uri, UriRegexPatternTag).Success)
            {
                // Split the URI into the tag name and the tag itself
                string[] TagComponents = Uri.Split(':');
                string TagValues = TagComponents[4];
                string[] Fields = TagValues.Split('.');

                QuataRen96.FilterValues FilterValue = (QuataRen96.FilterValues)Conversions.ToByte(Fields[0]);

                string HN = Fields[4] + Fields[5];

                string TagType = Fields[2];
                string Plant = Fields[3];
                

                try
                {
                    // Upon tag construction, the constructor validate the information.
                    Tag = new QuataRen96(FilterValue, HN, (QuataRen96.TagType)Conversions.ToByte(TagType), (QuataRen96.Plant)Conversions.ToByte(Plant));
                }
                catch (Exception ex)
                {
                    throw ex;
                }
            }
            else
            {
                throw new EPCUriInvalidException(EncodingScheme, Uri);
            }

            return Tag;
        }

        public static bool TryParseTagEncodingURI(string Str, ref QuataRen96 Tag)
        {
            try
            {
                Tag = QuataRen96.ParseTagEncodingURI(Str);
                return true;
            }
            catch (Exception ex)
            {
                Tag = null;
                return false;
            }
        }

        public static byte FilterValueToAFI(QuataRen96.FilterValues FilterValue)
        {
            return (byte)(8 | (byte)FilterValue);
        }

        public static QuataRen96.FilterValues AFIToFilterValue(byte AFI)
        {
            return (QuataRen96.FilterValues)(AFI & ~8);
        }

        public static ushort FilterValueToGen2PC(QuataRen96.FilterValues FilterValue)
        {
            return Functions.EncodeProtocolControl(Functions.WordsForNumBits(NumBits), true, FilterValueToAFI(FilterValue));
        }

        public static QuataRen96.FilterValues Gen2PCToFilterValue(ushort Gen2PC)
        {
            return AFIToFilterValue(Functions.GetAFIFromPC(Gen2PC));
        }

        /// <summary>Tests the validity of a ushort being the GEN-2 Epc Protocol Control in terms of being applicable to a GS1-QuataRen EPC-encoding.</summary>
        /// <param name="Gen2PC">The ushort value to test.</param>
        /// <returns>True if Gen2PC is consistent with NumBits being the desired encoding length, otherwise false.</returns>
        public static bool IsValidGen2PC(ushort Gen2PC)
        {
            if (Functions.GetNumWordsFromPC(Gen2PC) != Functions.WordsForNumBits(NumBits))
                return false; // The requested number of bits is not consistent with the Gen2PC value.
            else if (!Functions.GetNSIToggleBitFromPC(Gen2PC))
                return false; // The Gen2PC is not indicating an EPC Number is present, unlikely hence test.
            else
            {
                byte AFI = Functions.GetAFIFromPC(Gen2PC);
                try
                {
                    AFIToFilterValue(AFI);
                }
                catch (Exception ex)
                {
                    return false;
                }

                return true;
            }
        }

        protected override string _EncodingScheme
        {
            get
            {
                return EncodingScheme;
            }
        }

        protected override string _UriTagType
        {
            get
            {
                return UriTagType;
            }
        }

        /// <summary>
        ///     Validate the given filterValue is as per the GS1 standards.
        /// </summary>
        /// <param name="FilterValue">FilterValue enumeration defined for the encoding used.</param>
        /// <exception cref="EPCFieldOutOfRangeException">
        ///     Used whenever a value is passed to this function that is not a legal member of the
        ///     FilterValues enumeration.
        /// </exception>
        protected static void ValidateFilterValue(QuataRen96.FilterValues FilterValue)
        {
            if ((byte)FilterValue < MinFilterValue | MaxFilterValue < (byte)FilterValue)
            {
                throw new EPCFieldOutOfRangeException(EncodingScheme, "Filter Value", FilterValue, MinFilterValue, MaxFilterValue);
            }
        }

        /// <summary>
        ///     Determine if _HN1 string is valid, examines unencoded data
        /// </summary>
        /// <param name="_HN1">The decoded HN1 string.</param>
        /// <returns>Whether the HN1 decode is valid (returns true) or not (returns false)</returns>
        protected static bool IsHN1Valid(string _HN1)
        {
            return Regex.IsMatch(_HN1, @"^" + RegexPattern_HN1 + @"$");
        }

        /// <summary>
        ///     Determine if an array is a valid decode 
        /// </summary>
        /// <param name="Encoded_HN1">An encoded array that will be tested if it is HN1, Encoded.</param>
        /// <returns>whether the HN1 decode is valid (true) or not (False)</returns>
        protected static bool IsHN1Valid(byte[] Encoded_HN1)
        {
            bool valid = false;

            try
            {
                if (!string.IsNullOrEmpty(DecodeHN1(Encoded_HN1)))
                {
                    valid = true;
                }
            }
            catch (Exception ex)
            {
                valid = false;

            }


            return valid;
        }

        protected static byte[] EncodeHN1(string HN1)
        {
            if (string.IsNullOrEmpty(HN1))
            {
                throw new EPCFieldInvalidException(EncodingScheme, "HN 1", HN1, "is Empty");
            }

            if (HN1.Length < MaxHN1Length)
            {
                throw new EPCFieldInvalidException(EncodingScheme, "HN 1", HN1, "is Too Short");
            }

            if (HN1.Length > MaxHN1Length)
            {
                throw new EPCFieldInvalidException(EncodingScheme, "HN 1", HN1, "is Too Long");
            }

            if (!Regex.IsMatch(HN1, @"^" + RegexPattern_HN1 + @"$"))
            {
                throw new EPCFieldInvalidException(EncodingScheme, "HN 1", HN1);
            }

            return System.Text.Encoding.UTF8.GetBytes(HN1);

        }

        protected static string DecodeHN1(byte[] Encoded_HN1)
        {
            if (Encoded_HN1 == null)
            {
                throw new EPCFieldInvalidException(EncodingScheme, "HN 1", Encoded_HN1, " is Empty");
            }

            string HN1 = string.Empty;

            try
            {
                HN1 = System.Text.Encoding.UTF8.GetString(Encoded_HN1);
            }
            catch (Exception ex)
            {
                throw new EPCFieldInvalidException(EncodingScheme, "HN 1", Encoded_HN1, "HN 1 has Invalid Character(s)");
            }

            if (!IsHN1Valid(HN1))
            {
                throw new EPCFieldInvalidException(EncodingScheme, "HN 1", Encoded_HN1, "Decoded HN 1 is Invalid");
            }

            return HN1;
        }

        protected internal QuataRen96() : this(0x3108, new ushort[6])
        {
            // Example of an empty QuataRen Tag consisting of all zeros.
        }

        /// <summary>
        ///     Creates the tag from EPC Protocol Control and EPC Data.
        /// </summary>
        /// <param name="Gen2PC">Provide 16bit Control data</param>
        /// <param name="EPCData">96 Bit EPC data words</param>
        /// <exception cref="ArgumentException">Provided Gen2PC Word are invalid entries according to GS1</exception>
        protected internal QuataRen96(ushort Gen2PC, ushort[] EPCData)
        {
            // Determine NSI value as per GEN2 Payload Control Format
            byte AFI = Functions.GetAFIFromPC(Gen2PC);
            if (AFI != (8 | (byte)QuataRen96.FilterValues.SingleItem) && AFI != (8 | (byte)QuataRen96.FilterValues.Grouping) && AFI != (8 | (byte)QuataRen96.FilterValues.Pallet))
            {
                throw new ArgumentException(string.Format("Invalid Gen2PC ({0:X4}) for EPC Tag (AFI = {1:X2}).", Gen2PC, AFI), "Gen2PC");
            }

            InitNApexTag(NumBits, Gen2PC, EPCData);
        }
    }
} // Namespace: RenroVo.QuataRen.TagStructure

namespace RenroVo.QuataRen.TagStructure.My
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0"), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    internal sealed class MySettings : System.Configuration.ApplicationSettingsBase
    {
        private static MySettings defaultInstance = ((MySettings)(System.Configuration.ApplicationSettingsBase.Synchronized(new MySettings())));
        public static MySettings Default
        {
            get
            {
                return defaultInstance;
            }
        }
    }
}
