using System.Collections.Generic;

namespace XAMLTitle
{
    /// <summary>
    /// One editable element of a title, an item of the props JSON array. The member names are the
    /// JSON names hosts read and write.
    /// </summary>
    class WcgItem
    {
        // "TextBlock", "TextBlockDesign" or "Image"
        public string Type;
        public string Name;
        // The text, or the image source for an Image
        public string Text;
        // The texts of the Runs when a TextBlock has more than one inline, else null
        public List<string> Inlines;
        // A brush as text, e.g. #FFFFFFFF
        public string TextColor;
        public string FontName;
        public int FontSize;
    }
}
