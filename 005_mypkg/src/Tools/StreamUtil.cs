using System;
using System.IO;
using System.Net;

namespace Tools
{
    public static class StreamUtil
    {
        /// <summary>
        /// Reads a file path, a file: uri or a local http uri into a seekable MemoryStream.
        /// </summary>
        public static Stream ReadFromUri(string pathOrLocalHttp)
        {
            byte[] bytes;
            if (Uri.TryCreate(pathOrLocalHttp, UriKind.Absolute, out Uri uri)
                && (uri.Scheme == Uri.UriSchemeHttp || uri.Scheme == Uri.UriSchemeHttps))
            {
                using (var client = new WebClient())
                    bytes = client.DownloadData(uri);
            }
            else
            {
                bytes = File.ReadAllBytes(uri != null && uri.IsFile ? uri.LocalPath : pathOrLocalHttp);
            }
            return new MemoryStream(bytes);
        }
    }
}
