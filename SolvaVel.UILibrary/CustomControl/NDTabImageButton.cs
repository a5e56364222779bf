/*
 * Exposes the inherited normal-state skin image under the name SkinBackImage; reading and writing
 * it go straight to SkinNormalImage.
 */
using System.Drawing;

namespace SolvaVel.UILibrary.CustomControl
{
    /// <summary>
    /// 标签页按钮：005 的 ndTabSelector（点击时选中，同类的兄弟控件随之取消选中），背景图名为 SkinBackImage。
    /// </summary>
    public class NDTabImageButton : PriviZo.Windows.Controls.ndTabSelector
    {
        public Image SkinBackImage
        {
            get { return this.SkinNormalImage; }
            set { this.SkinNormalImage = value; }
        }
    }
}
