/*
 * Holds the connection settings for one NC (enable flag, host name or IP address, port and macro
 * DB number), with fixed defaults or values copied from another instance.
 */
namespace Rendatix.MtConnect.Common
{
    public class cCMN_NcInfo
    {
        public bool Enable;
        public string NameOrIpAddress;
        public int IpPortNum;
        public int MacroDbNum;

        public cCMN_NcInfo()
        {
            Enable = true;
            NameOrIpAddress = string.Empty;
            IpPortNum = 10000;
            MacroDbNum = 1;
        }

        /// <summary>
        /// Copies each field from prev, which must not be null.
        /// </summary>
        public cCMN_NcInfo(cCMN_NcInfo prev)
        {
            Enable          = prev.Enable;
            NameOrIpAddress = prev.NameOrIpAddress;
            IpPortNum       = prev.IpPortNum;
            MacroDbNum      = prev.MacroDbNum;
        }
    }
}
