/*
 * Contract for items that can be grouped by linking to a parent ID.
 */
using System;

namespace LayoutDesigner {
    public interface IGroupable {
        Guid ID {
            get;
        }

        Guid ParentID {
            get;
            set;
        }

        Boolean IsGroup {
            get;
            set;
        }
    }
}
