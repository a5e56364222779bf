using System.Drawing;
using System.IO;

namespace WindowsMobile
{
    /// <summary>What the phone's screen shows, as the agent captures it.</summary>
    public static class DeviceScreen
    {
        /// <summary>A picture of the phone's screen; null when the phone or its agent gives none.</summary>
        public static Image Capture()
        {
            byte[] answer = Device.Instance.Command.Invoke(Function.SCREEN_CAPTURE, new byte[0]);
            if (answer == null || answer.Length < 4)
                return null;
            byte[] picture = new ByteReader(ref answer).ReadBytes();
            if (picture.Length == 0)
                return null;
            using (MemoryStream stream = new MemoryStream(picture))
            using (Image image = Image.FromStream(stream))
            {
                return new Bitmap(image);
            }
        }
    }
}
