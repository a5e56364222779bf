/*
 * Runs the main window of a desktop suite that manages a Windows Mobile phone over ActiveSync and
 * a socket agent. The constructor subscribes to device, agent, SMS and telephony events, prepares
 * files and the UI, and shows a splash for at least two seconds. A device connection starts a
 * background check of the agent; a positive check starts a worker that reads the IMEI, sets
 * cookies, records usage, posts diagnostics and checks web backups. Handlers raised off the UI
 * thread re-enter themselves through BeginInvoke. The buttons, tray menus and main menu carry
 * lower-case Tag keys that one dispatcher maps to forms or actions. A timer polls a browser cookie
 * for the user's login state.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Web;
using System.Windows.Forms;
using Microsoft.Win32;
using selmevio.ndWin32;
using PriviZo.SDK.Utility;
using SolvaVel.UILibrary;
using SolvaVel.UILibrary.Classes;
using SolvaVel.UILibrary.PhoneInfo;
using SolvaVel.UILibrary.RssUtility;
using SolvaVel.UILibrary.UIForm;
using SolvaVel.UILibrary.CustomControl;
using WebBackup;
using WindowsComputer;
using WindowsMobile;
using System.Text;
using Common = WindowsMobile.Common;
using ndButton = PriviZo.Windows.Controls.ndButton;
using Process = System.Diagnostics.Process;
using Registry = Microsoft.Win32.Registry;
using RegistryKey = Microsoft.Win32.RegistryKey;

namespace selmevio.iPhone.PcSuite
{
	/// <summary>
	/// One window instance owns the tray icon, the device event subscriptions and the login state.
	/// Closing it tears these down through MainForm_FormClosed and Dispose.
	/// </summary>
	public class MainForm : CustomForm
	{
		#region Defines
		private enum DeviceType
		{
			/// <summary>
			/// 未知
			/// </summary>
			Unknown,
			/// <summary>
			/// 塞班系统
			/// </summary>
			Symbian,
			/// <summary>
			/// Pocket PC 系列 包括win mobile 系统
			/// </summary>
			PPC,
			/// <summary>
			/// Smart Phone 带键盘智能手机系统
			/// </summary>
			SP,
		}

		/// <summary>
		/// 提示信息样式
		/// </summary>
		public enum MessageStyle
		{
			/// <summary>
			/// 主界面
			/// </summary>
			MessageForm_Main,
			/// <summary>
			/// 代表错误，未连接手机。
			/// </summary>
			MessageForm_NoConnect,
			/// <summary>
			/// 错误，打开窗口失败。
			/// </summary>
			MessageForm_NoForm,
			/// <summary>
			/// 错误，无法载入RAPI.dll
			/// </summary>
			MessageForm_NoRapiLoad,
			/// <summary>
			/// 错误，连接互联网失败。
			/// </summary>
			MessageForm_NoInternet,
			///	<summary>
			///服务器安装成功
			///</summary>
			MessageForm_InstalledAgent,
			MessageForm_NoInitialization,

			MessageForm_RSS,

			MessageForm_CheckUpdate,

			/// <summary>
			/// Passed by ShowMessage_TQKeyUpdate so that MessageClass can pick the layout for that
			/// notice.
			/// </summary>
			MessageForm_TQKeyUpdate,
		};
		#endregion

		#region 成员
		/// <summary>
		/// ShowAdvertisment writes this into platform. It then fills the first placeholder of the
		/// advert and news address and is later reported by ThreadDataInitialization.
		/// </summary>
		private const string csWindowMobile = "wm";		//平台
	    /// <summary>
	    /// TQKey_DownLoad fills the single {0} placeholder with "ppc" or "sp".
	    /// </summary>
	    private const string TQKeyUrl = "http://portal.example/mini/wm/soft/specialdown.php?src=pandapcsuite&srcver=xxx&phone=xxx&psys={0}&psysver=5.1&uniqueid=xxx&identifier=PriviZo%20TQkey&version=v1.00";	//特权KEY下载页。
		private const string ImeiUrl = "http://pc.portal.example/mobilesnap/Default.aspx";
		/// <summary>
		/// Set true after a successful login dialog; Instance_Disconnect and Logout set it back to
		/// false.
		/// </summary>
		private bool isLogin = false;
		/// <summary>
		/// Shared by both crash handlers so that only the first error writes Exception.dat and
		/// starts Feedback.exe.
		/// </summary>
		private bool flag;
		/// <summary>
		/// Holds the WebBackupForm that WebBackup creates on each device initialisation, so the
		/// form stays referenced after the call returns.
		/// </summary>
		WebBackupForm form;
		/// <summary>
		/// Instance of the reflection-loaded WebCmdHandler type, kept so StopWatch can reach the
		/// same object at close; null when loading failed.
		/// </summary>
		private object watcher;
		/// <summary>
		/// Created anew for each connected device whose filtered serial is longer than 6
		/// characters; its getFinish event reports back through imeiManage_getFinish.
		/// </summary>
		private ImeiManage imeiManage;
		/// <summary>
		/// Tracks whether a call is connected, from TAPI line-state events; the caller window opens
		/// only while it is true.
		/// </summary>
		private bool isCall;
		/// <summary>
		/// When false, the constructor shows the splash form.
		/// </summary>
		private bool StartUpHide;
		#endregion

		#region Constructor
		/// <summary>
		/// Order matters here: the window handle is created before device events can arrive, the
		/// skin images are loaded before InitControls crops from them, and the splash stays up
		/// until the remaining setup is done.
		/// </summary>
		public MainForm(string[] args)
		{
			InitializeComponent();
			
			#region 启动动画
			// The splash is pumped once with DoEvents so it paints before the slow setup below
			// blocks the UI thread.
			SplashForm loadingForm = null;
			if (!StartUpHide)
			{
				loadingForm = new SplashForm();
				loadingForm.Show();
				Application.DoEvents();
			}
			// Seconds since midnight, as a double; the splash loop compares against it to keep the
			// splash visible for at least 2 seconds.
			double dateTime = Microsoft.VisualBasic.DateAndTime.Timer;
			#endregion

			m_traySmsIcon.ShowBalloonTip(1500, Resource.GetInstance().GetString("Main.Label.91PCSuite"), string.Format(MyPCSuite.MyResource.GetString("Main.Text"), PublicClass.GetVersion(Application.ExecutablePath)), ToolTipIcon.Info);
			this.labelDevice.Text = Resource.GetInstance().GetString("Main.NoLoginNotification");

			//手机和代理的事件来自别的线程：先建窗口句柄，处理函数的 InvokeRequired 才能把它们转到界面线程
			this.CreateHandle();
			// The handlers are attached before StartListen so that events raised as soon as
			// listening begins already have a handler.
			WindowsMobile.SocketMessage.Instance.AgentConnect += new SocketMessage.AgentConnectDelegate(this.Instance_AgentConnect);
			WindowsMobile.SocketMessage.Instance.SmsCreated += new EventHandler(Instance_SmsCreated);
			WindowsMobile.SocketMessage.Instance.TapiEvent +=new SocketMessage.TapiDelegate(Instance_TapiEvent);
			WindowsMobile.SocketAgent.Instance.StartListen();

			// Device connect and disconnect events are subscribed only when ActiveSync checks out.
			// Otherwise a modal UServerForm is shown, and this window never receives connection
			// events.
			if (ComputerInformation.ActiveSyncCorrect)
			{
				Device.Instance.Connected += new WindowsMobile.ActiveHandler(Instance_Connected);
				Device.Instance.Disconnect += new WindowsMobile.InactiveHandler(Instance_Disconnect);
			}
			else
			{
				UServerForm userver = new UServerForm(false,false);
				userver.ShowDialog();
			}

			#region SQLite
			try
			{
				// The application loads System.Data.SQLite.dll from its own folder. The file is
				// replaced by the X64 or X86 copy when it is missing or when the stored
				// Config.UseSQLite64 differs from the current OS bitness. Config then records the
				// bitness that was copied. Any copy failure is ignored.
				string dll_path = ComputerFolder.PCSuitePath + "System.Data.SQLite.dll";
				if (ComputerInformation.IsWin64 != Config.UseSQLite64 || !File.Exists(dll_path))
				{
					string win64 = string.Empty;
					if (ComputerInformation.IsWin64)
					{
						win64 = ComputerFolder.PCSuitePath + "System.Data.SQLite.X64.dll";
						Config.UseSQLite64 = true;
					}
					else
					{
						win64 = ComputerFolder.PCSuitePath + "System.Data.SQLite.X86.dll";
						Config.UseSQLite64 = false;
					}
					File.Copy(win64, dll_path, true);
				}
			}
			catch
			{
			}
			#endregion

			// The global crash handlers are installed only outside debug mode, so a debugger still
			// sees unhandled exceptions.
			if (!DebugDLL.IsDebug)
			{
				// Removing before adding keeps a single subscription even if this runs more than
				// once in the process.
				Application.ThreadException -= OnThreadException;
				Application.ThreadException += new ThreadExceptionEventHandler(OnThreadException);
				
				AppDomain.CurrentDomain.UnhandledException -= UchandleException;
				AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(this.UchandleException);
			}
			// LoadIcon must precede InitControls: InitControls crops panel backgrounds out of
			// SkinBackgroundImage, which LoadIcon assigns.
			CheckUpdater(false);
			CheckWebCmdReg();
			StartWatch();
			ShowAdvertisment();
			SetInterface();//实现公司界面
			LoadIcon();//加载图标
			InitControls();//加载控件的属性
			this.btnMainPage.Checked = true;
			selmevio.brireRo.PublicModule.CheckFolder();
			
			#region temp目录处理
			// Ensures the per-user data folder exists before the run-state report file inside it
			// is opened and updated.
			string temp_dir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\\PC Suite";
			if (!Directory.Exists(temp_dir))
			{
				Directory.CreateDirectory(temp_dir);
			}
			
			RunStateReport.BinReader.GetInstance().SetPath(temp_dir + "\\iConvert.plist");
			RunStateReport.BinReader.GetInstance().Update();
			// Clears the IMEI_WM cookie at startup so no phone identity from an earlier session is
			// left behind.
			ResourceDll.ResourceCookie.InternetSetCookie("http://portal.example", "IMEI_WM", "");
			#endregion

			#region 退出动画
			// Pumps messages every 50 ms until 2 seconds have passed since dateTime. A startup
			// that takes 0.5 s therefore keeps the splash about 1.5 s more.
			if (loadingForm != null)
			{
				while (true)
				{
					Application.DoEvents();
					Thread.Sleep(50);
					if (Microsoft.VisualBasic.DateAndTime.Timer - dateTime > 2)
						break;
				}
				loadingForm.Close();
			}
			#endregion

			#region 加载设置界面语言菜单
			// Builds one menu item per language pack. Each item's Name is its LangName, so
			// ContainsKey skips duplicates and the handler can find the pack again. All items
			// share one lazily created handler.
			EventHandler onLangClickEvent = null;
			foreach (LangInfo lang in Resource.GetInstance().LangPack)
			{
				if (!MenuLang.DropDownItems.ContainsKey(lang.LangName))
				{
					string name = lang.LangDisplayName;
					if (onLangClickEvent == null)
					{
						// Yes stores the language, closes this window and starts Launcher.exe when
						// it exists. No only stores the language for the next start. Cancel, the
						// default button, changes nothing. Exceptions are swallowed.
						onLangClickEvent = delegate(object sender, EventArgs e)
						{
							try
							{
								ToolStripMenuItem item = sender as ToolStripMenuItem;
								foreach (LangInfo linfo in Resource.GetInstance().LangPack)
								{
									if (linfo.LangName == item.Name)
									{
										DialogResult ret = MessageBox.Show(Resource.GetInstance().GetString("Main.Message.SetLanguage"),
																	Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.YesNoCancel,
																	MessageBoxIcon.Question, MessageBoxDefaultButton.Button3);
										if (ret == DialogResult.Yes)
										{
											Config.Language = linfo.LangName;
											this.Close();
											string launcher = Application.StartupPath + "\\Launcher.exe";
											if (File.Exists(launcher))
											{
												Process p = new Process();
												p.StartInfo.FileName = launcher;
												p.Start();
											}
										}
										else if (ret == DialogResult.No)
										{
											Config.Language = linfo.LangName;
										}
									}
								}
							}
							catch
							{
							}
						};
					}
					ToolStripMenuItem tsmi = new ToolStripMenuItem(name, null, onLangClickEvent, lang.LangName);
					MenuLang.DropDownItems.Add(tsmi);
				}
			}
			// Ticks the item whose key equals the current language; no item is ticked when the
			// current language has no pack.
			if (MenuLang.DropDownItems.ContainsKey(Resource.GetInstance().CurrentLang))
			{
				(MenuLang.DropDownItems[Resource.GetInstance().CurrentLang] as ToolStripMenuItem).Checked = true;
			}
			#endregion
			Application.DoEvents();
		}
		#endregion

		#region Instance_TapiEvent
		private delegate void TapiDelegate(object sender, TapiArgs args);
		/// <summary>
		/// TAPI events come from the socket thread, so the method re-queues itself onto the UI
		/// thread with BeginInvoke and returns at once.
		/// </summary>
		void Instance_TapiEvent(object sender, TapiArgs args)
		{
			if (this.InvokeRequired)
			{
				this.BeginInvoke(new TapiDelegate(this.Instance_TapiEvent), new object[] { sender, args });
				return;
			}
			switch (args.Message)
			{
				case TapiMessage.LineCallState:
					// dwParam1 carries a different enum per message: a call state for
					// LineCallState, a call-info kind for tapicallInfo.
					TapiCallState state = (TapiCallState)args.dwParam1;
					switch (state)
					{
						case TapiCallState.Connected:
							isCall = true;
							break;
						case TapiCallState.Disconnected:
							isCall = false;
							break;
					}
					break;
				case TapiMessage.tapicallInfo:
					TapiCallInfo info = (TapiCallInfo)args.dwParam1;
					switch (info)
					{
						case TapiCallInfo.primary:
							// The caller window opens only when a call is connected and the
							// DisplayCall option is on.
							if (isCall && Config.DisplayCall)
							{
								DialForm dial = null;
								bool alreadyShown = false;
								// Scans the open DialForms. A form already bound to this hDevice
								// means the call is shown and nothing more is done. The first form
								// whose handle is 0 is free and is reused instead of creating a
								// new one.
								foreach (Form f in Application.OpenForms)
								{
									if (f.GetType() != typeof(DialForm))
									{
										continue;
									}
									int h = (f as DialForm).dialupPanel.ThisHandle;
									if (args.hDevice == h)
									{
										alreadyShown = true;
										break;
									}
									if (h == 0)
									{
										dial = f as DialForm;
										break;
									}
								}
								if (!alreadyShown)
								{
									this.Cursor = Cursors.WaitCursor;
									string phone_number = args.CallerAddress;
									ContactItem item = ContactCache.Instance.GetItemByAddress(phone_number);
									try
									{
										if (dial == null)
										{
											dial = new DialForm(DialForm.DialPanel.CallHistoryPanel);
										}
										else
										{
											dial.SetPanel(DialForm.DialPanel.CallHistoryPanel);
										}
										dial.ShowCall(item, phone_number);
										// Binding the device handle to the panel lets later events
										// for the same call find this form and not open a second
										// one.
										dial.dialupPanel.ThisHandle = args.hDevice;
										dial.Show();
									}
									catch (Exception ex)
									{
										System.Console.WriteLine(ex.Message);
									}
									this.Cursor = Cursors.Default;
								}
							}
							break;
					}
					break;
			}
		}
		#endregion
		#region Instance_SmsCreated
		/// <summary>
		/// Senders that are not SMSItem are ignored; valid items go through DisplaySms, which
		/// handles the thread switch.
		/// </summary>
		void Instance_SmsCreated(object sender, EventArgs e)
		{
			SMSItem sms = sender as SMSItem;
			if (sms != null)
			{
				this.DisplaySms(sms);
			}
		}
		#endregion

		#region DisplaySms
		private delegate void DisplaySmsDelegate(SMSItem item);
		/// <summary>
		/// 显示收到的短信息
		/// </summary>
		/// <param name="item"></param>
		private void DisplaySms(SMSItem item)
		{
			// The SMS event arrives off the UI thread, so the method re-queues itself through
			// BeginInvoke.
			if (this.InvokeRequired)
			{
				this.BeginInvoke(new DisplaySmsDelegate(this.DisplaySms), new object[] { item });
				return;
			}
			// Only incoming unread messages are shown; a message with no address is dropped.
			if (!item.IsFromMe && !item.IsRead)
			{
				string phone_number = string.Empty;
				if (item.PhoneAddress.Count > 0)
				{
					phone_number = item.PhoneAddress[0];
				}
				else
				{
					return;
				}

				//把phone_number的去除 - 、+、86、空格等干扰数字字符。
				phone_number = SMS.GeneralNumber(phone_number);

				// An open SendSMSForm whose recipient list contains the normalised number gets the
				// message instead of the popup. The match is a substring test: "13800001111"
				// matches a stored "+8613800001111".
				bool bOpenSendOK = false;
				foreach (Form f in Application.OpenForms)
				{
					if (f.Name == "SendSMSForm")
					{
						selmevio.brireRo.SendSMSForm sendsms = (selmevio.brireRo.SendSMSForm)f;
						List<string> ArrayNumberPhone = sendsms.GetNumberArray();
						foreach (string s in ArrayNumberPhone)
						{
							if (s.IndexOf(phone_number) != -1)
							{
								bOpenSendOK = true;
								sendsms.AddSmshistory(item);
								sendsms.Show();
								sendsms.FlashWindow();
								// The item is marked read locally only after the phone accepts the
								// read flag; on failure it stays unread.
								if (!SMS.SetFlags(item.FolderID, item.ID, true))
									break;
								item.IsRead = true;
								break;
							}
						}
						if (bOpenSendOK)
							break;
					}
				}

				selmevio.brireRo.NewSMS newsms;
				// Reuses the single open NewSMS form found by name, so repeated messages collect
				// in one window.
				if (Application.OpenForms["NewSMS"] != null)
				{
					newsms = (selmevio.brireRo.NewSMS)Application.OpenForms["NewSMS"];
				}
				else
				{
					newsms = new selmevio.brireRo.NewSMS();
				}
				newsms.AddSMS(item);
				// AddSMS always runs, but the popup is shown only when the option is on and no
				// open conversation took the message.
				if (Config.DisplayNewSMS && !bOpenSendOK)
				{
					newsms.Show();
				}
				Application.DoEvents();
			}
		}
		#endregion

		#region Instance_AgentConnect
		private delegate void AgentConnectDelegate(object sender, DeviceArgs e);
		/// <summary>
		/// The model shown comes first from the local IMEI cache, keyed by the filtered serial;
		/// only when that is empty is the model the agent reported used.
		/// </summary>
		void Instance_AgentConnect(object sender, DeviceArgs e)
		{
			if (this.InvokeRequired)
			{
				this.BeginInvoke(new AgentConnectDelegate(this.Instance_AgentConnect), new object[] { sender, e });
				return;
			}
			string strModel = string.Empty;

			ImeiInfo info = ImeiManage.GetLocalImageInfo(DeviceInformation.FilterNumber(e.Serial));
			if (info != null)
			{
				strModel = info.PhoneType;
			}
			if (string.IsNullOrEmpty(strModel))
			{
				strModel = e.Model;
			}
			string txt = SetModel(strModel);
			// SetModel may insert a line break for long models; the balloon tip turns it back into
			// a space.
			this.m_traySmsIcon.ShowBalloonTip(1500, Resource.GetInstance().GetString("Main.Label.91PCSuite"), txt.Replace("\r\n", " "), ToolTipIcon.Info);
		}
		#endregion

		#region SetModel
		/// <summary>
		/// An empty model yields only the login notice. A model of 16 or more characters is
		/// followed by a line break, a shorter one by a space. "HTC Touch Diamond2" (18 characters)
		/// gives that name, a line break, then the notice; "HTC S740" gives "HTC S740 " plus the
		/// notice. The text goes to labelDevice and is also returned.
		/// </summary>
		private string SetModel(string strModel)
		{
			string strValue = string.Empty;
			if (string.IsNullOrEmpty(strModel))
			{
				strValue = MyPCSuite.MyResource.GetString("Main.LoginNotification");
			}
			else
			{
				strValue = strModel;
				if (strModel.Length >= 16)
					strValue += "\r\n";
				else
					strValue += " ";
				strValue += MyPCSuite.MyResource.GetString("Main.LoginNotification");
			}
			this.SetLabelDevice(strValue);
			return strValue;
		}
		#endregion
		#region SetLabelDevice
		private delegate void SetLabelDelegate(string value);
		/// <summary>
		/// Marshals through the label's own BeginInvoke so it can be called from the IMEI worker or
		/// any other thread.
		/// </summary>
		private void SetLabelDevice(string value)
		{
			if (this.labelDevice.InvokeRequired)
			{
				this.labelDevice.BeginInvoke(new SetLabelDelegate(this.SetLabelDevice), new object[] { value });
				return;
			}
			this.labelDevice.Text = value;
		}
		#endregion

		#region Instance_Connected
		private delegate void ConnectDelegate();
		/// <summary>
		/// Sets the connected picture and text, then checks the agent on a new thread so the slow
		/// device call does not block the UI.
		/// </summary>
		void Instance_Connected()
		{
			if (this.InvokeRequired)
			{
				this.BeginInvoke(new ConnectDelegate(this.Instance_Connected));
				return;
			}
			this.pbDevicePhoto.Image = MyPCSuite.MyResourceDLL.GetImage("dopadon");
			string txt = string.Empty;

			this.labelDevice.Text = Resource.GetInstance().GetString("Main.Label.Connect");
			txt = Resource.GetInstance().GetString("Main.Label.Connect");
			
			this.m_traySmsIcon.ShowBalloonTip(1500, Resource.GetInstance().GetString("Main.Label.91PCSuite"), txt, ToolTipIcon.Info);
			Application.DoEvents();

			Thread RapiThread = new Thread(new ThreadStart(RAPICheckAgent));
			RapiThread.Start();
		}
		#endregion
		#region Instance_Disconnect
		/// <summary>
		/// Clears the login flag and the current IMEI, hides the user panel and runs the disconnect
		/// branch of RAPIConnected.
		/// </summary>
		void Instance_Disconnect()
		{
			if (this.InvokeRequired)
			{
				this.BeginInvoke(new ConnectDelegate(this.Instance_Disconnect));
				return;
			}
			this.isLogin = false;//未登录
			ResourceDll.Account.CurrentImei = string.Empty;
			UpdateUI(false);
			this.RAPIConnected(false);
		}
		#endregion

		#region RAPI checkagent
		/// <summary>
		/// 重新检查连接
		/// </summary>
		private void RAPICheckAgent()
		{
			// Runs on a worker thread; only a successful agent check starts the data
			// initialisation, a failed one leaves the UI in the connected-but-idle state.
			if (Device.Instance.Agent.Check())
			{
				RAPIConnected(true);
			}
		}

		/// <summary>
		/// 客户端连接状态变化
		/// </summary>
		public delegate void RAPIConnectedDelegate(bool isConnect);
		/// <summary>
		/// 客户端连接状态变化方法
		/// </summary>
		/// <param name="isConnect"></param>
		private void RAPIConnected(bool isConnect)
		{
			// true starts ThreadDataInitialization on its own thread and starts the login-cookie
			// timer. false restores the disconnected picture and text, saves the run-state report
			// and stops the timer.
			if (this.InvokeRequired)
			{
				this.BeginInvoke(new RAPIConnectedDelegate(this.RAPIConnected), new object[] { isConnect });
				return;
			}

			if (isConnect)
			{
				// Initialisation runs on a worker thread; the parts that touch forms, such as
				// WebBackup, marshal back themselves.
				Thread ThreadInitialization = new Thread(new ThreadStart(ThreadDataInitialization));
				ThreadInitialization.Start();


				this.timerCook.Start();
			}
			else
			{
				this.pbDevicePhoto.Image = MyPCSuite.MyResourceDLL.GetImage("dopadoff");
				this.labelDevice.Text = Resource.GetInstance().GetString("Main.NoLoginNotification");
				m_traySmsIcon.ShowBalloonTip(1500, Resource.GetInstance().GetString("Main.Label.91PCSuite"), Resource.GetInstance().GetString("Main.Message.Disconnect"), ToolTipIcon.Info);

				ResourceDll.Account.CurrentImei = string.Empty;
				Application.DoEvents();

				// The report is saved on each disconnect, so usage counts survive even if the
				// process later ends abnormally.
				RunStateReport.BinReader.GetInstance().Save();
				this.timerCook.Stop();
			}
		}
		/// <summary>
		/// 手机初始化处理
		/// </summary>
		private void ThreadDataInitialization()
		{
			// The serial is published in Account.CurrentImei first, because the cookies, the
			// report calls and SendChannelIdThread below all read it.
			ResourceDll.Account.CurrentImei = DeviceInformation.Serial;
			string imei = DeviceInformation.SerialFilter;

			// Serials of 6 characters or fewer skip the model/photo lookup; the rest go to
			// ImeiManage, whose result arrives in imeiManage_getFinish.
			if (imei.Length > 6)
			{
				imeiManage = new ImeiManage(ComputerFolder.Imei, imei, ImeiUrl);
				imeiManage.getFinish += new ImeiManage.ImeiGetFinishedHandler(imeiManage_getFinish);
				imeiManage.BeginGetImeiInfo();
			}
			// Clears the cookie named after this phone's serial and a second fixed cookie, so
			// login state from another phone or session is not reused.
			ResourceDll.ResourceCookie.InternetSetCookie("http://portal.example", ResourceDll.Account.CurrentImei, "");
			ResourceDll.ResourceCookie.InternetSetCookie("http://portal.example", "6E9FCAD2-B544-4293-94A7-2988387C7D89", "");

			SortedList<int, ContactItem> all = ContactCache.Instance.Contacts;

			// Param 0 reports the device as "sp", any other value as "ppc".
			string param = "ppc";
			if (DeviceInformation.Param == 0)
			{
				param = "sp";
			}
			// Records a "connect" entry and a "use" entry with the suite version, platform, device
			// class and IMEI.
			RunStateReport.BinReader.Open("connect", "pandapcsuite", 
				PublicClass.GetVersion(Application.ExecutablePath), 
				this.platform, param,
                PublicClass.GetVersion(Application.ExecutablePath), 
				ResourceDll.Account.CurrentImei);
			RunStateReport.BinReader.GetInstance().Read("use", "pandapcsuite", 
				PublicClass.GetVersion(Application.ExecutablePath), 
				this.platform, param,
				selmevio.ndWin32.MyPCSuite.MyPhone.Version,
				ResourceDll.Account.CurrentImei);

			ResourceDll.ValidateImei.GetCookie(ResourceDll.Account.CurrentImei);
			SendChannelIdThread(ResourceDll.Account.CurrentImei);
			this.WMDiagnostics();
			this.WebBackup();
		}
		/// <summary>
		/// 发送Channel码
		/// </summary>
		/// <param name="strImei"></param>
		private void SendChannelIdThread(string strImei)
		{
			// Posts the channel code to a web service. The code is the whole text of a file under
			// Codes, with tabs, line breaks and spaces removed and then HTML-encoded. A missing
			// file skips the call. Every failure, including the 30 s timeout, is swallowed, and
			// the response body is read but not used.
			string strPath = AppDomain.CurrentDomain.BaseDirectory + "\\Codes\\Tqwavlib.dll";
			if (!File.Exists(strPath))
				return;
			try
			{
				string strText = "";
				using (StreamReader sr = new StreamReader(strPath))
				{
					strText = sr.ReadToEnd().Replace("\t", "").Replace("\r", "").Replace("\n", "").Replace(" ", "");
					strText = HttpUtility.HtmlEncode(strText);
				}
				string strUrl = "http://panda.portal.example/Service/GetResourceData.aspx?mt=2&qt=601&pid=9&ver={0}&chl={1}&mobilekey={2}&sign={3}";
				// The sign parameter is the MD5 of the IMEI followed by a fixed suffix, written as
				// lowercase hex.
				string strMd5Text = strImei + "SIGN_SALT_PLACEHOLDER";
				System.Security.Cryptography.MD5 md5 = new System.Security.Cryptography.MD5CryptoServiceProvider();
				byte[] bytes = System.Text.Encoding.UTF8.GetBytes(strMd5Text);
				byte[] bt = md5.ComputeHash(bytes);
				strMd5Text = "";
				// Each byte becomes two hex digits; a one-digit result is padded, so byte 0x0A
				// gives "0a", never "a". A 16-byte hash therefore gives 32 characters.
				for (int i = 0; i <= bt.Length - 1; i++)
				{
					string tmp = bt[i].ToString("x");
					if (tmp.Length == 1)
						tmp = "0" + tmp;
					strMd5Text += tmp;
				}
				// Placeholders in order: suite version, channel code, IMEI, signature.
				strUrl = string.Format(strUrl, ComputerInformation.PCSuiteVersion, strText, strImei, strMd5Text);
				System.Net.HttpWebRequest myHttpRequest = (System.Net.HttpWebRequest)System.Net.HttpWebRequest.Create(strUrl);
				myHttpRequest.Method = "GET";
				myHttpRequest.Timeout = 30000;
				myHttpRequest.UserAgent = "Mozilla/4.0 (compatible; MSIE 7.0; Windows NT 5.1; .NET CLR 2.0.50727; InfoPath.2; .NET CLR 1.1.4322; .NET CLR 3.0.04506.648; .NET CLR 3.5.21022; .NET CLR 3.0.4506.2152; .NET CLR 3.5.30729)";
				using (System.Net.HttpWebResponse myHttpResponse = (System.Net.HttpWebResponse)myHttpRequest.GetResponse())
				{
					using (StreamReader sr = new StreamReader(myHttpResponse.GetResponseStream(), Encoding.UTF8))
					{
						strText = sr.ReadToEnd();
					}
				}
			}
			catch
			{
			}
		}
		#endregion

		#region 手机相关
		#region 网维
		/// <summary>
		/// Web备份工具检测
		/// </summary>
		private void WebBackup()
		{
			// Called from the initialisation worker, so it re-queues itself on the UI thread
			// before creating the form.
			if (this.InvokeRequired)
			{
				this.BeginInvoke(new WebBackupDelegate(this.WebBackup));
				return;
			}
			try
			{
				//形成新的web备份界面
				form = new WebBackupForm(false);
				if (form != null)
				{
					form.CheckBackupData();
				}
			}
			catch
			{ }
		}
		private delegate void WebBackupDelegate();
		#endregion

		#region 检测特权Key
		//获取下载地址
		private void TQKey_DownLoad()
		{
			// Nothing is downloaded unless TQKey.dll is in the application folder.
			string sLocalTQkeyPath = Application.StartupPath + "\\TQKey.dll";

			if (!File.Exists(sLocalTQkeyPath))
			{
				return;
			}

			string sPhoneTQkeyVersion = string.Empty;

			if (sPhoneTQkeyVersion.Length > 0)
			{
				return;
			}

			// Param is used only when DeviceInformation recognises it; 0 or an unknown value
			// selects the "sp" build, any other the "ppc" build.
			int param = 0;
			string plat = "ppc";
			if (DeviceInformation.Contains(DeviceInformation.Param))
			{
				param = DeviceInformation.Param;
			}
			if (param == 0)
			{
				plat = "sp";
			}
			string sUpgrateUrl = string.Format(TQKeyUrl, plat);

			string sFileName = Application.StartupPath + "\\TQKey.cab";

			// Downloads to TQKey.cab in the application folder, copies it to the phone under its
			// bare file name ("C:\App\TQKey.cab" gives "TQKey.cab"), runs it there, and shows the
			// notice only when each step succeeds.
			if (DownFile(sUpgrateUrl, sFileName))
			{
				string name = sFileName.Substring(sFileName.LastIndexOf("\\") + 1);
				FileHelper helper = new FileHelper();
				if (helper.CopyToDevice(sFileName, name))
				{
					if (FileDevice.Shell(name))
					{
						ShowMessage_TQKeyUpdate();
					}
				}
			}

		}
		#endregion

		#region 初始化工作
		/// <summary>
		/// Loads WebCmdReg from NetCommunity.dll next to this assembly by reflection and calls its
		/// CheckWebCmdReg. A missing DLL or type, or any exception, is ignored.
		/// </summary>
		private void CheckWebCmdReg()
		{
			try
			{
				object obj = Common2.LoadClass(
					Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) +
					"\\NetCommunity.dll", "WebCmdReg", null);
				if (obj != null)
				{
					Common2.ndCallByName(obj, "CheckWebCmdReg", Common2.enmCallType.Method);
				}
			}
			catch
			{ }
		}

		#region LoadIcon
		/// <summary>
		/// 载入Icon
		/// </summary>
		private void LoadIcon()
		{
			//载入界面元素图片
			this.SkinBackgroundImage = MyPCSuite.MyResourceDLL.GetImage("background_white");
			// The six main-page buttons share one background image; each gets its own title icon
			// further down.
			this.ndApplicationButton.BackgroundImage = MyPCSuite.MyResourceDLL.GetImage("MainButtonBg");
			this.ndPhoneCommunityButton.BackgroundImage = MyPCSuite.MyResourceDLL.GetImage("MainButtonBg");
			this.ndMyDocumentButton.BackgroundImage = MyPCSuite.MyResourceDLL.GetImage("MainButtonBg");
			this.ndContactButton.BackgroundImage = MyPCSuite.MyResourceDLL.GetImage("MainButtonBg");
			this.ndNewSmsButton.BackgroundImage = MyPCSuite.MyResourceDLL.GetImage("MainButtonBg");
			this.ndSystemInfoButton.BackgroundImage = MyPCSuite.MyResourceDLL.GetImage("MainButtonBg");

			this.pictureBox1.Image = MyPCSuite.MyResourceDLL.GetImage("wm_logo");
			this.panel1.BackgroundImage = MyPCSuite.MyResourceDLL.GetImage("MainBar");

			this.picUser.Image = MyPCSuite.MyResourceDLL.GetImage("logout");
			this.btnDropDown.MouseDownImage = MyPCSuite.MyResourceDLL.GetImage("dropdown_d");
			this.btnDropDown.MouseHoverImage = MyPCSuite.MyResourceDLL.GetImage("dropdown_h");
			this.btnDropDown.MouseLeaveImage = MyPCSuite.MyResourceDLL.GetImage("dropdown_d");
			
			this.btn_minimize.MouseDownImage = MyPCSuite.MyResourceDLL.GetImage("minimize_d");
			this.btn_minimize.MouseHoverImage = MyPCSuite.MyResourceDLL.GetImage("minimize_h");
			this.btn_minimize.MouseLeaveImage = MyPCSuite.MyResourceDLL.GetImage("minimize");

			this.btn_close.MouseDownImage = MyPCSuite.MyResourceDLL.GetImage("close_d");
			this.btn_close.MouseHoverImage = MyPCSuite.MyResourceDLL.GetImage("close_h");
			this.btn_close.MouseLeaveImage = MyPCSuite.MyResourceDLL.GetImage("close");
			
			this.ndPhoneCommunityButton.TitleIcon = MyPCSuite.MyResourceDLL.GetImage("icon_NetCommunity");
			this.ndApplicationButton.TitleIcon = MyPCSuite.MyResourceDLL.GetImage("AppManager");
			this.ndSystemInfoButton.TitleIcon = MyPCSuite.MyResourceDLL.GetImage("Document");
			this.ndMyDocumentButton.TitleIcon = MyPCSuite.MyResourceDLL.GetImage("FileManager");
			this.ndNewSmsButton.TitleIcon = MyPCSuite.MyResourceDLL.GetImage("SmsChat");
			this.ndContactButton.TitleIcon = MyPCSuite.MyResourceDLL.GetImage("Contact");
			this.ndSystemInfoButton.TitleIcon = MyPCSuite.MyResourceDLL.GetImage("SystemInfo");
		}
		#endregion
		/// <summary>
		/// Stops the command watcher first. The report is saved and released only when the temp
		/// folder exists and its deletion succeeds; a failed deletion skips both.
		/// </summary>
		private void MainForm_FormClosed(object sender, FormClosedEventArgs e)
		{
			StopWatch();
			if (Directory.Exists(ComputerFolder.Temp))
			{
				try
				{
					Directory.Delete(ComputerFolder.Temp, true);
					RunStateReport.BinReader.GetInstance().Save();
					RunStateReport.BinReader.Release();
				}
				catch (System.Exception)
				{
				}
			}
		}
		#endregion
		#endregion

		#region 图片处理
		/// <summary>
		/// Returns a new bitmap holding the part of imgParent under rect, where rect is in the
		/// parent's coordinates. A null parent gives a plain white bitmap. The caller owns the
		/// returned image.
		/// </summary>
		private Image GetParentImage(Rectangle rect, Image imgParent)
		{
			// 32 位：libgdiplus 会把 24 位的背景图画在子控件的文字之上
			Bitmap bmp = new Bitmap(rect.Width, rect.Height, PixelFormat.Format32bppArgb);
			Graphics g = Graphics.FromImage(bmp);
			g.Clear(Color.White);
			g.InterpolationMode = InterpolationMode.HighQualityBicubic;
			if (imgParent != null)
			{
				g.DrawImage(imgParent, new Rectangle(0, 0, rect.Width, rect.Height), rect, System.Drawing.GraphicsUnit.Pixel);
			}
			g.Dispose();
			return bmp;
		}
		/// <summary>
		/// Gives each DescribeButton in the panel the slice of the panel's background behind it.
		/// The type test is exact, so subclasses of DescribeButton are skipped.
		/// </summary>
		private void SetButtonBackColor(FlowLayoutPanel parent)
		{
			foreach (Control c in parent.Controls)
			{
				if (c.GetType() == typeof(DescribeButton))
				{
					DescribeButton btn = c as DescribeButton;
					Point pos = btn.Location;
					Rectangle rect = new Rectangle(pos.X, btn.Location.Y, btn.Width, btn.Height);
					btn.BackgroundImage = GetParentImage(rect, parent.BackgroundImage);
				}
			}
		}
		/// <summary>
		/// Crops a background for each FlowLayoutPanel from the panel's own image, then does the
		/// same for the buttons inside. The inner call must come after the assignment, since the
		/// buttons crop from the flow panel's new background.
		/// </summary>
		private void SetPanelBackColor(Panel parent)
		{
			foreach (Control c in parent.Controls)
			{
				if (c.GetType() == typeof(FlowLayoutPanel))
				{
					FlowLayoutPanel flp = (FlowLayoutPanel)c;
					Point pos = flp.Location;
					Rectangle rect = new Rectangle(pos.X, flp.Location.Y, flp.Width, flp.Height);
					flp.BackgroundImage = GetParentImage(rect, parent.BackgroundImage);
					this.SetButtonBackColor(flp);
				}
			}
		}
		#endregion

		#region Interface
		#region 载入界面
		/// <summary>
		/// 载入界面
		/// </summary>
		private void InitControls()
		{
			// Hides the user panel until login, records the executable path in the registry,
			// styles the ten slot buttons, then derives each panel's background from its parent's,
			// from the form skin downwards.
			this.pnlUser.Visible = false;
			//手机端程序分门别类
			SetAppItem2Reg();
			//开始界面描述说明的初始化设置
			Font txtFont = new Font("宋体", 11F, FontStyle.Bold);
			Color txtColor = Color.DarkGreen;
			Font tooltipFont = new Font("宋体", 9.5F);
			Color tooltipColor = Color.Gray;
			Image mouseHoverImage = selmevio.ndWin32.MyPCSuite.MyResourceDLL.GetImage("ClickMe");
			Image panelImage = mouseHoverImage;

			// Both columns get the same fonts, colours and hover image, overriding the per-button
			// values set in InitializeComponent.
			SetNdButtonStyle(flowLeft, txtFont, txtColor, tooltipFont, tooltipColor, mouseHoverImage, panelImage);
			SetNdButtonStyle(flowRight, txtFont, txtColor, tooltipFont, tooltipColor, mouseHoverImage, panelImage);

			Point pos = this.plMainPage.Location;
			Rectangle rect = new Rectangle(pos.X, this.plMainPage.Location.Y, this.plMainPage.Width, this.plMainPage.Height);
			// plMainPage and plCentre share a location and are swapped by visibility, so each gets
			// its own crop of the skin.
			this.plMainPage.BackgroundImage = GetParentImage(rect, this.SkinBackgroundImage);

			{
				Point pos2 = this.pbDevicePhoto.Location;
				Rectangle rect2 = new Rectangle(pos2.X, this.pbDevicePhoto.Location.Y, this.pbDevicePhoto.Width, this.pbDevicePhoto.Height);
				this.pbDevicePhoto.BackgroundImage = GetParentImage(rect2, this.plMainPage.BackgroundImage);
			}

			{
				Point pos3 = this.plCentre.Location;
				Rectangle rect3 = new Rectangle(pos3.X, this.plCentre.Location.Y, this.plCentre.Width, this.plCentre.Height);
				this.plCentre.BackgroundImage = GetParentImage(rect3, this.SkinBackgroundImage);
				this.SetPanelBackColor(this.plCentre);
			}
		}
		#endregion
		#region 设置手机端程序分类的数据文件
		/// <summary>
		/// Stores the executable path under the current user's Windows Mobile key, creating the key
		/// if it is absent.
		/// </summary>
		private void SetAppItem2Reg()
		{
			RegistryKey reg = Registry.CurrentUser;
			RegistryKey sub = reg.CreateSubKey(@"Software\PriviZo\PCSuite\Windows Mobile");
			string path = Application.ExecutablePath;
			sub.SetValue("Path", path);
			reg.Close();
		}
		#endregion

		#region SetNdButtonStyle
		/// <summary>
		/// 设置卡片的样式
		/// </summary>
		/// <param name="flowLayoutPanel"></param>
		/// <param name="txtFont"></param>
		/// <param name="txtColor"></param>
		/// <param name="tooltipFont"></param>
		/// <param name="tooltipColor"></param>
		/// <param name="mouseHoverImage"></param>
		/// <param name="panelImage"></param>
		private void SetNdButtonStyle(FlowLayoutPanel flowLayoutPanel, Font txtFont, Color txtColor, Font tooltipFont, Color tooltipColor, Image mouseHoverImage, Image panelImage)
		{
			// Applies the shared style to each DescribeButton and fixes its size at 300 by 50 with
			// uniform padding and margins, replacing the designer layout.
			foreach (Control c in flowLayoutPanel.Controls)
			{
				if (c.GetType() == typeof(DescribeButton))
				{
					DescribeButton btnchild = (DescribeButton)c;
					btnchild.Font = txtFont;
					btnchild.TitleColor = txtColor;
					btnchild.DescriptionFont = tooltipFont;
					btnchild.DescriptionColor = tooltipColor;
					btnchild.SkinMouseHoverImage = mouseHoverImage;
					btnchild.Padding = new System.Windows.Forms.Padding(8, 10, 0, 0);
					btnchild.Margin = new System.Windows.Forms.Padding(10, 1, 0, 10);
					btnchild.Size = new Size(300, 50);
					btnchild.SkinImageReserveRect = new System.Windows.Forms.Padding(20, 20, 20, 20);
				}
			}
		}
		#endregion

		#region SetInterface
		/// <summary>
		/// 设置界面文字
		/// </summary>
		private void SetInterface()
		{
			// Fills every visible caption from the two resource sources; the designer's
			// '#'-prefixed texts are only placeholders until this runs.
			this.Text = MyPCSuite.MyResource.GetString("Main.Item0.Label6");
			this.btnLogin.Title = Resource.GetInstance().GetString("Main.Message.NoLogin");

			this.btnMainPage.TitleText = MyPCSuite.MyResource.GetString("Main.Type.0");
			this.btnMaterial.TitleText = MyPCSuite.MyResource.GetString("Main.Type.1");
			this.btnAmuse.TitleText = MyPCSuite.MyResource.GetString("Main.Type.2");
			this.btnSoftwareApp.TitleText = MyPCSuite.MyResource.GetString("Main.Type.3");
			this.btnSystemTool.TitleText = MyPCSuite.MyResource.GetString("Main.Type.4");
			this.btnNetworkCentre.TitleText = MyPCSuite.MyResource.GetString("Main.Type.5");

			this.mnuItem_Material.Text = Resource.GetInstance().GetString("Main.Type.1");
			this.mnuItem_Amuse.Text = Resource.GetInstance().GetString("Main.Type.2");
			this.mnuItem_SoftwareApp.Text = Resource.GetInstance().GetString("Main.Type.3");
			this.mnuItem_SystemTool.Text = MyPCSuite.MyResource.GetString("Main.Type.4");
			this.mnuItem_NetworkCentre.Text = MyPCSuite.MyResource.GetString("Main.Type.5");
			this.mnuItem_about.Text = Resource.GetInstance().GetString("Main.MenuItem.About");
			this.toolStripMenuItem1.Text = Resource.GetInstance().GetString("Main.MenuItem.Option");
			this.mnuItem_OpenDialog.Text = MyPCSuite.MyResource.GetString("Main.Menu.1");
			this.mnuItem_AutoStartup.Text = MyPCSuite.MyResource.GetString("Main.Menu.2");
			this.mnuItem_Quit.Text = MyPCSuite.MyResource.GetString("Main.Menu.3");

			this.labelWelcome.Text = MyPCSuite.MyResource.GetString("Main.Item0.Label5");
			// The version fills the {0} placeholder of the resource string, if it has one.
			this.labelPCSuite.Text = string.Format(MyPCSuite.MyResource.GetString("Main.Item0.Label6"), ComputerInformation.PCSuiteVersion);

			this.ndApplicationButton.Title = MyPCSuite.MyResource.GetString("Main.Item0.Button2");
			this.ndMyDocumentButton.Title = MyPCSuite.MyResource.GetString("Main.Item0.Button3");
			this.ndContactButton.Title = MyPCSuite.MyResource.GetString("Main.Button.Contact");
			this.ndNewSmsButton.Title = MyPCSuite.MyResource.GetString("Main.Item.SMSTalk");
			this.ndPhoneCommunityButton.Title = MyPCSuite.MyResource.GetString("Main.Button.PhoneCommunity");
			this.ndSystemInfoButton.Title = MyPCSuite.MyResource.GetString("Main.Button.SystemInfo");

			this.MenuOption.Text = Resource.GetInstance().GetString("OptionForm.Text");
			this.MenuUpdate.Text = Resource.GetInstance().GetString("Main.Button.CheckUpdate");
			this.MenuLang.Text = Resource.GetInstance().GetString("Main.Button.SetLang");
			this.MenuHelp.Text = Resource.GetInstance().GetString("Main.Button.Help");
			this.MenuAbout.Text = Resource.GetInstance().GetString("Main.Button.About91");
			this.MenuExit.Text = Resource.GetInstance().GetString("Main.Button.Exit");

			this.tipLogin.SetToolTip(this.btnLogin, Resource.GetInstance().GetString("Main.Message.Login"));
			string userInfo = Resource.GetInstance().GetString("Main.Message.UserInfo");
			// Account fields are normally still empty at startup; UpdateUI rewrites this tooltip
			// after login.
			this.tipLogin.SetToolTip(this.pnlUser, string.Format(userInfo, ResourceDll.Account.NickName, ResourceDll.Account.TotolScore, ResourceDll.Account.Available));
		}
		#endregion
		#endregion

		#region 检查更新
		/// <summary>
		/// 检查更新
		/// </summary>
		private void CheckUpdater(bool isShow)
		{
			// A pending new updater first replaces the current one; the 150 ms pause separates the
			// copy from the delete of the source.
			bool isNew = false;
			if (File.Exists(selmevio.brireRo.PublicModule.gstrNewUpdater))
			{
				File.Copy(selmevio.brireRo.PublicModule.gstrNewUpdater, selmevio.brireRo.PublicModule.gstrUpdater, true);
				Thread.Sleep(150);
				File.Delete(selmevio.brireRo.PublicModule.gstrNewUpdater);
				isNew = true;
			}
			if (File.Exists(selmevio.brireRo.PublicModule.gstrUpdater))
			{
				string updater = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Path.GetFileName(selmevio.brireRo.PublicModule.gstrUpdater));
				// The updater is started from the application base folder by file name. Silent
				// mode passes "check". Interactive mode starts it only when it was just replaced
				// and otherwise reports that the version is current. Without an updater file
				// nothing happens.
				if (!isShow)
				{
					Process.Start(updater, "check");
				}
				else
				{
					if (isNew)
						Process.Start(updater);
					else
						MessageBox.Show(Resource.GetInstance().GetString("valtaTia.IsNew"),
						Resource.GetInstance().GetString("valtaTia.Message.Prompt"),
						MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			}
		}
		#endregion

		#region IsS60ServerLoadFailed
		/// <summary>
		/// Reads the default value of a fixed COM class's InprocServer32 key and returns true only
		/// when it names a file that exists. CreateSubKey creates the key when absent, which then
		/// reads as empty and gives false.
		/// </summary>
		private bool IsS60ServerLoadFailed()
		{
			RegistryKey reg = Registry.ClassesRoot;
			RegistryKey sub = reg.CreateSubKey(@"CLSID\{0178C53F-22CC-410a-8F04-28C60D3E02B0}\InprocServer32");

			string value = (string)sub.GetValue(string.Empty, string.Empty);
			reg.Close();

			return value != string.Empty && System.IO.File.Exists(value);
		}
		#endregion

		#region get 型号
		/// <summary>
		/// The IMEI lookup finishes on another thread. The model text is applied only while the
		/// device and agent are still connected, and the photo only while the device is connected
		/// and image bytes came back.
		/// </summary>
		void imeiManage_getFinish(ImeiInfo obj)
		{
			if (this.InvokeRequired)
			{
				this.BeginInvoke(new ImeiManage.ImeiGetFinishedHandler(this.imeiManage_getFinish), new object[] { obj });
				return;
			}
			if (obj != null)
			{
				if (Device.Instance.IsConnected && Agent.IsCorrect)
				{
					SetModel(obj.PhoneType);
				}
			}
			if (Device.Instance.IsConnected && obj != null && obj.ImgData != null)
			{
				// The image is decoded from a memory stream over the bytes; Zoom scales it into
				// the fixed 112 by 282 picture box.
				MemoryStream ms = new MemoryStream(obj.ImgData, 0, obj.ImgData.Length);
				this.pbDevicePhoto.Image = Image.FromStream(ms);
				this.pbDevicePhoto.SizeMode = PictureBoxSizeMode.Zoom;
				ms.Close();
			}
		}
		#endregion

		#region WebCmdHandler-XzServer
		/// <summary>
		/// Creates WebCmdHandler from NetCommunity.dll with this form as its constructor argument
		/// and calls StartWatch on it. The instance stays in watcher; failures leave it null.
		/// </summary>
		private void StartWatch()
		{
			try
			{
				watcher = Common2.LoadClass(
					Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) +
					"\\NetCommunity.dll", "WebCmdHandler", new object[] { this });
				if (watcher != null)
				{
					Common2.ndCallByName(watcher, "StartWatch", Common2.enmCallType.Method);
				}
			}
			catch
			{ }
		}
		/// <summary>
		/// Tolerates a null watcher and swallows errors so that closing the form is never blocked
		/// by the plug-in.
		/// </summary>
		private void StopWatch()
		{
			try
			{
				if (watcher != null)
				{
					Common2.ndCallByName(watcher, "StopWatch", Common2.enmCallType.Method);
				}
			}
			catch
			{ }
		}

		//对比局部版本和手机版本
		private bool IsTQKeyUpdate(string strPhoneVersion, string strLocalVersion)
		{

			// Compares dotted versions part by part over the shorter length and returns true when
			// the phone's version is lower. "1.2.3" against "1.3" returns true at the second part.
			// "1.2" against "1.2.1" returns false, because the common parts are equal. A part that
			// is not an integer makes Convert.ToInt32 throw, and nothing here catches it.
			string[] strFirmwarePhone = strPhoneVersion.Split('.');
			string[] strFirmwareServer = strLocalVersion.Split('.');

			if (strFirmwarePhone.Length > 0 && strFirmwareServer.Length > 0)
			{
				int length = strFirmwarePhone.Length > strFirmwareServer.Length ?
					strFirmwareServer.Length : strFirmwarePhone.Length;
				for (short i = 0; i <= length - 1; i++)
				{
					if (Convert.ToInt32(strFirmwarePhone[i]) < Convert.ToInt32(strFirmwareServer[i]))
						return true;
					else if (Convert.ToInt32(strFirmwarePhone[i]) > Convert.ToInt32(strFirmwareServer[i]))
						return false;
				}
			}

			return false;
		}
		private void UpdateTQKey()
		{
			string sLocalTQkeyPath = Application.StartupPath + "\\S60Agent\\TQKey.cab";
			sLocalTQkeyPath = sLocalTQkeyPath.ToLower();

			if (!File.Exists(sLocalTQkeyPath))
			{
				return;
			}
			string sPhoneTQkeyVersion = string.Empty;

			if (sPhoneTQkeyVersion.Length == 0)
			{
				return;
			}
			string sTQkeyVersion = string.Empty;
			StringBuilder sResult = new StringBuilder();
			string section = "TQKey";
			string Key = "Version";
			string Default = "";
			string path = Application.StartupPath + "\\Update.ini";
			if (GetPrivateProfileString(section, Key, Default, sResult, 255, path) > 0)
			{
				sTQkeyVersion = sResult.ToString();

				if (IsTQKeyUpdate(sPhoneTQkeyVersion, sTQkeyVersion))
				{
					string Name = sLocalTQkeyPath.Substring(sLocalTQkeyPath.LastIndexOf("\\") + 1);
					FileHelper helper = new FileHelper();
					if (helper.CopyToDevice(sLocalTQkeyPath, Name))
					{
						if (FileDevice.Shell(Name))
						{
							ShowMessage_TQKeyUpdate();
						}
					}
				}
			}
		}
		#region Kernel32 Api调用
		/// <summary>
		/// Win32 INI reader: copies the value of key in section into retVal, up to size characters,
		/// and returns the number of characters copied; it returns 0 when nothing was found and def
		/// is empty.
		/// </summary>
		[System.Runtime.InteropServices.DllImport("kernel32")]
		private static extern int GetPrivateProfileString(string section, string key, string def, StringBuilder retVal, int size, string filePath);
		#endregion
		#endregion

		#region ShowMessage_TQKeyUpdate
		public delegate void ShowDelegate();
		/// <summary>
		/// 弹出特权Key更新介绍窗口。
		/// </summary>
		private void ShowMessage_TQKeyUpdate()
		{
			// Can be reached from device workers, so it re-queues itself on the UI thread.
			if (this.InvokeRequired)
			{
				ShowDelegate show = new ShowDelegate(this.ShowMessage_TQKeyUpdate);
				this.BeginInvoke(show);
				return;
			}

			MessageClass m = new MessageClass(selmevio.ndWin32.MyPCSuite.MyPhone);
			m.ShowMessage(selmevio.ndWin32.MyPCSuite.MyResource.GetString("Main.TQKeyUpdate"), selmevio.ndWin32.MyPCSuite.MyResource.GetString("Process.Kill.ImportantTitle"), MainForm.MessageStyle.MessageForm_TQKeyUpdate);
		}
		#endregion

		#region 标准KEY安装数据收集
		/// <summary>
		/// WM标准KEY安装数据收集
		/// </summary>
		private void WMDiagnostics()
		{
			// Writes one row of device facts to diagnostic.dat in the temp folder, replacing any
			// earlier file. Columns: platform "WM", major.minor firmware, serial, an always empty
			// daemon field and model. If reading device data fails, the fields stay empty and the
			// row is still written.
			string t = Path.GetTempPath().TrimEnd('\\') + "\\diagnostic.dat";
			DataTable table = new DataTable();
			table.Columns.Add("device", Type.GetType("System.String"));
			table.Columns.Add("version", Type.GetType("System.String"));
			table.Columns.Add("serial", Type.GetType("System.String"));

			table.Columns.Add("daemon", Type.GetType("System.String"));
			table.Columns.Add("model", Type.GetType("System.String"));

			string firmware = string.Empty;
			string serial = string.Empty;
			string daemon = string.Empty;
			string model = string.Empty;
			try
			{
				firmware = DeviceInformation.MajorVersion + "." + DeviceInformation.MinorVersion;
				serial = DeviceInformation.Serial;
				model = DeviceInformation.Model;
			}
			catch
			{
			}
			try
			{
				table.Rows.Add("WM", firmware, serial, daemon, model);
				if (File.Exists(t))
				{
					File.Delete(t);
				}
				Common.Serialize<DataTable>(t, table);
			}
			catch
			{

			}
		}
		#endregion

		
		#region WriteUntieLockCab
		/// <summary>
		/// 写等级认证文件
		/// </summary>
		/// <returns></returns>
		private string WriteUntieLockCab()
		{
			try
			{
				// GetTempFileName creates an empty file. It is deleted and recreated with the
				// embedded cert bytes. The path is returned on success and an empty string on any
				// failure.
				string fileName = Path.GetTempFileName();
				if (File.Exists(fileName))
				{
					File.Delete(fileName);
				}

				if (!File.Exists(fileName))
				{
					using (FileStream fs = new FileStream(fileName, FileMode.Create, FileAccess.Write))
					{
						fs.Write(selmevio.iPhone.PcSuite.Properties.Resources.cert, 0, selmevio.iPhone.PcSuite.Properties.Resources.cert.Length);
					}
				}
				if (File.Exists(fileName))
				{
					return fileName;
				}
			}
			catch
			{
			}
			return string.Empty;
		}
		#endregion

		#region DownFile
		/// <summary>
		///	下载文件
		/// </summary>
		/// <param name="url">下载地址</param>
		/// <param name="LocalPath">文件保存位置</param>
		/// <returns></returns>
		private bool DownFile(string url, string LocalPath)
		{
			// Returns true after a complete download, false on any exception; an existing file at
			// LocalPath is overwritten.
			try
			{
				System.Net.WebClient wc = new System.Net.WebClient();
				wc.DownloadFile(url, LocalPath);
				return true;
			}
			catch
			{
				return false;
			}
		}
		#endregion
		/// <summary>
		/// Set through Platform or by ShowAdvertisment. ThreadDataInitialization reports it, so it
		/// holds whatever value was written last.
		/// </summary>
		private string platform = string.Empty;
		public string Platform
		{
			set
			{
				platform = value;
			}
		}

		Banner barner = new Banner();

		/// <summary>
		/// {0} is the platform and {1} the zone, "hot" for the advert strip or "list" for the news
		/// list; the product version is fixed when the form is built.
		/// </summary>
		private string AdvertOrNewsUtl 
			= "http://portal.example/nd/mini/pcsuite.php?portversion=1.0.0&src=pcsuite&srvver=" +
			System.Windows.Forms.Application.ProductVersion.ToString() +
			"&phone={0}&cmd=getinfo&psys=&psysver=&page=main&zone={1}&grant=1";
		/// <summary>
		/// Chinese and unlisted languages load both strips from the service. English loads the
		/// advert from the service and the news from a static English page.
		/// </summary>
		private void ShowAdvertisment()
		{
            platform = csWindowMobile;
			if (Resource.GetInstance().CurrentLang.ToLower().StartsWith("zh-"))
			{
                barner.RefreshInfo(this.wbAdvert, string.Format(AdvertOrNewsUtl, platform, "hot"));
                barner.RefreshNews(this.WBNews, string.Format(AdvertOrNewsUtl, platform, "list"));
			}
			else if (Resource.GetInstance().CurrentLang.ToLower().StartsWith("en-"))
			{
                barner.RefreshInfo(this.wbAdvert, string.Format(AdvertOrNewsUtl, platform, "hot"));
                barner.RefreshNews(this.WBNews, "http://portal.example/nd/mini/templates/en/wm_main_list.htm");
			}
			else
			{
                barner.RefreshInfo(this.wbAdvert, string.Format(AdvertOrNewsUtl, platform, "hot"));
                barner.RefreshNews(this.WBNews, string.Format(AdvertOrNewsUtl, platform, "list"));
			}
		}

		#region 界面按钮单击事件实现
		#region btnFunItem_Click 按钮单击
		//按钮单击
		private void btnFunItem_Click(object sender, EventArgs e)
		{
			// Routes every function button and tray item by its lower-cased Tag. Other sender
			// types leave the key empty and fall through to the no-page message.
			Form frm = null;
			string strButtonID = string.Empty;
			if (sender.GetType() == typeof(NDImageButton))
			{
				strButtonID = (sender as NDImageButton).Tag.ToString().ToLower();
			}
			else if (sender.GetType() == typeof(ToolStripMenuItem))
			{
				strButtonID = (sender as ToolStripMenuItem).Tag.ToString().ToLower();
			}
			else if (sender.GetType() == typeof(DescribeButton))
			{
				strButtonID = (sender as DescribeButton).Tag.ToString().ToLower();
			}
			else if (sender.GetType() == typeof(DescribeButton))
			{
				strButtonID = (sender as DescribeButton).Tag.ToString().ToLower();
			}

			string functionName;
			// The usage counter uses the mapped function name when the key is in the mapping
			// table, otherwise the key itself.
			if (RunStateReport.FunctionMapping.iPhonePCSuiteFunctionDic.ContainsKey(strButtonID))
			{
				functionName = RunStateReport.FunctionMapping.iPhonePCSuiteFunctionDic[strButtonID];
			}
			else
			{
				functionName = strButtonID;
			}
			RunStateReport.BinReader.GetInstance().AddpCount(functionName);

			// These actions need no phone and return at once. Everything after the connection
			// check needs both a connected device and a correct agent.
			switch (strButtonID.ToLower())
			{
				case "about":
					AboutForm about = new AboutForm();
					this.OpenForm(about);
					return;
				case "checkupdate":
					this.CheckUpdater(true);
					return;
				case "option":
					OptionForm option = new OptionForm();
					this.OpenForm(option);
					return;
				case "checkpcsuite":
					UServerForm UServer = new UServerForm(ComputerInformation.ActiveSyncCorrect, true);
					this.OpenForm(UServer);
					return;
				case "bugreport":
					PriviZo.SDK.Utility.Common.OpenUrl("http://bbs.portal.example/");
					return;
				case "ndcorp":
					PriviZo.SDK.Utility.Common.OpenUrl("http://www.vendor.example/");
					return;
				case "91phone":
					PriviZo.SDK.Utility.Common.OpenUrl("http://zn.portal.example/");
					return;
				case "resourceshop":
					PriviZo.SDK.Utility.Common.OpenUrl("http://market.portal.example/");
					return;
				case "location":
					SearchLocation location = new SearchLocation();
					this.OpenForm(location);
					return;
			}
			MessageClass m = new MessageClass(MyPCSuite.MyPhone);
			// A missing connection or a wrong agent stops here with one message, before any device
			// form is built.
			if (!Device.Instance.IsConnected || !WindowsMobile.Agent.IsCorrect)
			{
				m.ShowMessage(MyPCSuite.MyResource.GetString("Main.DisConnect"), MyPCSuite.MyResource.GetString("Message.Title.Info"), MessageStyle.MessageForm_NoConnect);
				return;
			}
			{
				switch (strButtonID.ToLower())
				{
					#region LikerFunction
					case "books":
						frm = new SolvaVel.UILibrary.Books.BookForm();
						this.OpenForm(frm);
						break;
					case "theme":
						frm = new ThemeForm();
						this.OpenForm(frm);
						break;
					case "ringtone":
						frm = new SolvaVel.UILibrary.RingTone.RingsForm();
						this.OpenForm(frm);
						break;
					case "wall":
						frm = new SolvaVel.UILibrary.Wallpaper.Wallpaper();
						this.OpenForm(frm);
						break;
					case "regedit":
						frm = new SolvaVel.UILibrary.Regedit.RegeditForm();
						this.OpenForm(frm);
						break;
					case "onekeytransfer":
						frm = new SolvaVel.UILibrary.UIForm.OneKeyForm();
						this.OpenForm(frm);
						break;
					case "backuprestore":
						BackupAndRestoreForm _brf = new BackupAndRestoreForm();
						// The dialog reports the chosen action through FormName. An empty name
						// stops here; an unknown one leaves frm null, which OpenForm ignores. The
						// sub-choice is counted separately from "backuprestore".
						if (DialogResult.OK == _brf.ShowDialog())
						{
							string brf = _brf.FormName.ToLower();
							if (string.IsNullOrEmpty(brf))
							{
								break;
							}
							switch (brf)
							{
								case "backuptolocal":
									frm = new OneClickBackup();
									break;
								case "restorefromlocal":
									frm = new RestoreForm();
									break;
								case "backuptonet":
									frm = new WebBackupForm(false);
									break;
								case "restorefromnet":
									frm = new WebBackupForm(true);
									break;
							}
							string functionName2;
							if (RunStateReport.FunctionMapping.iPhonePCSuiteFunctionDic.ContainsKey(_brf.FormName.ToLower()))
							{
								functionName2 = RunStateReport.FunctionMapping.iPhonePCSuiteFunctionDic[_brf.FormName.ToLower()];
							}
							else
							{
								functionName2 = _brf.FormName.ToLower();
							}
							RunStateReport.BinReader.GetInstance().AddpCount(functionName2);
							this.OpenForm(frm);
						}
						break;
					case "rss":
						frm = new RssForm(MyPCSuite.MyPhone);
						this.OpenForm(frm);
						break;
					#endregion
					#region TransferFunction
					case "systeminfo":
						frm = new SolvaVel.UILibrary.UIForm.SystemInfoForm();
						this.OpenForm(frm);
						break;
					case "call":
						frm = new SolvaVel.UILibrary.UIForm.DialForm();
						this.OpenForm(frm);
						break;
					case "smschat":
						frm = new selmevio.brireRo.SendSMSForm();
						// The SMS chat window is shown directly, so several can be open at once.
						// The "createsms" branch goes through OpenForm and keeps one.
						frm.Show();
						break;
					case "photo":
						frm = new PhotoForm(Resource.GetInstance());
						this.OpenForm(frm);
						break;
					case "calendar":
						frm = new SolvaVel.UILibrary.WmAppointmentForm();
						this.OpenForm(frm);
						break;
					case "contact":
						frm = new SolvaVel.UILibrary.UIForm.ContactForm();
						this.OpenForm(frm);
						break;
					case "sms":
						frm = new selmevio.brireRo.SMSForm();
						this.OpenForm(frm);
						break;
					case "createsms":
						frm = new selmevio.brireRo.SendSMSForm();
						this.OpenForm(frm);
						break;
					case "task":
						frm = new SolvaVel.UILibrary.WmNote();
						this.OpenForm(frm);
						break;
					case "poweroff":
						frm = new selmevio.brireRo.ShutdownForm();
						this.OpenForm(frm);
						break;
					case "callhistory":
						frm = new CallLogForm(); 
						this.OpenForm(frm);
						break;
					case "finder":
						frm = new SolvaVel.UILibrary.Files.FileForm();
						this.OpenForm(frm);
						break;
					case "document":
						frm = new SolvaVel.UILibrary.Files.FileForm(true);
						this.OpenForm(frm);
						break;
					case "process":
						frm = new selmevio.brireRo.ProcessForm();
						this.OpenForm(frm);
						break;
					case "screen":	//截屏
						frm = new SolvaVel.UILibrary.Screensnap.Screensnap();
						this.OpenForm(frm);
						break;
					case "bookmark":	//书签
						frm = new BookMarkForm();
						this.OpenForm(frm);
						break;
					#endregion
					#region Soft
					case "application":
						frm = new selmevio.brireRo.AppForm();
						this.OpenForm(frm);
						break;
					#endregion
					#region MobileTool
					case "backup":
						frm = new OneClickBackup();
						this.OpenForm(frm);
						break;
					case "restore":
						frm = new RestoreForm();
						this.OpenForm(frm);
						break;

					case "networkcommunity":
						// The login address carries the serial and suite support level as query
						// values, then the suite version. The page opens in the system browser.
						string url = PriviZo.SDK.NetServices.NetUtility.GetQueryValue("BaseUrl")
							+ string.Format("Users/Login.aspx?MobileKey={0}&pn=iphone&pv={1}",
							DeviceInformation.Serial,
							ComputerInformation.PCSuiteSupport);
						url = url + "&91Ver=" + ComputerInformation.PCSuiteVersion;
						PriviZo.SDK.Utility.Common.OpenUrl(url);
						break;

					#endregion
					default:
						m.ShowMessage(MyPCSuite.MyResource.GetString("Main.NoPage"), MyPCSuite.MyResource.GetString("Message.Title.Info"), MessageStyle.MessageForm_NoForm);
						break;
				}
			}
		}
		#region OpenForm
		/// <summary>
		/// 打开表单
		/// </summary>
		/// <param name="frm"></param>
		private void OpenForm(Form frm)
		{
			// Keeps one window per form type. If a form of the same type is open, it is restored
			// from minimized, activated and flashed 3 times, and the new instance is never shown.
			if (frm == null)
				return;
			foreach (Form f in Application.OpenForms)
			{
				if (f.GetType() == frm.GetType())
				{
					if (f.WindowState == FormWindowState.Minimized)
					{
						f.WindowState = FormWindowState.Normal;
					}
					f.Activate();
					Window.FlashWindowEx(f.Handle, 3);
					return;
				}
			}
			try
			{ frm.Show(); }
			catch (Exception ex)
			{
				Console.WriteLine(ex.ToString());
			}
		}
		#endregion
		#endregion

		#region 最左端按钮组---列表形式
		#region PandaMenu_Click
		private void mnuItem_Quit_Click(object sender, EventArgs e)
		{
			this.Close();
		}
		#region ShowDialog
		/// <summary>
		/// true brings the window back from the tray: it returns to the taskbar and its normal
		/// size. false minimises it and removes it from the taskbar, leaving only the tray icon.
		/// </summary>
		private void ShowDialog(bool IsShow)
		{
			if (IsShow)
			{
				this.BringToFront();
				this.ShowInTaskbar = true;
				if (this.WindowState != FormWindowState.Normal)
					this.WindowState = FormWindowState.Normal;
			}
			else
			{
				if (this.WindowState != FormWindowState.Minimized)
					this.WindowState = FormWindowState.Minimized;
				this.ShowInTaskbar = false;
			}
		}
		#endregion

		#region m_traySmsIcon_MouseDoubleClick  任务栏双击
		/// <summary>
		/// ShowInTaskbar serves as the visible/hidden state, so each left double-click toggles
		/// between them.
		/// </summary>
		private void m_traySmsIcon_MouseDoubleClick(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left)
			{
				if (this.ShowInTaskbar)
				{
					this.ShowDialog(false);
				}
				else
				{
					this.ShowDialog(true);
				}
			}
		}
		#endregion

		private void btnSoftwareSetup_Click(object sender, EventArgs e)
		{
			Form frm = null;
			frm = new selmevio.brireRo.AppForm();
			OpenForm(frm);
		}

		/// <summary>
		/// Wired to the close button: it hides to the tray and shows a balloon instead of closing;
		/// exiting goes through the menus.
		/// </summary>
		private void ndPictureButton1_Click(object sender, EventArgs e)
		{
			this.ShowDialog(false);
			m_traySmsIcon.ShowBalloonTip(1500, Resource.GetInstance().GetString("Main.Label.91PCSuite"), Resource.GetInstance().GetString("Main.IamHere"), ToolTipIcon.Info);
		}
		#endregion

		#region TabButon
		/// <summary>
		/// 按钮选择状态改变
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnMainPage_CheckedChanged(object sender, EventArgs e)
		{
			// The main-page tab shows plMainPage. Every other tab shows plCentre and fills it, but
			// only on the tab becoming checked, because unchecking a tab raises the same event.
			NDTabImageButton btnTab = (NDTabImageButton)sender;
			string sTab = ((string)btnTab.Tag).ToLower();
			if ("mainpage" == sTab)
			{
				this.plCentre.Visible = false;
				this.plMainPage.Visible = true;
				return;
			}
			this.plMainPage.Visible = false;
			this.plCentre.Visible = true;
			if (btnTab.Checked)
			{
				labelTitle.Text = btnTab.TitleText;
				ShowButton(sTab);
			}
		}
		private void ShowButton(string strTag)
		{
			// The tab Tag selects a button set keyed 1 to 10, and each key feeds one fixed slot; a
			// null set leaves the slots unchanged.
			SortedList<int, MainButtonItem> buttons = MainButton.Instance.GetButtons(strTag.ToLower());
			if (buttons != null)
			{
				SetButtonInfo(1, tbtnButton1, buttons);
				SetButtonInfo(2, tbtnButton2, buttons);
				SetButtonInfo(3, tbtnButton3, buttons);
				SetButtonInfo(4, tbtnButton4, buttons);
				SetButtonInfo(5, tbtnButton5, buttons);
				SetButtonInfo(6, tbtnButton6, buttons);
				SetButtonInfo(7, tbtnButton7, buttons);
				SetButtonInfo(8, tbtnButton8, buttons);
				SetButtonInfo(9, tbtnButton9, buttons);
				SetButtonInfo(10, tbtnButton10, buttons);
			}
		}

		/// <summary>
		/// A missing key hides the slot. Otherwise the slot takes the item's image, texts,
		/// visibility and Identifier, and btnFunItem_Click later routes on that Tag.
		/// </summary>
		private void SetButtonInfo(int key, DescribeButton btn, SortedList<int, MainButtonItem> buttons)
		{
			if (buttons.ContainsKey(key))
			{
				MainButtonItem item = buttons[key];
				btn.TitleImage = item.Image;
				btn.TitleText = item.Title;
				btn.Description = item.Description;
				btn.Tag = item.Identifier;
				btn.Visible = item.Visible;
			}
			else
			{
				btn.Visible = false;
			}
		}

		private void ndPictureButton4_Click(object sender, EventArgs e)
		{
			this.WindowState = FormWindowState.Normal;
		}
		#endregion

		#region SetLabel
		private void SetLabel(object sender, object label, string strText)
		{
			((Label)label).Font = new Font("宋体", 10F);
			((Label)label).Text = ((Button)sender).Text + ":" + "\r\n\r\n    " + strText;
		}
		#endregion

		#region 显示主菜单
		private void btnMainMenu_Click(object sender, EventArgs e)
		{
			mnu_Panda.Show(MousePosition.X, MousePosition.Y);
		}

		private void PandaMenu_Click(object sender, EventArgs e)
		{
			// Keys come from the designer Tags of the tray and main menus; unknown keys do
			// nothing.
			string key = (sender as ToolStripMenuItem).Tag.ToString().ToLower();
			switch (key)
			{
				case "menuopendialog":
					this.ShowDialog(true);
					break;
				case "menuautostartup":
					// The item shows Config.ActiveRun, set on each right-click, so assigning the
					// opposite of its check state toggles auto-start.
					Config.ActiveRun = !this.mnuItem_AutoStartup.Checked;
					break;
				case "menuoption":
					btnSystemCheck("option");
					break;
				case "menuupdate":
					btnSystemCheck("checkupdate");
					break;
				case "menuabout":
					btnSystemCheck("about");
					break;
				case "menuexit":
					try
					{
						// Closed first, as Exit closes it on Windows: under Mono Exit raises no FormClosed, and a window sent to the tray has left OpenForms.
						this.Close();
						Application.Exit();
					}
					catch
					{
						this.Close();
					}
					break;
			}
		}
		#endregion

		#region SetTrayMenu  右键弹出菜单
		/// <summary>
		/// Rebuilds a tray submenu from a button set. The items carry the same Identifier tags as
		/// the panel buttons and go through btnFunItem_Click, so they share its connection check.
		/// </summary>
		private void SetTrayMenu(ToolStripMenuItem toolStripMenuItem, SortedList<int, MainButtonItem> buttons, bool bClear)
		{
			if (bClear)
				toolStripMenuItem.DropDownItems.Clear();
			foreach (KeyValuePair<int, MainButtonItem> kvp in buttons)
			{
				MainButtonItem item = kvp.Value;
				ToolStripMenuItem subToolStripMenuItem = new ToolStripMenuItem();
				subToolStripMenuItem.Text = item.Title;
				subToolStripMenuItem.Tag = item.Identifier;
				subToolStripMenuItem.Visible = item.Visible;
				subToolStripMenuItem.Click += new EventHandler(this.btnFunItem_Click);
				toolStripMenuItem.DropDownItems.Add(subToolStripMenuItem);
			}
		}
		/// <summary>
		///  右键弹出菜单
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void m_traySmsIcon_MouseClick(object sender, MouseEventArgs e)
		{
			// Refreshes the auto-start check and all five category submenus on each right-click,
			// so the tray menu reflects the current button sets.
			if (e.Button == MouseButtons.Right)
			{
				this.mnuItem_AutoStartup.Checked = Config.ActiveRun;

				SetTrayMenu(this.mnuItem_Material, MainButton.Instance.GetButtons("material"), true);
				SetTrayMenu(this.mnuItem_Amuse, MainButton.Instance.GetButtons("amuse"), true);
				SetTrayMenu(this.mnuItem_SoftwareApp, MainButton.Instance.GetButtons("softwareapp"), true);
				SetTrayMenu(this.mnuItem_SystemTool, MainButton.Instance.GetButtons("systemtool"), true);
				SetTrayMenu(this.mnuItem_NetworkCentre, MainButton.Instance.GetButtons("networkcentre"), true);
			}
		}
		#endregion
		#endregion

		#region 系统事件单击
		/// <summary>
		/// Handles only the four system keys; any other name is ignored.
		/// </summary>
		private void btnSystemCheck(string name)
		{
			switch (name)
			{
				case "about":
					AboutForm about = new AboutForm();
					this.OpenForm(about);
					break;
				case "checkupdate":
					this.CheckUpdater(true);
					break;
				case "option":
					OptionForm option = new OptionForm();
					this.OpenForm(option);
					break;
				case "checkpcsuite":
					UServerForm UServer = new UServerForm(ComputerInformation.ActiveSyncCorrect, true);
					this.OpenForm(UServer);
					break;
			}
		}

		/// <summary>
		/// Reads the Tag from any of the four clickable control types; other senders pass an empty
		/// key, which btnSystemCheck ignores.
		/// </summary>
		private void btnSystem_Click(object sender, EventArgs e)
		{
			string strTag = string.Empty;
			if (sender.GetType() == typeof(NDImageButton))
			{
				strTag = (sender as NDImageButton).Tag.ToString().ToLower();
			}
			else if (sender.GetType() == typeof(ToolStripMenuItem))
			{
				strTag = (sender as ToolStripMenuItem).Tag.ToString().ToLower();
			}
			else if (sender.GetType() == typeof(ndButton))
			{
				strTag = (sender as ndButton).Tag.ToString().ToLower();
			}
			else if (sender.GetType() == typeof(DescribeButton))
			{
				strTag = (sender as DescribeButton).Tag.ToString().ToLower();
			}
			btnSystemCheck(strTag);
		}
		#endregion

		#region 最小化
		private void MinimumButton_Click(object sender, EventArgs e)
		{
			this.WindowState = FormWindowState.Minimized;
		}
		#endregion
		#region Resize事件
		/// <summary>
		/// Rebuilds the window region from the skin image after each resize, so the non-rectangular
		/// skin shape follows the new size.
		/// </summary>
		private void MainForm_Resize(object sender, EventArgs e)
		{
			selmevio.ndWin32.BitmapRegion.CreateControlRegion(this, this.SkinBackgroundImage);
		}
		#endregion
		#endregion

		#region 错误处理
		/// <summary>
		/// UI-thread crash handler. It stores the exception and starts Feedback.exe with "2" once,
		/// ignores any error while doing so, and then ends the process with exit code 0.
		/// </summary>
		private void OnThreadException(object sender, ThreadExceptionEventArgs e)
		{
			try
			{
				string path = Path.GetTempPath() + "\\Exception.dat";
				// An error while the program closes after the first one keeps the first one's report.
				if (!flag)
					Common.Serialize<Exception>(path, e.Exception);

				// Started by a path with a \ before its name, Feedback.exe would take the folder above for its own under Mono.
				string archer = Path.Combine(Application.StartupPath, "Feedback.exe");
				if (File.Exists(archer) && !flag)
				{
					Process.Start(archer, "2");
					this.flag = true;
				}
			}
			catch
			{ }
			// Environment.Exit follows Application.Exit so the process ends even if other threads
			// or windows would keep it alive.
			Application.Exit();
			Environment.Exit(0);
		}

		/// <summary>
		/// Same flow for exceptions on non-UI threads. The exception object is stored as object,
		/// because it need not derive from Exception.
		/// </summary>
		private void UchandleException(object sender, UnhandledExceptionEventArgs e)
		{
			try
			{
				string path = Path.GetTempPath() + "\\Exception.dat";
				// An error while the program closes after the first one keeps the first one's report.
				if (!flag)
					Common.Serialize<object>(path, e.ExceptionObject);

				// Started by a path with a \ before its name, Feedback.exe would take the folder above for its own under Mono.
				string archer = Path.Combine(Application.StartupPath, "Feedback.exe");
				if (File.Exists(archer) && !flag)
				{
					Process.Start(archer, "2");
					this.flag = true;
				}
			}
			catch
			{ }
			Application.Exit();
			Environment.Exit(0);
		}
		#endregion

		#region 登录用户管理相关方法和事件

		/// <summary>
		/// Login needs a connected device, a correct agent and a known IMEI. An existing cookie for
		/// the IMEI is cleared before the dialog. On OK the scores are fetched, the user panel
		/// shows, and polling slows to every 5 minutes.
		/// </summary>
		private void btnLogin_Click(object sender, EventArgs e)
		{
			if (Device.Instance.IsConnected && Agent.IsCorrect)
			{
				if (!string.IsNullOrEmpty(ResourceDll.Account.CurrentImei))
				{
					int coLen = 1000;
					StringBuilder sbCookie = new StringBuilder(coLen);
					bool result = ResourceDll.ResourceCookie.InternetGetCookie("http://portal.example", ResourceDll.Account.CurrentImei, sbCookie, ref coLen);

					//清空 网页缓存
					if (result)
					{
						ResourceDll.ResourceCookie.InternetSetCookie("http://portal.example", ResourceDll.Account.CurrentImei, "");
					}

					ResShopLoginForm frmLogin = new ResShopLoginForm();
					if (DialogResult.OK == frmLogin.ShowDialog())
					{
						frmLogin.Close();
						isLogin = true;
						ResourceDll.Account.TotolScore = ResourceDll.ResourceCookie.GetUserInfo("http://pc.portal.example/ScoreGetting.aspx?uid={0}", ResourceDll.Account.Uid, "total");
						ResourceDll.Account.Available = ResourceDll.ResourceCookie.GetUserInfo("http://pc.portal.example/ScoreGetting.aspx?uid={0}", ResourceDll.Account.Uid, "available");
						UpdateUI(true);
						this.timerCook.Interval = 300000;
					}
				}
				else
				{
					MessageBox.Show(Resource.GetInstance().GetString("Main.NoImei"),
						Resource.GetInstance().GetString("Message.Title.Info"),
						MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			}
			else
			{
				MessageBox.Show(Resource.GetInstance().GetString("Main.DisConnect")
					, Resource.GetInstance().GetString("Message.Title.Info")
					, MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
		}

		/// <summary>
		/// With no IMEI, the user panel is hidden and polling stops here. While Available is empty
		/// the timer polls every 5 s, after that every 5 minutes.
		/// </summary>
		private void t_tick(object sender, EventArgs e)
		{
			string tmpimei = ResourceDll.Account.CurrentImei;
			int coLen = 1000;
			StringBuilder sbCookie = new StringBuilder(coLen);

			if (string.IsNullOrEmpty(tmpimei))
			{
				UpdateUI(false);
				return;
			}
			if (string.IsNullOrEmpty(ResourceDll.Account.Available))
			{
				this.timerCook.Interval = 5000;
			}
			else
			{
				this.timerCook.Interval = 300000;
			}
			bool result = ResourceDll.ResourceCookie.InternetGetCookie("http://portal.example", tmpimei, sbCookie, ref coLen);
			if (result)
			{
				// The cookie must have exactly 4 '&'-separated parts: part 1 is the login flag,
				// parts 2 and 3 are name=value pairs. "a&islogin=1&nick=Li&uid=42" gives logged
				// in, nickname "Li", uid "42". Other shapes are ignored.
				string[] ary_sbc = sbCookie.ToString().Split('&');
				if (ary_sbc.Length == 4)
				{
					ResourceDll.Account.IsLogin = ary_sbc[1] == "islogin=1" ? true : false;
					ResourceDll.Account.NickName = ary_sbc[2].Split('=')[1];
					ResourceDll.Account.Uid = ary_sbc[3].Split('=')[1];
					ResourceDll.Account.TotolScore = ResourceDll.ResourceCookie.GetUserInfo("http://pc.portal.example/ScoreGetting.aspx?uid={0}", ResourceDll.Account.Uid, "total");
					ResourceDll.Account.Available = ResourceDll.ResourceCookie.GetUserInfo("http://pc.portal.example/ScoreGetting.aspx?uid={0}", ResourceDll.Account.Uid, "available");

					// The logged-in view appears only when the login flag is set and the score
					// fetch returned an available value.
					if (ResourceDll.Account.IsLogin && !string.IsNullOrEmpty(ResourceDll.Account.Available))
					{
						UpdateUI(true);
					}
				}
			}
		}

		/// <summary>
		/// true shows the user panel at (103, 5) with nickname and total score and puts the
		/// available score in its tooltip. false clears the text and shows the login button again.
		/// </summary>
		private void UpdateUI(bool isLogin)
		{
			if (isLogin)
			{
				lblInfo.Text = ResourceDll.Account.NickName + "\r\n" + Resource.GetInstance().GetString("Main.Message.total") + ResourceDll.Account.TotolScore + "\r\n";
				this.btnLogin.Visible = false;
				this.pnlUser.Location = new Point(103, 5);
				this.pnlUser.Visible = true;
		
                this.tipLogin.SetToolTip(this.pnlUser, lblInfo.Text + Resource.GetInstance().GetString("Main.Message.Available") + ResourceDll.Account.Available);
			}
			else
			{
				lblInfo.Text = string.Empty;

				this.pnlUser.Location = new Point(198, 2);
				this.pnlUser.Visible = false;

				this.btnLogin.Visible = true;
			}
		}

		/// <summary>
		/// Clears this phone's login cookie and the second fixed cookie. Only when the first clear
		/// succeeds are the account fields reset and polling set back to 5 s.
		/// </summary>
		private void Logout()
		{
			bool value = ResourceDll.ResourceCookie.InternetSetCookie("http://portal.example", WindowsMobile.DeviceInformation.Serial, "");
			ResourceDll.ResourceCookie.InternetSetCookie("http://portal.example", "6E9FCAD2-B544-4293-94A7-2988387C7D89", "");
			if (value)
			{
				this.isLogin = false;
				ResourceDll.Account.IsLogin = false;
				ResourceDll.Account.Credential = "";
				ResourceDll.Account.NickName = "";
				ResourceDll.Account.TotolScore = "";
				ResourceDll.Account.Available = "";

				this.timerCook.Interval = 5000;
				UpdateUI(false);
			}
		}

		private void btnLogin_MouseEnter(object sender, EventArgs e)
		{

		}

		private void pnlUser_MouseEnter(object sender, EventArgs e)
		{
		}
		#endregion

		/// <summary>
		/// A new menu is built on each click; its items are routed by Name in
		/// ToolStripMenuItem_Click.
		/// </summary>
		private void btnDropDown_Click(object sender, EventArgs e)
		{
			ContextMenuStrip menu = new ContextMenuStrip();

			AddMenuItem(ref menu, "logout", Resource.GetInstance().GetString("Main.Button.LogOut"));
			AddMenuItem(ref menu, "register", Resource.GetInstance().GetString("Main.Button.Register"));
			menu.Show(MousePosition.X, MousePosition.Y);
		}

		private void AddMenuItem(ref ContextMenuStrip menuList, string name, string text)
		{
			ToolStripMenuItem menu = new ToolStripMenuItem();
			menu.Name = name;
			menu.Text = text;

			menu.BackColor = Color.Transparent;
			menu.BackgroundImage = MyPCSuite.MyResourceDLL.GetImage("tsmi");//获取一个ToolStripMenuItem的背景
			menu.BackgroundImageLayout = ImageLayout.Stretch;
			menu.Click += new EventHandler(ToolStripMenuItem_Click);

			menuList.Items.Add(menu);
		}

		private void ToolStripMenuItem_Click(object sender, EventArgs e)
		{
			string name = ((ToolStripMenuItem)sender).Name.ToLower();
			switch (name)
			{
				case "logout":
					this.Logout();
					break;
				case "register":
					PriviZo.SDK.Utility.Common.OpenUrl("http://reg.accounts.example");
					break;
			}
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);

			//lblInfo
			Graphics grfx = e.Graphics;

			// Measures lblInfo up to and including its first line break and places the drop-down
			// arrow just past that width. Text without a break measures empty, so the arrow sits
			// at the label's left edge.
			string strText = lblInfo.Text.Substring(0, lblInfo.Text.IndexOf('\n') + 1);
			SizeF sf = grfx.MeasureString(strText, lblInfo.Font);

			this.btnDropDown.Location = new Point(lblInfo.Location.X + (int)sf.Width, 1);
		}

		private void button1_Click(object sender, EventArgs e)
		{
			// Asks the device to start the socket agent; null is passed because the command needs
			// no arguments.
			Device.Instance.Command.Invoke(WindowsMobile.Function.Socket_RunAgent, null);
		}

		#region Windows Form Designer generated code
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Timer timerSms;
		/// <summary>
		/// The tray icon behind all balloon tips; left double-click toggles the window, right-click
		/// refreshes mnu_PCSuite.
		/// </summary>
		private System.Windows.Forms.NotifyIcon m_traySmsIcon;
		private System.Windows.Forms.ContextMenuStrip mnu_PCSuite;
		private System.Windows.Forms.ToolStripMenuItem mnuItem_OpenDialog;
		private System.Windows.Forms.ToolStripMenuItem mnuItem_AutoStartup;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
		private System.Windows.Forms.ToolStripMenuItem mnuItem_Quit;
		private NDTabImageButton btnMainPage;
		private NDTabPanel plCentre;
		private System.Windows.Forms.Panel plMainPage;
		private System.Windows.Forms.WebBrowser WBNews;
		private NDTabImageButton btnMaterial;
		private NDTabImageButton btnNetworkCentre;
		private NDTabImageButton btnSystemTool;
		private ndPictureButton btn_close;
		private ndPictureButton btn_minimize;
		private System.Windows.Forms.Panel panel1;
		private NDTabImageButton btnAmuse;
		private NDTabImageButton btnSoftwareApp;
		private System.Windows.Forms.PictureBox pbDevicePhoto;
		private NDImageButton ndApplicationButton;
		private NDImageButton ndMyDocumentButton;
		private NDImageButton ndNewSmsButton;
		private System.Windows.Forms.Label labelWelcome;
		private System.Windows.Forms.Label labelPCSuite;
		private System.Windows.Forms.ToolStripMenuItem mnuItem_about;
		private System.Windows.Forms.ContextMenuStrip mnu_Panda;
		private System.Windows.Forms.ToolStripMenuItem MenuOption;
		private System.Windows.Forms.ToolStripMenuItem MenuUpdate;
		private System.Windows.Forms.ToolStripMenuItem MenuLang;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
		private System.Windows.Forms.ToolStripMenuItem MenuHelp;
		private System.Windows.Forms.ToolStripMenuItem MenuAbout;
		private System.Windows.Forms.ToolStripMenuItem MenuExit;
		private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem1;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
		private System.Windows.Forms.ToolStripMenuItem mnuItem_Material;
		private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem3;
		private System.Windows.Forms.ToolStripMenuItem mnuItem_Amuse;
		private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem4;
		private System.Windows.Forms.ToolStripMenuItem mnuItem_SoftwareApp;
		private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem5;
		private System.Windows.Forms.FlowLayoutPanel flowLeft;
		private DescribeButton tbtnButton2;
		private DescribeButton tbtnButton1;
		private DescribeButton tbtnButton3;
		private DescribeButton tbtnButton4;
		private System.Windows.Forms.FlowLayoutPanel flowRight;
		private DescribeButton tbtnButton6;
		private DescribeButton tbtnButton7;
		private DescribeButton tbtnButton8;
		private DescribeButton tbtnButton9;
		private NDImageButton ndPhoneCommunityButton;
		private NDImageButton ndSystemInfoButton;
		private NDImageButton ndContactButton;
		private System.Windows.Forms.PictureBox pictureBox1;
		private System.Windows.Forms.Timer timerShowAdvertisment;
		private NDImageButton btnMainMenu;
		private System.Windows.Forms.WebBrowser wbAdvert;
		private DescribeButton tbtnButton5;
		private DescribeButton tbtnButton10;
		private NDImageButton btnLogin;
		private System.Windows.Forms.ToolTip tipLogin;
		private System.Windows.Forms.Panel pnlUser;
		private System.Windows.Forms.PictureBox picUser;
		private ndPictureButton btnDropDown;
		/// <summary>
		/// Polls the login cookie through t_tick: every 5000 ms at first, then at intervals set by
		/// login, logout and t_tick.
		/// </summary>
		private System.Windows.Forms.Timer timerCook;
		private System.Windows.Forms.Label labelTitle;
		private System.Windows.Forms.ToolStripMenuItem mnuItem_SystemTool;
		private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem6;
		private System.Windows.Forms.ToolStripMenuItem mnuItem_NetworkCentre;
		private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem7;
		private System.Windows.Forms.Label labelDevice;
		private System.Windows.Forms.Label lblInfo;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
				// Mono's NotifyIcon isn't added to the container; left to its finalizer after exit, it raised a crash report.
				m_traySmsIcon.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout. The Tag strings set here are the lower-cased keys that
		/// btnFunItem_Click, PandaMenu_Click and btnMainPage_CheckedChanged switch on. plCentre and
		/// plMainPage share position and size and are swapped by visibility. The close button is
		/// wired to hide to the tray.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
			System.Drawing.StringFormat stringFormat1 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat2 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat3 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat4 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat5 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat6 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat7 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat8 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat9 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat10 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat11 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat12 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat13 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat14 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat15 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat16 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat17 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat18 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat19 = new System.Drawing.StringFormat();
			System.Drawing.StringFormat stringFormat20 = new System.Drawing.StringFormat();
			this.timerSms = new System.Windows.Forms.Timer(this.components);
			this.m_traySmsIcon = new System.Windows.Forms.NotifyIcon(this.components);
			this.mnu_PCSuite = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.mnuItem_OpenDialog = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuItem_AutoStartup = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
			this.mnuItem_Material = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem3 = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuItem_Amuse = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem4 = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuItem_SoftwareApp = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem5 = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuItem_SystemTool = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem6 = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuItem_NetworkCentre = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripMenuItem7 = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuItem_about = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuItem_Quit = new System.Windows.Forms.ToolStripMenuItem();
			this.plCentre = new NDTabPanel();
			this.flowLeft = new System.Windows.Forms.FlowLayoutPanel();
			this.tbtnButton1 = new DescribeButton();
			this.tbtnButton2 = new DescribeButton();
			this.tbtnButton3 = new DescribeButton();
			this.tbtnButton4 = new DescribeButton();
			this.tbtnButton5 = new DescribeButton();
			this.labelTitle = new System.Windows.Forms.Label();
			this.flowRight = new System.Windows.Forms.FlowLayoutPanel();
			this.tbtnButton6 = new DescribeButton();
			this.tbtnButton7 = new DescribeButton();
			this.tbtnButton8 = new DescribeButton();
			this.tbtnButton9 = new DescribeButton();
			this.tbtnButton10 = new DescribeButton();
			this.plMainPage = new System.Windows.Forms.Panel();
			this.labelDevice = new System.Windows.Forms.Label();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			this.labelPCSuite = new System.Windows.Forms.Label();
			this.labelWelcome = new System.Windows.Forms.Label();
			this.pbDevicePhoto = new System.Windows.Forms.PictureBox();
			this.WBNews = new System.Windows.Forms.WebBrowser();
			this.panel1 = new System.Windows.Forms.Panel();
			this.btnMainPage = new NDTabImageButton();
			this.btnSoftwareApp = new NDTabImageButton();
			this.btnSystemTool = new NDTabImageButton();
			this.btnNetworkCentre = new NDTabImageButton();
			this.btnAmuse = new NDTabImageButton();
			this.btnMaterial = new NDTabImageButton();
			this.mnu_Panda = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.MenuOption = new System.Windows.Forms.ToolStripMenuItem();
			this.MenuUpdate = new System.Windows.Forms.ToolStripMenuItem();
			this.MenuLang = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
			this.MenuHelp = new System.Windows.Forms.ToolStripMenuItem();
			this.MenuAbout = new System.Windows.Forms.ToolStripMenuItem();
			this.MenuExit = new System.Windows.Forms.ToolStripMenuItem();
			this.ndContactButton = new NDImageButton();
			this.ndSystemInfoButton = new NDImageButton();
			this.ndPhoneCommunityButton = new NDImageButton();
			this.ndApplicationButton = new NDImageButton();
			this.ndMyDocumentButton = new NDImageButton();
			this.ndNewSmsButton = new NDImageButton();
			this.timerShowAdvertisment = new System.Windows.Forms.Timer(this.components);
			this.btnMainMenu = new NDImageButton();
			this.wbAdvert = new System.Windows.Forms.WebBrowser();
			this.btn_minimize = new ndPictureButton(this.components);
			this.btn_close = new ndPictureButton(this.components);
			this.btnLogin = new NDImageButton();
			this.tipLogin = new System.Windows.Forms.ToolTip(this.components);
			this.pnlUser = new System.Windows.Forms.Panel();
			this.btnDropDown = new ndPictureButton(this.components);
			this.picUser = new System.Windows.Forms.PictureBox();
			this.lblInfo = new System.Windows.Forms.Label();
			this.timerCook = new System.Windows.Forms.Timer(this.components);
			this.mnu_PCSuite.SuspendLayout();
			this.plCentre.SuspendLayout();
			this.flowLeft.SuspendLayout();
			this.flowRight.SuspendLayout();
			this.plMainPage.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.pbDevicePhoto)).BeginInit();
			this.panel1.SuspendLayout();
			this.mnu_Panda.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
			this.pnlUser.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.btnDropDown)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.picUser)).BeginInit();
			this.SuspendLayout();
			// 
			// m_traySmsIcon
			// 
			this.m_traySmsIcon.ContextMenuStrip = this.mnu_PCSuite;
			this.m_traySmsIcon.Icon = ((System.Drawing.Icon)(resources.GetObject("m_traySmsIcon.Icon")));
			this.m_traySmsIcon.Text = "Panda PC Suite";
			this.m_traySmsIcon.Visible = true;
			this.m_traySmsIcon.MouseClick += new System.Windows.Forms.MouseEventHandler(this.m_traySmsIcon_MouseClick);
			this.m_traySmsIcon.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.m_traySmsIcon_MouseDoubleClick);
			// 
			// mnu_PCSuite
			// 
			this.mnu_PCSuite.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.mnuItem_OpenDialog,
			this.mnuItem_AutoStartup,
			this.toolStripSeparator3,
			this.mnuItem_Material,
			this.mnuItem_Amuse,
			this.mnuItem_SoftwareApp,
			this.mnuItem_SystemTool,
			this.mnuItem_NetworkCentre,
			this.toolStripSeparator1,
			this.toolStripMenuItem1,
			this.mnuItem_about,
			this.mnuItem_Quit});
			this.mnu_PCSuite.Name = "mnu_PCSuite";
			this.mnu_PCSuite.Size = new System.Drawing.Size(148, 236);
			// 
			// mnuItem_OpenDialog
			// 
			this.mnuItem_OpenDialog.DoubleClickEnabled = true;
			this.mnuItem_OpenDialog.Name = "mnuItem_OpenDialog";
			this.mnuItem_OpenDialog.Size = new System.Drawing.Size(147, 22);
			this.mnuItem_OpenDialog.Tag = "menuopendialog";
			this.mnuItem_OpenDialog.Text = "#打开(&M)";
			this.mnuItem_OpenDialog.Click += new System.EventHandler(this.PandaMenu_Click);
			// 
			// mnuItem_AutoStartup
			// 
			this.mnuItem_AutoStartup.Name = "mnuItem_AutoStartup";
			this.mnuItem_AutoStartup.Size = new System.Drawing.Size(147, 22);
			this.mnuItem_AutoStartup.Tag = "menuautostartup";
			this.mnuItem_AutoStartup.Text = "#自动启动(&S)";
			this.mnuItem_AutoStartup.Click += new System.EventHandler(this.PandaMenu_Click);
			// 
			// toolStripSeparator3
			// 
			this.toolStripSeparator3.Name = "toolStripSeparator3";
			this.toolStripSeparator3.Size = new System.Drawing.Size(144, 6);
			// 
			// mnuItem_Material
			// 
			this.mnuItem_Material.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.toolStripMenuItem3});
			this.mnuItem_Material.Name = "mnuItem_Material";
			this.mnuItem_Material.Size = new System.Drawing.Size(147, 22);
			this.mnuItem_Material.Text = "#资料中心";
			// 
			// toolStripMenuItem3
			// 
			this.toolStripMenuItem3.Name = "toolStripMenuItem3";
			this.toolStripMenuItem3.Size = new System.Drawing.Size(83, 22);
			this.toolStripMenuItem3.Text = "1";
			// 
			// mnuItem_Amuse
			// 
			this.mnuItem_Amuse.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.toolStripMenuItem4});
			this.mnuItem_Amuse.Name = "mnuItem_Amuse";
			this.mnuItem_Amuse.Size = new System.Drawing.Size(147, 22);
			this.mnuItem_Amuse.Text = "#媒体娱乐";
			// 
			// toolStripMenuItem4
			// 
			this.toolStripMenuItem4.Name = "toolStripMenuItem4";
			this.toolStripMenuItem4.Size = new System.Drawing.Size(83, 22);
			this.toolStripMenuItem4.Text = "2";
			// 
			// mnuItem_SoftwareApp
			// 
			this.mnuItem_SoftwareApp.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.toolStripMenuItem5});
			this.mnuItem_SoftwareApp.Name = "mnuItem_SoftwareApp";
			this.mnuItem_SoftwareApp.Size = new System.Drawing.Size(147, 22);
			this.mnuItem_SoftwareApp.Text = "#软件应用";
			// 
			// toolStripMenuItem5
			// 
			this.toolStripMenuItem5.Name = "toolStripMenuItem5";
			this.toolStripMenuItem5.Size = new System.Drawing.Size(83, 22);
			this.toolStripMenuItem5.Text = "3";
			// 
			// mnuItem_SystemTool
			// 
			this.mnuItem_SystemTool.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.toolStripMenuItem6});
			this.mnuItem_SystemTool.Name = "mnuItem_SystemTool";
			this.mnuItem_SystemTool.Size = new System.Drawing.Size(147, 22);
			this.mnuItem_SystemTool.Text = "#配置信息";
			// 
			// toolStripMenuItem6
			// 
			this.toolStripMenuItem6.Name = "toolStripMenuItem6";
			this.toolStripMenuItem6.Size = new System.Drawing.Size(83, 22);
			this.toolStripMenuItem6.Text = "3";
			// 
			// mnuItem_NetworkCentre
			// 
			this.mnuItem_NetworkCentre.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.toolStripMenuItem7});
			this.mnuItem_NetworkCentre.Name = "mnuItem_NetworkCentre";
			this.mnuItem_NetworkCentre.Size = new System.Drawing.Size(147, 22);
			this.mnuItem_NetworkCentre.Text = "#网络中心";
			// 
			// toolStripMenuItem7
			// 
			this.toolStripMenuItem7.Name = "toolStripMenuItem7";
			this.toolStripMenuItem7.Size = new System.Drawing.Size(83, 22);
			this.toolStripMenuItem7.Text = "3";
			// 
			// toolStripSeparator1
			// 
			this.toolStripSeparator1.Name = "toolStripSeparator1";
			this.toolStripSeparator1.Size = new System.Drawing.Size(144, 6);
			// 
			// toolStripMenuItem1
			// 
			this.toolStripMenuItem1.Name = "toolStripMenuItem1";
			this.toolStripMenuItem1.Size = new System.Drawing.Size(147, 22);
			this.toolStripMenuItem1.Tag = "menuoption";
			this.toolStripMenuItem1.Text = "#选项(&O)";
			this.toolStripMenuItem1.Click += new System.EventHandler(this.PandaMenu_Click);
			// 
			// mnuItem_about
			// 
			this.mnuItem_about.Name = "mnuItem_about";
			this.mnuItem_about.Size = new System.Drawing.Size(147, 22);
			this.mnuItem_about.Tag = "menuabout";
			this.mnuItem_about.Text = "#关于(&A)";
			this.mnuItem_about.Click += new System.EventHandler(this.PandaMenu_Click);
			// 
			// mnuItem_Quit
			// 
			this.mnuItem_Quit.Name = "mnuItem_Quit";
			this.mnuItem_Quit.Size = new System.Drawing.Size(147, 22);
			this.mnuItem_Quit.Tag = "menuexit";
			this.mnuItem_Quit.Text = "#退出(&X)";
			this.mnuItem_Quit.Click += new System.EventHandler(this.PandaMenu_Click);
			// 
			// plCentre
			// 
			this.plCentre.BackColor = System.Drawing.Color.White;
			this.plCentre.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.plCentre.BorderColor = System.Drawing.Color.Red;
			this.plCentre.Controls.Add(this.flowLeft);
			this.plCentre.Controls.Add(this.labelTitle);
			this.plCentre.Controls.Add(this.flowRight);
			this.plCentre.Location = new System.Drawing.Point(105, 105);
			this.plCentre.Name = "plCentre";
			this.plCentre.Size = new System.Drawing.Size(679, 381);
			this.plCentre.TabIndex = 11;
			this.plCentre.TabLocation = new System.Drawing.Rectangle(1, 0, 50, 10);
			// 
			// flowLeft
			// 
			this.flowLeft.BackColor = System.Drawing.Color.White;
			this.flowLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.flowLeft.Controls.Add(this.tbtnButton1);
			this.flowLeft.Controls.Add(this.tbtnButton2);
			this.flowLeft.Controls.Add(this.tbtnButton3);
			this.flowLeft.Controls.Add(this.tbtnButton4);
			this.flowLeft.Controls.Add(this.tbtnButton5);
			this.flowLeft.Location = new System.Drawing.Point(22, 68);
			this.flowLeft.Name = "flowLeft";
			this.flowLeft.Padding = new System.Windows.Forms.Padding(0, 18, 0, 0);
			this.flowLeft.Size = new System.Drawing.Size(325, 313);
			this.flowLeft.TabIndex = 7;
			// 
			// tbtnButton1
			// 
			this.tbtnButton1.BackColor = System.Drawing.Color.White;
			this.tbtnButton1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.tbtnButton1.Description = "";
			stringFormat1.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat1.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat1.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat1.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat1.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton1.DescriptionAlign = stringFormat1;
			this.tbtnButton1.DescriptionColor = System.Drawing.Color.DimGray;
			this.tbtnButton1.DescriptionFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton1.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton1.Location = new System.Drawing.Point(0, 18);
			this.tbtnButton1.Margin = new System.Windows.Forms.Padding(0);
			this.tbtnButton1.MenuVisible = true;
			this.tbtnButton1.Name = "tbtnButton1";
			this.tbtnButton1.Padding = new System.Windows.Forms.Padding(0, 10, 0, 2);
			this.tbtnButton1.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.tbtnButton1.Size = new System.Drawing.Size(300, 50);
			this.tbtnButton1.SkinImageReserveRect = new System.Windows.Forms.Padding(0);
			this.tbtnButton1.SkinMouseDownImage = null;
			this.tbtnButton1.SkinMouseHoverImage = null;
			this.tbtnButton1.SkinNormalImage = null;
			this.tbtnButton1.TabIndex = 101;
			this.tbtnButton1.Tag = "application";
			this.tbtnButton1.TitleColor = System.Drawing.Color.Black;
			this.tbtnButton1.TitleImage = null;
			this.tbtnButton1.TitleText = "Button1";
			stringFormat2.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat2.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat2.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat2.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat2.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton1.TitleTextAlign = stringFormat2;
			this.tbtnButton1.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// tbtnButton2
			// 
			this.tbtnButton2.BackColor = System.Drawing.Color.White;
			this.tbtnButton2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.tbtnButton2.Description = "";
			stringFormat3.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat3.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat3.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat3.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat3.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton2.DescriptionAlign = stringFormat3;
			this.tbtnButton2.DescriptionColor = System.Drawing.Color.DimGray;
			this.tbtnButton2.DescriptionFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton2.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton2.Location = new System.Drawing.Point(0, 68);
			this.tbtnButton2.Margin = new System.Windows.Forms.Padding(0);
			this.tbtnButton2.MenuVisible = true;
			this.tbtnButton2.Name = "tbtnButton2";
			this.tbtnButton2.Padding = new System.Windows.Forms.Padding(0, 10, 0, 2);
			this.tbtnButton2.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.tbtnButton2.Size = new System.Drawing.Size(300, 50);
			this.tbtnButton2.SkinImageReserveRect = new System.Windows.Forms.Padding(0);
			this.tbtnButton2.SkinMouseDownImage = null;
			this.tbtnButton2.SkinMouseHoverImage = null;
			this.tbtnButton2.SkinNormalImage = null;
			this.tbtnButton2.TabIndex = 102;
			this.tbtnButton2.Tag = "process";
			this.tbtnButton2.TitleColor = System.Drawing.Color.Black;
			this.tbtnButton2.TitleImage = null;
			this.tbtnButton2.TitleText = "Button2";
			stringFormat4.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat4.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat4.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat4.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat4.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton2.TitleTextAlign = stringFormat4;
			this.tbtnButton2.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// tbtnButton3
			// 
			this.tbtnButton3.BackColor = System.Drawing.Color.White;
			this.tbtnButton3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.tbtnButton3.Description = "";
			stringFormat5.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat5.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat5.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat5.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat5.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton3.DescriptionAlign = stringFormat5;
			this.tbtnButton3.DescriptionColor = System.Drawing.Color.DimGray;
			this.tbtnButton3.DescriptionFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton3.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton3.Location = new System.Drawing.Point(0, 118);
			this.tbtnButton3.Margin = new System.Windows.Forms.Padding(0);
			this.tbtnButton3.MenuVisible = true;
			this.tbtnButton3.Name = "tbtnButton3";
			this.tbtnButton3.Padding = new System.Windows.Forms.Padding(0, 10, 0, 2);
			this.tbtnButton3.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.tbtnButton3.Size = new System.Drawing.Size(300, 50);
			this.tbtnButton3.SkinImageReserveRect = new System.Windows.Forms.Padding(0);
			this.tbtnButton3.SkinMouseDownImage = null;
			this.tbtnButton3.SkinMouseHoverImage = null;
			this.tbtnButton3.SkinNormalImage = null;
			this.tbtnButton3.TabIndex = 103;
			this.tbtnButton3.Tag = "systeminfo";
			this.tbtnButton3.TitleColor = System.Drawing.Color.Black;
			this.tbtnButton3.TitleImage = null;
			this.tbtnButton3.TitleText = "Button3";
			stringFormat6.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat6.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat6.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat6.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat6.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton3.TitleTextAlign = stringFormat6;
			this.tbtnButton3.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// tbtnButton4
			// 
			this.tbtnButton4.BackColor = System.Drawing.Color.White;
			this.tbtnButton4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.tbtnButton4.Description = "";
			stringFormat7.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat7.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat7.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat7.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat7.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton4.DescriptionAlign = stringFormat7;
			this.tbtnButton4.DescriptionColor = System.Drawing.Color.DimGray;
			this.tbtnButton4.DescriptionFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton4.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton4.Location = new System.Drawing.Point(0, 168);
			this.tbtnButton4.Margin = new System.Windows.Forms.Padding(0);
			this.tbtnButton4.MenuVisible = true;
			this.tbtnButton4.Name = "tbtnButton4";
			this.tbtnButton4.Padding = new System.Windows.Forms.Padding(0, 10, 0, 2);
			this.tbtnButton4.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.tbtnButton4.Size = new System.Drawing.Size(300, 50);
			this.tbtnButton4.SkinImageReserveRect = new System.Windows.Forms.Padding(0);
			this.tbtnButton4.SkinMouseDownImage = null;
			this.tbtnButton4.SkinMouseHoverImage = null;
			this.tbtnButton4.SkinNormalImage = null;
			this.tbtnButton4.TabIndex = 104;
			this.tbtnButton4.Tag = "regedit";
			this.tbtnButton4.TitleColor = System.Drawing.Color.Black;
			this.tbtnButton4.TitleImage = null;
			this.tbtnButton4.TitleText = "Button4";
			stringFormat8.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat8.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat8.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat8.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat8.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton4.TitleTextAlign = stringFormat8;
			this.tbtnButton4.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// tbtnButton5
			// 
			this.tbtnButton5.BackColor = System.Drawing.Color.White;
			this.tbtnButton5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.tbtnButton5.Description = "";
			stringFormat9.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat9.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat9.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat9.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat9.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton5.DescriptionAlign = stringFormat9;
			this.tbtnButton5.DescriptionColor = System.Drawing.Color.DimGray;
			this.tbtnButton5.DescriptionFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton5.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton5.Location = new System.Drawing.Point(0, 218);
			this.tbtnButton5.Margin = new System.Windows.Forms.Padding(0);
			this.tbtnButton5.MenuVisible = true;
			this.tbtnButton5.Name = "tbtnButton5";
			this.tbtnButton5.Padding = new System.Windows.Forms.Padding(0, 10, 0, 2);
			this.tbtnButton5.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.tbtnButton5.Size = new System.Drawing.Size(300, 50);
			this.tbtnButton5.SkinImageReserveRect = new System.Windows.Forms.Padding(0);
			this.tbtnButton5.SkinMouseDownImage = null;
			this.tbtnButton5.SkinMouseHoverImage = null;
			this.tbtnButton5.SkinNormalImage = null;
			this.tbtnButton5.TabIndex = 105;
			this.tbtnButton5.Tag = "oneKeyTransfer";
			this.tbtnButton5.TitleColor = System.Drawing.Color.Black;
			this.tbtnButton5.TitleImage = null;
			this.tbtnButton5.TitleText = "Button5";
			stringFormat10.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat10.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat10.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat10.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat10.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton5.TitleTextAlign = stringFormat10;
			this.tbtnButton5.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// labelTitle
			// 
			this.labelTitle.AutoSize = true;
			this.labelTitle.BackColor = System.Drawing.Color.Transparent;
			this.labelTitle.Font = new System.Drawing.Font("宋体", 21.75F, System.Drawing.FontStyle.Bold);
			this.labelTitle.ForeColor = System.Drawing.Color.Black;
			this.labelTitle.Location = new System.Drawing.Point(24, 18);
			this.labelTitle.Name = "labelTitle";
			this.labelTitle.Size = new System.Drawing.Size(73, 29);
			this.labelTitle.TabIndex = 13;
			this.labelTitle.Text = "标题";
			// 
			// flowRight
			// 
			this.flowRight.BackColor = System.Drawing.Color.White;
			this.flowRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.flowRight.Controls.Add(this.tbtnButton6);
			this.flowRight.Controls.Add(this.tbtnButton7);
			this.flowRight.Controls.Add(this.tbtnButton8);
			this.flowRight.Controls.Add(this.tbtnButton9);
			this.flowRight.Controls.Add(this.tbtnButton10);
			this.flowRight.Location = new System.Drawing.Point(354, 68);
			this.flowRight.Name = "flowRight";
			this.flowRight.Padding = new System.Windows.Forms.Padding(0, 18, 0, 0);
			this.flowRight.Size = new System.Drawing.Size(325, 313);
			this.flowRight.TabIndex = 8;
			// 
			// tbtnButton6
			// 
			this.tbtnButton6.BackColor = System.Drawing.Color.White;
			this.tbtnButton6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.tbtnButton6.Description = "";
			stringFormat11.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat11.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat11.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat11.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat11.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton6.DescriptionAlign = stringFormat11;
			this.tbtnButton6.DescriptionColor = System.Drawing.Color.DimGray;
			this.tbtnButton6.DescriptionFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton6.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton6.Location = new System.Drawing.Point(0, 18);
			this.tbtnButton6.Margin = new System.Windows.Forms.Padding(0);
			this.tbtnButton6.MenuVisible = true;
			this.tbtnButton6.Name = "tbtnButton6";
			this.tbtnButton6.Padding = new System.Windows.Forms.Padding(0, 10, 0, 2);
			this.tbtnButton6.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.tbtnButton6.Size = new System.Drawing.Size(300, 50);
			this.tbtnButton6.SkinImageReserveRect = new System.Windows.Forms.Padding(0);
			this.tbtnButton6.SkinMouseDownImage = null;
			this.tbtnButton6.SkinMouseHoverImage = null;
			this.tbtnButton6.SkinNormalImage = null;
			this.tbtnButton6.TabIndex = 106;
			this.tbtnButton6.Tag = "backup";
			this.tbtnButton6.TitleColor = System.Drawing.Color.Black;
			this.tbtnButton6.TitleImage = null;
			this.tbtnButton6.TitleText = "Button6";
			stringFormat12.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat12.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat12.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat12.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat12.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton6.TitleTextAlign = stringFormat12;
			this.tbtnButton6.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// tbtnButton7
			// 
			this.tbtnButton7.BackColor = System.Drawing.Color.White;
			this.tbtnButton7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.tbtnButton7.Description = "";
			stringFormat13.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat13.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat13.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat13.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat13.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton7.DescriptionAlign = stringFormat13;
			this.tbtnButton7.DescriptionColor = System.Drawing.Color.DimGray;
			this.tbtnButton7.DescriptionFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton7.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton7.Location = new System.Drawing.Point(0, 68);
			this.tbtnButton7.Margin = new System.Windows.Forms.Padding(0);
			this.tbtnButton7.MenuVisible = true;
			this.tbtnButton7.Name = "tbtnButton7";
			this.tbtnButton7.Padding = new System.Windows.Forms.Padding(0, 10, 0, 2);
			this.tbtnButton7.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.tbtnButton7.Size = new System.Drawing.Size(300, 50);
			this.tbtnButton7.SkinImageReserveRect = new System.Windows.Forms.Padding(0);
			this.tbtnButton7.SkinMouseDownImage = null;
			this.tbtnButton7.SkinMouseHoverImage = null;
			this.tbtnButton7.SkinNormalImage = null;
			this.tbtnButton7.TabIndex = 107;
			this.tbtnButton7.Tag = "restore";
			this.tbtnButton7.TitleColor = System.Drawing.Color.Black;
			this.tbtnButton7.TitleImage = null;
			this.tbtnButton7.TitleText = "Button7";
			stringFormat14.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat14.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat14.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat14.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat14.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton7.TitleTextAlign = stringFormat14;
			this.tbtnButton7.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// tbtnButton8
			// 
			this.tbtnButton8.BackColor = System.Drawing.Color.White;
			this.tbtnButton8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.tbtnButton8.Description = "";
			stringFormat15.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat15.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat15.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat15.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat15.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton8.DescriptionAlign = stringFormat15;
			this.tbtnButton8.DescriptionColor = System.Drawing.Color.DimGray;
			this.tbtnButton8.DescriptionFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton8.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton8.Location = new System.Drawing.Point(0, 118);
			this.tbtnButton8.Margin = new System.Windows.Forms.Padding(0);
			this.tbtnButton8.MenuVisible = true;
			this.tbtnButton8.Name = "tbtnButton8";
			this.tbtnButton8.Padding = new System.Windows.Forms.Padding(0, 10, 0, 2);
			this.tbtnButton8.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.tbtnButton8.Size = new System.Drawing.Size(300, 50);
			this.tbtnButton8.SkinImageReserveRect = new System.Windows.Forms.Padding(0);
			this.tbtnButton8.SkinMouseDownImage = null;
			this.tbtnButton8.SkinMouseHoverImage = null;
			this.tbtnButton8.SkinNormalImage = null;
			this.tbtnButton8.TabIndex = 108;
			this.tbtnButton8.Tag = "location";
			this.tbtnButton8.TitleColor = System.Drawing.Color.Black;
			this.tbtnButton8.TitleImage = null;
			this.tbtnButton8.TitleText = "Button8";
			stringFormat16.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat16.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat16.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat16.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat16.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton8.TitleTextAlign = stringFormat16;
			this.tbtnButton8.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// tbtnButton9
			// 
			this.tbtnButton9.BackColor = System.Drawing.Color.White;
			this.tbtnButton9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.tbtnButton9.Description = "";
			stringFormat17.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat17.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat17.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat17.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat17.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton9.DescriptionAlign = stringFormat17;
			this.tbtnButton9.DescriptionColor = System.Drawing.Color.DimGray;
			this.tbtnButton9.DescriptionFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton9.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.tbtnButton9.Location = new System.Drawing.Point(0, 168);
			this.tbtnButton9.Margin = new System.Windows.Forms.Padding(0);
			this.tbtnButton9.MenuVisible = true;
			this.tbtnButton9.Name = "tbtnButton9";
			this.tbtnButton9.Padding = new System.Windows.Forms.Padding(0, 10, 0, 2);
			this.tbtnButton9.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.tbtnButton9.Size = new System.Drawing.Size(300, 50);
			this.tbtnButton9.SkinImageReserveRect = new System.Windows.Forms.Padding(0);
			this.tbtnButton9.SkinMouseDownImage = null;
			this.tbtnButton9.SkinMouseHoverImage = null;
			this.tbtnButton9.SkinNormalImage = null;
			this.tbtnButton9.TabIndex = 109;
			this.tbtnButton9.Tag = "poweroff";
			this.tbtnButton9.TitleColor = System.Drawing.Color.Black;
			this.tbtnButton9.TitleImage = null;
			this.tbtnButton9.TitleText = "Button9";
			stringFormat18.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat18.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat18.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat18.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat18.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton9.TitleTextAlign = stringFormat18;
			this.tbtnButton9.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// tbtnButton10
			// 
			this.tbtnButton10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.tbtnButton10.Description = "";
			stringFormat19.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat19.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat19.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat19.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat19.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton10.DescriptionAlign = stringFormat19;
			this.tbtnButton10.DescriptionColor = System.Drawing.Color.DimGray;
			this.tbtnButton10.DescriptionFont = new System.Drawing.Font("宋体", 11F, System.Drawing.FontStyle.Bold);
			this.tbtnButton10.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Bold);
			this.tbtnButton10.Location = new System.Drawing.Point(3, 221);
			this.tbtnButton10.MenuVisible = true;
			this.tbtnButton10.Name = "tbtnButton10";
			this.tbtnButton10.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.tbtnButton10.Size = new System.Drawing.Size(300, 50);
			this.tbtnButton10.SkinImageReserveRect = new System.Windows.Forms.Padding(0);
			this.tbtnButton10.SkinMouseDownImage = null;
			this.tbtnButton10.SkinMouseHoverImage = null;
			this.tbtnButton10.SkinNormalImage = null;
			this.tbtnButton10.TabIndex = 110;
			this.tbtnButton10.Tag = "webBackup";
			this.tbtnButton10.TitleColor = System.Drawing.Color.Black;
			this.tbtnButton10.TitleImage = null;
			this.tbtnButton10.TitleText = "Button10";
			stringFormat20.Alignment = System.Drawing.StringAlignment.Near;
			stringFormat20.FormatFlags = System.Drawing.StringFormatFlags.NoClip;
			stringFormat20.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			stringFormat20.LineAlignment = System.Drawing.StringAlignment.Center;
			stringFormat20.Trimming = System.Drawing.StringTrimming.Character;
			this.tbtnButton10.TitleTextAlign = stringFormat20;
			this.tbtnButton10.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// plMainPage
			// 
			this.plMainPage.BackColor = System.Drawing.Color.White;
			this.plMainPage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.plMainPage.Controls.Add(this.labelDevice);
			this.plMainPage.Controls.Add(this.pictureBox1);
			this.plMainPage.Controls.Add(this.labelPCSuite);
			this.plMainPage.Controls.Add(this.labelWelcome);
			this.plMainPage.Controls.Add(this.pbDevicePhoto);
			this.plMainPage.Controls.Add(this.WBNews);
			this.plMainPage.Location = new System.Drawing.Point(105, 105);
			this.plMainPage.Name = "plMainPage";
			this.plMainPage.Size = new System.Drawing.Size(679, 381);
			this.plMainPage.TabIndex = 0;
			// 
			// labelDevice
			// 
			this.labelDevice.BackColor = System.Drawing.Color.Transparent;
			this.labelDevice.Font = new System.Drawing.Font("宋体", 10.5F, System.Drawing.FontStyle.Bold);
			this.labelDevice.ForeColor = System.Drawing.SystemColors.GrayText;
			this.labelDevice.Location = new System.Drawing.Point(3, 336);
			this.labelDevice.Name = "labelDevice";
			this.labelDevice.Size = new System.Drawing.Size(186, 44);
			this.labelDevice.TabIndex = 12;
			this.labelDevice.Text = "未连接";
			this.labelDevice.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// pictureBox1
			// 
			this.pictureBox1.BackColor = System.Drawing.Color.Transparent;
			this.pictureBox1.Location = new System.Drawing.Point(12, 11);
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.Size = new System.Drawing.Size(166, 30);
			this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.pictureBox1.TabIndex = 11;
			this.pictureBox1.TabStop = false;
			// 
			// labelPCSuite
			// 
			this.labelPCSuite.AutoSize = true;
			this.labelPCSuite.BackColor = System.Drawing.Color.Transparent;
			this.labelPCSuite.Font = new System.Drawing.Font("宋体", 15F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.labelPCSuite.ForeColor = System.Drawing.Color.Gray;
			this.labelPCSuite.Location = new System.Drawing.Point(190, 180);
			this.labelPCSuite.Name = "labelPCSuite";
			this.labelPCSuite.Size = new System.Drawing.Size(109, 20);
			this.labelPCSuite.TabIndex = 9;
			this.labelPCSuite.Text = "手机助手";
			this.labelPCSuite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// labelWelcome
			// 
			this.labelWelcome.AutoSize = true;
			this.labelWelcome.BackColor = System.Drawing.Color.Transparent;
			this.labelWelcome.Font = new System.Drawing.Font("宋体", 26.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.labelWelcome.ForeColor = System.Drawing.Color.Gray;
			this.labelWelcome.Location = new System.Drawing.Point(177, 120);
			this.labelWelcome.Name = "labelWelcome";
			this.labelWelcome.Size = new System.Drawing.Size(155, 35);
			this.labelWelcome.TabIndex = 8;
			this.labelWelcome.Text = "欢迎使用";
			this.labelWelcome.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// pbDevicePhoto
			// 
			this.pbDevicePhoto.BackColor = System.Drawing.Color.White;
			this.pbDevicePhoto.Image = ((System.Drawing.Image)(resources.GetObject("pbDevicePhoto.Image")));
			this.pbDevicePhoto.Location = new System.Drawing.Point(40, 53);
			this.pbDevicePhoto.Name = "pbDevicePhoto";
			this.pbDevicePhoto.Size = new System.Drawing.Size(112, 282);
			this.pbDevicePhoto.TabIndex = 7;
			this.pbDevicePhoto.TabStop = false;
			// 
			// WBNews
			// 
			this.WBNews.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.WBNews.Location = new System.Drawing.Point(372, 3);
			this.WBNews.MinimumSize = new System.Drawing.Size(20, 20);
			this.WBNews.Name = "WBNews";
			this.WBNews.ScrollBarsEnabled = false;
			this.WBNews.Size = new System.Drawing.Size(300, 377);
			this.WBNews.TabIndex = 2;
			this.WBNews.Url = new System.Uri("", System.UriKind.Relative);
			// 
			// panel1
			// 
			this.panel1.BackColor = System.Drawing.Color.Transparent;
			this.panel1.Controls.Add(this.btnMainPage);
			this.panel1.Controls.Add(this.btnSoftwareApp);
			this.panel1.Controls.Add(this.btnSystemTool);
			this.panel1.Controls.Add(this.btnNetworkCentre);
			this.panel1.Controls.Add(this.btnAmuse);
			this.panel1.Controls.Add(this.btnMaterial);
			this.panel1.Location = new System.Drawing.Point(94, 50);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(700, 46);
			this.panel1.TabIndex = 34;
			this.panel1.Tag = "btnMainPage";
			// 
			// btnMainPage
			// 
			this.btnMainPage.BackColor = System.Drawing.SystemColors.Control;
			this.btnMainPage.Checked = false;
			this.btnMainPage.Cursor = System.Windows.Forms.Cursors.Hand;
			this.btnMainPage.ForeColor = System.Drawing.Color.White;
			this.btnMainPage.Location = new System.Drawing.Point(16, 2);
			this.btnMainPage.Name = "btnMainPage";
			this.btnMainPage.OnCheckTitleColor = System.Drawing.Color.White;
			this.btnMainPage.OnUnCheckTitleColor = System.Drawing.Color.White;
			this.btnMainPage.Size = new System.Drawing.Size(106, 41);
			this.btnMainPage.SkinBackImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton;
			this.btnMainPage.SkinCheckedImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_C;
			this.btnMainPage.SkinMouseDownImage = null;
			this.btnMainPage.SkinMouseHoverImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_h;
			this.btnMainPage.TabIndex = 7;
			this.btnMainPage.Tag = "mainpage";
			this.btnMainPage.TitleText = "#开始页面";
			this.btnMainPage.TitleTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.btnMainPage.CheckedChanged += new System.EventHandler(this.btnMainPage_CheckedChanged);
			// 
			// btnSoftwareApp
			// 
			this.btnSoftwareApp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnSoftwareApp.Checked = false;
			this.btnSoftwareApp.Cursor = System.Windows.Forms.Cursors.Hand;
			this.btnSoftwareApp.ForeColor = System.Drawing.Color.White;
			this.btnSoftwareApp.Location = new System.Drawing.Point(340, 2);
			this.btnSoftwareApp.Name = "btnSoftwareApp";
			this.btnSoftwareApp.OnCheckTitleColor = System.Drawing.Color.White;
			this.btnSoftwareApp.OnUnCheckTitleColor = System.Drawing.Color.White;
			this.btnSoftwareApp.Size = new System.Drawing.Size(106, 41);
			this.btnSoftwareApp.SkinBackImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton;
			this.btnSoftwareApp.SkinCheckedImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_C;
			this.btnSoftwareApp.SkinMouseDownImage = null;
			this.btnSoftwareApp.SkinMouseHoverImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_h;
			this.btnSoftwareApp.TabIndex = 13;
			this.btnSoftwareApp.Tag = "softwareapp";
			this.btnSoftwareApp.TitleText = "#软件应用";
			this.btnSoftwareApp.TitleTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.btnSoftwareApp.CheckedChanged += new System.EventHandler(this.btnMainPage_CheckedChanged);
			// 
			// btnSystemTool
			// 
			this.btnSystemTool.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnSystemTool.Checked = false;
			this.btnSystemTool.Cursor = System.Windows.Forms.Cursors.Hand;
			this.btnSystemTool.ForeColor = System.Drawing.Color.White;
			this.btnSystemTool.Location = new System.Drawing.Point(448, 2);
			this.btnSystemTool.Name = "btnSystemTool";
			this.btnSystemTool.OnCheckTitleColor = System.Drawing.Color.White;
			this.btnSystemTool.OnUnCheckTitleColor = System.Drawing.Color.White;
			this.btnSystemTool.Size = new System.Drawing.Size(106, 41);
			this.btnSystemTool.SkinBackImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton;
			this.btnSystemTool.SkinCheckedImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_C;
			this.btnSystemTool.SkinMouseDownImage = null;
			this.btnSystemTool.SkinMouseHoverImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_h;
			this.btnSystemTool.TabIndex = 11;
			this.btnSystemTool.Tag = "systemtool";
			this.btnSystemTool.TitleText = "#配置信息";
			this.btnSystemTool.TitleTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.btnSystemTool.CheckedChanged += new System.EventHandler(this.btnMainPage_CheckedChanged);
			// 
			// btnNetworkCentre
			// 
			this.btnNetworkCentre.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnNetworkCentre.Checked = false;
			this.btnNetworkCentre.Cursor = System.Windows.Forms.Cursors.Hand;
			this.btnNetworkCentre.ForeColor = System.Drawing.Color.White;
			this.btnNetworkCentre.Location = new System.Drawing.Point(556, 2);
			this.btnNetworkCentre.Name = "btnNetworkCentre";
			this.btnNetworkCentre.OnCheckTitleColor = System.Drawing.Color.White;
			this.btnNetworkCentre.OnUnCheckTitleColor = System.Drawing.Color.White;
			this.btnNetworkCentre.Size = new System.Drawing.Size(106, 41);
			this.btnNetworkCentre.SkinBackImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton;
			this.btnNetworkCentre.SkinCheckedImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_C;
			this.btnNetworkCentre.SkinMouseDownImage = null;
			this.btnNetworkCentre.SkinMouseHoverImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_h;
			this.btnNetworkCentre.TabIndex = 12;
			this.btnNetworkCentre.Tag = "networkcentre";
			this.btnNetworkCentre.TitleText = "#网络中心";
			this.btnNetworkCentre.TitleTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.btnNetworkCentre.CheckedChanged += new System.EventHandler(this.btnMainPage_CheckedChanged);
			// 
			// btnAmuse
			// 
			this.btnAmuse.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnAmuse.BackColor = System.Drawing.Color.Transparent;
			this.btnAmuse.Checked = false;
			this.btnAmuse.Cursor = System.Windows.Forms.Cursors.Hand;
			this.btnAmuse.ForeColor = System.Drawing.Color.White;
			this.btnAmuse.Location = new System.Drawing.Point(232, 2);
			this.btnAmuse.Name = "btnAmuse";
			this.btnAmuse.OnCheckTitleColor = System.Drawing.Color.White;
			this.btnAmuse.OnUnCheckTitleColor = System.Drawing.Color.White;
			this.btnAmuse.Size = new System.Drawing.Size(106, 41);
			this.btnAmuse.SkinBackImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton;
			this.btnAmuse.SkinCheckedImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_C;
			this.btnAmuse.SkinMouseDownImage = null;
			this.btnAmuse.SkinMouseHoverImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_h;
			this.btnAmuse.TabIndex = 13;
			this.btnAmuse.Tag = "amuse";
			this.btnAmuse.TitleText = "#媒体娱乐";
			this.btnAmuse.TitleTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.btnAmuse.CheckedChanged += new System.EventHandler(this.btnMainPage_CheckedChanged);
			// 
			// btnMaterial
			// 
			this.btnMaterial.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnMaterial.Checked = false;
			this.btnMaterial.Cursor = System.Windows.Forms.Cursors.Hand;
			this.btnMaterial.ForeColor = System.Drawing.Color.White;
			this.btnMaterial.Location = new System.Drawing.Point(124, 2);
			this.btnMaterial.Name = "btnMaterial";
			this.btnMaterial.OnCheckTitleColor = System.Drawing.Color.White;
			this.btnMaterial.OnUnCheckTitleColor = System.Drawing.Color.White;
			this.btnMaterial.Size = new System.Drawing.Size(106, 41);
			this.btnMaterial.SkinBackImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton;
			this.btnMaterial.SkinCheckedImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_C;
			this.btnMaterial.SkinMouseDownImage = null;
			this.btnMaterial.SkinMouseHoverImage = selmevio.iPhone.PcSuite.Properties.Resources.TabButton_h;
			this.btnMaterial.TabIndex = 10;
			this.btnMaterial.Tag = "material";
			this.btnMaterial.TitleText = "#资料中心";
			this.btnMaterial.TitleTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.btnMaterial.CheckedChanged += new System.EventHandler(this.btnMainPage_CheckedChanged);
			// 
			// mnu_Panda
			// 
			this.mnu_Panda.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.MenuOption,
			this.MenuUpdate,
			this.MenuLang,
			this.toolStripSeparator2,
			this.MenuHelp,
			this.MenuAbout,
			this.MenuExit});
			this.mnu_Panda.Name = "mnu_Panda";
			this.mnu_Panda.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
			this.mnu_Panda.Size = new System.Drawing.Size(171, 142);
			// 
			// MenuOption
			// 
			this.MenuOption.Name = "MenuOption";
			this.MenuOption.Size = new System.Drawing.Size(170, 22);
			this.MenuOption.Tag = "menuoption";
			this.MenuOption.Text = "#选项";
			this.MenuOption.Click += new System.EventHandler(this.PandaMenu_Click);
			// 
			// MenuUpdate
			// 
			this.MenuUpdate.Name = "MenuUpdate";
			this.MenuUpdate.Size = new System.Drawing.Size(170, 22);
			this.MenuUpdate.Tag = "menuupdate";
			this.MenuUpdate.Text = "#检查更新";
			this.MenuUpdate.Click += new System.EventHandler(this.PandaMenu_Click);
			// 
			// MenuLang
			// 
			this.MenuLang.Name = "MenuLang";
			this.MenuLang.Size = new System.Drawing.Size(170, 22);
			this.MenuLang.Tag = "menulang";
			this.MenuLang.Text = "#设置语言";
			this.MenuLang.Click += new System.EventHandler(this.PandaMenu_Click);
			// 
			// toolStripSeparator2
			// 
			this.toolStripSeparator2.Name = "toolStripSeparator2";
			this.toolStripSeparator2.Size = new System.Drawing.Size(167, 6);
			// 
			// MenuHelp
			// 
			this.MenuHelp.Enabled = false;
			this.MenuHelp.Name = "MenuHelp";
			this.MenuHelp.Size = new System.Drawing.Size(170, 22);
			this.MenuHelp.Tag = "menuhelp";
			this.MenuHelp.Text = "#帮助";
			this.MenuHelp.Click += new System.EventHandler(this.PandaMenu_Click);
			// 
			// MenuAbout
			// 
			this.MenuAbout.Name = "MenuAbout";
			this.MenuAbout.Size = new System.Drawing.Size(170, 22);
			this.MenuAbout.Tag = "menuabout";
			this.MenuAbout.Text = "#关于手机助手";
			this.MenuAbout.Click += new System.EventHandler(this.PandaMenu_Click);
			// 
			// MenuExit
			// 
			this.MenuExit.Name = "MenuExit";
			this.MenuExit.Size = new System.Drawing.Size(170, 22);
			this.MenuExit.Tag = "menuexit";
			this.MenuExit.Text = "#退出";
			this.MenuExit.Click += new System.EventHandler(this.PandaMenu_Click);
			// 
			// ndContactButton
			// 
			this.ndContactButton.BackColor = System.Drawing.Color.Transparent;
			this.ndContactButton.BackgroundColorOnMonseHover = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
			this.ndContactButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.ndContactButton.BorderColor = System.Drawing.Color.Empty;
			this.ndContactButton.BorderWidth = 0;
			this.ndContactButton.Cursor = System.Windows.Forms.Cursors.Hand;
			this.ndContactButton.ForeColor = System.Drawing.Color.White;
			this.ndContactButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
			this.ndContactButton.ImageInactive = null;
			this.ndContactButton.ImageMouseDown = null;
			this.ndContactButton.ImageMouseHover = ((System.Drawing.Image)(resources.GetObject("ndContactButton.ImageMouseHover")));
			this.ndContactButton.ImageNormal = null;
			this.ndContactButton.IsGradient = false;
			this.ndContactButton.Location = new System.Drawing.Point(6, 290);
			this.ndContactButton.MenuVisible = true;
			this.ndContactButton.Name = "ndContactButton";
			this.ndContactButton.OffsetPressedContent = false;
			this.ndContactButton.Padding = new System.Windows.Forms.Padding(0, 7, 0, 5);
			this.ndContactButton.Size = new System.Drawing.Size(89, 67);
			this.ndContactButton.StretchImage = false;
			this.ndContactButton.TabIndex = 43;
			this.ndContactButton.Tag = "contact";
			this.ndContactButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.ndContactButton.Title = "";
			this.ndContactButton.TitleIcon = null;
			this.ndContactButton.UseVisualStyleBackColor = false;
			this.ndContactButton.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// ndSystemInfoButton
			// 
			this.ndSystemInfoButton.BackColor = System.Drawing.Color.Transparent;
			this.ndSystemInfoButton.BackgroundColorOnMonseHover = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
			this.ndSystemInfoButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.ndSystemInfoButton.BorderColor = System.Drawing.Color.Empty;
			this.ndSystemInfoButton.BorderWidth = 0;
			this.ndSystemInfoButton.Cursor = System.Windows.Forms.Cursors.Hand;
			this.ndSystemInfoButton.ForeColor = System.Drawing.Color.White;
			this.ndSystemInfoButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
			this.ndSystemInfoButton.ImageInactive = null;
			this.ndSystemInfoButton.ImageMouseDown = null;
			this.ndSystemInfoButton.ImageMouseHover = ((System.Drawing.Image)(resources.GetObject("ndSystemInfoButton.ImageMouseHover")));
			this.ndSystemInfoButton.ImageNormal = null;
			this.ndSystemInfoButton.IsGradient = false;
			this.ndSystemInfoButton.Location = new System.Drawing.Point(6, 420);
			this.ndSystemInfoButton.MenuVisible = true;
			this.ndSystemInfoButton.Name = "ndSystemInfoButton";
			this.ndSystemInfoButton.OffsetPressedContent = false;
			this.ndSystemInfoButton.Padding = new System.Windows.Forms.Padding(0, 7, 0, 5);
			this.ndSystemInfoButton.Size = new System.Drawing.Size(89, 67);
			this.ndSystemInfoButton.StretchImage = false;
			this.ndSystemInfoButton.TabIndex = 42;
			this.ndSystemInfoButton.Tag = "systeminfo";
			this.ndSystemInfoButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.ndSystemInfoButton.Title = "";
			this.ndSystemInfoButton.TitleIcon = null;
			this.ndSystemInfoButton.UseVisualStyleBackColor = false;
			this.ndSystemInfoButton.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// ndPhoneCommunityButton
			// 
			this.ndPhoneCommunityButton.BackColor = System.Drawing.Color.Transparent;
			this.ndPhoneCommunityButton.BackgroundColorOnMonseHover = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
			this.ndPhoneCommunityButton.BorderColor = System.Drawing.Color.Empty;
			this.ndPhoneCommunityButton.BorderWidth = 0;
			this.ndPhoneCommunityButton.Cursor = System.Windows.Forms.Cursors.Hand;
			this.ndPhoneCommunityButton.ForeColor = System.Drawing.Color.White;
			this.ndPhoneCommunityButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
			this.ndPhoneCommunityButton.ImageInactive = null;
			this.ndPhoneCommunityButton.ImageMouseDown = null;
			this.ndPhoneCommunityButton.ImageMouseHover = ((System.Drawing.Image)(resources.GetObject("ndPhoneCommunityButton.ImageMouseHover")));
			this.ndPhoneCommunityButton.ImageNormal = null;
			this.ndPhoneCommunityButton.IsGradient = false;
			this.ndPhoneCommunityButton.Location = new System.Drawing.Point(6, 160);
			this.ndPhoneCommunityButton.MenuVisible = true;
			this.ndPhoneCommunityButton.Name = "ndPhoneCommunityButton";
			this.ndPhoneCommunityButton.OffsetPressedContent = false;
			this.ndPhoneCommunityButton.Padding = new System.Windows.Forms.Padding(0, 7, 0, 5);
			this.ndPhoneCommunityButton.Size = new System.Drawing.Size(89, 67);
			this.ndPhoneCommunityButton.StretchImage = false;
			this.ndPhoneCommunityButton.TabIndex = 36;
			this.ndPhoneCommunityButton.Tag = "NetworkCommunity";
			this.ndPhoneCommunityButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.ndPhoneCommunityButton.Title = "";
			this.ndPhoneCommunityButton.TitleIcon = null;
			this.ndPhoneCommunityButton.UseVisualStyleBackColor = false;
			this.ndPhoneCommunityButton.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// ndApplicationButton
			// 
			this.ndApplicationButton.BackColor = System.Drawing.Color.Transparent;
			this.ndApplicationButton.BackgroundColorOnMonseHover = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
			this.ndApplicationButton.BorderColor = System.Drawing.Color.Empty;
			this.ndApplicationButton.BorderWidth = 0;
			this.ndApplicationButton.Cursor = System.Windows.Forms.Cursors.Hand;
			this.ndApplicationButton.ForeColor = System.Drawing.Color.White;
			this.ndApplicationButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
			this.ndApplicationButton.ImageInactive = null;
			this.ndApplicationButton.ImageMouseDown = null;
			this.ndApplicationButton.ImageMouseHover = ((System.Drawing.Image)(resources.GetObject("ndApplicationButton.ImageMouseHover")));
			this.ndApplicationButton.ImageNormal = null;
			this.ndApplicationButton.IsGradient = false;
			this.ndApplicationButton.Location = new System.Drawing.Point(6, 95);
			this.ndApplicationButton.MenuVisible = true;
			this.ndApplicationButton.Name = "ndApplicationButton";
			this.ndApplicationButton.OffsetPressedContent = false;
			this.ndApplicationButton.Padding = new System.Windows.Forms.Padding(0, 7, 0, 5);
			this.ndApplicationButton.Size = new System.Drawing.Size(89, 67);
			this.ndApplicationButton.StretchImage = false;
			this.ndApplicationButton.TabIndex = 36;
			this.ndApplicationButton.Tag = "application";
			this.ndApplicationButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.ndApplicationButton.Title = "";
			this.ndApplicationButton.TitleIcon = null;
			this.ndApplicationButton.UseVisualStyleBackColor = false;
			this.ndApplicationButton.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// ndMyDocumentButton
			// 
			this.ndMyDocumentButton.BackColor = System.Drawing.Color.Transparent;
			this.ndMyDocumentButton.BackgroundColorOnMonseHover = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
			this.ndMyDocumentButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.ndMyDocumentButton.BorderColor = System.Drawing.Color.Empty;
			this.ndMyDocumentButton.BorderWidth = 0;
			this.ndMyDocumentButton.Cursor = System.Windows.Forms.Cursors.Hand;
			this.ndMyDocumentButton.ForeColor = System.Drawing.Color.White;
			this.ndMyDocumentButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
			this.ndMyDocumentButton.ImageInactive = null;
			this.ndMyDocumentButton.ImageMouseDown = null;
			this.ndMyDocumentButton.ImageMouseHover = ((System.Drawing.Image)(resources.GetObject("ndMyDocumentButton.ImageMouseHover")));
			this.ndMyDocumentButton.ImageNormal = null;
			this.ndMyDocumentButton.IsGradient = false;
			this.ndMyDocumentButton.Location = new System.Drawing.Point(6, 225);
			this.ndMyDocumentButton.MenuVisible = true;
			this.ndMyDocumentButton.Name = "ndMyDocumentButton";
			this.ndMyDocumentButton.OffsetPressedContent = false;
			this.ndMyDocumentButton.Padding = new System.Windows.Forms.Padding(0, 7, 0, 5);
			this.ndMyDocumentButton.Size = new System.Drawing.Size(89, 67);
			this.ndMyDocumentButton.StretchImage = false;
			this.ndMyDocumentButton.TabIndex = 37;
			this.ndMyDocumentButton.Tag = "document";
			this.ndMyDocumentButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.ndMyDocumentButton.Title = "";
			this.ndMyDocumentButton.TitleIcon = null;
			this.ndMyDocumentButton.UseVisualStyleBackColor = false;
			this.ndMyDocumentButton.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// ndNewSmsButton
			// 
			this.ndNewSmsButton.BackColor = System.Drawing.Color.Transparent;
			this.ndNewSmsButton.BackgroundColorOnMonseHover = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(128)))), ((int)(((byte)(255)))));
			this.ndNewSmsButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.ndNewSmsButton.BorderColor = System.Drawing.Color.Empty;
			this.ndNewSmsButton.BorderWidth = 0;
			this.ndNewSmsButton.Cursor = System.Windows.Forms.Cursors.Hand;
			this.ndNewSmsButton.ForeColor = System.Drawing.Color.White;
			this.ndNewSmsButton.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
			this.ndNewSmsButton.ImageInactive = null;
			this.ndNewSmsButton.ImageMouseDown = null;
			this.ndNewSmsButton.ImageMouseHover = ((System.Drawing.Image)(resources.GetObject("ndNewSmsButton.ImageMouseHover")));
			this.ndNewSmsButton.ImageNormal = null;
			this.ndNewSmsButton.IsGradient = false;
			this.ndNewSmsButton.Location = new System.Drawing.Point(6, 355);
			this.ndNewSmsButton.MenuVisible = true;
			this.ndNewSmsButton.Name = "ndNewSmsButton";
			this.ndNewSmsButton.OffsetPressedContent = false;
			this.ndNewSmsButton.Padding = new System.Windows.Forms.Padding(0, 7, 0, 5);
			this.ndNewSmsButton.Size = new System.Drawing.Size(89, 67);
			this.ndNewSmsButton.StretchImage = false;
			this.ndNewSmsButton.TabIndex = 38;
			this.ndNewSmsButton.Tag = "smschat";
			this.ndNewSmsButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.ndNewSmsButton.Title = "";
			this.ndNewSmsButton.TitleIcon = null;
			this.ndNewSmsButton.UseVisualStyleBackColor = false;
			this.ndNewSmsButton.Click += new System.EventHandler(this.btnFunItem_Click);
			// 
			// timerShowAdvertisment
			// 
			this.timerShowAdvertisment.Interval = 300000;
			// 
			// btnMainMenu
			// 
			this.btnMainMenu.BackColor = System.Drawing.Color.Transparent;
			this.btnMainMenu.BackgroundColorOnMonseHover = System.Drawing.Color.Empty;
			this.btnMainMenu.BorderColor = System.Drawing.Color.Empty;
			this.btnMainMenu.BorderWidth = 0;
			this.btnMainMenu.ContextMenuStrip = this.mnu_Panda;
			this.btnMainMenu.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.btnMainMenu.ImageInactive = null;
			this.btnMainMenu.ImageMouseDown = ((System.Drawing.Image)(resources.GetObject("btnMainMenu.ImageMouseDown")));
			this.btnMainMenu.ImageMouseHover = ((System.Drawing.Image)(resources.GetObject("btnMainMenu.ImageMouseHover")));
			this.btnMainMenu.ImageNormal = ((System.Drawing.Image)(resources.GetObject("btnMainMenu.ImageNormal")));
			this.btnMainMenu.IsGradient = false;
			this.btnMainMenu.Location = new System.Drawing.Point(2, 2);
			this.btnMainMenu.MenuVisible = true;
			this.btnMainMenu.Name = "btnMainMenu";
			this.btnMainMenu.OffsetPressedContent = false;
			this.btnMainMenu.Size = new System.Drawing.Size(95, 96);
			this.btnMainMenu.StretchImage = false;
			this.btnMainMenu.TabIndex = 44;
			this.btnMainMenu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.btnMainMenu.Title = "";
			this.btnMainMenu.TitleIcon = null;
			this.btnMainMenu.UseVisualStyleBackColor = false;
			this.btnMainMenu.Click += new System.EventHandler(this.btnMainMenu_Click);
			// 
			// wbAdvert
			// 
			this.wbAdvert.IsWebBrowserContextMenuEnabled = false;
			this.wbAdvert.Location = new System.Drawing.Point(9, 494);
			this.wbAdvert.MinimumSize = new System.Drawing.Size(20, 20);
			this.wbAdvert.Name = "wbAdvert";
			this.wbAdvert.ScrollBarsEnabled = false;
			this.wbAdvert.Size = new System.Drawing.Size(783, 90);
			this.wbAdvert.TabIndex = 27;
			this.wbAdvert.WebBrowserShortcutsEnabled = false;
			// 
			// btn_minimize
			// 
			this.btn_minimize.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btn_minimize.BackColor = System.Drawing.Color.Transparent;
			this.btn_minimize.Cursor = System.Windows.Forms.Cursors.Hand;
			this.btn_minimize.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.btn_minimize.Image = null;
			this.btn_minimize.LabelFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.btn_minimize.LabelText = "";
			this.btn_minimize.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.btn_minimize.LabelTextColor = System.Drawing.Color.White;
			this.btn_minimize.Location = new System.Drawing.Point(723, 2);
			this.btn_minimize.MouseDownImage = null;
			this.btn_minimize.MouseHoverImage = null;
			this.btn_minimize.MouseLeaveImage = null;
			this.btn_minimize.Name = "btn_minimize";
			this.btn_minimize.ndAutoSize = false;
			this.btn_minimize.ndGuiPositionData = "0,0,0,0";
			this.btn_minimize.Size = new System.Drawing.Size(36, 18);
			this.btn_minimize.TabIndex = 31;
			this.btn_minimize.TabStop = false;
			this.btn_minimize.Click += new System.EventHandler(this.MinimumButton_Click);
			// 
			// btn_close
			// 
			this.btn_close.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btn_close.BackColor = System.Drawing.Color.Transparent;
			this.btn_close.Cursor = System.Windows.Forms.Cursors.Hand;
			this.btn_close.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.btn_close.Image = null;
			this.btn_close.LabelFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.btn_close.LabelText = "";
			this.btn_close.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.btn_close.LabelTextColor = System.Drawing.Color.White;
			this.btn_close.Location = new System.Drawing.Point(758, 2);
			this.btn_close.MouseDownImage = null;
			this.btn_close.MouseHoverImage = null;
			this.btn_close.MouseLeaveImage = null;
			this.btn_close.Name = "btn_close";
			this.btn_close.ndAutoSize = false;
			this.btn_close.ndGuiPositionData = "0,0,0,0";
			this.btn_close.Size = new System.Drawing.Size(36, 18);
			this.btn_close.TabIndex = 31;
			this.btn_close.TabStop = false;
			this.btn_close.Click += new System.EventHandler(this.ndPictureButton1_Click);
			// 
			// btnLogin
			// 
			this.btnLogin.BackColor = System.Drawing.Color.Transparent;
			this.btnLogin.BackgroundColorOnMonseHover = System.Drawing.Color.Empty;
			this.btnLogin.BorderColor = System.Drawing.Color.Empty;
			this.btnLogin.BorderWidth = 0;
			this.btnLogin.Font = new System.Drawing.Font("Arial", 10.5F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.btnLogin.ForeColor = System.Drawing.Color.White;
			this.btnLogin.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.btnLogin.ImageInactive = null;
			this.btnLogin.ImageMouseDown = ((System.Drawing.Image)(resources.GetObject("btnLogin.ImageMouseDown")));
			this.btnLogin.ImageMouseHover = ((System.Drawing.Image)(resources.GetObject("btnLogin.ImageMouseHover")));
			this.btnLogin.ImageNormal = ((System.Drawing.Image)(resources.GetObject("btnLogin.ImageNormal")));
			this.btnLogin.IsGradient = true;
			this.btnLogin.Location = new System.Drawing.Point(103, 10);
			this.btnLogin.MenuVisible = true;
			this.btnLogin.Name = "btnLogin";
			this.btnLogin.OffsetPressedContent = false;
			this.btnLogin.Size = new System.Drawing.Size(92, 36);
			this.btnLogin.StretchImage = false;
			this.btnLogin.TabIndex = 46;
			this.btnLogin.Text = "ndImageButton1";
			this.btnLogin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.btnLogin.Title = "#未登录";
			this.btnLogin.TitleIcon = null;
			this.tipLogin.SetToolTip(this.btnLogin, "#点击可以进行登录或注册操作");
			this.btnLogin.UseVisualStyleBackColor = false;
			this.btnLogin.Click += new System.EventHandler(this.btnLogin_Click);
			this.btnLogin.MouseEnter += new System.EventHandler(this.btnLogin_MouseEnter);
			// 
			// pnlUser
			// 
			this.pnlUser.BackColor = System.Drawing.Color.Transparent;
			this.pnlUser.Controls.Add(this.btnDropDown);
			this.pnlUser.Controls.Add(this.picUser);
			this.pnlUser.Controls.Add(this.lblInfo);
			this.pnlUser.Location = new System.Drawing.Point(198, 2);
			this.pnlUser.Name = "pnlUser";
			this.pnlUser.Size = new System.Drawing.Size(182, 47);
			this.pnlUser.TabIndex = 48;
			this.pnlUser.MouseEnter += new System.EventHandler(this.pnlUser_MouseEnter);
			// 
			// btnDropDown
			// 
			this.btnDropDown.Cursor = System.Windows.Forms.Cursors.Hand;
			this.btnDropDown.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.btnDropDown.Image = null;
			this.btnDropDown.LabelFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.btnDropDown.LabelText = "";
			this.btnDropDown.LabelTextAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.btnDropDown.LabelTextColor = System.Drawing.Color.White;
			this.btnDropDown.Location = new System.Drawing.Point(135, 1);
			this.btnDropDown.MouseDownImage = null;
			this.btnDropDown.MouseHoverImage = null;
			this.btnDropDown.MouseLeaveImage = null;
			this.btnDropDown.Name = "btnDropDown";
			this.btnDropDown.ndAutoSize = true;
			this.btnDropDown.ndGuiPositionData = "0,0,0,0";
			this.btnDropDown.Size = new System.Drawing.Size(16, 16);
			this.btnDropDown.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.btnDropDown.TabIndex = 2;
			this.btnDropDown.TabStop = false;
			this.btnDropDown.Click += new System.EventHandler(this.btnDropDown_Click);
			// 
			// picUser
			// 
			this.picUser.Location = new System.Drawing.Point(3, 10);
			this.picUser.Name = "picUser";
			this.picUser.Size = new System.Drawing.Size(26, 26);
			this.picUser.TabIndex = 1;
			this.picUser.TabStop = false;
			// 
			// lblInfo
			// 
			this.lblInfo.AutoSize = true;
			this.lblInfo.Font = new System.Drawing.Font("Arial", 10.5F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblInfo.ForeColor = System.Drawing.Color.White;
			this.lblInfo.Location = new System.Drawing.Point(32, 4);
			this.lblInfo.Name = "lblInfo";
			this.lblInfo.Size = new System.Drawing.Size(0, 16);
			this.lblInfo.TabIndex = 0;
			// 
			// timerCook
			// 
			this.timerCook.Interval = 5000;
			this.timerCook.Tick += new System.EventHandler(this.t_tick);
			// 
			// MainForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.BackColor = System.Drawing.SystemColors.Control;
			this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.ClientSize = new System.Drawing.Size(800, 596);
			this.Controls.Add(this.pnlUser);
			this.Controls.Add(this.ndContactButton);
			this.Controls.Add(this.ndSystemInfoButton);
			this.Controls.Add(this.wbAdvert);
			this.Controls.Add(this.btn_minimize);
			this.Controls.Add(this.btnLogin);
			this.Controls.Add(this.btn_close);
			this.Controls.Add(this.ndPhoneCommunityButton);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this.ndMyDocumentButton);
			this.Controls.Add(this.ndNewSmsButton);
			this.Controls.Add(this.btnMainMenu);
			this.Controls.Add(this.ndApplicationButton);
			this.Controls.Add(this.plCentre);
			this.Controls.Add(this.plMainPage);
			this.ForeColor = System.Drawing.SystemColors.Control;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.IsDrawIcon = false;
			this.IsResizable = false;
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MaximumSize = new System.Drawing.Size(1680, 1020);
			this.Name = "MainForm";
			this.SkinImageReserveRect = new System.Windows.Forms.Padding(48, 92, 169, 119);
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "f";
			this.TitleAreaRect = new System.Drawing.Rectangle(4, 4, 794, 38);
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MainForm_FormClosed);
			this.Resize += new System.EventHandler(this.MainForm_Resize);
			this.mnu_PCSuite.ResumeLayout(false);
			this.plCentre.ResumeLayout(false);
			this.plCentre.PerformLayout();
			this.flowLeft.ResumeLayout(false);
			this.flowRight.ResumeLayout(false);
			this.plMainPage.ResumeLayout(false);
			this.plMainPage.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.pbDevicePhoto)).EndInit();
			this.panel1.ResumeLayout(false);
			this.mnu_Panda.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
			this.pnlUser.ResumeLayout(false);
			this.pnlUser.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.btnDropDown)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.picUser)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion
    }
}
