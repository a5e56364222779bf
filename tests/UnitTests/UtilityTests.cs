/*
 * Checks helpers of the SDK utility namespace: folder creation, parsing and writing of a
 * four-number split string, and placing an item inside an area with margins.
 */
using System.Drawing;
using System.IO;
using PriviZo.SDK.Utility;
using Xunit;

namespace UnitTests
{
    public class UtilityTests
    {
        [Fact]
        public void CheckFolderCreatesTheProgramFolders()
        {
            // Removed first, so the Exists check can only pass if CheckFolder(folder) created it.
            string folder = Folder.TempFolder + "CheckFolderTest\\";
            if (Directory.Exists(folder))
            {
                Directory.Delete(folder);
            }
            Folder.CheckFolder();
            Folder.CheckFolder(folder);
            Assert.True(Directory.Exists(Folder.TempFolder));
            Assert.True(Directory.Exists(Folder.DataFolder));
            Assert.True(Directory.Exists(folder));
            // DllsFolder must lie under AppFolder.
            Assert.StartsWith(Folder.AppFolder, Folder.DllsFolder);
        }

        [Fact]
        public void SplitStringIsReadBackOrGivesZeros()
        {
            ndGuiSplitStructure split = new ndGuiSplitStructure("200,300,400,500");
            // The four numbers go to Width1, Height1, Width2, Height2 in that order, and GetString
            // writes them back unchanged.
            Assert.Equal(new[] { 200, 300, 400, 500 }, new[] { split.Width1, split.Height1, split.Width2, split.Height2 });
            Assert.Equal("200,300,400,500", split.GetString);
            // A part that is not a number, or fewer than four parts, gives all zeros.
            Assert.Equal("0,0,0,0", new ndGuiSplitStructure("200,300,x,500").GetString);
            Assert.Equal("0,0,0,0", new ndGuiSplitStructure("200,300").GetString);
        }

        [Fact]
        public void ItemIsAlignedInsideTheMargins()
        {
            Size item = new Size(16, 10);
            Size area = new Size(100, 50);
            // Margins are left 1, right 3, top 2, bottom 4: TopLeft lands at (1, 2); BottomRight
            // at (100-3-16, 50-4-10) = (81, 36).
            Assert.Equal(new Point(1, 2), GraphicSupport.GetPointAligned(item, new Point(0, 0), area, 1, 3, 2, 4, ContentAlignment.TopLeft));
            Assert.Equal(new Point(81, 36), GraphicSupport.GetPointAligned(item, new Point(0, 0), area, 1, 3, 2, 4, ContentAlignment.BottomRight));
            // Centred with origin (5, 1): x = 5+1+(100-1-3-16)/2 = 46, y = 1+2+(50-2-4-10)/2 = 20.
            Assert.Equal(new Point(46, 20), GraphicSupport.GetPointAligned(item, new Point(5, 1), area, 1, 3, 2, 4, ContentAlignment.MiddleCenter));
            Assert.Null(GraphicSupport.GetDisabledImage(null));
        }
    }
}
