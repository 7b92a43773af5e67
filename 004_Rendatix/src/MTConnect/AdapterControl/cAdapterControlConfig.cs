/*
 * Bundles the settings for one adapter control: agent port, NC address and port, work folder, two
 * index values and a notification callback, all in public mutable fields.
 */
using System.Windows.Forms;
using System.Xml.XPath;

namespace Rendatix.MtConnect.AdapterControl
{
    public class cAdapterControlConfig
    {
        /// <summary>
        /// Callback signature taking one untyped argument.
        /// </summary>
        public delegate void dTaskNotify(object arg);

        public int AgentPort;
        public string NcAddress;
        public int NctPort;
        public string WorkFolder;
        public dTaskNotify TaskNotify;
        public int NcArrayListIdx;
        public int NcListViewIdx;

        /// <summary>
        /// Copies each argument into its field unchanged, with no validation, so a null callback or
        /// address is stored as given.
        /// </summary>
        public cAdapterControlConfig(int AgentPort, string NcAddress, int NctPort, string WorkFolder, int NcArrayListIdx, int NcListViewIdx, dTaskNotify TaskNotify)
        {
            this.AgentPort = AgentPort;
            this.NcAddress = NcAddress;
            this.NctPort = NctPort;
            this.WorkFolder = WorkFolder;
            this.NcArrayListIdx = NcArrayListIdx;
            this.NcListViewIdx = NcListViewIdx;
            this.TaskNotify = TaskNotify;
        }
    }
}
