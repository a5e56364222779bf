/*
 * Holds the main window's launcher buttons, grouped by panel. MainButtonItem is a plain holder for
 * one button's identifier, title, description, image, visibility and tag. MainButton fills a
 * static SortedList, keyed by panel name, whose values are SortedLists of items keyed by number;
 * this happens when the first instance is built, normally through Instance. GetButtons then looks
 * up a panel by its lowercased name. Because the table is static and filled with Add, all callers
 * share it and it can be filled only once.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Drawing;
using selmevio.ndWin32;

namespace selmevio.iPhone.PcSuite
{
    /// <summary>
    /// Data for one launcher button. The properties only read and write their fields, with no
    /// checks, so null values are stored as given.
    /// </summary>
    public class MainButtonItem
    {
        /// <summary>
        /// 图片
        /// </summary>
        private Image img;
        /// <summary>
        /// 标签
        /// </summary>
        private Object tag;
        /// <summary>
        /// 标题
        /// </summary>
        private String title = String.Empty;
        /// <summary>
        /// 描述
        /// </summary>
        private String description = String.Empty;
        /// <summary>
        /// 标识
        /// </summary>
        private String identifier = String.Empty;
        /// <summary>
        /// 是否可见
        /// </summary>
        private Boolean visible = true;

        /// <summary>
        /// With this constructor the strings start empty, the image and tag stay null, and Visible
        /// stays true.
        /// </summary>
        public MainButtonItem()
        {

        }

        /// <summary>
        /// 构造
        /// </summary>
        /// <param name="strIdentifier"></param>
        /// <param name="strTitle"></param>
        /// <param name="strDescription"></param>
        /// <param name="imgIcon"></param>
        public MainButtonItem(String strIdentifier, String strTitle, String strDescription, Image imgIcon) :
            this(strIdentifier, strTitle, strDescription, imgIcon, true)
        {

        }
        /// <summary>
        /// 构造
        /// </summary>
        /// <param name="strIdentifier"></param>
        /// <param name="strTitle"></param>
        /// <param name="strDescription"></param>
        /// <param name="imgIcon"></param>
        /// <param name="isVisible"></param>
        public MainButtonItem(String strIdentifier, String strTitle, String strDescription, Image imgIcon, Boolean isVisible)
        {
            //赋值
            identifier = strIdentifier;
            // Values are stored exactly as passed; the four-argument overload reaches here with
            // isVisible set to true.
            title = strTitle;
            description = strDescription;
            img = imgIcon;
            visible = isVisible;
        }

        /// <summary>
        /// 图示
        /// </summary>
        public Image Image
        {
            // May be null when the parameterless constructor was used or null was passed.
            get { return img; }
            set { img = value; }
        }

        /// <summary>
        /// 主标题
        /// </summary>
        public String Title
        {
            // Holds the text passed in, which the Init methods load from resources.
            get { return title; }
            set { title = value; }
        }

        /// <summary>
        /// 副标题
        /// </summary>
        public String Description
        {
            // Holds the text shown under the title; the Init methods load it from resources.
            get { return description; }
            set { description = value; }
        }

        /// <summary>
        /// 标识
        /// </summary>
        public String Identifier
        {
            // The lowercase key that names the button's function, such as "contact" or "about",
            // within its panel.
            get { return identifier; }
            set { identifier = value; }
        }

        /// <summary>
        /// 是否可见
        /// </summary>
        public Boolean Visible
        {
            // Set to true by the parameterless and four-argument constructors.
            get { return visible; }
            set { visible = value; }
        }

        /// <summary>
        /// Free slot for caller data; no constructor sets it, so it starts null.
        /// </summary>
        public Object Tag
        {
            // Returns the object that was stored, as stored.
            get { return tag; }
            // Any object, including null, is accepted.
            set { tag = value; }
        }
    }

    /// <summary>
    /// Builds and serves the per-panel button table. Instances share the static table, so the
    /// instance methods read the same data whichever object calls them.
    /// </summary>
    public class MainButton
    {
        //成员变量
        private static MainButton mainclass;
        //构造函数
        public MainButton()
        {
            // SortedList.Add throws ArgumentException on a key that already exists, so a second
            // MainButton constructed anywhere fails here; Instance keeps this from happening by
            // building only one.
            buttons.Add("material", InitMaterial());
            buttons.Add("amuse", InitAmuse());
            buttons.Add("softwareapp", InitSoftwareApp());
            buttons.Add("systemtool", InitSystemTool());
            // The five panel keys are all lowercase, which GetButtons depends on, since it
            // lowercases its argument before the lookup.
            buttons.Add("networkcentre", InitNetworkCentre());

        }

        /// <summary>
        /// Built on first access and the same object is returned afterwards; the first access also
        /// fills the static table and loads every button's strings and images.
        /// </summary>
        public static MainButton Instance
        {
            get
            {
                // Until this runs, the static Buttons list is empty.
                if (mainclass == null)
                {
                    mainclass = new MainButton();
                }
                // Later calls skip construction and return the cached object.
                return mainclass;
            }
        }

        //属性
        private static SortedList<String, SortedList<int, MainButtonItem>> buttons = new SortedList<string, SortedList<int, MainButtonItem>>();

        /// <summary>
        /// Returns the live static table, so changes made by callers are seen by everyone. It is
        /// empty if read before any instance exists.
        /// </summary>
        public static SortedList<String, SortedList<int, MainButtonItem>> Buttons
        {
            // Returns the same list object on every call, not a copy.
            get { return MainButton.buttons; }
        }

        /// <summary>
        /// Matching ignores case: "Amuse" becomes "amuse" and finds that panel. An unknown name
        /// returns null, and a null argument throws when ToLower is called.
        /// </summary>
        public SortedList<int, MainButtonItem> GetButtons(string paneltext)
        {
            // 获取正规化文本
            string formatpaneltext = paneltext.ToLower();
            //检测是否存在
            if (buttons.ContainsKey(formatpaneltext))
            {
                //返回
                return buttons[formatpaneltext];
            }
            //默认无
            return null;
        }

        /// <summary>
        /// Each Init method builds new items on every call and loads their text and images at that
        /// moment. Keys set the display order; SortedList lists them ascending, so gaps such as the
        /// missing 5 do not change the order.
        /// </summary>
        public SortedList<int, MainButtonItem> InitMaterial()
        {
            // The collection initializer calls Add, so a repeated key in this list would throw
            // ArgumentException when it is built. "call" reuses the Contact tooltip and image.
            return new SortedList<int, MainButtonItem>(){
                { 1, new MainButtonItem("contact", MyResource.GetString("Main.Button.Contact"), MyResource.GetString("Main.ToolTip.Contact"), MyResourceDLL.GetImage("Contact")) },
                { 2, new MainButtonItem("sms", MyResource.GetString("Main.Button.SmsRecord"), MyResource.GetString("Main.ToolTip.SmsRecord"), MyResourceDLL.GetImage("SmsRecords")) },
                { 3, new MainButtonItem("calendar", MyResource.GetString("Main.Button.Calendar"), MyResource.GetString("Main.ToolTip.Calendar"), MyResourceDLL.GetImage("Calendar")) },   
                { 4, new MainButtonItem("task", MyResource.GetString("Main.Button.Task"), MyResource.GetString("Main.ToolTip.Task"), MyResourceDLL.GetImage("Task")) },
                { 6, new MainButtonItem("finder", MyResource.GetString("Main.Button.FileManage"), MyResource.GetString("Main.ToolTip.FileManage"), MyResourceDLL.GetImage("FileManager")) },
                { 7, new MainButtonItem("createsms", MyResource.GetString("Main.Button.SmsChat"), MyResource.GetString("Main.ToolTip.SmsChat"), MyResourceDLL.GetImage("SmsChat")) },
                { 8, new MainButtonItem("call", MyResource.GetString("Main.Button.call"), MyResource.GetString("Main.ToolTip.Contact"), MyResourceDLL.GetImage("Contact")) },
                { 9, new MainButtonItem("callhistory", MyResource.GetString("Main.Button.CallRecord"), MyResource.GetString("Main.ToolTip.CallRecord"), MyResourceDLL.GetImage("CallRecords")) }
            };
        }

        /// <summary>
        /// The panel stored under "amuse"; "theme" reuses the WallPaper image.
        /// </summary>
        public SortedList<int, MainButtonItem> InitAmuse()
        {
            // Keys 1 to 4 and 6 to 9 give eight items, listed in key order.
            return new SortedList<int, MainButtonItem>(){
                { 1, new MainButtonItem("photo", MyResource.GetString("Main.Button.Photo"), MyResource.GetString("Main.ToolTip.Photo"), MyResourceDLL.GetImage("Photo")) },
                { 2, new MainButtonItem("wall", MyResource.GetString("Main.Button.WallPaper"), MyResource.GetString("Main.ToolTip.WallPaper"), MyResourceDLL.GetImage("WallPaper")) },
                { 3, new MainButtonItem("theme", MyResource.GetString("Main.Button.Theme"), MyResource.GetString("Main.ToolTip.Theme"), MyResourceDLL.GetImage("WallPaper")) },
                { 4, new MainButtonItem("ringtone", MyResource.GetString("Main.Button.RingTone"), MyResource.GetString("Main.ToolTip.RingTone"), MyResourceDLL.GetImage("RingTone")) },
                { 6, new MainButtonItem("books", MyResource.GetString("Main.Button.Book"), MyResource.GetString("Main.ToolTip.Book"), MyResourceDLL.GetImage("Books")) },
                { 7, new MainButtonItem("screen", MyResource.GetString("Main.Button.Screen"), MyResource.GetString("Main.ToolTip.Screen"), MyResourceDLL.GetImage("ScreenImage")) },
                { 8, new MainButtonItem("bookmark", MyResource.GetString("Main.Button.BookMark"), MyResource.GetString("Main.ToolTip.BookMark"), MyResourceDLL.GetImage("BookMark")) },
                { 9, new MainButtonItem("rss", MyResource.GetString("Main.Button.Rss"), MyResource.GetString("Main.ToolTip.Rss"), MyResourceDLL.GetImage("Rss")) }
            };
        }

        /// <summary>
        /// The panel stored under "softwareapp".
        /// </summary>
        public SortedList<int, MainButtonItem> InitSoftwareApp()
        {
            // The "backuprestore" entry reads its two strings through Resource.GetInstance()
            // instead of MyResource, and "onekeytransfer" reuses the CheckPCSuite image.
            return new SortedList<int, MainButtonItem>(){
                { 1, new MainButtonItem("application", MyResource.GetString("Main.Button.AppManage"), MyResource.GetString("Main.ToolTip.AppManage"), MyResourceDLL.GetImage("AppManager")) },
                { 2, new MainButtonItem("process", MyResource.GetString("Main.Button.Process"), MyResource.GetString("Main.ToolTip.Process"), MyResourceDLL.GetImage("ProcessManager")) },
                { 3, new MainButtonItem("systeminfo", MyResource.GetString("Main.Button.SystemInfo"), MyResource.GetString("Main.ToolTip.SystemInfo"), MyResourceDLL.GetImage("SystemInfo")) },
                { 4, new MainButtonItem("regedit", MyResource.GetString("Main.Button.Regedit"), MyResource.GetString("Main.ToolTip.Regedit"), MyResourceDLL.GetImage("Regedit")) },
                { 6, new MainButtonItem("backuprestore", Resource.GetInstance().GetString("Main.Button.BackupRestore"), Resource.GetInstance().GetString("Main.Button.BackupRestoreInfo"), MyResourceDLL.GetImage("Restore")) },
                { 7, new MainButtonItem("onekeytransfer", MyResource.GetString("Main.Button.OneKey"), MyResource.GetString("Main.ToolTip.OneKey"), MyResourceDLL.GetImage("CheckPCSuite")) },
                { 8, new MainButtonItem("location", MyResource.GetString("Main.Button.Location"), MyResource.GetString("Main.ToolTip.Location"), MyResourceDLL.GetImage("Location"))},
                { 9, new MainButtonItem("poweroff", MyResource.GetString("Main.Button.PowerOff"), MyResource.GetString("Main.ToolTip.PowerOff"), MyResourceDLL.GetImage("PowerOFF")) }
            };
        }
        

        /// <summary>
        /// The panel stored under "systemtool"; it has four items.
        /// </summary>
        public SortedList<int, MainButtonItem> InitSystemTool()
        {
            // Keys 1, 2, 6 and 7 are listed in that order.
            return new SortedList<int, MainButtonItem>(){
                { 1, new MainButtonItem("checkupdate", MyResource.GetString("Main.Button.CheckUpdate"), MyResource.GetString("Main.ToolTip.CheckUpdate"), MyResourceDLL.GetImage("CheckUpdate")) },
                { 2, new MainButtonItem("option", MyResource.GetString("Main.Button.Option"), MyResource.GetString("Main.ToolTip.Option"), MyResourceDLL.GetImage("Option")) },
                { 6, new MainButtonItem("checkpcsuite", MyResource.GetString("Main.Button.CheckPCSuite"), MyResource.GetString("Main.ToolTip.CheckPCSuite"), MyResourceDLL.GetImage("CheckPCSuite")) },
                { 7, new MainButtonItem("about", MyResource.GetString("Main.Button.About"), MyResource.GetString("Main.ToolTip.About"), MyResourceDLL.GetImage("About")) }
            };
        }

        /// <summary>
        /// The panel stored under "networkcentre"; it has five items.
        /// </summary>
        public SortedList<int, MainButtonItem> InitNetworkCentre()
        {
            // The first three items share the WebSite_Icon image, and the last two share
            // icon_NetCommunity.
            return new SortedList<int, MainButtonItem>(){
                { 1, new MainButtonItem("ndcorp", MyResource.GetString("Main.Button.NDCorp"), MyResource.GetString("Main.ToolTip.NDCorp"), MyResourceDLL.GetImage("WebSite_Icon")) },
                { 2, new MainButtonItem("91phone", MyResource.GetString("Main.Button.91Phone"), MyResource.GetString("Main.ToolTip.91Phone"), MyResourceDLL.GetImage("WebSite_Icon")) },
                { 3, new MainButtonItem("bugreport", MyResource.GetString("Main.Button.BugReport"), MyResource.GetString("Main.ToolTip.BugReport"), MyResourceDLL.GetImage("WebSite_Icon")) },
                { 6, new MainButtonItem("networkcommunity", MyResource.GetString("Main.Button.PhoneCommunity"), MyResource.GetString("Main.ToolTip.NetworkCommunity"), MyResourceDLL.GetImage("icon_NetCommunity")) },
                { 7, new MainButtonItem("resourceshop", MyResource.GetString("Main.Button.ResourceShop"), MyResource.GetString("Main.ToolTip.ResourceShop"), MyResourceDLL.GetImage("icon_NetCommunity")) }
            };
        }
    }
}
