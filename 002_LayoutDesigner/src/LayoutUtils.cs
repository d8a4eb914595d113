namespace LayoutDesigner {
    public static class LayoutUtils {
        /// <summary>
        /// Points the designer's sample layouts at their images. No sample layouts ship with this
        /// library, so there are no image paths to set.
        /// </summary>
        public static void SetImagesPathsForLayoutSamples() {
        }
    }
}
