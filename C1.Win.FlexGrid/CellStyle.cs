using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

namespace C1.Win.FlexGrid
{
    /// <summary>Colors and font of cells. What a style leaves unset comes from its parent (Normal).</summary>
    public class CellStyle
    {
        internal Color? back;
        internal Color? fore;
        internal Font font;
        internal CellStyle Parent;
        // Used by the built-in styles when nothing is set; VisualStyle changes them.
        internal Color defBack = SystemColors.Window;
        internal Color defFore = SystemColors.WindowText;

        internal CellStyle(string name, CellStyle parent) { Name = name; Parent = parent; }

        public string Name { get; }

        public Color BackColor
        {
            get { return back ?? (Parent != null ? Parent.BackColor : defBack); }
            set { back = value; }
        }

        public Color ForeColor
        {
            get { return fore ?? (Parent != null ? Parent.ForeColor : defFore); }
            set { fore = value; }
        }

        /// <summary>Nothing means the grid's font.</summary>
        public Font Font
        {
            get { return font ?? (Parent != null ? Parent.Font : null); }
            set { font = value; }
        }
    }

    public class CellStyleCollection
    {
        private readonly Dictionary<string, CellStyle> named = new Dictionary<string, CellStyle>(StringComparer.OrdinalIgnoreCase);

        internal CellStyleCollection()
        {
            Normal = Add(new CellStyle("Normal", null));
            Fixed = Add(new CellStyle("Fixed", null));
            Highlight = Add(new CellStyle("Highlight", null));
            EmptyArea = Add(new CellStyle("EmptyArea", null));
            SetVisualStyle(VisualStyle.Custom);
        }

        public CellStyle Normal { get; }
        public CellStyle Fixed { get; }
        public CellStyle Highlight { get; }
        public CellStyle EmptyArea { get; }

        /// <summary>The style of that name, or Nothing.</summary>
        public CellStyle this[string name]
        {
            get { CellStyle s; return named.TryGetValue(name, out s) ? s : null; }
        }

        private CellStyle Add(CellStyle s) { named[s.Name] = s; return s; }

        internal void SetVisualStyle(VisualStyle vs)
        {
            bool blue = vs == VisualStyle.Office2010Blue;
            Fixed.defBack = blue ? Color.FromArgb(223, 233, 245) : SystemColors.Control;
            Fixed.defFore = blue ? Color.FromArgb(30, 57, 91) : SystemColors.ControlText;
            Highlight.defBack = blue ? Color.FromArgb(197, 222, 250) : SystemColors.Highlight;
            Highlight.defFore = blue ? Color.Black : SystemColors.HighlightText;
            EmptyArea.defBack = SystemColors.AppWorkspace;
        }

        // StyleInfo format (the forms' .resx hold it):
        //   style entries separated by '|', each "Name:Property=Value;Property=Value".
        //   Properties: BackColor and ForeColor (a color name or #RRGGBB), Font (as the Font converter
        //   writes it, e.g. "Tahoma, 8.25pt, style=Bold").
        //   Normal, Fixed, Highlight and EmptyArea set the built-in styles; any other name adds a named
        //   style (Styles("Managed")), whose unset properties come from Normal.
        //   Example: "Fixed:ForeColor=Navy|Managed:BackColor=#E0FFE0;Font=Tahoma, 8.25pt, style=Bold"
        internal void Parse(string info)
        {
            if (string.IsNullOrEmpty(info)) { return; }
            foreach (string entry in info.Split('|'))
            {
                if (entry.Trim().Length == 0) { continue; }
                int colon = entry.IndexOf(':');
                string name = (colon < 0 ? entry : entry.Substring(0, colon)).Trim();
                CellStyle style = this[name] ?? Add(new CellStyle(name, Normal));
                if (colon < 0) { continue; }
                foreach (string prop in entry.Substring(colon + 1).Split(';'))
                {
                    int eq = prop.IndexOf('=');
                    if (eq < 0) { continue; }
                    string key = prop.Substring(0, eq).Trim(), value = prop.Substring(eq + 1).Trim();
                    switch (key)
                    {
                        case "BackColor": style.back = ColorTranslator.FromHtml(value); break;
                        case "ForeColor": style.fore = ColorTranslator.FromHtml(value); break;
                        case "Font": style.font = (Font)TypeDescriptor.GetConverter(typeof(Font)).ConvertFromInvariantString(value); break;
                        default: throw new FormatException("StyleInfo: unknown property " + key);
                    }
                }
            }
        }
    }
}
