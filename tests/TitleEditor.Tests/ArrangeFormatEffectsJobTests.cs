/*
 * Covers ordering, alignment, docking, grouping, number boxes, geometry, ticker, image and effect
 * jobs on a document whose single layer holds Box, Dot, Ticker and Picture. In that document Box
 * sits at 100,100 with size 200x100 inside a 1920x1080 composition. Each test works the ribbon
 * through the Editor helpers, reads objects back with FindObject, and steps the undo history to
 * show how many steps a job records. It then reopens the saved document to check the result
 * persists. Drag, ClickCheckBox and ChooseFile drive sliders, check boxes and the file dialog
 * through their control events.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using C1.Win.C1Ribbon;
using GraphicsEngine;
using Xunit;
using static TitleEditor.Tests.Editor;

namespace TitleEditor.Tests
{
    /// <summary>
    /// The Arrange, Format and Effects jobs, done through the ribbon items and boxes frmmain and its
    /// managers wire, on a document opened in the editor; each change is undone and redone, and the
    /// document saved and opened again keeps it.
    /// </summary>
    public class ArrangeFormatEffectsJobTests
    {
        [Fact]
        public void Arrange_OrderMovesTheSelectionInTheLayer()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box");
                ShowTab(form, "rHome");
                // Names lists the layer with the frontmost object last, as Bring to Front putting
                // Box at the end shows. Bringing Box forward one step therefore swaps it with Dot.
                Click(Control<RibbonSplitButton>(form, "cmdBringForward"));
                Assert.Equal(new[] { "Dot", "Box", "Ticker", "Picture" }, Names(c));
                ClickMenuItem(Control<RibbonSplitButton>(form, "cmdBringForward"), Lang.GetText("BringToFront"));
                Assert.Equal(new[] { "Dot", "Ticker", "Picture", "Box" }, Names(c));
                Click(Control<RibbonSplitButton>(form, "cmdSendBackward"));
                Assert.Equal(new[] { "Dot", "Ticker", "Box", "Picture" }, Names(c));
                ClickMenuItem(Control<RibbonSplitButton>(form, "cmdSendBackward"), Lang.GetText("SendToBack"));
                Assert.Equal(new[] { "Box", "Dot", "Ticker", "Picture" }, Names(c));
                // Undo takes back only the Send to Back, restoring the order left by the single
                // send-backward step.
                c.Undo.Undo();
                Assert.Equal(new[] { "Dot", "Ticker", "Box", "Picture" }, Names(c));
                c.Undo.Redo();
                Reopen(form, r => Assert.Equal(new[] { "Box", "Dot", "Ticker", "Picture" }, Names(r)));
            });
        }

        [Fact]
        public void Arrange_AlignmentsMoveTheSelectionAsOneBlock()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box", "Dot"); // together 100..700 x 100..400
                ShowTab(form, "rHome");
                // Each row names a button and the expected Box X, Box Y, Dot X and Dot Y, moving
                // the pair as one 600x300 block. Align right puts the right edge at 1920, so Box
                // goes from 100 to 1320 and Dot from 500 to 1720. Align center puts the left edge
                // at (1920 - 600) / 2 = 660, and Align middle puts the top at (1080 - 300) / 2 =
                // 390.
                var expected = new[]
                {
                    Tuple.Create("cmdAlignRight", 1320f, 100f, 1720f, 300f),
                    Tuple.Create("cmdAlignBottom", 1320f, 780f, 1720f, 980f),
                    Tuple.Create("cmdAlignLeft", 0f, 780f, 400f, 980f),
                    Tuple.Create("cmdAlignTop", 0f, 0f, 400f, 200f),
                    Tuple.Create("cmdAlignCenter", 660f, 0f, 1060f, 200f),
                    Tuple.Create("cmdAlignMiddle", 660f, 390f, 1060f, 590f),
                };
                // The steps run in order and each starts from where the previous one left the
                // pair. Y stays at 100 until Align bottom, and X stays at 1320 until Align left.
                foreach (var e in expected)
                {
                    Click(Control<RibbonButton>(form, e.Item1));
                    Assert.Equal(new[] { e.Item2, e.Item3, e.Item4, e.Item5 }, new[] { c.FindObject("Box").X, c.FindObject("Box").Y, c.FindObject("Dot").X, c.FindObject("Dot").Y });
                }
                // One undo takes back only Align middle, returning Box to where Align center
                // placed it.
                c.Undo.Undo();
                Assert.Equal(new GraphicsVector(660, 0, 0), c.FindObject("Box").Location);
                c.Undo.Redo();
                Reopen(form, r => Assert.Equal(new GraphicsVector(1060, 590, 0), r.FindObject("Dot").Location));
            });
        }

        [Fact]
        public void Arrange_DocksFitTheSelectionToTheComposition()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box");
                ShowTab(form, "rHome");
                // Each dock stretches Box along one edge and keeps the other size. Dock right puts
                // X at 1920 - 200 = 1720 with height 1080, and Dock bottom puts Y at 1080 - 100 =
                // 980 with width 1920.
                var expected = new[]
                {
                    Tuple.Create("cmdDockRight", new GraphicsVector(1720, 0, 0), new GraphicsVector(200, 1080, 0)),
                    Tuple.Create("cmdDockBottom", new GraphicsVector(0, 980, 0), new GraphicsVector(1920, 100, 0)),
                    Tuple.Create("cmdDockLeft", new GraphicsVector(0, 0, 0), new GraphicsVector(200, 1080, 0)),
                    Tuple.Create("cmdDockTop", new GraphicsVector(0, 0, 0), new GraphicsVector(1920, 100, 0)),
                    Tuple.Create("cmdDockFill", new GraphicsVector(0, 0, 0), new GraphicsVector(1920, 1080, 0)),
                };
                foreach (var e in expected)
                {
                    Click(Control<RibbonButton>(form, e.Item1));
                    Assert.Equal(e.Item2, c.FindObject("Box").Location);
                    Assert.Equal(e.Item3, c.FindObject("Box").Dimensions);
                    // Each dock is undone before the next one, so every dock starts from 100,100
                    // and 200x100.
                    c.Undo.Undo();
                    Assert.Equal(new GraphicsVector(100, 100, 0), c.FindObject("Box").Location);
                    Assert.Equal(new GraphicsVector(200, 100, 0), c.FindObject("Box").Dimensions);
                }
                // Redo brings back the last undone step, Dock fill, which is what the reopened
                // document must show.
                c.Undo.Redo();
                Reopen(form, r => Assert.Equal(new GraphicsVector(1920, 1080, 0), r.FindObject("Box").Dimensions));
            });
        }

        [Fact]
        public void Arrange_GroupPutsTheSelectionIntoANewLayer()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box", "Dot");
                ShowTab(form, "rHome");
                // Group moves the selection, in its old order, into a new layer placed after the
                // original one, and selects the new layer.
                Click(Control<RibbonButton>(form, "cmdGroup"));
                Assert.Equal(2, c.Objects.Length);
                var group = (LayerObject)c.Objects[1];
                Assert.Equal(new[] { "Box", "Dot" }, group.Composition.Objects.Select(o => o.Name));
                Assert.Equal(new[] { "Ticker", "Picture" }, ((LayerObject)c.Objects[0]).Composition.Objects.Select(o => o.Name));
                Assert.Same(group, form.m_Objects.GetFirstSelectedObject());
                c.Undo.Undo();
                // One undo removes the group layer and puts all four objects back into the
                // original layer.
                Assert.Single(c.Objects);
                Assert.Equal(4, ((LayerObject)c.Objects[0]).Composition.Objects.Length);
                c.Undo.Redo();
                Reopen(form, r => Assert.Equal(new[] { "Box", "Dot" }, ((LayerObject)r.Objects[1]).Composition.Objects.Select(o => o.Name)));
            });
        }

        [Fact]
        public void Arrange_AlignLockInTheStatusBarTurnsSnappingOffAndOn()
        {
            Editor.Run(form =>
            {
                var lockButton = Control<RibbonToggleButton>(form, "cmdAlignLock");
                Assert.True(lockButton.Pressed);
                Assert.True(GraphicsEditor.AlignLock);
                // AlignLock is a static flag that outlives this form. The finally turns it back on
                // even when an assertion fails, so later tests keep snapping.
                try
                {
                    Click(lockButton);
                    Assert.False(GraphicsEditor.AlignLock);
                }
                finally
                {
                    Click(lockButton);
                }
                Assert.True(GraphicsEditor.AlignLock);
            });
        }

        [Fact]
        public void Format_NumberBoxesSetLocationRotationDimensionsRadiusAndPadding()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box");
                ShowTab(form, "rFormat");
                // Each box commits separately, which together with the radius reset makes six undo
                // steps: Location Y, Z rotation, width, X radius, radius reset and the top
                // padding.
                Type(form, "txtLocationY", "130");
                Type(form, "txtRotateZ", "90");
                Type(form, "txtDimensionsWidth", "300");
                Type(form, "txtRadiusX", "12");
                Click(Control<RibbonButton>(form, "cmdRadiusReset"));
                Type(form, "txtBoundingY1", "7");
                Action<GraphicsComposition> check = r =>
                {
                    var box = (RectangleObject)r.FindObject("Box");
                    Assert.Equal(new GraphicsVector(100, 130, 0), box.Location);
                    // Rotation is stored in radians and compared as degrees to three decimal
                    // places.
                    Assert.Equal(90f, GraphicsHelper.RadiansToDegrees(box.Transform.Rotate.Z), 3);
                    Assert.Equal(new GraphicsVector(300, 100, 0), box.Dimensions);
                    Assert.Equal(GraphicsVector2.Zero, box.Radius);
                    Assert.Equal(7f, box.Bounding.Padding.Y1);
                };
                check(c);

                // The undos remove the six steps newest first. The X radius reads 12 and then 0
                // because the reset and the typed radius are separate steps.
                c.Undo.Undo();
                Assert.Equal(0f, c.FindObject("Box").Bounding.Padding.Y1);
                c.Undo.Undo();
                Assert.Equal(12f, ((RectangleObject)c.FindObject("Box")).RadiusX);
                c.Undo.Undo();
                Assert.Equal(0f, ((RectangleObject)c.FindObject("Box")).RadiusX);
                c.Undo.Undo();
                Assert.Equal(new GraphicsVector(200, 100, 0), c.FindObject("Box").Dimensions);
                c.Undo.Undo();
                Assert.Equal(0f, c.FindObject("Box").Transform.Rotate.Z);
                c.Undo.Undo();
                Assert.Equal(new GraphicsVector(100, 100, 0), c.FindObject("Box").Location);
                // Six redos return to the fully edited state, which must match check exactly.
                for (int i = 0; i < 6; i++)
                    c.Undo.Redo();
                check(c);
                Reopen(form, check);

                // A rotation box left half-typed keeps its angle while another one changes.
                Type(form, "txtRotateZ", "-");
                // Z holds only a minus sign when the X box commits, and Z must keep its stored 90
                // degrees rather than be read from the half-typed text.
                Type(form, "txtRotateX", "10");
                Assert.Equal(90f, GraphicsHelper.RadiansToDegrees(c.FindObject("Box").Transform.Rotate.Z), 3);
            });
        }

        [Fact]
        public void Format_GeometryTickerImageCompositingAndBoundingSource()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box");
                ShowTab(form, "rFormat");
                // Geometry, compositing mode and bounding source are set on Box, then the three
                // ticker settings on Ticker and the size mode on Picture.
                ClickGalleryItem(Control<RibbonGallery>(form, "galGeometry"), "Cube");
                Assert.Equal(GraphicsGeometryType.Cube, c.FindObject("Box").Geometry.Type);
                Pick(Control<RibbonComboBox>(form, "cboCompositingMode"), Lang.GetText("Blend"));
                Assert.Equal(GraphicsCompositingMode.Blend, c.FindObject("Box").CompositingMode);
                ClickMenuItem(Control<RibbonMenu>(form, "mnuBoundingSource"), "Dot");
                Assert.Equal("Dot", c.FindObject("Box").Bounding.Object);

                Select(form, "Ticker");
                Pick(Control<RibbonComboBox>(form, "cboTickerType"), "Add");
                Pick(Control<RibbonComboBox>(form, "cboTickerSpeed"), "5");
                Pick(Control<RibbonComboBox>(form, "cboTickerDirection"), "Top");

                Select(form, "Picture");
                ShowTab(form, "rHome"); // the Image group
                Pick(Control<RibbonComboBox>(form, "cboImageSize"), Lang.GetText("Stretch"));

                Action<GraphicsComposition> check = r =>
                {
                    Assert.Equal(GraphicsGeometryType.Cube, r.FindObject("Box").Geometry.Type);
                    Assert.Equal("Dot", r.FindObject("Box").Bounding.Object);
                    var ticker = (TickerObject)r.FindObject("Ticker");
                    Assert.Equal(GraphicsTickerType.Add, ticker.TickerType);
                    Assert.Equal(5f, ticker.TickerSpeed);
                    Assert.Equal(GraphicsTickerDirection.Top, ticker.TickerDirection);
                    Assert.Equal(GraphicsBitmapSizeMode.Stretch, ((ImageObject)r.FindObject("Picture")).SizeMode);
                };
                check(c);
                // After these undos the ticker is back to Replace moving Left, and Box is back to
                // a plane with no bounding source.
                for (int i = 0; i < 6; i++)
                    c.Undo.Undo();
                var t = (TickerObject)c.FindObject("Ticker");
                Assert.Equal(GraphicsTickerType.Replace, t.TickerType);
                Assert.Equal(GraphicsTickerDirection.Left, t.TickerDirection);
                Assert.Equal(GraphicsGeometryType.Plane, c.FindObject("Box").Geometry.Type);
                Assert.True(string.IsNullOrEmpty(c.FindObject("Box").Bounding.Object));
                for (int i = 0; i < 6; i++)
                    c.Undo.Redo();
                check(c);
                Reopen(form, check);
            });
        }

        [Fact]
        public void Format_ImageBrowseChangesThePicture()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Picture");
                ShowTab(form, "rHome"); // the Image group
                // A small PNG written under a random temp name gives the dialog a real file to
                // choose, and the finally deletes it even when an assertion fails.
                string png = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".png");
                using (var bmp = new System.Drawing.Bitmap(8, 4))
                    bmp.Save(png, System.Drawing.Imaging.ImageFormat.Png);
                try
                {
                    // ChooseFile fills in the dialog that the Browse button shows and presses its
                    // Open button.
                    ChooseFile(png, () => Click(Control<RibbonButton>(form, "cmdImageBrowse")));
                    Func<GraphicsComposition, string> source = r => ((GraphicsBitmapSource)((ImageObject)r.FindObject("Picture")).Bitmap).Source;
                    Assert.Equal(png, source(c));
                    c.Undo.Undo();
                    // Undo leaves the picture's bitmap with an empty source path.
                    Assert.Equal("", source(c));
                    c.Undo.Redo();
                    Assert.Equal(png, source(c));
                    // The reopened source keeps the file name but not the temp folder, so only its
                    // ending is compared.
                    Reopen(form, r => Assert.EndsWith(Path.GetFileName(png), source(r))); // packed into the .gtzip
                }
                finally
                {
                    File.Delete(png);
                }
            });
        }

        [Fact]
        public void Effects_OpacitySkewAndCropSlidersWithTheirResets()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box");
                ShowTab(form, "rEffects");
                // The opacity slider must be laid out on the shown tab. Typing 40 into its box
                // sets Opacity to 0.4, so the box is in percent.
                var opacity = (UITrackTextBar)Control<RibbonControlHost>(form, "tbTransparencyHost").Control;
                Assert.True(opacity.tbValue.Width > 0);
                opacity.txtValue.Text = "40"; // typed into the slider's box
                // Skew is stored as a Rotate effect whose Angle holds the X and Y skew, and the
                // reset puts both back to zero.
                Drag(form, "skewX", 10);
                Drag(form, "skewY", -5);
                Click(Control<RibbonButton>(form, "cmdSkewReset"));
                // The crop sliders work in percent, so 20, 90, 10 and 70 become the range 0.2,
                // 0.1, 0.9, 0.7. The feather slider sets all four feather sides to 15.
                Drag(form, "tbCropX0", 20);
                Drag(form, "tbCropX1", 90);
                Drag(form, "tbCropY0", 10);
                Drag(form, "tbCropY1", 70);
                Drag(form, "tbCropFeather", 15);
                Func<GraphicsComposition, GraphicsObject> box = r => r.FindObject("Box");
                Func<GraphicsComposition, GraphicsVector2> skew = r => Effect(box(r), GraphicsEffectType.Rotate).Angle;
                Assert.Equal(0.4f, box(c).Opacity);
                Assert.Equal(GraphicsVector2.Zero, skew(c));
                Assert.Equal(new GraphicsRange(0.2f, 0.1f, 0.9f, 0.7f), box(c).Crop.Range);
                Assert.Equal(new GraphicsRange(15, 15, 15, 15), box(c).Crop.Feather);
                // Crop reset restores the full 0..1 range and a feather of 8 in a single step.
                Click(Control<RibbonButton>(form, "cmdCropReset"));
                Assert.Equal(new GraphicsRange(0, 0, 1, 1), box(c).Crop.Range);
                Assert.Equal(new GraphicsRange(8, 8, 8, 8), box(c).Crop.Feather);

                // Ten undos walk back newest first: crop reset, the feather (back to its starting
                // 8), the four crop edges, skew reset, skew Y, skew X (the Rotate effect
                // disappears) and finally the opacity.
                c.Undo.Undo();
                Assert.Equal(new GraphicsRange(15, 15, 15, 15), box(c).Crop.Feather);
                c.Undo.Undo();
                Assert.Equal(new GraphicsRange(8, 8, 8, 8), box(c).Crop.Feather);
                for (int i = 0; i < 4; i++)
                    c.Undo.Undo();
                Assert.Equal(new GraphicsRange(0, 0, 1, 1), box(c).Crop.Range);
                c.Undo.Undo();
                Assert.Equal(new GraphicsVector2(10, -5), skew(c));
                c.Undo.Undo();
                Assert.Equal(new GraphicsVector2(10, 0), skew(c));
                c.Undo.Undo();
                Assert.Null(Effect(box(c), GraphicsEffectType.Rotate));
                c.Undo.Undo();
                Assert.Equal(1f, box(c).Opacity);
                // Nine redos stop just before the crop reset, so the crop stays and skew is back
                // at zero. Dragging skew Y to 30 then gives (0, 30), which the reopened document
                // keeps along with the feather of 15.
                for (int i = 0; i < 9; i++)
                    c.Undo.Redo();
                Assert.Equal(new GraphicsRange(0.2f, 0.1f, 0.9f, 0.7f), box(c).Crop.Range);
                Drag(form, "skewY", 30);
                Reopen(form, r =>
                {
                    Assert.Equal(0.4f, box(r).Opacity);
                    Assert.Equal(new GraphicsVector2(0, 30), skew(r));
                    Assert.Equal(new GraphicsRange(0.2f, 0.1f, 0.9f, 0.7f), box(r).Crop.Range);
                    Assert.Equal(new GraphicsRange(15, 15, 15, 15), box(r).Crop.Feather);
                });
            });
        }

        [Fact]
        public void Effects_ShadowAndReflectionGalleriesFlipsAndMask()
        {
            Editor.Run(form =>
            {
                GraphicsComposition c = Open(form);
                Select(form, "Box");
                ShowTab(form, "rEffects");
                // The steps taken are the shadow preset, the reflection preset, both flips and the
                // mask source: five in all.
                ClickGalleryItem(Control<RibbonGallery>(form, "galShadow"), Lang.GetText("BottomRightSmooth"));
                ClickGalleryItem(Control<RibbonGallery>(form, "galReflection"), Lang.GetText("Half"));
                ClickCheckBox(Control<RibbonCheckBox>(form, "chkVertical"));
                ClickCheckBox(Control<RibbonCheckBox>(form, "chkHorizontal"));
                ClickMenuItem(Control<RibbonMenu>(form, "mnuMask"), "Dot");
                Action<GraphicsComposition> check = r =>
                {
                    GraphicsObject box = r.FindObject("Box");
                    GraphicsEffect shadow = Effect(box, GraphicsEffectType.Shadow);
                    // The bottom-right smooth preset reads back as an offset of 5,5 with a blur of
                    // 3, and the Half reflection as a depth of 0.5.
                    Assert.Equal(new GraphicsVector2(5, 5), shadow.Offset);
                    Assert.Equal(3f, shadow.BlurAmount);
                    Assert.Equal(0.5f, Effect(box, GraphicsEffectType.Reflection).Depth);
                    Assert.NotNull(Effect(box, GraphicsEffectType.FlipVertical));
                    Assert.NotNull(Effect(box, GraphicsEffectType.FlipHorizontal));
                    Assert.Equal("Dot", box.Mask.Object);
                };
                check(c);
                for (int i = 0; i < 5; i++)
                    c.Undo.Undo();
                // Five undos remove every effect and clear the mask source.
                Assert.Empty(Effects(c.FindObject("Box")));
                Assert.True(string.IsNullOrEmpty(c.FindObject("Box").Mask.Object));
                for (int i = 0; i < 5; i++)
                    c.Undo.Redo();
                check(c);
                Reopen(form, check);
            });
        }

        private static GraphicsEffect Effect(GraphicsObject o, GraphicsEffectType type)
        {
            // SingleOrDefault gives null when the object has no effect of that type and throws if
            // it has two.
            return Effects(o).SingleOrDefault(e => e.Type == type);
        }

        private static GraphicsEffect[] Effects(GraphicsObject o)
        {
            // The effects list is copied into an array by index so LINQ can query it.
            return Enumerable.Range(0, o.Effects.Count).Select(i => (GraphicsEffect)o.Effects[i]).ToArray();
        }

        /// <summary>
        /// Drags an Effects tab slider to a value: press on the bar, move, release.
        /// </summary>
        private static void Drag(frmmain form, string host, int value)
        {
            TrackBar bar = ((UITrackTextBar)Control<RibbonControlHost>(form, host).Control).tbValue;
            // The slider must have a width, meaning it is laid out on the visible tab, before it
            // can be dragged.
            Assert.True(bar.Width > 0, host + " shows its slider");
            var press = new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0);
            // The value is set between mouse down and mouse up, matching the event sequence a
            // user's drag produces.
            Raise(bar, "OnMouseDown", press);
            bar.Value = value;
            Raise(bar, "OnMouseUp", press);
            Application.DoEvents();
        }

        private static void ClickCheckBox(RibbonCheckBox box)
        {
            // Shown gives the check box's displayed item. Its hosted control receives the click,
            // then pending messages are processed.
            Raise(((ToolStripControlHost)Shown(box)).Control, "OnClick", EventArgs.Empty);
            Application.DoEvents();
        }

        /// <summary>
        /// Runs an action that opens a file dialog, and chooses the given file in it.
        /// </summary>
        private static void ChooseFile(string file, Action open)
        {
            // The timer is started before open because a file dialog is modal and open does not
            // return until the dialog closes. Every 200 ms it takes the first visible form other
            // than frmmain as the dialog.
            var timer = new Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => !(f is frmmain) && f.Visible);
                if (dialog == null)
                    return;
                timer.Stop();
                var controls = dialog.Controls.Cast<Control>();
                // The file-name box is the single plain ComboBox with the DropDown style. Setting
                // its text and clicking Open chooses the file.
                controls.OfType<ComboBox>().Single(b => b.GetType() == typeof(ComboBox) && b.DropDownStyle == ComboBoxStyle.DropDown).Text = file;
                controls.OfType<Button>().Single(b => b.Text == "Open").PerformClick();
            };
            timer.Start();
            open();
            // The timer is disposed only once open has returned, which is after the dialog has
            // closed.
            timer.Dispose();
        }
    }
}
