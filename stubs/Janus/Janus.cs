// Stand-in for the commercial Janus WinForms controls, which are not to be had here. Each type is a plain
// WinForms control or component with only the members the Archive Importer's designer sets; the styling
// members are kept and have no effect, so the window lays out and behaves like its WinForms base.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Janus.Windows.Common
{
    public enum VisualStyle { Standard, Office2003, Office2007, Office2010 }

    public class JanusColorScheme
    {
        public Color HighlightTextColor { get; set; }
        public string Name { get; set; }
        public Color Office2007CustomColor { get; set; }
        public VisualStyle VisualStyle { get; set; }
    }

    public class VisualStyleManager : Component
    {
        public VisualStyleManager(IContainer container) { container.Add(this); }
        public List<JanusColorScheme> ColorSchemes { get; } = new List<JanusColorScheme>();
    }
}

namespace Janus.Windows.UI
{
    public enum VisualStyle { Standard, Office2003, Office2007, Office2010 }
}

namespace Janus.Windows.EditControls
{
    using Janus.Windows.Common;

    public enum BackgroundStyle { Default, Matte }
    public enum FrameStyle { Default, None }
    public enum ImageHorizontalAlignment { Center, Left, Right }

    public class UIGroupBox : GroupBox, ISupportInitialize
    {
        public BackgroundStyle BackgroundStyle { get; set; }
        public FrameStyle FrameStyle { get; set; }
        public VisualStyleManager VisualStyleManager { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class UICheckBox : CheckBox
    {
        public Janus.Windows.UI.VisualStyle VisualStyle { get; set; }
        public VisualStyleManager VisualStyleManager { get; set; }
    }

    public class UIButton : Button
    {
        public ImageHorizontalAlignment ImageHorizontalAlignment { get; set; }
        public Size ImageSize { get; set; }
        public VisualStyleManager VisualStyleManager { get; set; }
    }
}

namespace Janus.Windows.GridEX.EditControls
{
    public class EditBox : TextBox
    {
        public Janus.Windows.Common.VisualStyleManager VisualStyleManager { get; set; }
    }
}
