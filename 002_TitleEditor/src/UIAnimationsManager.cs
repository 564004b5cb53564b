/*
 * Drives the ribbon tab that edits the animations of the selected graphics objects. It fills the
 * event combo, the transition gallery and the option controls, reads the builder stored at the
 * current event and slot, and writes user edits back to the storyboards of each object's root
 * composition. The shared state is m_CurrentEvent (which storyboard), m_CurrentIndex (which slot,
 * chosen by the index toggles) and m_CurrentTransition (the gallery type shown). UpdateUI is the
 * central refresh; handlers change storyboards, record undo steps, then refresh controls inside
 * BeginUpdate/EndUpdate so that handlers checking Updating ignore those programmatic changes.
 * Playback buttons start and stop storyboards on the composition passed to SetComposition, and
 * Tick keeps those buttons in step with its state.
 */
using C1.Win.C1Ribbon;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using GraphicsUI;
using GraphicsEngine;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;

namespace TitleEditor
{
    public class UIAnimationsManager : UIManagerBase
    {
        #region "Currents"
        /// <summary>
        /// Event whose storyboard is edited and played. It starts as TransitionIn with an empty
        /// data name until another entry is picked in m_EventType or reached through Previous/Next.
        /// </summary>
        GraphicsEventItem m_CurrentEvent = new GraphicsEventItem(GraphicsEventType.TransitionIn, "");

        /// <summary>
        /// Slot within the current event's storyboard, equal to the Tag of the pressed index
        /// toggle. It is reset to 0 whenever the event changes.
        /// </summary>
        int m_CurrentIndex = 0;
        /// <summary>
        /// Gallery type last shown for the current slot. It stays null until SelectTransition finds
        /// a match or the gallery is clicked, and UpdateOptionsVisibility treats null like None.
        /// </summary>
        GraphicsType m_CurrentTransition = null;
        #endregion
        #region "Form Elements"

        #region "Pages"

        RibbonGroup m_Transitions;
        private RibbonGallery _m_Gallery;

        /// <summary>
        /// Each wrapper property below unhooks its handler from the old control before storing the
        /// new one and hooking it there, so reassigning a control never leaves a doubled
        /// subscription. MethodImplOptions.Synchronized makes the setter lock on the instance.
        /// </summary>
        public virtual RibbonGallery m_Gallery
        {
            get
            {
                return _m_Gallery;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.m_Gallery_SelectedIndexChanged;
                var temp = this._m_Gallery;
                if (temp != null)
                {
                    temp.SelectedIndexChanged -= handler;
                }

                this._m_Gallery = value;
                temp = this._m_Gallery;
                if (temp != null)
                {
                    temp.SelectedIndexChanged += handler;
                }
            }
        }

        private RibbonButton _m_PlayStop;

        /// <summary>
        /// The ribbon play/stop button and its toolbar twin m_PlayStopTB share
        /// cmdTransitionsPlayStop_Click, so both act through PlayStop.
        /// </summary>
        public virtual RibbonButton m_PlayStop
        {
            get
            {
                return _m_PlayStop;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.cmdTransitionsPlayStop_Click;
                var temp = this._m_PlayStop;
                if (temp != null)
                {
                    temp.Click -= handler;
                }

                this._m_PlayStop = value;
                temp = this._m_PlayStop;
                if (temp != null)
                {
                    temp.Click += handler;
                }
            }
        }
        private RibbonButton _m_PlayInOut;

        /// <summary>
        /// m_PlayInOut and m_PlayInOutTB both call PlayInOut.
        /// </summary>
        public virtual RibbonButton m_PlayInOut
        {
            get
            {
                return _m_PlayInOut;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.m_PlayInOut_Click;
                var temp = this._m_PlayInOut;
                if (temp != null)
                {
                    temp.Click -= handler;
                }

                this._m_PlayInOut = value;
                temp = this._m_PlayInOut;
                if (temp != null)
                {
                    temp.Click += handler;
                }
            }
        }
        private UIButton _m_PlayStopTB;

        public virtual UIButton m_PlayStopTB
        {
            get
            {
                return _m_PlayStopTB;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.cmdTransitionsPlayStop_Click;
                var temp = this._m_PlayStopTB;
                if (temp != null)
                {
                    temp.Click -= handler;
                }

                this._m_PlayStopTB = value;
                temp = this._m_PlayStopTB;
                if (temp != null)
                {
                    temp.Click += handler;
                }
            }
        }
        private UIButton _m_PlayInOutTB;

        public virtual UIButton m_PlayInOutTB
        {
            get
            {
                return _m_PlayInOutTB;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.m_PlayInOut_Click;
                var temp = this._m_PlayInOutTB;
                if (temp != null)
                {
                    temp.Click -= handler;
                }

                this._m_PlayInOutTB = value;
                temp = this._m_PlayInOutTB;
                if (temp != null)
                {
                    temp.Click += handler;
                }
            }
        }


        private RibbonComboBox _m_EventType;

        /// <summary>
        /// Picking an entry here switches m_CurrentEvent through
        /// cboTransition_SelectedIndexChanged.
        /// </summary>
        public virtual RibbonComboBox m_EventType
        {
            get
            {
                return _m_EventType;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.cboTransition_SelectedIndexChanged;
                var temp = this._m_EventType;
                if (temp != null)
                {
                    temp.SelectedIndexChanged -= handler;
                }

                this._m_EventType = value;
                temp = this._m_EventType;
                if (temp != null)
                {
                    temp.SelectedIndexChanged += handler;
                }
            }
        }
        private GraphicsEngine.GraphicsComposition _m_Composition;

        /// <summary>
        /// Hooks TimelinesCompleted so that a storyboard that runs to its end is ended on the
        /// composition. Assigning null only unhooks the old composition.
        /// </summary>
        public virtual GraphicsEngine.GraphicsComposition m_Composition
        {
            get
            {
                return _m_Composition;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                GraphicsComposition.TimelinesCompletedEventHandler handler = this.m_Composition_TimelinesCompleted;
                var temp = this._m_Composition;
                if (temp != null)
                {
                    temp.TimelinesCompleted -= handler;
                }

                this._m_Composition = value;
                temp = this._m_Composition;
                if (temp != null)
                {
                    temp.TimelinesCompleted += handler;
                }
            }
        }
        /// <summary>
        /// Only the toggle that becomes pressed acts. Its Tag is its position in
        /// m_TransitionIndexToggles, set by the constructor, so pressing the second toggle gives
        /// Tag 1 and selects slot 1 before UpdateUI reloads the controls for that slot.
        /// </summary>
        void m_TransitionIndexToggles_PressedChange(object sender, System.EventArgs e)
        {
            if (!Updating)
            {
                RibbonToggleButton t = (RibbonToggleButton)sender;

                if (t.Pressed)
                {
                    int index = Conversions.ToInteger(t.Tag);
                    m_CurrentIndex = index;
                    UpdateUI();
                }
            }
        }
        private RibbonComboWrapper _m_Delay;

        /// <summary>
        /// Delay, duration and speed all raise m_Delay_TextChanged, because SetOptions reads all
        /// three boxes together whichever one changed.
        /// </summary>
        public virtual RibbonComboWrapper m_Delay
        {
            get
            {
                return _m_Delay;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                RibbonComboWrapper.ValueChangedEventHandler handler = this.m_Delay_TextChanged;
                var temp = this._m_Delay;
                if (temp != null)
                {
                    temp.ValueChanged -= handler;
                }

                this._m_Delay = value;
                temp = this._m_Delay;
                if (temp != null)
                {
                    temp.ValueChanged += handler;
                }
            }
        }
        private RibbonComboWrapper _m_Duration;

        public virtual RibbonComboWrapper m_Duration
        {
            get
            {
                return _m_Duration;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                RibbonComboWrapper.ValueChangedEventHandler handler = this.m_Delay_TextChanged;
                var temp = this._m_Duration;
                if (temp != null)
                {
                    temp.ValueChanged -= handler;
                }

                this._m_Duration = value;
                temp = this._m_Duration;
                if (temp != null)
                {
                    temp.ValueChanged += handler;
                }
            }
        }
        private RibbonCheckBox _m_Reverse;

        /// <summary>
        /// Ticking or clearing Reverse goes through SetOptions like the numeric boxes.
        /// </summary>
        public virtual RibbonCheckBox m_Reverse
        {
            get
            {
                return _m_Reverse;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.m_Reverse_CheckedChanged;
                var temp = this._m_Reverse;
                if (temp != null)
                {
                    temp.CheckedChanged -= handler;
                }

                this._m_Reverse = value;
                temp = this._m_Reverse;
                if (temp != null)
                {
                    temp.CheckedChanged += handler;
                }
            }
        }
        private RibbonComboBox _m_Style;

        /// <summary>
        /// The interpolation style combo also reapplies all options through SetOptions.
        /// </summary>
        public virtual RibbonComboBox m_Style
        {
            get
            {
                return _m_Style;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.m_Style_SelectedIndexChanged;
                var temp = this._m_Style;
                if (temp != null)
                {
                    temp.SelectedIndexChanged -= handler;
                }

                this._m_Style = value;
                temp = this._m_Style;
                if (temp != null)
                {
                    temp.SelectedIndexChanged += handler;
                }
            }
        }
        private RibbonComboWrapper _m_Speed;

        public virtual RibbonComboWrapper m_Speed
        {
            get
            {
                return _m_Speed;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                RibbonComboWrapper.ValueChangedEventHandler handler = this.m_Delay_TextChanged;
                var temp = this._m_Speed;
                if (temp != null)
                {
                    temp.ValueChanged -= handler;
                }

                this._m_Speed = value;
                temp = this._m_Speed;
                if (temp != null)
                {
                    temp.ValueChanged += handler;
                }
            }
        }
        private RibbonButton _m_Play;

        /// <summary>
        /// Play and Pause share m_Clock_Click, which toggles the clock from its Running state
        /// rather than from which button was clicked. UpdateClockUI shows only one of them at a
        /// time.
        /// </summary>
        public virtual RibbonButton m_Play
        {
            get
            {
                return _m_Play;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.m_Clock_Click;
                var temp = this._m_Play;
                if (temp != null)
                {
                    temp.Click -= handler;
                }

                this._m_Play = value;
                temp = this._m_Play;
                if (temp != null)
                {
                    temp.Click += handler;
                }
            }
        }
        private RibbonButton _m_Pause;

        public virtual RibbonButton m_Pause
        {
            get
            {
                return _m_Pause;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.m_Clock_Click;
                var temp = this._m_Pause;
                if (temp != null)
                {
                    temp.Click -= handler;
                }

                this._m_Pause = value;
                temp = this._m_Pause;
                if (temp != null)
                {
                    temp.Click += handler;
                }
            }
        }

        RibbonGroup m_DirectionGroup;
        private UIDirection _m_Direction;

        /// <summary>
        /// A new direction picked in this control is applied by m_Direction_DirectionChanged to
        /// every selected object's DirectionBuilder at the current slot.
        /// </summary>
        public virtual UIDirection m_Direction
        {
            get
            {
                return _m_Direction;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                UIDirection.DirectionChangedEventHandler handler = this.m_Direction_DirectionChanged;
                var temp = this._m_Direction;
                if (temp != null)
                {
                    temp.DirectionChanged -= handler;
                }

                this._m_Direction = value;
                temp = this._m_Direction;
                if (temp != null)
                {
                    temp.DirectionChanged += handler;
                }
            }
        }
        RibbonGroup m_Options;
        RibbonGroup m_OptionsContinous;
        /// <summary>
        /// Slot selector toggles. Their count sets how many slots UpdateTransitionIcons inspects.
        /// </summary>
        RibbonToggleButton[] m_TransitionIndexToggles;
        private RibbonButton _m_Previous;

        /// <summary>
        /// Previous and Next share m_Next_Click, which compares sender with m_Previous to choose
        /// the direction.
        /// </summary>
        public virtual RibbonButton m_Previous
        {
            get
            {
                return _m_Previous;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.m_Next_Click;
                var temp = this._m_Previous;
                if (temp != null)
                {
                    temp.Click -= handler;
                }

                this._m_Previous = value;
                temp = this._m_Previous;
                if (temp != null)
                {
                    temp.Click += handler;
                }
            }
        }
        private RibbonButton _m_Next;

        public virtual RibbonButton m_Next
        {
            get
            {
                return _m_Next;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.m_Next_Click;
                var temp = this._m_Next;
                if (temp != null)
                {
                    temp.Click -= handler;
                }

                this._m_Next = value;
                temp = this._m_Next;
                if (temp != null)
                {
                    temp.Click += handler;
                }
            }
        }
        private RibbonMenu _m_CopyTo;

        /// <summary>
        /// The Copy To menu is rebuilt each time it opens, in m_CopyTo_DropDown.
        /// </summary>
        public virtual RibbonMenu m_CopyTo
        {
            get
            {
                return _m_CopyTo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.m_CopyTo_DropDown;
                var temp = this._m_CopyTo;
                if (temp != null)
                {
                    temp.DropDown -= handler;
                }

                this._m_CopyTo = value;
                temp = this._m_CopyTo;
                if (temp != null)
                {
                    temp.DropDown += handler;
                }
            }
        }
        RibbonTab m_Tab;

        #endregion

        #endregion
        #region "Functions"
        /// <summary>
        /// When false, UpdateUI disables the tab each time it runs, and the constructor hides the
        /// toolbar play buttons.
        /// </summary>
        bool m_Enabled;
        /// <summary>
        /// Restarts the Continuous storyboard. It uses m_Composition, so SetComposition must have
        /// been called first.
        /// </summary>
        public void UpdateAnimations()
        {
            UpdateContinuous();
        }

        /// <summary>
        /// Wires the passed ribbon controls through the properties so their handlers attach, fills
        /// the fixed lists, and ends with UpdateUI. Order matters: m_Gallery must be set and
        /// m_CurrentEvent initialised before FillAnimations, and the combo wrappers must exist
        /// before FillDuration and FillSpeed fill their boxes.
        /// </summary>
        public UIAnimationsManager(bool enabled, RibbonTab tb, RibbonGroup gTransitions, RibbonGallery r, RibbonButton playStop, RibbonButton playInOut, RibbonComboBox eventType, RibbonComboBox delay, RibbonComboBox duration, RibbonCheckBox reverse, RibbonComboBox style, RibbonButton play, RibbonButton pause, RibbonGroup direction, RibbonComboBox speed, RibbonGroup options, RibbonGroup optionsC, RibbonToggleButton[] transitionIndexToggles, RibbonButton prev, RibbonButton nxt, RibbonMenu mnuCopyTo, GraphicsUI.UIButton playStopTB, GraphicsUI.UIButton playInOutTB, RibbonGroup gExtra, RibbonComboBox cboAxis)
        {
            m_Enabled = enabled;
            m_Transitions = gTransitions;
            m_Options = options;
            m_OptionsContinous = optionsC;
            m_TransitionIndexToggles = transitionIndexToggles;
            // Each toggle's Tag becomes its position. m_TransitionIndexToggles_PressedChange and
            // UpdateTransitionIcons both rely on that mapping.
            for (int i = 0;i<= m_TransitionIndexToggles.Length - 1;i++)
            {
                RibbonToggleButton t = m_TransitionIndexToggles[i];
                t.Tag = i;
                t.PressedChanged += m_TransitionIndexToggles_PressedChange;
            }

            m_ExtraGroup = gExtra;
            m_Axis = cboAxis;
            // Passing a zero-valued GraphicsAxis gives FillComboFromEnum the enum type and 0 as
            // the starting value. The real axis of a Reveal builder is loaded later by
            // UpdateOptionsVisibility.
            GraphicsAxis ax = 0;
            UIHelper.FillComboFromEnum(m_Axis,ax, (int)ax);
            m_Previous = prev;
            m_Next = nxt;
            m_Tab = tb;
            m_Gallery = r;
            m_PlayStop = playStop;
            m_PlayStopTB = playStopTB;
            m_PlayInOut = playInOut;
            m_PlayInOutTB = playInOutTB;
            // The toolbar play buttons follow m_Enabled here; UpdateUI may later change their
            // visibility again by event type.
            m_PlayInOutTB.Visible = m_Enabled;
            m_PlayStopTB.Visible = m_Enabled;
            m_EventType = eventType;
           
            m_Style = style;
            // Gallery items are laid out 105 by 25 pixels, with six visible at once.
            r.ItemSize = new Size(105, 25);
            r.VisibleItems = 6;
            FillAnimations();
            // Each box is wrapped in a RibbonComboWrapper. The properties hook its ValueChanged
            // event, and SetOptions parses its Value string.
            m_Delay = new RibbonComboWrapper(delay);
            m_Duration = new RibbonComboWrapper(duration);
            m_Reverse = reverse;
            m_Play = play;
            m_Pause = pause;
            m_Speed = new RibbonComboWrapper(speed);
            // The delay box offers 0 and starts at 0; the duration and speed boxes both start at
            // 1.
            FillDuration(m_Delay.ComboBox, true);
            FillDuration(m_Duration.ComboBox, false);
            FillSpeed(m_Speed.ComboBox);
            // A zero-valued GraphicsInterpolation serves only to pass the enum type and a starting
            // value for the style list.
            GraphicsInterpolation intp = 0;
            UIHelper.FillComboFromEnum(m_Style, intp, (int)intp);
            m_DirectionGroup = direction;
            
            // The direction group must hold a UIDirectionControlHost as its first item; the cast
            // throws otherwise.
            UIDirectionControlHost h = (UIDirectionControlHost)m_DirectionGroup.Items[0];
            m_Direction = (UIDirection)h.Control;
            m_CopyTo = mnuCopyTo;
            UpdateUI();
        }

        
        /// <summary>
        /// Handles a Copy To menu button. The button's Tag is the target event item set in
        /// m_CopyTo_DropDown. The first selected object's builders at m_CurrentEvent replace that
        /// object's builders at the target, all as one undo step named AnimationCopyTo.
        /// </summary>
        private void CopyToClick(object sender, EventArgs e)
        {
            GraphicsEventItem evt = (GraphicsEventItem)((RibbonButton)sender).Tag;
            GraphicsObject o = GetFirstObject();
            // Copying an event onto itself is skipped, because it would remove the builders before
            // reading them back. The items come from separate GetEventItems calls: compared by text.
            if (o != null && m_CurrentEvent.ToString() != evt.ToString())
            {
               
                GraphicsEditorUndo u = (GraphicsEditorUndo)GetEditorUndo();
                u.Begin("AnimationCopyTo");
                GraphicsStoryboard sb = GetStoryboard(o, m_CurrentEvent);
                GraphicsStoryboard dest = GetStoryboard(o, evt);
                // First pass clears the target. Each removal is recorded with its running index 0,
                // 1, 2 before the builder is taken out, so undo can restore it.
                GraphicsAnimationBuilder[] builders = dest.GetAnimationBuildersForObject(o.Name);
                int index = 0;
                foreach (GraphicsAnimationBuilder b in builders)
                {
                    u.Add((GraphicsComposition)o.OwnerComposition.GetRootComposition(), o.Name, evt, index, GraphicsEditorChangeStoryboardType.Remove);
                    dest.Animations.Remove(b);
                    index +=1;
                }

                // Second pass adds a clone of each source builder rather than the source builder
                // itself, and records each addition with its running index.
                builders = sb.GetAnimationBuildersForObject(o.Name);
                index = 0;
                foreach (GraphicsAnimationBuilder b in builders)
                {
                    u.Add((GraphicsComposition)o.OwnerComposition.GetRootComposition(), o.Name, evt, index, GraphicsEditorChangeStoryboardType.Add);
                    GraphicsAnimationBuilder bclone = (GraphicsAnimationBuilder)b.Clone();
                    dest.Animations.Add(bclone);
                    index +=1;
                }
                u.Commit(false);
           }
        }
        /// <summary>
        /// Lists the builder types compatible with the current event's type, walking the list twice
        /// so None comes first and the rest keep their order. Each item's Tag holds its
        /// GraphicsType; the item text is localised, but matching elsewhere uses DisplayName.
        /// </summary>
        void FillAnimations()
        {
            m_Gallery.Items.Clear();
            foreach (GraphicsType t in GraphicsStoryboard.GetCompatibleAnimationBuilders(m_CurrentEvent.EventType))
            {
                if (t.DisplayName == "None")
                {
                    m_Gallery.Items.Add(Lang.GetText(t.DisplayName, "")).Tag = t;
                }
            }

            foreach (GraphicsType t in GraphicsStoryboard.GetCompatibleAnimationBuilders(m_CurrentEvent.EventType))
            {
                if (t.DisplayName != "None")
                {
                    m_Gallery.Items.Add(Lang.GetText(t.DisplayName, "")).Tag = t;
                }
            }
        }
        /// <summary>
        /// Fixed speed choices, with the text starting at 1. Fractions are formatted with the
        /// current culture, the same culture float.TryParse uses in SetOptions, so they read back.
        /// </summary>
        void FillSpeed(RibbonComboBox c)
        {
            c.Items.Clear();
            c.Text = "1";
            c.Items.Add((0.05f).ToString());
            c.Items.Add((0.1f).ToString());
            c.Items.Add((0.2f).ToString());
            c.Items.Add((0.3f).ToString());
            c.Items.Add((0.4f).ToString());
            c.Items.Add((0.5f).ToString());
            c.Items.Add("1");
            c.Items.Add("2");
            c.Items.Add("4");
        }
        /// <summary>
        /// zero is true for the delay box, which gets a 0 entry and starts at 0. The duration box
        /// starts at 1 and its lowest choice is 0.5.
        /// </summary>
        void FillDuration(RibbonComboBox c, bool zero)
        {
            c.Items.Clear();
            if (zero)
            {
                c.Items.Add("0");
                c.Text = "0";
            }
            else
            {
                c.Text = "1";
            }

            c.Items.Add((0.5f).ToString());
            c.Items.Add("1");
            c.Items.Add("2");
            c.Items.Add("3");
            c.Items.Add("4");
            c.Items.Add("5");
            c.Items.Add("10");
        }

        #region "Composition Functions"

        /// <summary>
        /// Rebinds playback to c, moving the TimelinesCompleted hook through the property, then
        /// resets the event combo to its first entry.
        /// </summary>
        public void SetComposition(GraphicsEngine.GraphicsComposition c)
        {
            m_Composition = c;
            ResetTimelineUI();
        }

        /// <summary>
        /// Switching the event resets the slot to 0, presses the first toggle and refills the
        /// gallery with builder types compatible with the new event type, then UpdateUI reloads
        /// everything. Each combo entry's Tag is the GraphicsEventItem set in FillEventItems.
        /// </summary>
        private void cboTransition_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (!Updating)
            {
                RibbonItem i = m_EventType.SelectedItem;
                if (i != null)
                {
                    m_CurrentEvent = (GraphicsEventItem)i.Tag;
                    m_CurrentIndex = 0;
                    UpdateTransitionsIndexUI();
                    FillAnimations();
                    UpdateUI();
                }
            }
        }

        /// <summary>
        /// Pressing the toggle inside the update bracket keeps
        /// m_TransitionIndexToggles_PressedChange from acting on it.
        /// </summary>
        private void UpdateTransitionsIndexUI()
        {
            BeginUpdate();
            m_TransitionIndexToggles[m_CurrentIndex].Pressed = true;
            EndUpdate();
        }

        private void cmdTransitionsPlayStop_Click(object sender, EventArgs e)
        {
            PlayStop();
        }

        /// <summary>
        /// The button's own text holds the play state. If it reads the localised Play, the clock is
        /// started and the current event's storyboard begun; otherwise the storyboard is ended.
        /// UpdateTimelineUI then resets the text from the state the composition has just reached.
        /// </summary>
        public void PlayStop()
        {
            if (m_PlayStop.Text == Lang.GetText("Play", ""))
            {
                m_Composition.GetClock().Play();
                m_Composition.BeginStoryboard(m_CurrentEvent);
            }
            else
            {
                m_Composition.EndStoryboard(true);
            }

            UpdateTimelineUI();
            UpdateClockUI();
        }

        /// <summary>
        /// Raised by the composition when its timelines finish. The storyboard is ended with false,
        /// unlike the true that PlayStop and PlayInOut pass when stopping on request.
        /// </summary>
        private void m_Composition_TimelinesCompleted(object sender, EventArgs e)
        {
            if (m_Composition != null)
            {
                m_Composition.EndStoryboard(false);
            }
        }

        /// <summary>
        /// Begins the Continuous storyboard with an empty data name, so edits to continuous
        /// builders show up in playback.
        /// </summary>
        private void UpdateContinuous()
        {
           
            m_Composition.BeginStoryboard(GraphicsEventType.Continuous, "");
        }

        private void m_PlayInOut_Click(object sender, EventArgs e)
        {
            PlayInOut();
        }

        /// <summary>
        /// Plays the in and out storyboards back to back for the current event family, after ending
        /// whatever is running. For TransitionIn or TransitionOut both transition storyboards
        /// start; for DataChangeIn or DataChangeOut both data-change storyboards start with the
        /// current DataName. For any other event the clock is started but no storyboard is begun.
        /// </summary>
        public void PlayInOut()
        {
            m_Composition.GetClock().Play();
            switch (m_CurrentEvent.EventType)
            {
                case GraphicsEventType.TransitionIn:
                case GraphicsEventType.TransitionOut:
                    {
                        m_Composition.EndStoryboard(true);
                        m_Composition.BeginStoryboard(GraphicsEventType.TransitionIn, "");
                        m_Composition.BeginStoryboard(GraphicsEventType.TransitionOut, "");
                        break;
                    }

                case GraphicsEventType.DataChangeIn:
                case GraphicsEventType.DataChangeOut:
                    {
                        m_Composition.EndStoryboard(true);
                        m_Composition.BeginStoryboard(GraphicsEventType.DataChangeIn, m_CurrentEvent.DataName);
                        m_Composition.BeginStoryboard(GraphicsEventType.DataChangeOut, m_CurrentEvent.DataName);
                        break;
                    }
            }

            UpdateTimelineUI();
            UpdateClockUI();
        }
        /// <summary>
        /// Steps through TransitionIn, the events after it up to Page10, then TransitionOut,
        /// skipping events whose storyboard has no animations. For example, Previous from
        /// TransitionOut moves to Page10 and, while that storyboard is empty, keeps stepping down,
        /// stopping at TransitionIn at the latest. At TransitionIn for Previous, or TransitionOut
        /// for Next, the event stays the same and nothing happens.
        /// </summary>
        void m_Next_Click(object sender, EventArgs e)
        {
            GraphicsEventType evt = m_CurrentEvent.EventType;
            if (m_Previous ==sender)
            {
                if (evt > GraphicsEventType.TransitionIn && evt <= GraphicsEventType.Page10)
                {
                    evt = evt - 1;
                }
                else if (evt == GraphicsEventType.TransitionOut)
                {
                    evt = GraphicsEventType.Page10;
                }

                // TransitionIn ends the backward search even when its own storyboard is empty.
                while (evt != GraphicsEventType.TransitionIn && !m_Composition.GetStoryboard(evt, "").HasAnimations())
                {
                    evt = evt - 1;
                }
            }
            else
            {
                if (evt >= GraphicsEventType.TransitionIn && evt < GraphicsEventType.Page10)
                {
                    evt = evt + 1;
                }
                else if (evt == GraphicsEventType.Page10)
                {
                    evt = GraphicsEventType.TransitionOut;
                }

                // Likewise TransitionOut ends the forward search even when empty.
                while (evt != GraphicsEventType.TransitionOut && !m_Composition.GetStoryboard(evt, "").HasAnimations())
                {
                    evt = evt + 1;
                }
            }

            // The move is applied by selecting the matching event combo entry. If the timeline is
            // in any state other than None, the storyboard of m_CurrentEvent is then begun so
            // playback follows the move.
            if (m_CurrentEvent.EventType != evt)
            {
                foreach (RibbonButton b in m_EventType.Items)
                {
                    if (((GraphicsEventItem)b.Tag).EventType == evt)
                    {
                        m_EventType.SelectedItem = b;
                        break;
                    }
                }

                if (m_Composition.TimelineState != GraphicsTimelineState.None)
                {
                    m_Composition.BeginStoryboard(m_CurrentEvent.EventType, "");
                }
            }
        }

        /// <summary>
        /// Returns null when no storyboard is found for the event; otherwise all builders
        /// registered for o's name.
        /// </summary>
        private GraphicsAnimationBuilder[] GetAnimationBuilders(GraphicsObject o, GraphicsEventItem evt)
        {
            GraphicsStoryboard sb = GetStoryboard(o, evt);
            if (sb != null)
            {
                return sb.GetAnimationBuildersForObject(o.Name);
            }

            return null;
        }

        /// <summary>
        /// Returns o's builder at a slot, or null when there is no storyboard. Callers treat a null
        /// result as the None transition.
        /// </summary>
        private GraphicsAnimationBuilder GetAnimationBuilder(GraphicsObject o, GraphicsEventItem evt, int index)
        {
            GraphicsStoryboard sb = GetStoryboard(o, evt);
            if (sb != null)
            {

                return sb.GetAnimationBuilderByIndex(o.Name, index);
            }

            return null;
        }

        /// <summary>
        /// Storyboards live on the root composition, so an object inside a nested composition is
        /// looked up there by its name.
        /// </summary>
        private GraphicsStoryboard GetStoryboard(GraphicsObject o, GraphicsEventItem evt)
        {
            return ((GraphicsComposition)o.OwnerComposition.GetRootComposition()).GetStoryboard(evt);
        }
        #endregion

        #region "Update"
        /// <summary>
        /// Rebuilds every control from the current state. With no selected objects, the transitions
        /// group is disabled and both option groups are hidden. Otherwise the event combo, the
        /// gallery selection (which also loads the option controls), the slot icons and the group
        /// visibility are refreshed in that order. Previous/Next show for TransitionIn through
        /// TransitionOut, and PlayInOut shows only for the four in/out events that PlayInOut can
        /// play.
        /// </summary>
        protected override void UpdateUI()
        {
            BeginUpdate();
            m_Tab.Enabled = m_Enabled;
            // The direction group starts disabled; UpdateOptions enables it only when the current
            // builder is a DirectionBuilder.
            m_DirectionGroup.Enabled = false;
            if (m_Objects.Length > 0)
            {
                m_Transitions.Enabled = true;
                UpdateEventUI();
                UpdateTransition();
                UpdateTransitionIcons();
                UpdateOptionsVisibility();
                if (m_CurrentEvent.EventType >= GraphicsEventType.TransitionIn && m_CurrentEvent.EventType <= GraphicsEventType.TransitionOut)
                {
                    m_Previous.Visible = true;
                    m_Next.Visible = true;
                }
                else
                {
                    m_Previous.Visible = false;
                    m_Next.Visible = false;
                }

                switch (m_CurrentEvent.EventType)
                {
                    case GraphicsEventType.TransitionIn:
                    case GraphicsEventType.TransitionOut:
                    case GraphicsEventType.DataChangeIn:
                    case GraphicsEventType.DataChangeOut:
                        {
                            m_PlayInOut.Visible = true;
                            m_PlayInOutTB.Visible = true;
                            break;
                        }

                    default:
                        {
                            m_PlayInOut.Visible = false;
                            m_PlayInOutTB.Visible = false;
                            break;
                        }
                }

                UpdateClockUI();
            }
            else
            {
                m_Transitions.Enabled = false;
                m_Options.Visible = false;
                m_OptionsContinous.Visible = false;
            }

            EndUpdate();
        }

        /// <summary>
        /// Continuous events get the continuous options group and no play/stop, since their
        /// storyboard is started by UpdateContinuous; other events get the regular options and
        /// play/stop. Either options group shows only when a transition other than None is
        /// selected. The axis group appears only for a Reveal builder whose direction is Center,
        /// and its combo is then refilled with that builder's CenterAxis.
        /// </summary>
        private void UpdateOptionsVisibility()
        {
            if (GraphicsStoryboard.GetAnimationBuilderType(m_CurrentEvent.EventType) == GraphicsAnimationBuilderType.Continuous)
            {
                if (m_CurrentTransition == null || m_CurrentTransition.DisplayName == Lang.GetText("None", ""))
                {
                    m_OptionsContinous.Visible = false;
                }
                else
                {
                    m_OptionsContinous.Visible = true;
                }

                m_Options.Visible = false;
                m_PlayStop.Visible = false;
                m_PlayStopTB.Visible = false;
                m_ExtraGroup.Visible = false;
            }
            else
            {
                if (m_CurrentTransition == null || m_CurrentTransition.DisplayName == Lang.GetText("None", ""))
                {
                    m_Options.Visible = false;
                }
                else
                {
                    m_Options.Visible = true;
                }

                m_OptionsContinous.Visible = false;
                m_PlayStop.Visible = true;
                m_PlayStopTB.Visible = true;
                m_ExtraGroup.Visible = false;
                RevealTransition rev = GetRevealTransition();
                if (rev != null)
                {
                    if (rev.Direction == GraphicsDirection.Center)
                    {
                        m_ExtraGroup.Visible = true;
                        UIHelper.FillComboFromEnum(m_Axis, rev.CenterAxis, (int)rev.CenterAxis);
                    }
                }
            }
        }

        /// <summary>
        /// Returns the first object's builder at the current slot when its XML type name is Reveal,
        /// otherwise null. The name check guards the cast.
        /// </summary>
        private RevealTransition GetRevealTransition()
        {
            GraphicsObject o = GetFirstObject();
            if (o != null)
            {
                GraphicsAnimationBuilder b = GetAnimationBuilder(o, m_CurrentEvent, m_CurrentIndex);
                if (b != null)
                {
                    if (b.XMLAttribute.TypeName == "Reveal")
                    {
                        return (RevealTransition)b;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Selects the gallery entry matching the slot's builder type, or the localised None when
        /// the slot is empty. SelectTransition then loads the options.
        /// </summary>
        private void UpdateTransition()
        {
            GraphicsObject o = GetFirstObject();
            if (o != null)
            {
                GraphicsAnimationBuilder b = GetAnimationBuilder(o, m_CurrentEvent, m_CurrentIndex);
                if (b == null)
                {
                    SelectTransition(Lang.GetText("None", ""));
                }
                else
                {
                    SelectTransition(b.XMLAttribute.TypeName);
                }
            }
        }

        /// <summary>
        /// Marks each slot toggle green when the first object has a non-None builder at that slot,
        /// and black otherwise. The loop counter is the slot index, matching the Tags set in the
        /// constructor.
        /// </summary>
        private void UpdateTransitionIcons()
        {
            GraphicsObject o = GetFirstObject();
            if (o != null)
            {
                int i = 0;
                foreach (RibbonToggleButton t in m_TransitionIndexToggles)
                {
                    GraphicsAnimationBuilder b = GetAnimationBuilder(o, m_CurrentEvent, i);
                    if (b == null || b.XMLAttribute.TypeName == Lang.GetText("None", ""))
                    {
                        SetTransitionIcon(t, i, false);
                    }
                    else
                    {
                        SetTransitionIcon(t, i, true);
                    }

                    i += 1;
                }
            }
        }

        /// <summary>
        /// Slots 0, 1 and 2 get their own images; any index above 2 falls back to the slot 0 image.
        /// </summary>
        private void SetTransitionIcon(RibbonToggleButton t, int index, bool enabled)
        {

            if (enabled)
            {
                switch (index)
                {
                    case 1:
                        t.SmallImage = My.Resources.Resources._2green16;
                        break;
                    case 2:
                        t.SmallImage = My.Resources.Resources._3green16;
                        break;
                    default:
                        t.SmallImage = My.Resources.Resources._1green16;
                        break;
                }

            }
            else
            {
                switch (index)
                {
                    case 1:
                        t.SmallImage = My.Resources.Resources._2black16;
                        break;
                    case 2:
                        t.SmallImage = My.Resources.Resources._3black16;
                        break;
                    default:
                        t.SmallImage = My.Resources.Resources._1black16;
                        break;
                }
            }
        }


        /// <summary>
        /// Shows Pause while the clock runs and Play while it does not, so exactly one of them is
        /// visible. With no composition or no clock, the buttons stay as they are.
        /// </summary>
        private void UpdateClockUI()
        {
            if (m_Composition != null)
            {
                GraphicsClock c = m_Composition.GetClock();
                if (c != null)
                {
                    if (c.Running)
                    {
                        m_Pause.Visible = true;
                        m_Play.Visible = false;
                    }
                    else
                    {
                        m_Play.Visible = true;
                        m_Pause.Visible = false;
                    }
                }
            }
        }

        /// <summary>
        /// Copies the first object's builder values at the current slot into the controls; with no
        /// builder, the controls keep their previous values. Both callers run it inside an update
        /// bracket, so the change events it causes do not write back through SetOptions.
        /// </summary>
        private void UpdateOptions()
        {
            m_DirectionGroup.Enabled = false;
            GraphicsObject o = GetFirstObject();
            if (o != null)
            {
                GraphicsAnimationBuilder b = GetAnimationBuilder(o, m_CurrentEvent, m_CurrentIndex);
                if (b != null)
                {
                    m_Duration.Value = Conversions.ToString(b.Duration);
                    m_Delay.Value = Conversions.ToString(b.Delay);
                    m_Reverse.Checked = b.Reverse;
                    m_Speed.Value = Conversions.ToString(b.Speed);

                    UIHelper.FillComboFromEnum2(m_Style, (System.Enum)b.Interpolation, (int)b.Interpolation);
                    // Only direction-capable builders load a direction and unlock the direction
                    // group.
                    if (b is DirectionBuilder)
                    {
                        DirectionBuilder d = (DirectionBuilder)b;
                        m_Direction.Direction = d.Direction;
                        m_DirectionGroup.Enabled = true;
                    }
                }
            }
            UpdateOptionsVisibility();
        }

        /// <summary>
        /// Applies the control values to every selected object's builder at the current slot. The
        /// undo is opened before the first builder that really changes and committed after the
        /// last, so an edit that changes nothing opens none.
        /// </summary>
        private void SetOptions()
        {
            GraphicsObject[] objs = GetAllObjects();
            if (objs != null)
            {
                bool bChanged = false;
                foreach (GraphicsObject o in objs)
                {
                    GraphicsAnimationBuilder b = GetAnimationBuilder(o, m_CurrentEvent, m_CurrentIndex);
                    if (b != null)
                    {
                        // Starts from the builder's values; the values parsed from the controls
                        // then decide whether this builder differs.
                        float d = b.Duration;
                        float dl = b.Delay;
                        float sp = b.Speed;
                        bool r = m_Reverse.Checked;
                        GraphicsInterpolation si = (GraphicsInterpolation)UIHelper.GetEnumFromCombo2(m_Style, (System.Enum)b.Interpolation);
                        float.TryParse(m_Duration.Value, out d);
                        float.TryParse(m_Delay.Value, out dl);
                        float.TryParse(m_Speed.Value, out sp);
                        // Only builders whose values really differ are written. For example, with
                        // two objects at durations 1 and 2 and the box set to 2, only the first
                        // changes.
                        if (d != b.Duration || dl != b.Delay || sp != b.Speed || r != b.Reverse || si != b.Interpolation)
                        {
                            // The undo step lists every selected object at this slot, not only the
                            // changed ones, and is opened just once.
                            if (!bChanged)
                                BeginAnimationUndo("AnimationOptions", objs, GraphicsEditorChangeStoryboardType.Update);
                            bChanged = true;
                            b.Duration = d;
                            b.Delay = dl;
                            b.Speed = sp;
                            b.Reverse = r;
                            b.Interpolation = si;
                        }
                    }
                }

                // Committing and restarting happen once, after all objects were updated.
                if (bChanged)
                {
                    CommitAnimationUndo();
                    OnSettingsChanged();
                }
            }
        }

        /// <summary>
        /// Only the Continuous event is restarted after a change.
        /// </summary>
        private void OnSettingsChanged()
        {
            if (m_CurrentEvent.EventType == GraphicsEventType.Continuous)
            {
                UpdateContinuous();
            }
        }
        /// <summary>
        /// The undo step is recorded and committed before any builder changes. Only slots holding a
        /// DirectionBuilder take the new direction, and the visibility refresh shows or hides the
        /// axis group as the direction moves to or from Center.
        /// </summary>
        private void m_Direction_DirectionChanged(object sender, System.EventArgs e)
        {
            GraphicsObject[] objs = GetAllObjects();
            if (objs != null)
            {
                AddAnimationUndo("AnimationDirection", objs, GraphicsEditorChangeStoryboardType.Update);
                foreach (GraphicsObject o in objs)
                {
                    GraphicsAnimationBuilder b = GetAnimationBuilder(o, m_CurrentEvent, m_CurrentIndex);
                    if (b != null)
                    {
                        if (b is DirectionBuilder)
                        {
                            ((DirectionBuilder)b).Direction = m_Direction.Direction;
                            UpdateOptionsVisibility();
                        }
                    }
                }

                OnSettingsChanged();
            }
        }

        /// <summary>
        /// Matches gallery items by DisplayName, marks the first match as selected and remembers
        /// its type, then shows szName as the gallery text and reloads the option controls.
        /// </summary>
        private void SelectTransition(string szName)
        {
            foreach (RibbonGalleryItem g in m_Gallery.Items)
            {
                GraphicsType t = (GraphicsType)g.Tag;
                if (t.DisplayName == szName)
                {
                    g.Selected = true;
                    m_CurrentTransition = t;
                    break;
                }
            }

            m_Gallery.Text = szName;
            UpdateOptions();
        }
        #endregion

        #region "Events"
        /// <summary>
        /// Selects the first event entry when a composition is set and the combo is not empty.
        /// </summary>
        private void ResetTimelineUI()
        {
            if (m_Composition != null && m_EventType.Items.Count > 0)
            {
                m_EventType.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Rebuilds the event combo from the composition's event items, leaving out None. The entry
        /// whose text equals selected's text is chosen; if none matches, the first entry is chosen.
        /// The bracket keeps cboTransition_SelectedIndexChanged from reacting.
        /// </summary>
        private void FillEventItems(GraphicsEventItem selected)
        {
            BeginUpdate();
            m_EventType.Items.Clear();
            foreach (GraphicsEventItem i in m_Composition.GetEventItems())
            {
                if (i.EventType != GraphicsEventType.None)
                {
                    m_EventType.Items.Add(Lang.GetText(i.ToString())).Tag = i;
                    if (i.ToString() == selected.ToString())
                    {
                        m_EventType.SelectedIndex = m_EventType.Items.Count - 1;
                    }
                }
            }

            if (m_EventType.SelectedIndex < 0)
            {
                m_EventType.SelectedIndex = 0;
            }
            EndUpdate();
        }

        /// <summary>
        /// Refills the event combo while keeping the current event selected.
        /// </summary>
        private void UpdateEventUI()
        {
            FillEventItems(m_CurrentEvent);
        }

        /// <summary>
        /// Every state except Stopped counts as playing, and so does a storyboard queued for the
        /// next frame, so the button offers Stop.
        /// </summary>
        private void UpdateTimelineUI()
        {
            if (m_Composition != null)
            {
                if (m_Composition.TimelineState != GraphicsTimelineState.Stopped || m_Composition.IsTimelinePending(m_CurrentEvent.EventType))
                {
                    m_PlayStop.Text =Lang.GetText("Stop", "");
                    m_PlayStop.LargeImage = My.Resources.Resources.Stop32;
                    m_PlayStopTB.Image = My.Resources.Resources.Stop32;
                }
                else
                {
                    m_PlayStop.Text = Lang.GetText("Play", "");
                    m_PlayStop.LargeImage = My.Resources.Resources.Play32;
                    m_PlayStopTB.Image = My.Resources.Resources.Play32;
                }
            }
        }

        /// <summary>
        /// Refreshes the play/stop and clock buttons from the composition's state, which also
        /// changes when timelines finish without any click here.
        /// </summary>
        public void Tick()
        {
            UpdateTimelineUI();
            UpdateClockUI();
        }
        #endregion
        #region "Undo"
        /// <summary>
        /// Records one object's current slot and commits at once; m_Axis_SelectedIndexChanged uses
        /// it because it edits only the first object. Nothing is recorded when no editor undo is
        /// available.
        /// </summary>
        void AddAnimationUndo(string desc, GraphicsEngine.GraphicsObject o, GraphicsEngine.GraphicsEditorChangeStoryboardType t)
        {
            GraphicsEngine.GraphicsEditorUndo u = GetEditorUndo();
            if (u != null)
            {
                u.Begin(desc);
                u.Add((GraphicsEngine.GraphicsComposition)o.OwnerComposition.GetRootComposition(), o.Name, m_CurrentEvent, m_CurrentIndex, t);
                u.Commit(false);
            }
        }

        /// <summary>
        /// Records the current slot of every object in one committed step.
        /// </summary>
        void AddAnimationUndo(string desc, GraphicsEngine.GraphicsObject[] o, GraphicsEngine.GraphicsEditorChangeStoryboardType t)
        {
            GraphicsEngine.GraphicsEditorUndo u = GetEditorUndo();
            if (u != null)
            {
                u.Begin(desc);
                foreach (GraphicsEngine.GraphicsObject graphicsObject in o)
                {
                    u.Add((GraphicsEngine.GraphicsComposition)graphicsObject.OwnerComposition.GetRootComposition(), graphicsObject.Name, m_CurrentEvent, m_CurrentIndex, t);
                }

                u.Commit(false);
            }
        }

        /// <summary>
        /// Opens a step and leaves it open; the caller must finish with CommitAnimationUndo, as
        /// SetOptions does after its last change.
        /// </summary>
        void BeginAnimationUndo(string desc, GraphicsEngine.GraphicsObject[] o, GraphicsEngine.GraphicsEditorChangeStoryboardType t)
        {
            GraphicsEngine.GraphicsEditorUndo u = GetEditorUndo();
            if (u != null)
            {
                u.Begin(desc);
                foreach (GraphicsEngine.GraphicsObject graphicsObject in o)
                {
                    u.Add((GraphicsEngine.GraphicsComposition)graphicsObject.OwnerComposition.GetRootComposition(), graphicsObject.Name, m_CurrentEvent, m_CurrentIndex, t);
                }
            }
        }

        /// <summary>
        /// Closes the step opened by BeginAnimationUndo.
        /// </summary>
        void CommitAnimationUndo()
        {
            GraphicsEngine.GraphicsEditorUndo u = GetEditorUndo();
            if (u != null)
            {
                u.Commit(false);
            }
        }
        #endregion

        #region "Control Handlers"

        #region "Animations"

        /// <summary>
        /// Replaces the builder at the current slot of every selected object with a new builder of
        /// the clicked type, as one undo step. The option controls and slot icons are then reloaded
        /// inside an update bracket so the loaded values are not written back, and a Continuous
        /// event is restarted.
        /// </summary>
        private void m_Gallery_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (!Updating)
            {
                RibbonGalleryItem i = m_Gallery.SelectedItem;
                if (i != null)
                {
                    GraphicsObject[] objs = GetAllObjects();
                    if (objs != null)
                    {
                        GraphicsType t = (GraphicsType)i.Tag;
                        if (i != null)
                        {
                            AddAnimationUndo("SelectAnimation", objs, GraphicsEditorChangeStoryboardType.Add);

                            foreach (GraphicsObject o in objs)
                            {
                                GraphicsStoryboard sb = GetStoryboard(o, m_CurrentEvent);
                                // The builder is created from the type's DisplayName, the same
                                // name SelectTransition matches against, and bound to the object
                                // by name.
                                GraphicsAnimationBuilder b = sb.Create(t.DisplayName);
                                b.Object = o.Name;

                                sb.SetAnimationBuilderByIndex(m_CurrentIndex, b);
                            }

                            m_CurrentTransition = t;
                            m_Gallery.Text = t.DisplayName;
                            BeginUpdate();
                            UpdateOptions();
                            UpdateTransitionIcons();
                            EndUpdate();
                            OnSettingsChanged();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Shared by delay, duration and speed: a change in any of them reapplies all options.
        /// </summary>
        private void m_Delay_TextChanged(object sender, System.EventArgs e)
        {
            if (!Updating)
            {
                SetOptions();
            }
        }

        private void m_Reverse_CheckedChanged(object sender, System.EventArgs e)
        {
            if (!Updating)
            {
                SetOptions();
            }
        }

        private void m_Style_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (!Updating)
            {
                SetOptions();
            }
        }

        /// <summary>
        /// Toggles the clock by its Running state; both Play and Pause land here.
        /// </summary>
        private void m_Clock_Click(object sender, System.EventArgs e)
        {
            if (m_Composition != null)
            {
                GraphicsClock c = m_Composition.GetClock();
                if (c != null)
                {
                    if (c.Running)
                    {
                        c.Pause();
                    }
                    else
                    {
                        c.Play();
                    }

                    UpdateClockUI();
                }
            }
        }

        /// <summary>
        /// Without a Reveal builder the axis is 0 and nothing changes. Otherwise only the first
        /// object's builder takes the new axis, after an undo step for that object, and only when
        /// the axis differs.
        /// </summary>
        private void m_Axis_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!Updating)
            {
                RevealTransition trans = GetRevealTransition();
                GraphicsAxis axis = trans == null ? 0 : (GraphicsAxis)UIHelper.GetEnumFromCombo(m_Axis, trans.CenterAxis);
                if (trans != null && axis != trans.CenterAxis)
                {
                    AddAnimationUndo("AnimationAxis", GetFirstObject(), GraphicsEditorChangeStoryboardType.Update);
                    trans.CenterAxis = axis;
                }
            }
        }

        /// <summary>
        /// Group holding the axis combo; it is visible only for a Reveal builder whose direction is
        /// Center.
        /// </summary>
        RibbonGroup m_ExtraGroup;
        RibbonComboBox _m_Axis;

        public virtual RibbonComboBox m_Axis
        {
            get
            {
                return _m_Axis;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = this.m_Axis_SelectedIndexChanged;
                var temp = this._m_Axis;
                if (temp != null)
                {
                    temp.SelectedIndexChanged -= handler;
                }

                this._m_Axis = value;
                temp = this._m_Axis;
                if (temp != null)
                {
                    temp.SelectedIndexChanged += handler;
                }
            }
        }

        /// <summary>
        /// Rebuilt on every open so the list follows the composition's current events. Old buttons
        /// are unhooked before clearing so they keep no handler into this manager. Each new
        /// button's Tag is its event item, read back by CopyToClick, and its text falls back to the
        /// item's own text when localisation returns an empty string.
        /// </summary>
        private void m_CopyTo_DropDown(object sender, EventArgs e)
        {
            foreach (RibbonButton b in m_CopyTo.Items)
            {
                b.Click -= CopyToClick;
            }
            m_CopyTo.Items.Clear();
            foreach (GraphicsEventItem i in m_Composition.GetEventItems())
            {
                if (i.EventType != GraphicsEventType.None)
                {
                    string text = Lang.GetText(i.ToString(), "");
                    if (text == string.Empty)
                    {
                        text = i.ToString();
                    }
                    RibbonButton b = (RibbonButton)m_CopyTo.Items.Add(text);
                    b.Tag = i;
                    b.Click += CopyToClick;
                }
            }
        }
        #endregion
        #endregion
        #endregion
    }
}
