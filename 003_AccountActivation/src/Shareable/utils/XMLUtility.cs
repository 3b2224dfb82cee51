using System.IO;
using System.Runtime.Serialization;
using System.Xml;

namespace Shareable.utils
{
    /// <summary>
    /// Writes objects as XML that names their types, so that a file can be read back without saying what it holds.
    /// </summary>
    public static class XMLUtility
    {
        public static string Serialize(object data)
        {
            StringWriter text = new StringWriter();
            using (XmlWriter writer = XmlWriter.Create(text, new XmlWriterSettings { Indent = true }))
            {
                new NetDataContractSerializer().WriteObject(writer, data);
            }
            return text.ToString();
        }

        public static object Deserialize(string filename)
        {
            using (XmlReader reader = XmlReader.Create(new StringReader(File.ReadAllText(filename))))
            {
                return new NetDataContractSerializer().ReadObject(reader);
            }
        }
    }
}
