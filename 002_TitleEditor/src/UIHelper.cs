using System;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using GraphicsEngine;
using C1.Win.C1Ribbon;
using GraphicsUI;

namespace TitleEditor
{
    /// <summary>
    /// UI helper class for control handling and messages.
    /// </summary>
    public class UIHelper
    {
        /// <summary>
        /// Shared by every message box shown through this class; it stays unset until Title is
        /// assigned.
        /// </summary>
        private static string m_Title; // program title for message box

        /// <summary>
        /// A UI helper constructor.
        /// </summary>
        public UIHelper()
        {

        }

        /// <summary>
        /// The program title.
        /// </summary>
        public static string Title
        {
            set
            {
                m_Title = value;
            }
            get
            {
                return m_Title;
            }
        }

        /// <summary>
        /// Fills a combobox control with valuea from a font weight enum.
        /// </summary>
        /// <param name="cCombo">The combobox.</param>
        /// <param name="iValue">The selected font weight</param>
        public static void FillFontWeights(RibbonComboBox cCombo, GraphicsFontWeight iValue)
        {
            // The combo is disabled while it is refilled and enabled again afterwards, even when
            // no item was selected.
            cCombo.Enabled = false;
            cCombo.Items.Clear();

            // Normal and Bold are listed first, then the other weights in enum order; if iValue is
            // not defined nothing is selected.
            string sText = GraphicsFontWeight.Regular.ToString();
            cCombo.Items.Add(sText);
            if (iValue == GraphicsFontWeight.Regular) cCombo.SelectedIndex = 0;

            sText = GraphicsFontWeight.Bold.ToString();
            cCombo.Items.Add(sText);
            if (iValue == GraphicsFontWeight.Bold) cCombo.SelectedIndex = 1;

            foreach (GraphicsFontWeight weight in Enum.GetValues(iValue.GetType()))
            {
                if (weight != GraphicsFontWeight.Regular && weight != GraphicsFontWeight.Bold)
                {
                    sText = weight.ToString();
                    cCombo.Items.Add(sText);
                    if (weight == iValue) cCombo.SelectedIndex = cCombo.Items.Count - 1;
                }
            }

            cCombo.Enabled = true;
        }

        /// <summary>
        /// Fills a combobox control with valuea from an enum type.
        /// </summary>
        /// <param name="cCombo">The combobox.</param>
        /// <param name="eEnum">The enum type.</param>
        /// <param name="iValue">The selected enum value.</param>
        public static void FillComboFromEnum(ComboBox cCombo, Enum eEnum, int iValue)
        {
            cCombo.Enabled = false;
            cCombo.Items.Clear();
            foreach (object i in Enum.GetValues(eEnum.GetType()))
            {
                cCombo.Items.Add(i.ToString());
                // Casting the boxed value to int only works when the enum's underlying type is
                // int; any other type throws.
                if ((int)i == iValue) cCombo.SelectedIndex = cCombo.Items.Count - 1;
            }
            cCombo.Enabled = true;
        }

        /// <summary>
        /// Fills a combobox control with valuea from an enum type (with checking on the translated Enum Name to find the index to select).
        /// </summary>
        /// <param name="cCombo">The combobox.</param>
        /// <param name="eEnum">The enum type.</param>
        /// <param name="iValue">The selected enum value.</param>
        public static void FillComboFromEnum2(ComboBox cCombo, Enum eEnum, int iValue)
        {
            cCombo.Enabled = false;
            cCombo.Items.Clear();
            foreach (object i in Enum.GetValues(eEnum.GetType()))
            {
                // Shows the translated names, so the selected text has to be read back with
                // GetEnumFromCombo2 and not GetEnumFromCombo.
                cCombo.Items.Add(Lang.GetText(i.ToString()));
                if ((int)i == iValue) cCombo.SelectedIndex = cCombo.Items.Count - 1;
            }
            cCombo.Enabled = true;
        }

        /// <summary>
        /// Fills the ribbon combo with valuea from an enum type.
        /// </summary>
        /// <param name="cCombo">The combobox.</param>
        /// <param name="eEnum">The enum type.</param>
        /// <param name="iValue">The selected enum value.</param>
        public static void FillComboFromEnum(RibbonComboBox cCombo, Enum eEnum, int iValue)
        {
            cCombo.Enabled = false;
            cCombo.Items.Clear();
            foreach (object i in Enum.GetValues(eEnum.GetType()))
            {
                cCombo.Items.Add(i.ToString());
                if ((int)i == iValue)
                    cCombo.SelectedIndex = cCombo.Items.Count - 1;
            }
            cCombo.Enabled = true;
        }

        /// <summary>
        /// Fills the ribbon combo with valuea from an enum type (with checking on the translated Enum Name to find the index to select).
        /// </summary>
        /// <param name="cCombo">The combobox.</param>
        /// <param name="eEnum">The enum type.</param>
        /// <param name="iValue">The selected enum value.</param>
        public static void FillComboFromEnum2(RibbonComboBox cCombo, Enum eEnum, int iValue)
        {
            cCombo.Enabled = false;
            cCombo.Items.Clear();
            foreach (object i in Enum.GetValues(eEnum.GetType()))
            {
                cCombo.Items.Add(Lang.GetText(i.ToString()));
                if ((int)i == iValue)
                    cCombo.SelectedIndex = cCombo.Items.Count - 1;
            }
            cCombo.Enabled = true;
        }

        /// <summary>
        /// Selects the combobox item that matches a given enum value.
        /// </summary>
        /// <param name="cCombo">The combobox.</param>
        /// <param name="valueString">The selected enum value as string.</param>
        public static void SelectComboFromEnum(ComboBox cCombo, string valueString)
        {
            // Compares the displayed text exactly, so for a translated list valueString must be
            // the translated name; if nothing matches, the selection stays as it is.
            for (int index = 0; index <= cCombo.Items.Count - 1; index++)
            {
                if (cCombo.Items[index].ToString() == valueString)
                {
                    cCombo.SelectedIndex = index;
                    return;
                }
            }
        }

        /// <summary>
        /// Gets value from the selected item of a combobox control.
        /// </summary>
        /// <param name="cCombo">The combobox.</param>
        /// <param name="eEnum">The enum type.</param>
        /// <returns>The enum value, or 0 if no name matches.</returns>
        public static int GetEnumFromCombo(ComboBox cCombo, Enum eEnum)
        {
            // Returns 0 when the text matches no name, which cannot be told apart from a member
            // whose value is 0.
            foreach (object i in Enum.GetValues(eEnum.GetType()))
            {
                if (i.ToString() == cCombo.Text)
                    return (int)i;
            }
            return 0;
        }

        /// <summary>
        /// Gets value from the selected item of a combobox control (with checking on the translated Enum Name).
        /// </summary>
        /// <param name="cCombo">The combobox.</param>
        /// <param name="eEnum">The enum type.</param>
        /// <returns>The enum value, or 0 if no name matches.</returns>
        public static int GetEnumFromCombo2(ComboBox cCombo, Enum eEnum)
        {
            foreach (object i in Enum.GetValues(eEnum.GetType()))
            {
                // Every member is translated again for each lookup; if two names translate to the
                // same text, the first in enum order wins.
                if (Lang.GetText(i.ToString()) == cCombo.Text)
                    return (int)i;
            }
            return 0;
        }

        /// <summary>
        /// Gets value from the selected item of a ribbon combo.
        /// </summary>
        /// <param name="cCombo">The ribbon combo.</param>
        /// <param name="eEnum">The enum type.</param>
        /// <returns>The enum value, or 0 if no name matches.</returns>
        public static int GetEnumFromCombo(RibbonComboBox cCombo, Enum eEnum)
        {
            foreach (object i in Enum.GetValues(eEnum.GetType()))
            {
                if (i.ToString() == cCombo.Text)
                    return (int)i;
            }
            return 0;
        }

        /// <summary>
        /// Gets value from the selected item of a ribbon combo (with checking on the translated Enum Name).
        /// </summary>
        /// <param name="cCombo">The ribbon combo.</param>
        /// <param name="eEnum">The enum type.</param>
        /// <returns>The enum value, or 0 if no name matches.</returns>
        public static int GetEnumFromCombo2(RibbonComboBox cCombo, Enum eEnum)
        {
            foreach (object i in Enum.GetValues(eEnum.GetType()))
            {
                if (Lang.GetText(i.ToString()) == cCombo.Text)
                    return (int)i;
            }
            return 0;
        }

        /// <summary>
        /// Used to display yes no confirmation.
        /// </summary>
        /// <param name="message">Message</param>
        public static bool ShowConfirmation(string message)
        {
            // Any answer other than Yes, including closing the box, counts as No.
            return MessageBox(message, MsgBoxStyle.YesNo | MsgBoxStyle.Question) == MsgBoxResult.Yes;
        }

        /// <summary>
        /// Used to display an error message with a given source.
        /// </summary>
        /// <param name="message">The message</param>
        /// <param name="source">The source</param>
        public static void ShowError(string message, string source)
        {
            ShowError(new GraphicsException(message), source);
        }

        /// <summary>
        /// Used to display an error message with a given source. Also writes error to title playout log.
        /// </summary>
        /// <param name="ex">The exception</param>
        /// <param name="source">The source</param>
        public static void ShowError(Exception ex, string source)
        {
            // The error is logged before the box is shown, so it is recorded even if the user
            // never closes the box.
            GraphicsLogging.WriteError(ex, source);
            MessageBox(ex.Message + "\r\n" + Lang.GetText("Source") + ": " + source, MsgBoxStyle.Critical);
        }

        /// <summary>
        /// Displays a visual basic message box.
        /// </summary>
        /// <param name="prompt">Message</param>
        /// <param name="buttons">Style of message</param>
        public static MsgBoxResult MessageBox(string prompt, MsgBoxStyle buttons)
        {
            return Interaction.MsgBox(prompt, buttons, m_Title);
        }

        /// <summary>
        /// Checks for the shift key modifier.
        /// </summary>
        public static bool IsShiftKey()
        {
            // Needs an exact match, so Shift pressed together with Ctrl or Alt returns false;
            // IsCtrlKey works the same way.
            return Control.ModifierKeys == Keys.Shift;
        }

        /// <summary>
        /// Checks for the control key modifier.
        /// </summary>
        public static bool IsCtrlKey()
        {
            return Control.ModifierKeys == Keys.Control;
        }

        /// <summary>
        /// Searches the accessible object tree for a child with the given name.
        /// </summary>
        /// <param name="o">The accessible object to search.</param>
        /// <param name="name">The name to find.</param>
        /// <returns>The matching child, or null if none is found.</returns>
        public static AccessibleObject FindAccessibleObject(AccessibleObject o, string name)
        {
            // Searches depth first, so a match deep in an earlier child is found before a direct
            // child later on.
            for (int i = 0; i <= o.GetChildCount() - 1; i++)
            {
                AccessibleObject child = o.GetChild(i);
                if (child.Name == name)
                {
                    return child;
                }

                child = FindAccessibleObject(child, name);
                if (child != null)
                {
                    return child;
                }

            }
            return null;
        }
    }
}
