// Stand-in for the hardware licence key library (a USB key device). No key device exists here:
// it always reports that no key is connected and grants no feature.
namespace GARDENIASafeLib
{
    public class SafeLib
    {
        public SafeLib(string binFolder) { }

        /// <summary>No key is connected, so no feature is licensed.</summary>
        public bool verifyLicensedFeature(int featureId) { return false; }

        public bool IsKeyNotConnected { get { return true; } }

        public string GetReportStatus() { return "No hardware key is connected."; }
    }
}
