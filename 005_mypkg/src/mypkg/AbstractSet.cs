using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;
using Tools;

namespace mypkg
{
    /// <summary>
    /// What a packed virtual set holds: the paths of its main.xml, .agp, .uproject and cap folder as packed.
    /// </summary>
    static class AbstractSet
    {
        public const string PACK_INFO = "/packinfo.xml";

        /// <summary>
        /// Adds the set's pack info to the parts about to be zipped; a path not given stays empty.
        /// </summary>
        internal static void CreatePackInfo(Dictionary<Uri, Stream> dict, string mainXml, string agp, string uproject, string capFolder)
        {
            var info = new XElement("PackInfo",
                new XElement("MainXml", mainXml ?? ""), new XElement("Agp", agp ?? ""),
                new XElement("UProject", uproject ?? ""), new XElement("Cap", capFolder ?? ""));
            var stream = new MemoryStream();
            info.Save(stream);
            stream.Position = 0;
            dict[ZipUtil.CreatePartUri(new Uri(PACK_INFO, UriKind.Relative))] = stream;
        }
    }
}
