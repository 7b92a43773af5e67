/*
 * Gives settings classes a shared pair of XML helpers that serialize an object to a file and back;
 * subclasses supply Load and Save.
 */
using System;

namespace Rendatix.MtConnect.Files
{
    public abstract class cFILES_XmlFilesBase
    {
        public abstract bool Load(string FileName);
        public abstract bool Save(string FileName);

        protected object Load_XML_File(string FileName, object Obj)
        {
            System.IO.FileStream fs = null;
            try
            {
                fs = new System.IO.FileStream(FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                // The serializer is built for the runtime type of Obj, so subclasses pass their
                // own Items instance and cast the returned object back.
                System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(Obj.GetType());
                Obj = serializer.Deserialize(fs);
                fs.Close();
            }
            catch
            {
                if (fs != null) fs.Close();
                // Any failure closes the stream and surfaces as a plain Exception with an empty
                // message, which the subclasses catch and turn into false.
                throw new Exception("");
            }
            return Obj;
        }

        protected void Save_XML_File(string FileName, object Obj)
        {
            System.IO.FileStream fs = null;
            try
            {
                // FileMode.Create truncates an existing file, so an error during serialization
                // leaves it partly written.
                fs = new System.IO.FileStream(FileName, System.IO.FileMode.Create);
                System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(Obj.GetType());
                serializer.Serialize(fs, Obj);
                fs.Close();
            }
            catch
            {
                if (fs != null) fs.Close();
                throw new Exception("");
            }
        }
    }
}
