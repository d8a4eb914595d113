/*
 * Contract for items that expose a settable selected state.
 */
namespace LayoutDesigner {
    public interface ISelectable {
        bool IsSelected { get; set; }
    }
}
