namespace LayoutDesigner {
    /// <summary>
    /// A piece of the host's media a published layout uses, by the name the host lists it under.
    /// Type is "video", "image", "music" or "playlist".
    /// </summary>
    public class MediaItem {
        public string Type { get; }
        public string Name { get; }

        public MediaItem(string type, string name) {
            Type = type;
            Name = name;
        }
    }
}
