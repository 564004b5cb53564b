/*
 * Tests that drive the editor's main form through directly raised control events, hand-built
 * window messages and timer-answered dialogs, then check the resulting document model. Each test
 * body runs inside Editor.Run on the UI thread. The helpers at the top turn fractions of the
 * canvas into points, simulate clicks, drags, keys and typed characters, and find layer-list rows
 * by reflecting over the list's item records. Most tests start from Draw, which picks a tool,
 * drags across a tenth of the canvas and asserts that exactly one object was added to the selected
 * layer. Any action that opens a modal box is preceded by a timer-based answerer, because the
 * action does not return until the box closes.
 */
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using C1.Win.C1Ribbon;
using GraphicsEngine;
using Xunit;

namespace TitleEditor.Tests
{
    /// <summary>
    /// The editor's jobs on objects, layers, the clipboard and undo, driven through the controls the
    /// program wires: tools, the canvas's mouse and keys, the layer list, ribbon, quick-access bar
    /// and context menu.
    /// </summary>
    public class ObjectsJobTests
    {
        // ---- driving the window as a person does ----

        static MouseEventArgs At(Point p, int clicks = 1)
        {
            // Left button with no wheel delta; passing clicks as 2 makes the same point serve for
            // a double-click.
            return new MouseEventArgs(MouseButtons.Left, clicks, p.X, p.Y, 0);
        }

        static void ClickAt(Control c, Point p)
        {
            // The protected handlers are called through reflection, so no real input is queued;
            // DoEvents afterwards lets any work the handlers posted run before the test checks
            // state.
            Editor.Raise(c, "OnMouseDown", At(p));
            Editor.Raise(c, "OnMouseUp", At(p));
            Application.DoEvents();
        }

        static void Drag(Control c, Point from, Point to)
        {
            Editor.Raise(c, "OnMouseDown", At(from));
            System.Threading.Thread.Sleep(150); // the editor moves a pressed object only after 100 ms
            // A midpoint move comes before the final one, so the editor sees an intermediate
            // position; for example, from (100,100) to (200,150) it passes (150,125), using
            // integer division.
            Editor.Raise(c, "OnMouseMove", At(new Point((from.X + to.X) / 2, (from.Y + to.Y) / 2)));
            Editor.Raise(c, "OnMouseMove", At(to));
            Editor.Raise(c, "OnMouseUp", At(to));
            Application.DoEvents();
        }

        // A key as the message loop delivers it: dialog-key processing first, then the control.
        static void Key(Control c, Keys k)
        {
            // Both messages carry the key code as wParam and a zero lParam; Send pumps the queue
            // after each one.
            foreach (int msg in new[] { 0x100, 0x101 })
                Send(c, msg, (int)k);
        }

        // A typed character (Ctrl+X arrives as '\x18' and so on).
        static void TypeCharacters(Control c, string chars)
        {
            foreach (char ch in chars)
                Send(c, 0x102, ch);
        }

        static void Send(Control c, int msg, int wParam)
        {
            var m = Message.Create(c.Handle, msg, (IntPtr)wParam, IntPtr.Zero);
            // The message reaches the control's window target only when pre-processing did not
            // report it as handled, so a key consumed as a shortcut or dialog key is not handled a
            // second time.
            if (c.PreProcessControlMessage(ref m) != PreProcessControlState.MessageProcessed)
                c.WindowTarget.OnMessage(ref m);
            Application.DoEvents();
        }

        static void ClickButton(Form f, string text)
        {
            // Only the form's own controls and their direct children are searched; ampersands are
            // stripped, so "&Yes" matches "Yes", and First throws when no button matches.
            var all = f.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(c.Controls.Cast<Control>()));
            all.OfType<Button>().First(b => b.Text.Replace("&", "") == text).PerformClick();
        }

        // Answers the next dialog the code opens (message box, file dialog) from a timer on the UI
        // thread, once it has been open a while (the file dialog lists its folder in the background).
        static void OnDialog(Action<Form> answer)
        {
            // A 500 ms interval combined with the seen check means a box is answered only after
            // the same form has been visible on two ticks in a row.
            var timer = new Timer { Interval = 500 };
            Form seen = null;
            timer.Tick += (s, e) =>
            {
                // Any visible form other than the main one counts as the dialog.
                var dlg = Application.OpenForms.Cast<Form>().FirstOrDefault(f => !(f is frmmain) && f.Visible);
                if (dlg != null && dlg == seen)
                {
                    // The timer is disposed before answering, so it answers at most one dialog.
                    timer.Dispose();
                    answer(dlg);
                }
                seen = dlg;
            };
            timer.Start();
        }

        // The canvas point at fractions of its size.
        static Point P(frmmain form, double fx, double fy)
        {
            // The result is truncated to whole pixels; on an 800x600 canvas, 0.3 and 0.3 give
            // (240,180).
            return new Point((int)(form.pctPreview.Width * fx), (int)(form.pctPreview.Height * fy));
        }

        static LayerObject Layer(frmmain form)
        {
            // The target layer is whichever one the list reports as first selected, so it changes
            // after a layer is added.
            return form.oObjects.GetFirstSelectedLayer();
        }

        // Draws an object with a tool; returns the object the tool added.
        static GraphicsObject Draw(frmmain form, ToolStripButton tool, double fx, double fy)
        {
            int before = Layer(form).Composition.Objects.Length;
            tool.PerformClick();
            // The drag runs from (fx,fy) to (fx+0.1,fy+0.1), a tenth of the canvas in each
            // direction.
            Drag(form.pctPreview, P(form, fx, fy), P(form, fx + 0.1, fy + 0.1));
            var objects = Layer(form).Composition.Objects;
            Assert.Equal(before + 1, objects.Length);
            // The new object is taken to be the last entry of the layer's Objects.
            return objects[objects.Length - 1];
        }

        static Point Center(frmmain form, double fx, double fy)
        {
            // This is the middle of the square Draw drags: an object drawn at 0.2 spans 0.2 to
            // 0.3, and its center is at 0.25.
            return P(form, fx + 0.05, fy + 0.05);
        }

        // The row of an object or layer in the layer list.
        static Rectangle Row(UIObjectList list, GraphicsObject o, string part = "Rectangle")
        {
            // Each item record exposes public fields: Element, which is compared by reference, and
            // rectangles such as Rectangle, LabelRectangle, EyeRectangle and LockRectangle,
            // selected by part.
            foreach (object item in (IEnumerable)Editor.Field<object>(list, "m_Items"))
                if (item.GetType().GetField("Element").GetValue(item) == o)
                    return (Rectangle)item.GetType().GetField(part).GetValue(item);
            throw new InvalidOperationException(o.Name + " is not listed");
        }

        static Point Mid(Rectangle r)
        {
            return new Point(r.X + r.Width / 2, r.Y + r.Height / 2);
        }

        static GraphicsComposition Document(frmmain form)
        {
            return Editor.Field<GraphicsInstance>(form, "m_Instance").Composition;
        }

        // ---- the jobs ----

        [Fact]
        public void Tools_AddEachKindOfObject_SelectedAndListed_ToolReturnsToCursor()
        {
            // A 64x48 blank bitmap in the temp folder; the image tool is expected to size its
            // object to the picture's own pixels.
            string picture = Path.Combine(Path.GetTempPath(), "ObjectsJobTests.png");
            using (var bmp = new Bitmap(64, 48))
                bmp.Save(picture);
            Editor.Run(form =>
            {
                var tools = new[] { form.toolText, form.toolRectangle, form.toolEllipse, form.toolTriangle, form.toolRightTriangle, form.toolText3D, form.toolTicker, form.toolQRCode };
                foreach (var tool in tools)
                {
                    var o = Draw(form, tool, 0.3, 0.3);
                    // The tool's caption must equal the XML type name declared on the object's
                    // class.
                    Assert.Equal(tool.Text, GraphicsXMLAttribute.GetAttribute(o.GetType()).TypeName);
                    Assert.True(o.Width > 1 && o.Height > 1);
                    Assert.Equal(new[] { o }, form.oObjects.SelectedObjects);
                    Row(form.oObjects, o);
                    // After one drawing, the editor switches back to the cursor tool by itself.
                    Assert.True(form.toolCursor.Checked);
                    Assert.False(tool.Checked);
                }

                // The answerer is armed before the click because the image tool opens a modal file
                // dialog, and PerformClick does not return until that dialog closes.
                OnDialog(dlg =>
                {
                    // The file name goes into the dialog's editable combo box, as a person types it.
                    dlg.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(c.Controls.Cast<Control>())).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = picture;
                    ClickButton(dlg, "Open");
                });
                form.toolImage.PerformClick();
                var image = (ImageObject)Layer(form).Composition.Objects.Last();
                Assert.Equal(64, image.Width);
                Assert.Equal(48, image.Height);
                Assert.Equal(new GraphicsObject[] { image }, form.oObjects.SelectedObjects);
                Row(form.oObjects, image);
                Assert.True(form.toolCursor.Checked);
            });
            File.Delete(picture);
        }

        [Fact]
        public void DoubleClick_EditsTextOfText3DTickerQR_InInputWindow_AndTextBlockInPlace()
        {
            Editor.Run(form =>
            {
                // X advances by 0.25 per tool (0.1, 0.35, 0.6), so each new object lands on free
                // canvas and the double-click hits only that object.
                double fx = 0.1;
                foreach (var tool in new[] { form.toolText3D, form.toolTicker, form.toolQRCode })
                {
                    var o = Draw(form, tool, fx, 0.2);
                    Editor.Raise(form.pctPreview, "OnMouseDoubleClick", At(Center(form, fx, 0.2), 2));
                    // Single fails unless exactly one input window is open.
                    var input = Application.OpenForms.OfType<frmTextInput>().Single();
                    input.Controls.OfType<TextBox>().Single().Text = "News " + tool.Text;
                    // The button caption comes from Lang, so the match follows the interface
                    // language.
                    ClickButton(input, Lang.GetText("OK"));
                    Application.DoEvents();
                    Assert.Equal("News " + tool.Text, o.GetProperty("Text").Value);
                    Assert.Empty(Application.OpenForms.OfType<frmTextInput>());
                    fx += 0.25;
                }

                // A plain text block is edited in place, with no input window.
                var text = Draw(form, form.toolText, 0.5, 0.5);
                Editor.Raise(form.pctPreview, "OnMouseDoubleClick", At(Center(form, 0.5, 0.5), 2));
                // As a person sees the caret before typing, the render after the double-click,
                // which rebuilds the text's layout, is awaited.
                Assert.True(((GraphicsComposition)text.OwnerComposition.GetRootComposition()).Editor.WaitForRender(1000));
                TypeCharacters(form.pctPreview, "On air");
                // Contains is used rather than Equal because the typed characters join the block's
                // existing text.
                Assert.Contains("On air", Convert.ToString(text.GetProperty("Text").Value));
            });
        }

        [Fact]
        public void Objects_SelectByClickAndList_MoveByDragAndArrows_DeleteWithKey()
        {
            Editor.Run(form =>
            {
                var list = form.oObjects;
                // a spans 0.2 to 0.3 and b spans 0.6 to 0.7 on both axes.
                var a = Draw(form, form.toolRectangle, 0.2, 0.2);
                var b = Draw(form, form.toolEllipse, 0.6, 0.6);

                ClickAt(form.pctPreview, Center(form, 0.2, 0.2));
                Assert.Equal(new[] { a }, list.SelectedObjects);
                ClickAt(list, Mid(Row(list, b)));
                Assert.Equal(new[] { b }, list.SelectedObjects);

                GraphicsVector la = a.Location;
                // The press lands on a while b is selected; a ends up both moved and solely
                // selected.
                Drag(form.pctPreview, Center(form, 0.2, 0.2), Center(form, 0.3, 0.25));
                Assert.True(a.Location.X > la.X && a.Location.Y > la.Y);
                Assert.Equal(new[] { a }, list.SelectedObjects);
                la = a.Location;
                Key(form.pctPreview, Keys.Right);
                Key(form.pctPreview, Keys.Down);
                // Each arrow key moves the selection by exactly one unit.
                Assert.Equal(la.X + 1, a.Location.X);
                Assert.Equal(la.Y + 1, a.Location.Y);

                ClickAt(list, Mid(Row(list, b)));
                GraphicsVector lb = b.Location;
                // Arrow and Delete keys also act on the selection while the layer list has focus.
                Key(list, Keys.Left);
                Assert.Equal(lb.X - 1, b.Location.X);
                Key(list, Keys.Delete);
                Assert.Equal(new[] { a }, Layer(form).Composition.Objects);

                // (0.35,0.30) is a's center after the drag; the one-unit nudges leave it inside a.
                ClickAt(form.pctPreview, Center(form, 0.3, 0.25));
                Key(form.pctPreview, Keys.Delete);
                Assert.Empty(Layer(form).Composition.Objects);
            });
        }

        [Fact]
        public void Layers_AddRemoveRenameReorderShowHideLockUnlock()
        {
            Editor.Run(form =>
            {
                var list = form.oObjects;
                var doc = Document(form);
                var first = Layer(form);

                // Adding a layer also makes it the selected one.
                form.cmdAddObject.PerformClick();
                Assert.Equal(2, doc.LayerCount);
                var second = Layer(form);
                Assert.NotSame(first, second);

                // The confirmation is answered with Yes before the delete, because the box is
                // modal.
                OnDialog(dlg => ClickButton(dlg, "Yes"));
                form.cmdDeleteObject.PerformClick();
                Assert.Equal(new GraphicsObject[] { first }, doc.Objects);
                // With only one layer left, the delete shows a box that is answered with OK, and
                // the layer stays.
                OnDialog(dlg => ClickButton(dlg, "OK"));
                form.cmdDeleteObject.PerformClick();
                Assert.Equal(new GraphicsObject[] { first }, doc.Objects);

                var a = Draw(form, form.toolRectangle, 0.2, 0.2);
                var b = Draw(form, form.toolEllipse, 0.5, 0.5);
                // A double-click on the label area opens the list's rename box; Return commits the
                // name.
                Editor.Raise(list, "OnMouseDoubleClick", At(Mid(Row(list, a, "LabelRectangle")), 2));
                var box = list.m_Text;
                box.Text = "Logo";
                Key(box, Keys.Return);
                Assert.Equal("Logo", a.Name);

                // Drop the bottom object on the top one's row: it moves to the top one's place.
                ClickAt(list, Mid(Row(list, a)));
                // The dragged records are filled by hand, as a drag start would fill them, with
                // a's record.
                var dragged = Editor.Field<IList>(list, "m_DraggedItems");
                foreach (object item in (IEnumerable)Editor.Field<object>(list, "m_Items"))
                    if (item.GetType().GetField("Element").GetValue(item) == a)
                        dragged.Add(item);
                // The drop point is converted to screen coordinates because DragEventArgs carries
                // screen positions.
                Point drop = list.PointToScreen(Mid(Row(list, b)));
                Editor.Raise(list, "OnDragDrop", new DragEventArgs(new DataObject("Object"), 0, drop.X, drop.Y, DragDropEffects.Move, DragDropEffects.Move));
                Assert.Equal(new[] { b, a }, first.Composition.Objects);

                // The eye area toggles visibility and the lock area toggles locking, one change
                // per click.
                ClickAt(list, Mid(Row(list, a, "EyeRectangle")));
                Assert.False(a.Visible);
                ClickAt(list, Mid(Row(list, a, "EyeRectangle")));
                Assert.True(a.Visible);
                ClickAt(list, Mid(Row(list, a, "LockRectangle")));
                Assert.True(a.Locked);
                ClickAt(list, Mid(Row(list, first, "LockRectangle")));
                Assert.False(first.Locked); // a layer starts locked
                ClickAt(list, Mid(Row(list, a, "LockRectangle")));
                Assert.False(a.Locked);
            });
        }

        [Fact]
        public void Rename_ToATakenName_IsRefusedWithOneBox()
        {
            Editor.Run(form =>
            {
                // The opened document holds Box, Dot, Ticker and Picture in its first layer.
                GraphicsComposition doc = Editor.Open(form);
                Editor.Select(form, "Box");
                var list = form.oObjects;
                Editor.Raise(list, "OnMouseDoubleClick", At(Mid(Row(list, doc.FindObject("Box"), "LabelRectangle")), 2));
                // Dot is already taken in the same layer.
                list.m_Text.Text = "Dot";
                // Each error box is counted and closed, as a person presses its OK.
                var boxes = new System.Collections.Generic.HashSet<Form>();
                // Every 50 ms, any visible form other than the main one is recorded and closed;
                // the modal box keeps the key handler from returning until it has closed.
                using (var timer = new Timer { Interval = 50 })
                {
                    timer.Tick += (s, e) =>
                    {
                        Form box = Application.OpenForms.Cast<Form>().LastOrDefault(f => !(f is frmmain) && f.Visible);
                        if (box != null)
                        {
                            // A set counts a box seen on several ticks only once, so Single shows
                            // that exactly one box appeared.
                            boxes.Add(box);
                            box.Close();
                        }
                    };
                    timer.Start();
                    Editor.Raise(list.m_Text, "OnKeyDown", new KeyEventArgs(Keys.Return));
                }
                Assert.Single(boxes);
                // The refused rename leaves the object under its old name.
                Assert.NotNull(doc.FindObject("Box"));
            });
        }

        [Fact]
        public void Clipboard_CutCopyPaste_RibbonQuickAccessContextMenuKeys_AcrossLayers()
        {
            Editor.Run(form =>
            {
                // The context-menu items are read from the fields of m_Objects.
                var m = form.m_Objects;
                var first = Layer(form);
                var a = Draw(form, form.toolRectangle, 0.2, 0.2);

                // Copy then paste doubles the layer to two objects.
                Editor.Shown(form.cmdCopy).PerformClick();
                Editor.Shown(form.cmdPaste).PerformClick();
                Assert.Equal(2, first.Composition.Objects.Length);
                // Only a remains, so the small cut button removed the pasted copy.
                Editor.Shown(form.cmdCutSmall).PerformClick();
                Assert.Equal(new[] { a }, first.Composition.Objects);
                // Paste brings back a copy; copy and then the context menu's paste makes three,
                // and the context cut drops it to two.
                Editor.Shown(form.cmdPasteSmall).PerformClick();
                Editor.Shown(form.cmdCopySmall).PerformClick();
                Editor.Field<ToolStripItem>(m, "_m_PasteMenu").PerformClick();
                Assert.Equal(3, first.Composition.Objects.Length);
                Editor.Field<ToolStripItem>(m, "_m_CutMenu").PerformClick();
                Assert.Equal(2, first.Composition.Objects.Length);
                // Clicking a selects it; the context copy and then the ribbon cut leave one
                // object.
                ClickAt(form.pctPreview, Center(form, 0.2, 0.2));
                Editor.Field<ToolStripItem>(m, "_m_CopyMenu").PerformClick();
                Editor.Shown(form.cmdCut).PerformClick();
                Assert.Single(first.Composition.Objects);

                // '\x16' (Ctrl+V) pastes, giving two objects.
                TypeCharacters(form.pctPreview, "\x16");
                Assert.Equal(2, first.Composition.Objects.Length);
                // '\x18' (Ctrl+X) cuts back to one object.
                TypeCharacters(form.pctPreview, "\x18");
                Assert.Single(first.Composition.Objects);
                // '\x16' pastes and '\x03' (Ctrl+C) copies, so the count rises by exactly one.
                TypeCharacters(form.pctPreview, "\x16\x03");
                Assert.Equal(2, first.Composition.Objects.Length);

                form.cmdAddObject.PerformClick();
                var second = Layer(form);
                // Paste goes into the newly selected layer and keeps the copied object's X
                // position.
                Editor.Shown(form.cmdPaste).PerformClick();
                var pasted = second.Composition.Objects.Single();
                Assert.IsType<RectangleObject>(pasted);
                Assert.Equal(a.Location.X, pasted.Location.X);
            });
        }

        [Fact]
        public void Undo_RedoByButtonsKeysAndHistoryDropDowns()
        {
            Editor.Run(form =>
            {
                var layer = Layer(form);
                var a = Draw(form, form.toolRectangle, 0.2, 0.2);
                // Each arrow press adds one unit to X and one undo step to the history.
                float x = a.Location.X;
                Key(form.pctPreview, Keys.Right);
                Key(form.pctPreview, Keys.Right);
                Assert.Equal(x + 2, a.Location.X);

                ((ToolStripSplitButton)Editor.Shown(form.cmdUndoBig)).PerformButtonClick();
                // One undo reverts one arrow step.
                Assert.Equal(x + 1, a.Location.X);
                // '\x1a' (Ctrl+Z) undoes the other step, and '\x19' (Ctrl+Y) later redoes it.
                TypeCharacters(form.pctPreview, "\x1a");
                Assert.Equal(x, a.Location.X);
                ((ToolStripSplitButton)Editor.Shown(form.cmdRedoSmall)).PerformButtonClick();
                Assert.Equal(x + 1, a.Location.X);
                TypeCharacters(form.pctPreview, "\x19");
                Assert.Equal(x + 2, a.Location.X);
                ((ToolStripSplitButton)Editor.Shown(form.cmdUndoSmall)).PerformButtonClick();
                ((ToolStripSplitButton)Editor.Shown(form.cmdRedoBig)).PerformButtonClick();
                // An undo followed by a redo leaves the position where it was.
                Assert.Equal(x + 2, a.Location.X);

                // Newest first: the third entry is the creation, so three steps are undone.
                var undo = (ToolStripSplitButton)Editor.Shown(form.cmdUndoBig);
                undo.ShowDropDown();
                Assert.Equal(3, undo.DropDownItems.Count);
                undo.DropDownItems[2].PerformClick();
                undo.HideDropDown();
                Assert.Empty(layer.Composition.Objects);

                var redo = (ToolStripSplitButton)Editor.Shown(form.cmdRedoSmall);
                redo.ShowDropDown();
                Assert.Equal(3, redo.DropDownItems.Count);
                // The second redo entry redoes two steps, the creation and the first move, so the
                // object comes back at x+1.
                redo.DropDownItems[1].PerformClick();
                redo.HideDropDown();
                var back = layer.Composition.Objects.Single();
                Assert.Equal(x + 1, back.Location.X);
            });
        }
    }
}
