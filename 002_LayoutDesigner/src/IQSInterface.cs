using System.Collections.Generic;
using System.Data;
using System.Drawing;
using LayoutLib;

namespace LayoutDesigner {
    /// <summary>
    /// What the designer window calls back into its host for: names of the host's media, name
    /// checks, and saving a layout or a kiosk project when its user saves.
    /// </summary>
    public interface IQSInterface {
        void NewLayout();
        void CopyLayout(DataRow templateRow);
        void EditLayout(DataRow templateRow);
        bool CheckIfExists(string layoutName);
        bool SaveLayoutDesign(QSLayoutDescriptor QSL, LayoutCanvas lc, Bitmap preview, ref string errstring);
        List<string> GetAudioFileNames();
        List<string> GetImageNames();
        List<string> GetPlaylistNames();
        List<string> GetVideoNames();
        bool CheckIfProjectExists(string projectName);
        bool SaveProjectFile(string projectName, string projectDescription, string projectFile, Bitmap preview, ref string errstring);
        void NewProject();
        void CopyProject(DataRow rowToCopy);
        void EditProject(DataRow rowToEdit);
    }
}
