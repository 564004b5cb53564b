/*
 * Drives the editor's storyboard, style and data jobs end to end. Each test opens a document in
 * frmmain, selects objects, switches ribbon tabs and clicks, picks or types as a user would, then
 * reads the composition the editor edits. Single changes are checked with Undoable, which steps
 * the undo history back and forward, and whole results are checked on the saved document opened
 * again through Reopen. Playback tests keep the message loop running with WaitForIdle and Pump
 * until the timeline and the play button settle.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using C1.Win.C1Ribbon;
using GraphicsEngine;
using Xunit;
using static TitleEditor.Tests.Editor;

namespace TitleEditor.Tests
{
    /// <summary>
    /// The Animations, Styles and Data jobs and playback, done through the ribbon items and keys frmmain
    /// and its managers wire, on a document opened in the editor.
    /// </summary>
    public class AnimationsJobTests
    {
        [Fact]
        public void Animations_TabSetsTheSlotsOfAnEventUndoablyAndTheDocumentKeepsThem()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box");
                ShowTab(form, "rStoryboards");
                var evt = Control<RibbonComboBox>(form, "cboTransition");
                var gallery = Control<RibbonGallery>(form, "glTransitions");
                // Reads a slot of Box's intro counted from zero, so the second toggle button edits
                // index 1 and the third edits index 2. A null result means the slot is empty.
                Func<int, GraphicsAnimationBuilder> slot = i => c.GetStoryboard(GraphicsEventType.TransitionIn, "").GetAnimationBuilderByIndex("Box", i);

                Pick(evt, "Transition in");
                Click(Control<RibbonToggleButton>(form, "tbTransition2"));
                ClickGalleryItem(gallery, "Fly");
                // An empty slot reads as None, so undo that leaves no builder in slot 1 still
                // matches the before value.
                Undoable(c, () => slot(1) == null ? "None" : slot(1).XMLAttribute.TypeName, "None", "Fly");
                Pick(Control<RibbonComboBox>(form, "cboTransitionDelay"), "2");
                Undoable(c, () => slot(1).Delay, 0f, 2f);
                // A typed delay equal to the one set changes nothing and leaves no undo open.
                var delay = Field<ComboBox>(Control<RibbonComboBox>(form, "cboTransitionDelay"), "combo");
                // The ribbon combo's inner WinForms box is reached through its combo field so text
                // can be typed and committed. "2.0" parses to the delay already set, 2.
                delay.Text = "2.0";
                Raise(delay, "OnSelectionChangeCommitted", EventArgs.Empty);
                Assert.Null(c.Undo.Pending);
                Pick(Control<RibbonComboBox>(form, "cboTransitionDuration"), "3");
                Undoable(c, () => slot(1).Duration, 1f, 3f);
                Control<RibbonCheckBox>(form, "chkReverse").Checked = true;
                Undoable(c, () => slot(1).Reverse, false, true);
                Pick(Control<RibbonComboBox>(form, "cboAnimationStyle"), "Cubic easing out");
                Undoable(c, () => slot(1).Interpolation, GraphicsInterpolation.Linear, GraphicsInterpolation.CubicEasingOut);
                // The Fly builder's starting direction is captured here so the undo check does not
                // depend on whatever default Fly has.
                GraphicsDirection fly = ((DirectionBuilder)slot(1)).Direction;
                ClickDirection(form, "cmdTop");
                Undoable(c, () => ((DirectionBuilder)slot(1)).Direction, fly, GraphicsDirection.Top);

                // Slot 3: a reveal toward the centre offers the axis.
                Click(Control<RibbonToggleButton>(form, "tbTransition3"));
                ClickGalleryItem(gallery, "Reveal");
                ClickDirection(form, "cmdCenter");
                Pick(Control<RibbonComboBox>(form, "cboAxis"), "Y");
                // CenterAxis starts at Both, and picking Y in the axis box sets it as one undoable
                // step.
                Undoable(c, () => ((RevealTransition)slot(2)).CenterAxis, GraphicsAxis.Both, GraphicsAxis.Y);

                // The continuous event's speed.
                Pick(evt, "Continuous");
                ClickGalleryItem(gallery, "Blink");
                Pick(Control<RibbonComboBox>(form, "cboTransitionSpeed"), "2");
                // The Continuous builder carries a speed that starts at 1 in this document.
                Undoable(c, () => c.GetStoryboard(GraphicsEventType.Continuous, "").GetAnimationBuilderByIndex("Box", 0).Speed, 1f, 2f);

                // Next skips the empty pages to the outro, previous goes back to the intro.
                Pick(evt, "Transition in");
                Click(Control<RibbonButton>(form, "cmdNextEvent"));
                Assert.Equal("Transition out", evt.Text);
                Click(Control<RibbonButton>(form, "cmdPrevEvent"));
                Assert.Equal("Transition in", evt.Text);

                ClickMenuItem(Control<RibbonMenu>(form, "mnuStoryboardCopyTo"), "Transition out", Control<RibbonMenu>(form, "mnuStoryboardTools"));
                Func<GraphicsAnimationBuilder[]> outro = () => c.GetStoryboard(GraphicsEventType.TransitionOut, "").GetAnimationBuildersForObject("Box");
                // Empty slots are copied as NoneTransition entries and are left out here. The
                // joined names therefore read "Fly,Reveal" after the copy and "" after undo.
                Undoable(c, () => string.Join(",", outro().Where(a => !(a is NoneTransition)).Select(a => a.XMLAttribute.TypeName)), "", "Fly,Reveal");
                // The outro keeps the slot positions, with Fly still at index 1, but holds its own
                // builder objects rather than the intro's.
                Assert.NotSame(slot(1), outro()[1]);

                Reopen(form, r =>
                {
                    // Every slot setting made above is read back from the reopened document, which
                    // shows each one is written when saving.
                    var fly2 = (DirectionBuilder)r.GetStoryboard(GraphicsEventType.TransitionIn, "").GetAnimationBuilderByIndex("Box", 1);
                    Assert.Equal(new object[] { "Fly", 2f, 3f, true, GraphicsInterpolation.CubicEasingOut, GraphicsDirection.Top }, new object[] { fly2.XMLAttribute.TypeName, fly2.Delay, fly2.Duration, fly2.Reverse, fly2.Interpolation, fly2.Direction });
                    var reveal = (RevealTransition)r.GetStoryboard(GraphicsEventType.TransitionIn, "").GetAnimationBuilderByIndex("Box", 2);
                    Assert.Equal(new object[] { GraphicsDirection.Center, GraphicsAxis.Y }, new object[] { reveal.Direction, reveal.CenterAxis });
                    Assert.Equal(2f, r.GetStoryboard(GraphicsEventType.Continuous, "").GetAnimationBuilderByIndex("Box", 0).Speed);
                    Assert.Equal("Fly", r.GetStoryboard(GraphicsEventType.TransitionOut, "").GetAnimationBuilderByIndex("Box", 1).XMLAttribute.TypeName);
                });
            });
        }

        [Fact]
        public void Animations_SecondSlotOfALaterObject_CopyOntoTheShownEvent_EventNames()
        {
            Editor.Run(form =>
            {
                // The callback adds a second text object and five intro builders. Box's own slots
                // end up as Fly, Fade and Reveal behind two Title builders, so Box's second slot
                // is not the storyboard's second entry.
                Open(form, c =>
                {
                    GraphicsCompositionLayer layer = ((LayerObject)c.Objects[0]).Composition;
                    layer.Add(new TextObject(layer) { Name = "Title" }, false);
                    GraphicsStoryboard sb = c.GetStoryboard(GraphicsEventType.TransitionIn, "");
                    foreach (string a in new[] { "Title Fade", "Title Fly", "Box Fly", "Box Fade", "Box Reveal" })
                    {
                        // Each entry reads "Object Type": the second word goes to Create and the
                        // first becomes the builder's Object.
                        GraphicsAnimationBuilder b = sb.Create(a.Split(' ')[1]);
                        b.Object = a.Split(' ')[0];
                        sb.Animations.Add(b);
                    }
                });
                Select(form, "Box");
                ShowTab(form, "rStoryboards");
                var evt = Control<RibbonComboBox>(form, "cboTransition");
                // Every entry in the event box must show a name, with none left blank.
                Assert.DoesNotContain("", evt.Items.Cast<RibbonItem>().Select(i => i.Text));
                Pick(evt, "Transition in");
                Click(Control<RibbonToggleButton>(form, "tbTransition2"));
                var gallery = Control<RibbonGallery>(form, "glTransitions");
                ClickGalleryItem(gallery, "Bounce");
                // Copying onto the event already shown must leave Box's three slots in place, with
                // Bounce replacing Fade and nothing duplicated.
                ClickMenuItem(Control<RibbonMenu>(form, "mnuStoryboardCopyTo"), "Transition in", Control<RibbonMenu>(form, "mnuStoryboardTools"));
                Reopen(form, r => Assert.Equal(new[] { "Fly", "Bounce", "Reveal" }, r.GetStoryboard(GraphicsEventType.TransitionIn, "").GetAnimationBuildersForObject("Box").Select(b => b.XMLAttribute.TypeName)));
            });
        }

        /// <summary>
        /// The value the last change gave is undone to the one before and redone.
        /// </summary>
        private static void Undoable(GraphicsComposition c, Func<object> value, object before, object after)
        {
            // Only one step is undone and redone, so the change checked must be the newest entry
            // in the history. The value ends at after, so the next step in the test starts from
            // the changed state.
            Assert.Equal(after, value());
            c.Undo.Undo();
            Assert.Equal(before, value());
            c.Undo.Redo();
            Assert.Equal(after, value());
        }

        [Fact]
        public void Playback_IntroOutroAndInOutRunToTheEndAndTheButtonsReturnToIdle()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box");
                ShowTab(form, "rStoryboards");
                var evt = Control<RibbonComboBox>(form, "cboTransition");
                // Both the intro and the outro get a 0.5 s fade so every run ends within a second.
                foreach (string e in new[] { "Transition in", "Transition out" })
                {
                    Pick(evt, e);
                    ClickGalleryItem(Control<RibbonGallery>(form, "glTransitions"), "Fade");
                    Pick(Control<RibbonComboBox>(form, "cboTransitionDuration"), "0.5");
                }
                var play = Control<RibbonButton>(form, "cmdTransitionsPlayStop");

                // The intro from the ribbon, the outro from the layer toolbar.
                Pick(evt, "Transition in");
                Click(play);
                // WaitForIdle returns the events it saw running, in order, so a single entry shows
                // only the intro played.
                Assert.Equal(new[] { GraphicsEventType.TransitionIn }, WaitForIdle(c, play));
                Pick(evt, "Transition out");
                Control<GraphicsUI.UIButton>(form, "cmdPlayTransitions").PerformClick();
                Assert.Equal(new[] { GraphicsEventType.TransitionOut }, WaitForIdle(c, play));

                // Intro then outro: ribbon, layer toolbar, Home key on the canvas.
                var inOut = new Action[]
                {
                    () => Click(Control<RibbonButton>(form, "cmdPlayInOut")),
                    () => Control<GraphicsUI.UIButton>(form, "cmdPlayInOutTransitions").PerformClick(),
                    () => Raise(Control<Control>(form, "pctPreview"), "OnKeyDown", new KeyEventArgs(Keys.Home)),
                };
                foreach (Action start in inOut)
                {
                    start();
                    // Each of the three starters must play the intro then the outro and return the
                    // button to Play before the next one begins.
                    Assert.Equal(new[] { GraphicsEventType.TransitionIn, GraphicsEventType.TransitionOut }, WaitForIdle(c, play));
                }

                // A paused clock holds the timeline; playing it again lets it run to the end.
                Click(play);
                Click(Control<RibbonButton>(form, "cmdClockPause"));
                Assert.False(c.GetClock().Running);
                // The clock's pause and play buttons take turns being visible.
                Assert.True(Control<RibbonButton>(form, "cmdClockPlay").Visible);
                Pump(1000);
                Assert.Equal(GraphicsTimelineState.Running, c.TimelineState);
                Click(Control<RibbonButton>(form, "cmdClockPlay"));
                Assert.True(c.GetClock().Running);
                Assert.True(Control<RibbonButton>(form, "cmdClockPause").Visible);
                // WaitForIdle first asserts the button still reads Stop, so this also shows
                // playback survived the pause.
                WaitForIdle(c, play);
            });
        }

        [Fact]
        public void AnimationView_ListsTheStoryboardsAndTheirAnimations()
        {
            Editor.Run(form =>
            {
                Open(form, c =>
                {
                    foreach (var e in new[] { Tuple.Create(GraphicsEventType.TransitionIn, "Fly"), Tuple.Create(GraphicsEventType.TransitionOut, "Fade") })
                    {
                        GraphicsStoryboard sb = c.GetStoryboard(e.Item1, "");
                        GraphicsAnimationBuilder b = sb.Create(e.Item2);
                        b.Object = "Box";
                        b.Duration = 2;
                        // Slot 0 of the intro gets a Fly and slot 0 of the outro a Fade, both
                        // lasting 2.
                        sb.SetAnimationBuilderByIndex(0, b);
                    }
                });
                ShowTab(form, "rStoryboards");
                string[] rows = null;
                // The timer is started before the click so its handler can read and close the
                // animation view even while the click has not returned. It polls every 50 ms until
                // a visible frmAnimationView exists.
                var timer = new Timer { Interval = 50 };
                timer.Tick += (s, e) =>
                {
                    var view = Application.OpenForms.OfType<frmAnimationView>().FirstOrDefault(f => f.Visible);
                    if (view == null)
                        return;
                    timer.Stop();
                    // Each row becomes its first five column texts joined by "|". The expected
                    // strings show these are object, event, numbered animation, delay and
                    // duration.
                    rows = view.lstAnimations.Items.Cast<ListViewItem>().Select(i => string.Join("|", i.SubItems.Cast<ListViewItem.ListViewSubItem>().Take(5).Select(x => x.Text))).ToArray();
                    view.Close();
                };
                timer.Start();
                Click(Control<RibbonButton>(form, "cmdAnimationReport"));
                timer.Dispose();
                // The rows are sorted before comparing, so the list's own order does not matter.
                Assert.Equal(new[] { "Box|Transition in|(1) Fly|0|2", "Box|Transition out|(1) Fade|0|2" }, rows.OrderBy(r => r));
            });
        }

        [Fact]
        public void Styles_TheSetFillsTheGalleryAndAStyleIsAppliedToTheSelection()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box");
                ShowTab(form, "tStyles");
                var gallery = Control<RibbonGallery>(form, "galStyles");
                // The gallery is emptied first, so seeing the five items afterwards proves that
                // choosing the Basic set fills it.
                gallery.Items.Clear();
                ClickMenuItem(Control<RibbonMenu>(form, "mnuStyleSets"), "Basic");
                Assert.Equal(new[] { "Blue", "Red", "Green", "Dark", "Light" }, gallery.Items.Cast<RibbonItem>().Select(i => i.Text));

                var box = (RectangleObject)c.FindObject("Box");
                ColorF fill = box.Fill.Color;
                ClickGalleryItem(gallery, "Red");
                // Red sets the fill and a stroke thickness of 4, while location, size and name
                // stay as they were.
                Assert.Equal(new ColorF(0xC0 / 255f, 0x28 / 255f, 0x2D / 255f, 1f), box.Fill.Color);
                Assert.Equal(4f, box.StrokeThickness);
                Assert.Equal(new GraphicsVector(100, 100, 0), box.Location);
                Assert.Equal(new GraphicsVector(200, 100, 0), box.Dimensions);
                Assert.Equal("Box", box.Name);
                // One undo restores the old fill, so applying a style is a single undo step.
                c.Undo.Undo();
                Assert.Equal(fill, ((RectangleObject)c.FindObject("Box")).Fill.Color);
                c.Undo.Redo();
                Reopen(form, r => Assert.Equal(4f, ((RectangleObject)r.FindObject("Box")).StrokeThickness));
            });
        }

        [Fact]
        public void Data_FlagsAreSetOnTheSelectionAndKeptInTheDocument()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box");
                ShowTab(form, "tData");
                // A rectangle starts hidden.
                Assert.True(Control<RibbonCheckBox>(form, "chkDataHidden").Checked);
                Control<RibbonCheckBox>(form, "chkDataHidden").Checked = false;
                // Each check box maps to one flag: clearing Hidden leaves no flags, NoEvents adds
                // Transit and Visible adds Visible.
                Assert.Equal(GraphicsDataFlags.None, c.FindObject("Box").DataFlags);
                Control<RibbonCheckBox>(form, "chkDataNoEvents").Checked = true;
                Assert.Equal(GraphicsDataFlags.Transit, c.FindObject("Box").DataFlags);
                Control<RibbonCheckBox>(form, "chkDataVisible").Checked = true;
                Assert.Equal(GraphicsDataFlags.Transit | GraphicsDataFlags.Visible, c.FindObject("Box").DataFlags);
                Reopen(form, r => Assert.Equal(GraphicsDataFlags.Transit | GraphicsDataFlags.Visible, r.FindObject("Box").DataFlags));
            });
        }

        /// <summary>
        /// Pumps the window until the timeline has stopped and the play button shows Play again
        /// (at most ten seconds); gives the events whose timelines were seen running, in order.
        /// </summary>
        private static GraphicsEventType[] WaitForIdle(GraphicsComposition c, RibbonButton play)
        {
            // Playback must already be under way, because the button has to read Stop on entry.
            Assert.Equal("Stop", play.Text);
            var seen = new System.Collections.Generic.List<GraphicsEventType>();
            var clock = System.Diagnostics.Stopwatch.StartNew();
            // The loop ends only when the timeline reports Stopped and the button reads Play
            // again. A stopped timeline with the button not yet updated keeps waiting.
            while (c.TimelineState != GraphicsTimelineState.Stopped || play.Text != "Play")
            {
                Assert.True(clock.ElapsedMilliseconds < 10000, "the timeline did not end");
                // An event is recorded only while the timeline is running and only when it differs
                // from the last one recorded. A run polled many times is therefore listed once,
                // and intro then outro gives [TransitionIn, TransitionOut].
                if (c.TimelineState == GraphicsTimelineState.Running && (seen.Count == 0 || seen[seen.Count - 1] != c.TimelineType))
                    seen.Add(c.TimelineType);
                Pump(10);
            }
            return seen.ToArray();
        }

        private static void Pump(int milliseconds)
        {
            var clock = System.Diagnostics.Stopwatch.StartNew();
            // The do/while runs DoEvents at least once even for 0 ms. Each pass sleeps 10 ms, so
            // Pump(1000) keeps the window processing messages for about a second.
            do
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
            while (clock.ElapsedMilliseconds < milliseconds);
        }

        // --- helpers ---

        private static void ClickDirection(frmmain form, string button)
        {
            // The direction pad is a UIDirection inside a ribbon host. Its button is found by name
            // and clicked, then pending messages are processed so the editor applies the change
            // before the next assertion.
            var direction = (UIDirection)Control<UIDirectionControlHost>(form, "UiDirectionControlHost1").Control;
            direction.Controls.Cast<Control>().OfType<Button>().Single(x => x.Name == button).PerformClick();
            Application.DoEvents();
        }
    }
}
