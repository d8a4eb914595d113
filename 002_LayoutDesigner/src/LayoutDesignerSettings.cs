namespace LayoutDesigner {
    /// <summary>
    /// The designer's default settings for a session; the host creates them once and passes them to
    /// every start of the designer.
    /// </summary>
    public class LayoutDesignerSettings {
    }
}
