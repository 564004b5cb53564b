/*
 * Lists every animation of a composition in a read-only details grid, one row per animation
 * builder that is not a NoneTransition, ordered by object and then by storyboard. The constructor
 * hooks Load so the theme is applied once the form loads, and callers then call Fill to replace
 * the rows.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using GraphicsEngine;
using GraphicsUI;

namespace TitleEditor
{
    public partial class frmAnimationView
    {

        public frmAnimationView()
        {
            Load += frmAnimationView_Load;
            InitializeComponent();
        }

        private void frmAnimationView_Load(object sender, EventArgs e)
        {
            ThemeManager.SetupForm(this);
        }

        public void Fill(GraphicsComposition c)
        {
            GraphicsStoryboard[] stories = c.GetAllStoryboards();
            GraphicsObject[] objs = c.GetAllObjects();
            // BeginUpdate and EndUpdate stop repainting while rows are added, and Clear lets a
            // repeated Fill replace the rows instead of appending to them.
            lstAnimations.BeginUpdate();
            lstAnimations.Items.Clear();

            for (int objectIndex = 0; objectIndex < objs.Length; objectIndex++)
            {
                GraphicsObject o = objs[objectIndex];
                for (int i = 0; i < stories.Length; i++)
                {
                    GraphicsStoryboard story = stories[i];
                    GraphicsEventItem evt = new GraphicsEventItem(story.Type, story.DataName);
                    // A null result means this storyboard has no animations for the object, so no
                    // row is added.
                    GraphicsAnimationBuilder[] anims = story.GetAnimationBuildersForObject(o.Name);
                    if (anims != null)
                    {
                        for (int builderIndex = 0; builderIndex < anims.Length; builderIndex++)
                        {
                            var a = anims[builderIndex];
                            // NoneTransition builders add no row but still advance builderIndex,
                            // so if the first builder is a NoneTransition, the next row is
                            // labelled "(2)".
                            if (!(a is NoneTransition))
                            {
                                var item = lstAnimations.Items.Add(o.Name);
                                string eventText = Lang.GetText(evt.ToString(), "");
                                // If Lang returns an empty string for the event, the untranslated
                                // event text is shown instead.
                                if (eventText == "")
                                    eventText = evt.ToString();
                                item.SubItems.Add(eventText);
                                item.SubItems.Add("(" + (builderIndex + 1) + ") " + Lang.GetText(a.ToString(), ""));
                                item.SubItems.Add(a.Delay.ToString());
                                item.SubItems.Add(a.Duration.ToString());
                                item.SubItems.Add(Lang.GetText(a.Interpolation.ToString(), ""));
                                // Builders that are not DirectionBuilder get an empty cell, so
                                // each row fills all eight columns in order.
                                if (a is DirectionBuilder)
                                {
                                    var d = (DirectionBuilder)a;
                                    item.SubItems.Add(Lang.GetText(d.Direction.ToString(), ""));
                                }
                                else
                                {
                                    item.SubItems.Add("");
                                }
                                if (a.Reverse)
                                {
                                    // Unlike the other cells, "Reverse" is not passed through
                                    // Lang, and it fills the untitled last column.
                                    item.SubItems.Add("Reverse");
                                }
                                else
                                {
                                    item.SubItems.Add("");
                                }
                            }
                        }
                    }
                }
            }

            lstAnimations.EndUpdate();
        }
    }
}
