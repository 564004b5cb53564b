/*
 * Converts a HeadInfo to UTF-8 JSON bytes with Json.NET and turns a stream of such bytes back into
 * a HeadInfo.
 */
using System.Text;
using System.IO;
using Newtonsoft.Json;

namespace mypkg
{
    /// <summary>
    /// 头文件扩展
    /// </summary>
    static class HeadInfoEx
    {
        /// <summary>
        /// 头文件转字节
        /// </summary>
        /// <param name="headInfo"></param>
        /// <returns></returns>
        public static byte[] ToBytes(this HeadInfo headInfo)
        {
            string jsonHead = JsonConvert.SerializeObject(headInfo);
            return Encoding.UTF8.GetBytes(jsonHead);
        }

        /// <summary>
        /// 流中读取头文件
        /// </summary>
        /// <param name="stream"></param>
        /// <returns></returns>
        public static HeadInfo ToHead(this Stream stream)
        {
            // Rewinds first, so the stream must be seekable and is read in full regardless of
            // where it was left; its Length sets the buffer size.
            stream.Position = 0;
            byte[] bytes = new byte[stream.Length];
            stream.Read(bytes, 0, bytes.Length);

            return JsonConvert.DeserializeObject<HeadInfo>(Encoding.UTF8.GetString(bytes));
        }
    }
}
