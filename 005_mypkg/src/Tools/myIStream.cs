using System;
using System.IO;

namespace Tools
{
    /// <summary>
    /// 文件大小单位
    /// </summary>
    public enum FileUnit
    {
        /// <summary>
        /// 字节
        /// </summary>
        B,
        /// <summary>
        /// 千字节(KiloByte)
        /// </summary>
        KB,
        /// <summary>
        /// 兆字节(MegaByte)
        /// </summary>
        MB,
        /// <summary>
        /// 吉字节(GigaByte)
        /// </summary>
        GB,
        /// <summary>
        /// 太字节(TeraByte)
        /// </summary>
        TB,
        /// <summary>
        /// 拍字节(PetaByte)
        /// </summary>
        PB,
        /// <summary>
        /// 艾字节(ExaByte)
        /// </summary>
        EB,
        /// <summary>
        /// 泽字节(ZettaByte)
        /// </summary>
        ZB,
        /// <summary>
        /// 尧字节(YottaByte)
        /// </summary>
        YB
    };

    /// <summary>
    /// Returns a bool, unlike the other callbacks, so the handler can send a result back to the
    /// sender.
    /// </summary>
    internal delegate bool RequestProgressCallback(object sender, OneParamEventArgs<int> e);

    internal delegate void RequestCanceledCallback(object sender, OneParamEventArgs<int> e);

    /// <summary>
    /// Delivers the finished result as a Stream inside the event arguments.
    /// </summary>
    internal delegate void RequestCompleteCallback(object sender, OneParamEventArgs<Stream> e);

    internal delegate void RequestErrorCallback(object sender, OneParamEventArgs<Exception> e);
}
