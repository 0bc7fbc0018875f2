/*
 * Extends the standard ComboBox with a Style switch and a constructor that registers the control
 * with a designer container.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SyraLia.Skenovna2.Objects
{
    /// <summary>
    /// ComboBox s volitelným orámováním (styl Border)
    /// </summary>
    public class scComboBox : ComboBox
    {
        public enum eStyle
        {
            None,
            Border
        }

        private eStyle style = eStyle.None;

        public scComboBox()
        {
        }

        public scComboBox(IContainer container)
        {
            container.Add(this);
        }

        public eStyle Style
        {
            get { return style; }
            set
            {
                style = value;
                // Choosing Border sets FlatStyle to Flat, while choosing None later leaves
                // FlatStyle as it was; Invalidate repaints in both cases.
                if (style == eStyle.Border)
                    FlatStyle = FlatStyle.Flat;
                Invalidate();
            }
        }
    }
}
