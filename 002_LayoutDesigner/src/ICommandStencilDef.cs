/*
 * Contract for command stencil definitions, exposing settable name, description, template and
 * parameter label text plus display colors.
 */
using System.Windows.Media;

namespace LayoutDesigner {
    public interface ICommandStencilDef  {
        string Name {
            get;
            set;
        }

        string Description {
            get;
            set;
        }

        /// <summary>
        /// Colors use the WPF System.Windows.Media type rather than System.Drawing.
        /// </summary>
        Color BackgroundColor {
            get;
            set;
        }

        Color ForegroundColor {
            get;
            set;
        }

        string TemplateName {
            get;
            set;
        }

        string ParmTextLabel {
            get;
            set;
        }
    }
}
