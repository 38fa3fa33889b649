// Stand-in for the maker's licence library, which can't be had here. A licence server's stand-in
// always refuses: no licence is ever authentic, and there is no key.
namespace EEBRegIn_MM_02
{
    public class RegIn
    {
        public class LicenseInfo
        {
            public static string strKey = "";

            public bool IsAuthentic(string name1, string name2, string name3, string licenseKey, string value1, string value2, string value3, bool online)
            {
                return false;
            }
        }
    }
}
