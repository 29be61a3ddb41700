/*
 * Supplies a fixed colour scheme for tool strips and menus by overriding ProfessionalColorTable
 * properties, which a ToolStripProfessionalRenderer reads when painting. Only three opaque colours
 * appear: light grey (246,246,246), a medium blue (123,180,217) and a darker blue (0,114,188).
 * Three-stop gradients run grey to medium blue to dark blue, two-stop ones grey to medium blue,
 * and borders use the dark blue. Any property not overridden keeps the base table's default.
 */
using System.Windows.Forms;
using System.Drawing;

namespace ValvoTra
{
    public class ToolStripColors : ProfessionalColorTable
    {
        public ToolStripColors() : base()
        {
        }

        /// <summary>
        /// Drop-down menus get a flat light grey background.
        /// </summary>
        public override Color ToolStripDropDownBackground
        {
            get
            {
                return Color.FromArgb(255, 246, 246, 246);
            }
        }

        /// <summary>
        /// Hovered buttons fade from grey through medium blue to dark blue, framed by a dark blue
        /// border.
        /// </summary>
        public override Color ButtonSelectedGradientBegin
        {
            get
            {
                return Color.FromArgb(255, 246, 246, 246);
            }
        }

        public override Color ButtonSelectedGradientMiddle
        {
            get
            {
                return Color.FromArgb(255, 123, 180, 217);
            }
        }

        public override Color ButtonSelectedGradientEnd
        {
            get
            {
                return Color.FromArgb(255, 0, 114, 188);
            }
        }

        public override Color ButtonSelectedBorder
        {
            get
            {
                return Color.FromArgb(255, 0, 114, 188);
            }
        }



        public override Color MenuItemSelectedGradientBegin
        {
            get
            {
                return Color.FromArgb(255, 246, 246, 246);
            }
        }

        /// <summary>
        /// The selected menu item gradient has only two stops in the base class, so it runs grey to
        /// medium blue without a middle.
        /// </summary>
        public override Color MenuItemSelectedGradientEnd
        {
            get
            {
                return Color.FromArgb(255, 123, 180, 217);
            }
        }

        public override Color MenuItemPressedGradientBegin
        {
            get
            {
                return Color.FromArgb(255, 246, 246, 246);
            }
        }

        public override Color MenuItemPressedGradientMiddle
        {
            get
            {
                return Color.FromArgb(255, 123, 180, 217);
            }
        }

        public override Color MenuItemPressedGradientEnd
        {
            get
            {
                return Color.FromArgb(255, 0, 114, 188);
            }
        }

        public override Color MenuItemBorder
        {
            get
            {
                return Color.FromArgb(255, 0, 114, 188);
            }
        }

        /// <summary>
        /// The image margin beside menu items uses the same grey, medium blue and dark blue stops;
        /// the order these overrides are declared in does not matter.
        /// </summary>
        public override Color ImageMarginGradientBegin
        {
            get
            {
                return Color.FromArgb(255, 246, 246, 246);
            }
        }
        
        public override Color ImageMarginGradientEnd
        {
            get
            {
                return Color.FromArgb(255, 0, 114, 188);
            }
        }
        
        public override Color ImageMarginGradientMiddle
        {
            get
            {
                return Color.FromArgb(255, 123, 180, 217);
            }
        }

        /// <summary>
        /// MenuItemSelected is the solid highlight colour, set to the medium blue used as the
        /// gradients' middle stop.
        /// </summary>
        public override Color MenuItemSelected
        {
            get 
            {
                return Color.FromArgb(255, 123, 180, 217);
            }
        }

        /// <summary>
        /// The tool strip background gradient uses the same three stops as the buttons and menus.
        /// </summary>
        public override Color ToolStripGradientBegin
        {
            get
            {
                return Color.FromArgb(255, 246, 246, 246);
            }
        }

        public override Color ToolStripGradientMiddle
        {
            get
            {
                return Color.FromArgb(255, 123, 180, 217);
            }
        }

        public override Color ToolStripGradientEnd
        {
            get
            {
                return Color.FromArgb(255, 0, 114, 188);
            }
        }
     
    }
}
