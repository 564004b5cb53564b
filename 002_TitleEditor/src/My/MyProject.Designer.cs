using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.CodeDom.Compiler;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using TitleEditor.My;

namespace TitleEditor.My
{
    [StandardModule()]
    [HideModuleName()]
    [GeneratedCode("MyTemplate", "11.0.0.0")]
    internal sealed class MyProject
    {
        // Computer object for My.Computer
        private static readonly ThreadSafeObjectProvider<MyComputer> m_ComputerObjectProvider = new ThreadSafeObjectProvider<MyComputer>();

        [HelpKeyword("My.Computer")]
        internal static MyComputer Computer
        {
            [DebuggerHidden()]
            get
            {
                return m_ComputerObjectProvider.GetInstance;
            }
        }

        // Application object for My.Application
        private static readonly ThreadSafeObjectProvider<MyApplication> m_AppObjectProvider = new ThreadSafeObjectProvider<MyApplication>();

        [HelpKeyword("My.Application")]
        internal static MyApplication Application
        {
            [DebuggerHidden()]
            get
            {
                return m_AppObjectProvider.GetInstance;
            }
        }

        // User object for My.User
        private static readonly ThreadSafeObjectProvider<Microsoft.VisualBasic.ApplicationServices.User> m_UserObjectProvider = new ThreadSafeObjectProvider<Microsoft.VisualBasic.ApplicationServices.User>();

        [HelpKeyword("My.User")]
        internal static Microsoft.VisualBasic.ApplicationServices.User User
        {
            [DebuggerHidden()]
            get
            {
                return m_UserObjectProvider.GetInstance;
            }
        }
        [MyGroupCollection("System.Windows.Forms.Form", "Create__Instance__", "Dispose__Instance__", "My.MyProject.Forms")]
        [EditorBrowsable(EditorBrowsableState.Never)]
        internal sealed class MyForms
        {
            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmAnimationView m_frmAnimationView;
            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmBitmap m_frmBitmap;
            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmFontSelector m_frmFontSelector;
            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmGradient m_frmGradient;
            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmLog m_frmLog;
            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmmain m_frmmain;
            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmNewDocument m_frmNewDocument;
            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmSplash m_frmSplash;
            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmTextInput m_frmTextInput;
            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmWait m_frmWait;

            [ThreadStatic()]
            private static Hashtable m_FormBeingCreated;

            public frmAnimationView frmAnimationView
            {
                [DebuggerHidden()]
                get
                {
                    m_frmAnimationView = Create__Instance__(m_frmAnimationView);
                    return m_frmAnimationView;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmAnimationView))
                        return;
                    if (value is not null)
                    {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_frmAnimationView);
                }
            }

            public frmBitmap frmBitmap
            {
                [DebuggerHidden()]
                get
                {
                    m_frmBitmap = Create__Instance__(m_frmBitmap);
                    return m_frmBitmap;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmBitmap))
                        return;
                    if (value is not null)
                    {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_frmBitmap);
                }
            }

            public frmFontSelector frmFontSelector
            {
                [DebuggerHidden()]
                get
                {
                    m_frmFontSelector = Create__Instance__(m_frmFontSelector);
                    return m_frmFontSelector;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmFontSelector))
                        return;
                    if (value is not null)
                    {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_frmFontSelector);
                }
            }

            public frmGradient frmGradient
            {
                [DebuggerHidden()]
                get
                {
                    m_frmGradient = Create__Instance__(m_frmGradient);
                    return m_frmGradient;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmGradient))
                        return;
                    if (value is not null)
                    {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_frmGradient);
                }
            }

            public frmLog frmLog
            {
                [DebuggerHidden()]
                get
                {
                    m_frmLog = Create__Instance__(m_frmLog);
                    return m_frmLog;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmLog))
                        return;
                    if (value is not null)
                    {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_frmLog);
                }
            }

            public frmmain frmmain
            {
                [DebuggerHidden()]
                get
                {
                    m_frmmain = Create__Instance__(m_frmmain);
                    return m_frmmain;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmmain))
                        return;
                    if (value is not null)
                    {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_frmmain);
                }
            }

            public frmNewDocument frmNewDocument
            {
                [DebuggerHidden()]
                get
                {
                    m_frmNewDocument = Create__Instance__(m_frmNewDocument);
                    return m_frmNewDocument;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmNewDocument))
                        return;
                    if (value is not null)
                    {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_frmNewDocument);
                }
            }

            public frmSplash frmSplash
            {
                [DebuggerHidden()]
                get
                {
                    m_frmSplash = Create__Instance__(m_frmSplash);
                    return m_frmSplash;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmSplash))
                        return;
                    if (value is not null)
                    {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_frmSplash);
                }
            }

            public frmTextInput frmTextInput
            {
                [DebuggerHidden()]
                get
                {
                    m_frmTextInput = Create__Instance__(m_frmTextInput);
                    return m_frmTextInput;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmTextInput))
                        return;
                    if (value is not null)
                    {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_frmTextInput);
                }
            }

            public frmWait frmWait
            {
                [DebuggerHidden()]
                get
                {
                    m_frmWait = Create__Instance__(m_frmWait);
                    return m_frmWait;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmWait))
                        return;
                    if (value is not null)
                    {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_frmWait);
                }
            }
            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public override bool Equals(object o)
            {
                return base.Equals(RuntimeHelpers.GetObjectValue(o));
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public override int GetHashCode()
            {
                return base.GetHashCode();
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            internal new Type GetType()
            {
                return typeof(MyForms);
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public override string ToString()
            {
                return base.ToString();
            }

            [DebuggerHidden()]
            private static T Create__Instance__<T>(T Instance) where T : Form, new()
            {
                if (Instance is null || Instance.IsDisposed)
                {
                    if (m_FormBeingCreated is not null)
                    {
                        if (m_FormBeingCreated.ContainsKey(typeof(T)))
                        {
                            throw new InvalidOperationException(Utils.GetResourceString("WinForms_RecursiveFormCreate"));
                        }
                    }
                    else
                    {
                        m_FormBeingCreated = new Hashtable();
                    }

                    m_FormBeingCreated.Add(typeof(T), null);
                    try
                    {
                        return new T();
                    }
                    catch (TargetInvocationException ex) when (ex.InnerException is not null)
                    {
                        throw new InvalidOperationException(Utils.GetResourceString("WinForms_SeeInnerException", ex.InnerException.Message), ex.InnerException);
                    }
                    finally
                    {
                        m_FormBeingCreated.Remove(typeof(T));
                    }
                }

                return Instance;
            }

            [DebuggerHidden()]
            private void Dispose__Instance__<T>(ref T instance) where T : Form
            {
                instance.Dispose();
                instance = null;
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public MyForms()
            {
            }
        }
        // Forms for My.Forms
        private static ThreadSafeObjectProvider<MyForms> m_MyFormsObjectProvider = new ThreadSafeObjectProvider<MyForms>();

        [HelpKeyword("My.Forms")]
        internal static MyForms Forms
        {
            [DebuggerHidden()]
            get
            {
                return m_MyFormsObjectProvider.GetInstance;
            }
        }

        [MyGroupCollection("System.Web.Services.Protocols.SoapHttpClientProtocol", "Create__Instance__", "Dispose__Instance__", "")]
        [EditorBrowsable(EditorBrowsableState.Never)]
        internal sealed class MyWebServices
        {
            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public override bool Equals(object o)
            {
                return base.Equals(RuntimeHelpers.GetObjectValue(o));
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public override int GetHashCode()
            {
                return base.GetHashCode();
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            internal new Type GetType()
            {
                return typeof(MyWebServices);
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public override string ToString()
            {
                return base.ToString();
            }

            [DebuggerHidden()]
            private static T Create__Instance__<T>(T instance) where T : new()
            {
                if (instance is null)
                {
                    return new T();
                }
                else
                {
                    return instance;
                }
            }

            [DebuggerHidden()]
            private void Dispose__Instance__<T>(ref T instance)
            {
                instance = default;
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public MyWebServices()
            {
            }
        }
        [EditorBrowsable(EditorBrowsableState.Never)]
        [ComVisible(false)]
        internal sealed class ThreadSafeObjectProvider<T> where T : new()
        {
            [ThreadStatic()]
            private static T m_ThreadStaticValue;

            internal T GetInstance
            {
                [DebuggerHidden()]
                get
                {
                    if (m_ThreadStaticValue is null)
                        m_ThreadStaticValue = Activator.CreateInstance<T>();
                    return m_ThreadStaticValue;
                }
            }
        }

        // Web service object for My.WebServices
        private static readonly ThreadSafeObjectProvider<MyWebServices> m_MyWebServicesObjectProvider = new ThreadSafeObjectProvider<MyWebServices>();

        [HelpKeyword("My.WebServices")]
        internal static MyWebServices WebServices
        {
            [DebuggerHidden()]
            get
            {
                return m_MyWebServicesObjectProvider.GetInstance;
            }
        }
    }
}
