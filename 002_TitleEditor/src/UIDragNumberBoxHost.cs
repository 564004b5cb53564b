namespace TitleEditor
{
    /// <summary>
    /// Ribbon item that hosts one UIDragNumberBox.
    /// </summary>
    public class UIDragNumberBoxHost : C1.Win.C1Ribbon.RibbonControlHost
    {
        public UIDragNumberBoxHost() : base(new UIDragNumberBox())
        {
        }
    }
}
