namespace ContactSyncGuide
{
    using System.Windows.Forms;

    /// <summary>
    /// The wizard's progress bar: MaxValue is the maximum, and the background may be transparent.
    /// </summary>
    internal class ProgressBar : System.Windows.Forms.ProgressBar
    {
        public ProgressBar()
        {
            base.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
        }

        public int MaxValue
        {
            get { return base.Maximum; }
            set { base.Maximum = value; }
        }
    }
}
