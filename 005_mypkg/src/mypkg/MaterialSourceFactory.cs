/*
 * Chooses the IMaterialSource strategy for a package from HeadInfo.type. Each material class
 * receives the same file object, so it can read that file's Content and HeadInfo later.
 */
namespace mypkg
{
    /// <summary>
    /// 素材来源工厂是一个静态类
    /// </summary>
    static class MaterialSourceFactory
    {
        /// <summary>
        /// 根据文件创建素材来源策略
        /// </summary>
        /// <param name="myTitleFile"></param>
        /// <returns></returns>
        internal static IMaterialSource Create(MYPKGFile myTitleFile)
        {
            IMaterialSource materialSource = null;

            // Comparisons run in order and the first match wins. GT maps to SelviRoSource, and
            // VirtualSet, VirtualSet3D and VirtualSet3DFigure all share VirtualSetSource.
            if (myTitleFile.HeadInfo.type == PKGSourceType.XAML)
                materialSource = new XamlTitleSource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.GT)
                materialSource = new SelviRoSource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.VirtualSet)
                materialSource = new VirtualSetSource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.PPT)
                materialSource = new PPTSource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.Image)
                materialSource = new ImageSource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.Video)
                materialSource = new VideoSource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.Audio)
                materialSource = new AudioSource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.LUT)
                materialSource = new LUTSource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.VirtualSet3D)
                materialSource = new VirtualSetSource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.VirtualSet3DFigure)
                materialSource = new VirtualSetSource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.AE)
                materialSource = new AESource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.Mask)
                materialSource = new MaskSource(myTitleFile);
            else if (myTitleFile.HeadInfo.type == PKGSourceType.MultiImageSource)
                materialSource = new MultiImageSource(myTitleFile);

            // A type with no branch leaves null here, so callers must check the result before
            // using it.
            return materialSource;
        }
    }
}
