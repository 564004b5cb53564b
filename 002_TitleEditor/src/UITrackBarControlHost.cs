/*
 * Hosts a newly made UITrackTextBar as a control in a ribbon.
 */
using C1.Win.C1Ribbon;

namespace TitleEditor
{
    public class UITrackBarControlHost : RibbonControlHost
    {
        public UITrackBarControlHost() : base(new UITrackTextBar())
        {
        }
    }
}
