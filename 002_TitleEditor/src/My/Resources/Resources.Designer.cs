namespace TitleEditor.My.Resources
{
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources()
        {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("TitleEditor.My.Resources.TitleEditor.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }
            set
            {
                resourceCulture = value;
            }
        }

        internal static System.Drawing.Bitmap _1black16
        {
            get
            {
                object obj = ResourceManager.GetObject("_1black16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap _1green16
        {
            get
            {
                object obj = ResourceManager.GetObject("_1green16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap _2black16
        {
            get
            {
                object obj = ResourceManager.GetObject("_2black16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap _2green16
        {
            get
            {
                object obj = ResourceManager.GetObject("_2green16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap _3black16
        {
            get
            {
                object obj = ResourceManager.GetObject("_3black16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap _3green16
        {
            get
            {
                object obj = ResourceManager.GetObject("_3green16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap color16
        {
            get
            {
                object obj = ResourceManager.GetObject("color16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap color16b
        {
            get
            {
                object obj = ResourceManager.GetObject("color16b", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap dash16
        {
            get
            {
                object obj = ResourceManager.GetObject("dash16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap dashdot16
        {
            get
            {
                object obj = ResourceManager.GetObject("dashdot16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap dashdotdot16
        {
            get
            {
                object obj = ResourceManager.GetObject("dashdotdot16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap dot16
        {
            get
            {
                object obj = ResourceManager.GetObject("dot16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap ellipse32
        {
            get
            {
                object obj = ResourceManager.GetObject("ellipse32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap eye16
        {
            get
            {
                object obj = ResourceManager.GetObject("eye16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap eye16off
        {
            get
            {
                object obj = ResourceManager.GetObject("eye16off", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap gradient16
        {
            get
            {
                object obj = ResourceManager.GetObject("gradient16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap image16
        {
            get
            {
                object obj = ResourceManager.GetObject("image16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap image32
        {
            get
            {
                object obj = ResourceManager.GetObject("image32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap InOut32
        {
            get
            {
                object obj = ResourceManager.GetObject("InOut32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap minus
        {
            get
            {
                object obj = ResourceManager.GetObject("minus", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap Play32
        {
            get
            {
                object obj = ResourceManager.GetObject("Play32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap playbig
        {
            get
            {
                object obj = ResourceManager.GetObject("playbig", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap plus
        {
            get
            {
                object obj = ResourceManager.GetObject("plus", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap qrcode32
        {
            get
            {
                object obj = ResourceManager.GetObject("qrcode32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap radialgradient16
        {
            get
            {
                object obj = ResourceManager.GetObject("radialgradient16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap rectangle32
        {
            get
            {
                object obj = ResourceManager.GetObject("rectangle32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap reflection32
        {
            get
            {
                object obj = ResourceManager.GetObject("reflection32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap righttriangle32
        {
            get
            {
                object obj = ResourceManager.GetObject("righttriangle32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap rotate16
        {
            get
            {
                object obj = ResourceManager.GetObject("rotate16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap rotate32
        {
            get
            {
                object obj = ResourceManager.GetObject("rotate32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap rtl16
        {
            get
            {
                object obj = ResourceManager.GetObject("rtl16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap securitylock
        {
            get
            {
                object obj = ResourceManager.GetObject("securitylock", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap securityunlock
        {
            get
            {
                object obj = ResourceManager.GetObject("securityunlock", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap solid16
        {
            get
            {
                object obj = ResourceManager.GetObject("solid16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap splash2
        {
            get
            {
                object obj = ResourceManager.GetObject("splash2", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap Stop32
        {
            get
            {
                object obj = ResourceManager.GetObject("Stop32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap stopbig
        {
            get
            {
                object obj = ResourceManager.GetObject("stopbig", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap Stroke32
        {
            get
            {
                object obj = ResourceManager.GetObject("Stroke32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap text32
        {
            get
            {
                object obj = ResourceManager.GetObject("text32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap text3d32
        {
            get
            {
                object obj = ResourceManager.GetObject("text3d32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap text3d32_new
        {
            get
            {
                object obj = ResourceManager.GetObject("text3d32-new", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap ticker32
        {
            get
            {
                object obj = ResourceManager.GetObject("ticker32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap toolarrow32
        {
            get
            {
                object obj = ResourceManager.GetObject("toolarrow32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap transparent16
        {
            get
            {
                object obj = ResourceManager.GetObject("transparent16", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap triangle32
        {
            get
            {
                object obj = ResourceManager.GetObject("triangle32", resourceCulture);
                return (System.Drawing.Bitmap)obj;
            }
        }
    }
}
