namespace LayoutDesigner {
    /// <summary>
    /// Options of one designer session: whether interactive zones (buttons and their actions) are
    /// offered, and the player family the layout is made for.
    /// </summary>
    public class LayoutDesignerOptions {
        public bool enableInteractivity;
        public string targetPlayer = "";
    }
}
