/*
 * Holds run settings with built-in defaults and reads or writes them as XML through the base-class
 * serializer. Every failure comes back as a false return rather than an exception.
 */
using Rendatix.MtConnect.Common;

namespace Rendatix.MtConnect.Files
{
    public class cFILES_Configuration : cFILES_XmlFilesBase
    {
        /// <summary>
        /// Deserialization starts from a new instance, so any field the file leaves out keeps the
        /// default set in this constructor.
        /// </summary>
        public class cItems
        {
            public eCMN_RunMode RumMode;
            public eCMN_Language Language;
            public string DefaultMtConnectFolder;
            public int NcSampleMultiThreadCount;
            public int WaitAgentStartUp;
            public int NcCommTimeout;

            public cItems()
            {
                RumMode = eCMN_RunMode.Normal;
                Language = eCMN_Language.Auto;
                DefaultMtConnectFolder = @"C:\RendatixMachineTools\MTConnect";
                NcSampleMultiThreadCount = 1;
                WaitAgentStartUp = 3000;
                NcCommTimeout = 10000;
            }
        }

        public cItems Items;

        public cFILES_Configuration()
        {
            Items = new cItems();
        }

        public override bool Load(string FileName)
        {
            bool Ans = true;
            try
            {
                // Items is reassigned only after the whole file deserializes, so a failed load
                // leaves the previous values in place.
                Items = (cItems)Load_XML_File(FileName, Items);
            }
            catch
            {
                Ans = false;
            }
            return Ans;
        }

        public override bool Save(string FileName)
        {
            bool Ans = true;
            try
            {
                Save_XML_File(FileName, Items);
            }
            catch
            {
                Ans = false;
            }
            return Ans;
        }
    }
}
