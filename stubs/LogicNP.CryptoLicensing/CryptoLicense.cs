// Stand-in for LogicNP.CryptoLicensing.CryptoLicense (no registry serves it). The vendor's licence
// format and signature check are not available, so this stand-in validates no licence: the machine
// code it reports is unknown and never equals any activation key a station sends, an empty one
// included. No key is made and every licence check that rests on it refuses.
using System;

namespace LogicNP.CryptoLicensing
{
    public class CryptoLicense
    {
        readonly string unmatchable = "\0no valid licence " + Guid.NewGuid().ToString("N");

        public CryptoLicense(string licenseCode, string validationKey) { }

        // A licence that does not validate carries no machine code; this value stands for "none"
        // and cannot be equal to a key sent by a station.
        public string MachineCodeAsString { get { return unmatchable; } }
    }
}
