using System.IO;
using System.Collections.Generic;

namespace mypkg
{
    /// <summary>
    /// The order matters if values are stored as numbers; adding members anywhere but the end
    /// changes later values.
    /// </summary>
    public enum PKGSourceType
    {
        XAML,   //动态字幕
        GT,     //万能字幕
        VirtualSet, //虚拟演播室
        Image,  //图片
        PPT,    //PPT
        Video,  //视频
        Audio,  //音频
        LUT,    //LUT
        VirtualSet3D,    //3D虚拟演播室（影棚）
        VirtualSet3DFigure, //3D虚拟演播室动态
        AE, //ae模板
        Mask,   //通道
        MultiImageSource //多图片预设
    }

    /// <summary>
    /// Package returns a new stream that the caller owns; FilterMainFile picks the single main file
    /// out of a uri list.
    /// </summary>
    interface IMaterialSource
    {
        Dictionary<string, Stream> SaveOriginFile();
        byte[] ReadThumbnal();
        Stream Package(string path);
        Stream Package(List<string> uriList);
        string FilterMainFile(List<string> urlList);
    }
}
