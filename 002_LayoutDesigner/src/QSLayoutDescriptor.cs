namespace LayoutDesigner {
    /// <summary>
    /// A layout or kiosk project as the host hands it to the designer: its name, description and
    /// design file (a path, or the design itself when it starts with "&lt;?xml"; empty for a new one).
    /// </summary>
    public class QSLayoutDescriptor {
        public string LayoutName { get; }
        public string LayoutDescription { get; }
        public string LayoutFile { get; }

        public QSLayoutDescriptor(string name, string description, string file) {
            LayoutName = name;
            LayoutDescription = description;
            LayoutFile = file;
        }
    }
}
