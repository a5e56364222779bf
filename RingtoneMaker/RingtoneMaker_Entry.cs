/*
 * Passes a downloaded song path to the rings form's ring-adding routine and confirms success with
 * an information box built from the program's UI text.
 */
using System.Windows.Forms;
using selmevio.ndWin32;
using SolvaVel.UILibrary.Classes;
using SolvaVel.UILibrary.RingTone;

namespace SolvaVel.UILibrary.RingtoneMaker
{
    /// <summary>
    /// 铃声插件的入口：音乐盒（009 MusicBox）的“设为铃声”按名称装载它，把下载的歌曲传到手机作铃声，
    /// 做法与铃声窗体添加铃声相同（RingsForm.AddRing），并提示结果。
    /// </summary>
    public class RingtoneMaker_Entry
    {
        private readonly Resource resource;

        /// <param name="resource">程序的界面文字</param>
        public RingtoneMaker_Entry(Resource resource)
        {
            this.resource = resource;
        }

        /// <summary>
        /// 把歌曲传到手机作铃声并提示；传不上时 AddRing 已提示原因
        /// </summary>
        public void OpenRing(string path)
        {
            string ring = RingsForm.AddRing(path);
            // Only a non-null result from AddRing leads to the success box, and that value fills
            // the success text's format placeholder.
            if (ring != null)
            {
                new MessageClass(MyPCSuite.MyPhone).ShowMessage(string.Format(resource.GetString("RingtoneMaker.Message.Success"), ring), resource.GetString("Common.Message.Info"), MessageBoxIcon.Information);
            }
        }
    }
}
