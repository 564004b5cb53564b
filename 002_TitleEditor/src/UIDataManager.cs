/*
 * Keeps three ribbon checkboxes in step with the data flags of the first selected graphics object,
 * in both directions. UpdateUI copies the Hidden, Transit and Visible bits into the boxes, or
 * disables the tab when there is no object or it is a LayerObject. Any box change then rebuilds
 * DataFlags from all three boxes. Reassigning a checkbox property moves the shared handler from
 * the old box to the new one.
 */
using System;
using C1.Win.C1Ribbon;

using C1.Win.C1Input;


using System.Windows.Forms;

using GraphicsEngine;
using System.Runtime.CompilerServices;

namespace TitleEditor
{
    public class UIDataManager : UIManagerBase
    {
        private RibbonTab m_DataTab;
        private RibbonCheckBox _m_Hidden;

        /// <summary>
        /// The Synchronized setter locks the instance. Unsubscribing with a newly built delegate
        /// works because delegates compare equal by target and method.
        /// </summary>
        public virtual RibbonCheckBox m_Hidden
        {
            get
            {
                return this._m_Hidden;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_m_Hidden != null) _m_Hidden.CheckedChanged -= new EventHandler(this.m_Hidden_CheckedChanged);
                _m_Hidden = value;
                if (_m_Hidden != null) _m_Hidden.CheckedChanged += new EventHandler(this.m_Hidden_CheckedChanged);
            }
        }

        private RibbonCheckBox _m_NoEvents;

        public virtual RibbonCheckBox m_NoEvents
        {
            get
            {
                return _m_NoEvents;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The no-events box shares the hidden box's handler, since any change rebuilds the
                // whole flag set.
                if (_m_NoEvents != null) _m_NoEvents.CheckedChanged -= new EventHandler(this.m_Hidden_CheckedChanged);
                _m_NoEvents = value;
                if (_m_NoEvents != null) _m_NoEvents.CheckedChanged += new EventHandler(this.m_Hidden_CheckedChanged);
            }
        }

        private RibbonCheckBox _m_Visible;

        public virtual RibbonCheckBox m_Visible
        {
            get
            {
                return _m_Visible;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_m_Visible != null) _m_Visible.CheckedChanged -= new EventHandler(this.m_Hidden_CheckedChanged);
                _m_Visible = value;
                if (_m_Visible != null) _m_Visible.CheckedChanged += new EventHandler(this.m_Hidden_CheckedChanged);
            }
        }

        /// <summary>
        /// The tab is dereferenced even when nothing is selected. The checkboxes are dereferenced
        /// whenever an object is selected. Neither is checked for null.
        /// </summary>
        public UIDataManager(RibbonTab tData, RibbonCheckBox chkHidden, 
            RibbonCheckBox chkNoEvents, RibbonCheckBox chkVisible)
           
        {
            m_DataTab = tData;
            m_Hidden = chkHidden;
            m_NoEvents = chkNoEvents;
            m_Visible = chkVisible; 

            // UpdateUI runs after the setters, so the boxes already carry the handler when it
            // assigns Checked.
            UpdateUI();
        }

        protected override void UpdateUI()
        {
            this.BeginUpdate();
            GraphicsObject g = GetFirstObject();
            if (g != null && !(g is LayerObject))
            {
                this.m_DataTab.Enabled = true;
                // Example: DataFlags with Hidden and Visible set but not Transit checks Hidden and
                // Visible and clears NoEvents.
                if ((g.DataFlags & GraphicsDataFlags.Hidden) != 0)
                    m_Hidden.Checked = true;
                else
                    m_Hidden.Checked = false;

                if ((g.DataFlags & GraphicsDataFlags.Transit) != 0)
                    m_NoEvents.Checked = true;
                else
                    m_NoEvents.Checked = false;

                if ((g.DataFlags & GraphicsDataFlags.Visible) != 0)
                    m_Visible.Checked = true;
                else
                    m_Visible.Checked = false;
            }
            else
                this.m_DataTab.Enabled = false;
            
            this.EndUpdate();
        }

        private void m_Hidden_CheckedChanged(object sender, System.EventArgs e)
        {
            // Changes are written back only while Updating is false. UpdateUI makes its Checked
            // assignments between BeginUpdate and EndUpdate.
            if (!this.Updating)
            {
                GraphicsObject g = GetFirstObject();
                if (g != null)
                {
                    // Starts from zero, so the result holds only what the three boxes show. No
                    // other bit of the old DataFlags is kept.
                    GraphicsDataFlags f = 0;
                    
                    if (m_Hidden.Checked)
                        f |= GraphicsDataFlags.Hidden;
                    if (m_NoEvents.Checked)
                        f |= GraphicsDataFlags.Transit;
                    if (m_Visible.Checked)
                        f |= GraphicsDataFlags.Visible;

                    g.DataFlags = f;
                }
            }
        }
    }
}
