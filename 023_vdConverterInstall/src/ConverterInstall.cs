/*
 * Runs as a Windows Installer custom action. Install checks the optional EVAL and SERIAL
 * parameters, writing registry markers or throwing InstallException to stop setup. When a DEV
 * parameter is present, OnAfterInstall does five things: it registers help namespaces through an
 * external tool, fixes type-library entries, registers assemblies and COM servers through RegUtil,
 * records the install folder as an assembly reference folder, and adds a toolbox tab in up to
 * three IDE versions through EnvDTE automation. OnBeforeUninstall undoes these steps. Both methods
 * read the install folder from the same HKLM key. After install, failures are collected as text
 * and shown in one warning box, owned by the installer window that ProcessWindow finds.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Configuration.Install;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Diagnostics;
using System.IO;
using EnvDTE;
using vdRegTLB;

namespace vdConverterInstall
{
	[RunInstaller(true)]
	public partial class ConverterInstall : Installer
	{
		#region Members

		/// <summary>
		/// Returns 1 only when all of these hold: ser has 16 characters, characters 3–11 equal the
		/// string built from s1, and a checksum passes. For the checksum, the first three
		/// characters parse to a7, the last four parse to a8, and (a8 / 10 + a7) % 9 must equal
		/// a8's last digit. Example: prefix 123 and suffix 4567 give a9 = 7, aA = 456, aB = 579,
		/// and 579 % 9 = 3, so the result is 0. A passing serial is also stored as the default
		/// value of the b2 subkey, and if that write fails the result is still 0.
		/// </summary>
		private static int _css(string ser)
		{
			if (ser == null) return 0;
			if (ser.Length != 16) return 0;
			if (String.Compare(ser.Substring(3, 9), new string(s1)) != 0) return 0;

			string s00 = ser.Substring(0, 3);
			int a7 = int.Parse(s00);

			string s01 = ser.Substring(12, 4);
			int a8 = int.Parse(s01);
			// Subtracting the last digit and then dividing by ten drops that digit, e.g. 4567
			// becomes 4560 and then 456.
			int a9 = a8 % 10;
			int aA = a8 - a9;
			aA /= 10;
			int aB = aA + a7;
			if ((aB % 9) != a9) return 0;
			if (!WriteRegStringCreateValue(Registry.ClassesRoot, new string(b2), "", ser)) return 0;
			return 1;
		}

		/// <summary>
		/// Creates the sr subkey and writes four empty-string values named from sregS, sregA,
		/// sregSP and sregAP. It stops at the first failed write and returns 1 only if all four
		/// succeed.
		/// </summary>
		private static int _vl()
		{
			if (WriteRegStringCreateValue(Registry.ClassesRoot, new string(sr), new string(sregS), ""))
				if (WriteRegStringCreateValue(Registry.ClassesRoot, new string(sr), new string(sregA), ""))
					if (WriteRegStringCreateValue(Registry.ClassesRoot, new string(sr), new string(sregSP), ""))
						if (WriteRegStringCreateValue(Registry.ClassesRoot, new string(sr), new string(sregAP), ""))
							return 1;
			return 0;
		}

		#endregion

		#region MyRegion

		/// <summary>
		/// Opens or creates SubPath with read/write access and sets the value named SectionName to
		/// the string KeyName; an empty SectionName sets the key's default value. A null key or any
		/// exception, such as missing permission, is reported as false instead of being thrown.
		/// </summary>
		private static bool WriteRegStringCreateValue(RegistryKey MainKey, string SubPath, string SectionName, string KeyName)
		{
			try
			{
				RegistryKey key = MainKey.CreateSubKey(SubPath, RegistryKeyPermissionCheck.ReadWriteSubTree);
				if (key == null) return false;
				key.SetValue(SectionName, KeyName);
				key.Close();
			}
			catch
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// Returns false if the key is absent, or if the value is missing or not a string. When the
		/// key exists but the value does not, value becomes null; when the key is absent, value is
		/// left unchanged. Exceptions from opening the key are not caught here.
		/// </summary>
		private static bool ReadRegStringValue(RegistryKey MainKey, string path, string key, ref string value)
		{
			RegistryKey reg = MainKey.OpenSubKey(path, false);
			if (reg == null)
				return false;
			value = reg.GetValue(key) as string;
			reg.Close();
			if (value == null)
				return false;
			return true;
		}

		/// <summary>
		/// Starts path + cmdname in a hidden window with path as the working directory, and blocks
		/// until the process exits. path must end with a separator; callers ensure this by
		/// appending a trailing backslash. Every exception, including a failure to start, is
		/// swallowed.
		/// </summary>
		private static void runcmdcommand(string path, string cmdname, string parameters)
		{
			try
			{
				ProcessStartInfo info = new ProcessStartInfo(path + cmdname, parameters);
				info.WorkingDirectory = path;
				info.UseShellExecute = true;
				info.WindowStyle = ProcessWindowStyle.Hidden;
				System.Diagnostics.Process process = System.Diagnostics.Process.Start(info);
				process.WaitForExit();
			}
			catch
			{ 
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Any exception from _css, for example int.Parse on a non-numeric prefix or suffix,
		/// becomes an InstallException, which stops the installation.
		/// </summary>
		private bool CheckSerial(string ser)
		{
			try
			{
				return (_css(ser) == 1);
			}
			catch
			{
				throw new InstallException("Error in loading dlls");
			}
		}

		/// <summary>
		/// Starts the IDE automation object for the given ProgID, deletes every toolbox tab whose
		/// name exactly equals TabName, and then quits that instance. Automation errors are
		/// swallowed, and Quit still runs whenever an object was obtained.
		/// </summary>
		private void RemoveVdrawToolBoxItems(string VisualStudioVersion, string TabName)
		{
			bool IsRayDeveloper = Context.Parameters.ContainsKey("DEV_VDRAY");

			DTE appObject = null;
			// Passing false makes an unregistered ProgID return null instead of throwing, so
			// absent IDE versions are skipped silently.
			Type devEnvType = Type.GetTypeFromProgID(VisualStudioVersion, false);
			if (devEnvType != null)
			{
				try
				{
					object dte = Activator.CreateInstance(devEnvType, true);
					if (dte != null)
					{
						appObject = dte as DTE;
						if (appObject != null)
						{
							EnvDTE.Window win = appObject.Windows.Item(EnvDTE.Constants.vsWindowKindToolbox);
							if (win != null)
							{
								ToolBoxTabs TBT = ((ToolBox)win.Object).ToolBoxTabs;
								if (TBT != null)
								{
									foreach (ToolBoxTab TABS in TBT)
									{
										if (TABS != null)
										{
											if (TABS.Name.Equals(TabName))
											{
												TABS.Delete();
											}
										}
									}
								}
							}
						}
					}
				}
				catch { }
			}
			if (appObject != null) appObject.Quit();
		}

		/// <summary>
		/// Follows the same automation path as RemoveVdrawToolBoxItems. It first deletes any tab
		/// named TabName, so a reinstall ends with one tab. It then creates a fresh tab and adds
		/// the control assemblies from destpath, plus vdRay.dll when DEV_VDRAY is set. It returns
		/// true only when every step ran; otherwise exceptionmessage holds the reason. An
		/// unregistered ProgID returns false with an empty message, which callers treat as no
		/// error.
		/// </summary>
		private bool AddVdrawToolBoxItems(string VisualStudioVersion, string destpath, string TabName, ref string exceptionmessage)
		{
			bool IsRayDeveloper = Context.Parameters.ContainsKey("DEV_VDRAY");
			

			bool retval = false;
			exceptionmessage = "";
			DTE appObject = null;
			try
			{
				Type devEnvType = Type.GetTypeFromProgID(VisualStudioVersion, false);
				if (devEnvType != null)
				{
					object dte = Activator.CreateInstance(devEnvType, true);
					if (dte == null)
					{
						exceptionmessage = "Can not create Instance of " + devEnvType.Name;
						return retval;
					}
					appObject = dte as DTE;
					if (appObject == null)
					{
						exceptionmessage = "Can not create Instance of " + devEnvType.Name;
						return retval;
					}
					EnvDTE.Window win = appObject.Windows.Item(EnvDTE.Constants.vsWindowKindToolbox);
					if (win == null)
					{
						exceptionmessage = "Can not get ToolBoxWindow";
						return retval;
					}
					ToolBoxTabs TBT = ((ToolBox)win.Object).ToolBoxTabs;
					if (TBT == null)
					{
						exceptionmessage = "Can not get ToolBoxWindowTabs";
						return retval;
					}
					foreach (ToolBoxTab TABS in TBT)
					{
						if (TABS != null)
						{
							if (TABS.Name.Equals(TabName))
							{
								TABS.Delete();
							}
						}
					}
					win.Visible = true;
					ToolBoxTab tbtab = TBT.Add(TabName);
					win.DTE.ExecuteCommand("Tools.InstallCommunityControls", "");
					tbtab.Activate();
					tbtab.ToolBoxItems.Item(1).Select();
					tbtab.ToolBoxItems.Add(TabName, destpath + "\\vdFramedControl.dll", vsToolBoxItemFormat.vsToolBoxItemFormatDotNETComponent);
					tbtab.ToolBoxItems.Add(TabName, destpath + "\\vdScrollableControl.dll", vsToolBoxItemFormat.vsToolBoxItemFormatDotNETComponent);
					tbtab.ToolBoxItems.Add(TabName, destpath + "\\VDrawBaseControl.dll", vsToolBoxItemFormat.vsToolBoxItemFormatDotNETComponent);
					tbtab.ToolBoxItems.Add(TabName, destpath + "\\MiviTro.Professional.dll", vsToolBoxItemFormat.vsToolBoxItemFormatDotNETComponent);
					tbtab.ToolBoxItems.Add(TabName, destpath + "\\vdPropertyGrid.dll", vsToolBoxItemFormat.vsToolBoxItemFormatDotNETComponent);
					tbtab.ToolBoxItems.Add(TabName, destpath + "\\vdCommandLine.dll", vsToolBoxItemFormat.vsToolBoxItemFormatDotNETComponent);
					if (IsRayDeveloper)
					{
						tbtab.ToolBoxItems.Add(TabName, destpath + "\\vdRay.dll", vsToolBoxItemFormat.vsToolBoxItemFormatDotNETComponent);
					}
					retval = true;
				}
			}
			catch (Exception exc)
			{
				exceptionmessage = exc.Message;
			}
			// Reached after success or a caught exception, so the started instance is closed.
			if (appObject != null) appObject.Quit();	
			return retval;
		}

		#endregion

		#region Constructor

		/// <summary>
		/// InitializeComponent creates the components container that Dispose releases.
		/// </summary>
		public ConverterInstall()
		{
			InitializeComponent();
		}

		#endregion

		#region Installer

		/// <summary>
		/// Runs before the base installation, and any InstallException thrown here stops setup.
		/// With EVAL=1 it writes the markers through _vl. If DEV_VDRAY is also set, it first
		/// refuses to go on when the sregS or sregA value already holds text. With SERIAL present,
		/// the serial must pass _css, which also records it. Both checks can apply in one run.
		/// </summary>
		public override void Install(IDictionary stateSaver)
		{
			if (Context.Parameters.ContainsKey("EVAL"))
			{
				string Eval = Context.Parameters["EVAL"];
				if (Eval.Equals("1"))
				{
					bool bVdPro = Context.Parameters.ContainsKey("DEV_VDRAY");
					if (bVdPro)
					{
						string ss = "";
						string ss1 = "";
						// The return values are ignored. ss and ss1 start empty and become null
						// only when the key exists without the value, which is why they are reset
						// to empty below.
						ReadRegStringValue(Microsoft.Win32.Registry.ClassesRoot, new string(sr), new string(sregS), ref ss);
						ReadRegStringValue(Microsoft.Win32.Registry.ClassesRoot, new string(sr), new string(sregA), ref ss1);
						if (ss == null)
							ss = "";
						if (ss1 == null)
							ss1 = "";
						if ((!ss.Equals("")) || (!ss1.Equals("")))
							throw new InstallException("You have already a registered version of MiviTro Developer FrameWork therefore\n you sould download the full version of this setup \n even if you just want to evaluate the vdRay add-on Library.");
					}


					try
					{
						_vl();
					}
					catch
					{
						throw new InstallException("Error in loading dlls");
					}

				}
			}
			if (Context.Parameters.ContainsKey("SERIAL"))
			{
				string ser = Context.Parameters["SERIAL"];
				bool validser = CheckSerial(ser);
				if (!validser)
					throw new InstallException("Invalid Serial");
			}
			base.Install(stateSaver);
		}

		#region VisualStudio Intergation


		/// <summary>
		/// The same name is used by the add and remove paths, so uninstall deletes exactly the tab
		/// that install created.
		/// </summary>
		private string VSToolBoxTabName
		{
			get
			{
				return "MiviTro Components 6028";
			}
		}

		#endregion


		/// <summary>
		/// Does nothing unless DEV is passed; its value is the folder whose dotnethelpfiles
		/// subfolder holds the help registration tool. Each later step records its failures in
		/// avError1 to avError5 instead of throwing, so one failing step does not stop the others.
		/// All messages are shown together at the end.
		/// </summary>
		protected override void OnAfterInstall(IDictionary savedState)
		{
			base.OnAfterInstall(savedState);
			if (!Context.Parameters.ContainsKey("DEV"))
				return;

			bool IsRayDeveloper = Context.Parameters.ContainsKey("DEV_VDRAY");

			string avError1="";
			string avError2="";
			string avError3="";
			string avError4="";
			string avError5="";

			string targetDir = Context.Parameters["DEV"];
			if (targetDir != null && targetDir != "")
			{
				targetDir += "\\dotnethelpfiles\\";
				if (Directory.Exists(targetDir))
				{
					try
					{
						// Each help namespace is registered with one /N call, one /T call and two
						// /P calls; the two /P calls differ only in productnamespace.
						if (IsRayDeveloper)
						{
							runcmdcommand(targetDir, "InnovaHxReg.exe", "/R /N /Namespace:vdRay /Description:\"vdRay\" /Collection:COL_vdRay_Help.hxc");
							runcmdcommand(targetDir, "InnovaHxReg.exe", "/R /T /namespace:vdRay /id:vdRay /langid:1033 /helpfile:vdRay.hxs");
							runcmdcommand(targetDir, "InnovaHxReg.exe", "/R /P /productnamespace:MS.VSIPCC.v80 /producthxt:_DEFAULT /namespace:vdRay /hxt:_DEFAULT");
							runcmdcommand(targetDir, "InnovaHxReg.exe", "/R /P /productnamespace:MS.VSIPCC.v90 /producthxt:_DEFAULT /namespace:vdRay /hxt:_DEFAULT");
						}
						runcmdcommand(targetDir, "InnovaHxReg.exe", "/R /N /Namespace:MiviTro /Description:\"MiviTro.Render\" /Collection:COL_vdraw6_VDF.hxc");
						runcmdcommand(targetDir, "InnovaHxReg.exe", "/R /T /namespace:MiviTro /id:MiviTro /langid:1033 /helpfile:VDF.hxs");
						runcmdcommand(targetDir, "InnovaHxReg.exe", "/R /P /productnamespace:MS.VSIPCC.v80 /producthxt:_DEFAULT /namespace:MiviTro /hxt:_DEFAULT");
						runcmdcommand(targetDir, "InnovaHxReg.exe", "/R /P /productnamespace:MS.VSIPCC.v90 /producthxt:_DEFAULT /namespace:MiviTro /hxt:_DEFAULT");
					}
					catch(Exception exc)
					{
						avError1 = "MiviTro Help  File Registering error.\n"+exc.Message+"\n";
					}
				}
				else
				{
					avError1 = String.Format("MiviTro Help File folder {0} does not exist\n", targetDir);
				}
			}
			else
			{
				avError1 = "MiviTro Intallation TargetDir Error\n";
			}

			#region Clearing not existing TypeLibrariesCleaning

			try
			{
				// Each call passes a type-library GUID to RegUtil.FixRegistryTypeLib. An exception
				// skips the GUIDs after it and is reported in avError3.
				vdRegTLB.RegUtil.FixRegistryTypeLib("{963BC29C-6F91-433a-88ED-59F08D1C7141}");
				vdRegTLB.RegUtil.FixRegistryTypeLib("{97F70494-3355-4d25-8A9B-26E5CD846E50}");
				vdRegTLB.RegUtil.FixRegistryTypeLib("{CFF8A530-61BE-4416-8EB3-047160921536}");
				vdRegTLB.RegUtil.FixRegistryTypeLib("{977F5B5D-8198-4f41-B2CB-25B742DF61ED}");
				vdRegTLB.RegUtil.FixRegistryTypeLib("{729F1920-2308-4618-BB59-AA1B14342BE3}");
				vdRegTLB.RegUtil.FixRegistryTypeLib("{bc0af5af-4600-4e90-910c-adda88e55613}");
				vdRegTLB.RegUtil.FixRegistryTypeLib("{9999A075-5AF6-4E1C-8942-FBF0FFFEC282}");
				vdRegTLB.RegUtil.FixRegistryTypeLib("{A30F13D7-6CF3-4a55-B871-C5450A3EB5AE}");
				vdRegTLB.RegUtil.FixRegistryTypeLib("{3aeb0489-57c7-44ca-8728-1b0e590a7cad}");
				vdRegTLB.RegUtil.FixRegistryTypeLib("{146d8567-ab40-4a82-8fbb-ac2e92448ff5}");
				vdRegTLB.RegUtil.FixRegistryTypeLib("{88f8ac51-c77d-43f0-a815-df89f35962fb}");
			}
			catch (Exception exc)
			{
				avError3 = "Error clearing not existing Type Libraries\n"+exc.Message+"\n";
			}

			#endregion

			// The install folder is read from HKLM, not from DEV. If the key or its Path value is
			// missing, component registration, the reference folder and all toolbox steps are
			// skipped.
			string destPath = null;
			RegistryKey vdfPathKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\MiviTro\VDF");
			if (vdfPathKey != null)
			{
				destPath = vdfPathKey.GetValue("Path") as string;
				vdfPathKey.Close();
			}
			if (destPath == null)
			{
				avError2 = "Destination path was not retrieved from registry.\n";
			}
			else
			{
				// RegUtil console output goes to vdsetup.log in the install folder, overwriting
				// any earlier log. SetConsoleWriter returns the writer it replaces, so restoring
				// old below hands back the log writer, which is then closed to flush it.
				TextWriter old = RegUtil.SetConsoleWriter(new StreamWriter(destPath+"\\vdsetup.log", false));
				{
					bool ok = false;
					// Each component is registered on its own, and its name is appended to
					// avError2 on failure, so every failure is listed, not just the first. .dll
					// files use RegisterAssemblyAndTLB, the .tlb uses RegisterTLB, and .ocx files
					// use RegisterServer.
					ok = RegUtil.RegisterAssemblyAndTLB("MiviTro.Serialize.dll", destPath);
					if (!ok) avError2 += "MiviTro.Serialize\n";
					ok = RegUtil.RegisterAssemblyAndTLB("MiviTro.Geometry.dll", destPath);
					if (!ok) avError2 += "MiviTro.Geometry\n";
					ok = RegUtil.RegisterAssemblyAndTLB("MiviTro.Render.dll", destPath);
					if (!ok) avError2 += "MiviTro.Render\n";
					ok = RegUtil.RegisterAssemblyAndTLB("MiviTro.Actions.dll", destPath);
					if (!ok) avError2 += "MiviTro.Actions\n";
					ok = RegUtil.RegisterAssemblyAndTLB("MiviTro.Professional.dll", destPath);
					if (!ok) avError2 += "MiviTro.Professional\n";
					ok = RegUtil.RegisterTLB("vdrawi5.tlb", destPath);
					if (!ok) avError2 += "vdrawi5.tlb\n";
					ok = RegUtil.RegisterAssemblyAndTLB("vdScrollableControl.dll", destPath);
					if (!ok) avError2 += "vdScrollableControl\n";
					ok = RegUtil.RegisterAssemblyAndTLB("VdrawPro5.dll", destPath);
					if (!ok) avError2 += "VdrawPro5\n";
					ok = RegUtil.RegisterAssemblyAndTLB("VdProControl.dll", destPath);
					if (!ok) avError2 += "VdProControl\n";
					ok = RegUtil.RegisterAssemblyAndTLB("vdPropertyGrid.dll", destPath);
					if (!ok) avError2 += "vdPropertyGrid\n";
					ok = RegUtil.RegisterAssemblyAndTLB("vdCommandLine.dll", destPath);
					if (!ok) avError2 += "vdCommandLine\n";
					ok = RegUtil.RegisterServer("vdraw.ocx", destPath);
					if (!ok) avError2 += "vdraw.ocx\n";
                    ok = RegUtil.RegisterServer("vdgrid.ocx", destPath);
                    if (!ok) avError2 += "vdgrid.ocx\n";
					if (IsRayDeveloper)
					{
						ok = RegUtil.RegisterAssemblyAndTLB("vdRay.dll", destPath);
						if (!ok) avError2 += "vdRay\n";
					}
				}
				TextWriter last = RegUtil.SetConsoleWriter(old);
				if (last!=null) last.Close();

				// The heading is added only when at least one component failed, so avError2 stays
				// empty when all succeed.
				if (avError2 != "")
					avError2 = "Error registering following MiviTro Components: \n"+avError2;

				// The default value of this AssemblyFoldersEx key is set to the install folder,
				// which lists that folder for assembly references. OnBeforeUninstall deletes the
				// same key.
				RegistryKey destkey = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Microsoft\.NETFramework\v2.0.50727\AssemblyFoldersEx\MiviTro 6028",RegistryKeyPermissionCheck.ReadWriteSubTree);
				if (destkey != null)
				{
					destkey.SetValue("", destPath);
					destkey.Close();
				}
				else
				{
					avError4 = "Cannot set Mivitro components reference path for Visual Studio Enviroment.\n";	
				}

				string exceptMsg = "";
				#region VisualStudio 2005 ToolBoxItems

				try
				{
					// For the first IDE version, ShowWindowsAdminDlg is set to 0 during automation
					// and then restored. If this HKCU key is absent, that version's toolbox step
					// is skipped entirely.
					RegistryKey admkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\VisualStudio\8.0", true);
					if (admkey != null)
					{
						object admvalue = admkey.GetValue("ShowWindowsAdminDlg", 0);
						admkey.SetValue("ShowWindowsAdminDlg", 0);

						bool ok = AddVdrawToolBoxItems("VisualStudio.DTE.8.0", destPath, VSToolBoxTabName, ref exceptMsg);
						
						if (admvalue != null)
						{
							admkey.SetValue("ShowWindowsAdminDlg", admvalue);
						}
						admkey.Close(); 
					}
				}
				catch (Exception exc)
				{
					exceptMsg = exc.Message;
				}

				// exceptMsg is non-empty only when automation ran and failed. An unregistered
				// ProgID leaves it empty and adds no warning.
				if (exceptMsg != "")
				{
					avError5 += "MiviTro Components were not added in Visual Studio 2005 ToolBox Items. \n"+exceptMsg+"\n";
				}
				#endregion

				#region VisualStudio 2008 ToolBoxItems
				// Reset before each IDE version so an earlier message is not reported again.
				exceptMsg = "";
				try
				{
					bool ok = AddVdrawToolBoxItems("VisualStudio.DTE.9.0", destPath, VSToolBoxTabName, ref exceptMsg);
				}
				catch (Exception exc)
				{
					exceptMsg = exc.Message;
				}

				if (exceptMsg != "")
				{
					avError5 += "MiviTro Components were not added in Visual Studio 2008 ToolBox Items. \n" + exceptMsg + "\n";
				}

				#endregion

				#region VisualStudio 2010 ToolBoxItems
				exceptMsg = "";
				try
				{
					bool ok = AddVdrawToolBoxItems("VisualStudio.DTE.10.0", destPath, VSToolBoxTabName, ref exceptMsg);
				}
				catch (Exception exc)
				{
					exceptMsg = exc.Message;
				}
				if (exceptMsg != "")
				{
					avError5 += "MiviTro Components were not added in Visual Studio 2010 ToolBox Items. \n" + exceptMsg+"\n";
				}

				#endregion
			}
			// All collected warnings appear in one box. ProcessWindow looks for a running
			// installer window to act as owner, and a zero handle falls back to no owner.
			string exceptiondlg = avError1 + avError2 + avError3 + avError4 + avError5;
			if (exceptiondlg != "")
			{
				ProcessWindow win = new ProcessWindow(new string[] {"msiexec", "setup"},
                                                        "MiviTro");
				MessageBox.Show(win.Handle == IntPtr.Zero ? null : win,exceptiondlg,"MiviTro Installation Warning",MessageBoxButtons.OK,MessageBoxIcon.Warning);
			}

			// The SamplesDownload dialog is shown after every run that passes the DEV check,
			// whether or not warnings appeared.
			ProcessWindow win2 = new ProcessWindow(new string[] { "msiexec", "setup" },"MiviTro");
			new SamplesDownload().ShowDialog(win2);

		}

		/// <summary>
		/// Reverses OnAfterInstall, and only when DEV is passed. Help namespaces are unregistered
		/// with the /P calls first and the /N call last. Toolbox tabs are then removed, and finally
		/// components are unregistered from the HKLM install folder. Errors are swallowed, not
		/// reported.
		/// </summary>
		protected override void OnBeforeUninstall(IDictionary savedState)
		{
			base.OnBeforeUninstall(savedState);

			if (!Context.Parameters.ContainsKey("DEV"))
				return;

			bool IsRayDeveloper = Context.Parameters.ContainsKey("DEV_VDRAY");

			string targetDir = Context.Parameters["DEV"];
			if (targetDir != null && targetDir != "")
			{
				targetDir += "\\dotnethelpfiles\\";
				if (Directory.Exists(targetDir))
				{
					// Passing false means a missing key is not an error. The key is deleted only
					// when the help folder exists.
					Registry.LocalMachine.DeleteSubKey(@"SOFTWARE\Microsoft\.NETFramework\v2.0.50727\AssemblyFoldersEx\MiviTro 6028", false);
					try
					{
						if (IsRayDeveloper)
						{
							runcmdcommand(targetDir, "InnovaHxReg.exe", "/U /P /productnamespace:MS.VSIPCC.v80 /producthxt:_DEFAULT /namespace:vdRay /hxt:_DEFAULT");
							runcmdcommand(targetDir, "InnovaHxReg.exe", "/U /P /productnamespace:MS.VSIPCC.v90 /producthxt:_DEFAULT /namespace:vdRay /hxt:_DEFAULT");
							runcmdcommand(targetDir, "InnovaHxReg.exe", "/U /T /namespace:vdRay /id:vdRay /langid:1033 /helpfile:vdRay.hxs");
							runcmdcommand(targetDir, "InnovaHxReg.exe", "/U /N /Namespace:vdRay /Description:\"vdRay\" /Collection:COL_vdRay_Help.hxc");
						}
						runcmdcommand(targetDir, "InnovaHxReg.exe", "/U /P /productnamespace:MS.VSIPCC.v80 /producthxt:_DEFAULT /namespace:MiviTro /hxt:_DEFAULT");
						runcmdcommand(targetDir, "InnovaHxReg.exe", "/U /P /productnamespace:MS.VSIPCC.v90 /producthxt:_DEFAULT /namespace:MiviTro /hxt:_DEFAULT");
						runcmdcommand(targetDir, "InnovaHxReg.exe", "/U /T /namespace:MiviTro /id:MiviTro /langid:1033 /helpfile:VDF.hxs");
						runcmdcommand(targetDir, "InnovaHxReg.exe", "/U /N /Namespace:MiviTro /Description:\"MiviTro.Render\" /Collection:COL_vdraw6_VDF.hxc");
					}
					catch
					{ 
					}
				}
			}

			#region VisualStudio ToolBoxItems
			try
			{
				// The first IDE version again has ShowWindowsAdminDlg set to 0 around its
				// automation call. The other two versions are removed whether or not this key
				// exists.
				RegistryKey admkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\VisualStudio\8.0", true);
				if (admkey != null)
				{
					object admvalue = admkey.GetValue("ShowWindowsAdminDlg", 0);
					admkey.SetValue("ShowWindowsAdminDlg", 0);
					{
						RemoveVdrawToolBoxItems("VisualStudio.DTE.8.0", VSToolBoxTabName);
					}
					if (admvalue != null)
					{
						admkey.SetValue("ShowWindowsAdminDlg", admvalue);
					}
					admkey.Close();
				}

				RemoveVdrawToolBoxItems("VisualStudio.DTE.9.0", VSToolBoxTabName);
				RemoveVdrawToolBoxItems("VisualStudio.DTE.10.0", VSToolBoxTabName);
			}
			catch { }
			#endregion
			string destPath = null;
			RegistryKey vdfPathKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\MiviTro\VDF");
			if (vdfPathKey != null)
			{
				destPath = vdfPathKey.GetValue("Path") as string;
				vdfPathKey.Close();
			}
			// Without the install folder there is nothing to unregister, so the method ends here.
			if (destPath == null)
				return;
			try
			{
				// Uses the same log redirection as install, overwriting vdsetup.log.
				TextWriter old = RegUtil.SetConsoleWriter(new StreamWriter(destPath + "\\vdsetup.log", false));
				
				RegUtil.UnRegisterAssemblyAndTLB("MiviTro.Serialize.dll", destPath);
				RegUtil.UnRegisterAssemblyAndTLB("MiviTro.Geometry.dll", destPath);
				RegUtil.UnRegisterAssemblyAndTLB("MiviTro.Render.dll", destPath);
				RegUtil.UnRegisterAssemblyAndTLB("MiviTro.Actions.dll", destPath);
				RegUtil.UnRegisterAssemblyAndTLB("MiviTro.Professional.dll", destPath);
				RegUtil.UnRegisterTLB("vdrawi5.tlb", destPath);
				RegUtil.UnRegisterAssemblyAndTLB("vdScrollableControl.dll", destPath);
				RegUtil.UnRegisterAssemblyAndTLB("VdrawPro5.dll", destPath);
				RegUtil.UnRegisterAssemblyAndTLB("VdProControl.dll", destPath);
				RegUtil.UnRegisterAssemblyAndTLB("vdPropertyGrid.dll", destPath);
				RegUtil.UnRegisterAssemblyAndTLB("vdCommandLine.dll", destPath);
				RegUtil.UnRegisterServer("vdraw.ocx", destPath);
				RegUtil.UnRegisterServer("vdgrid.ocx", destPath);
				if (IsRayDeveloper)
				{
					RegUtil.UnRegisterAssemblyAndTLB("vdRay.dll", destPath);
				}
				
				
				TextWriter last = RegUtil.SetConsoleWriter(old);
				if (last != null) last.Close();
			}
			catch
			{ 
			}
		}



		#endregion

		#region Dispose

		/// <summary>
		/// Releases the designer container before the base installer cleanup.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}

		#region Serial
		/// <summary>
		/// Turned into a string and compared with characters 3–11 of a serial in _css, so it must
		/// stay nine characters long to match Substring(3, 9).
		/// </summary>
		private static char[] s1 = new char[] {
			'S', 'E', 'R', 'I', 'A', 'L', 'K', 'E', 'Y'
		};
		#endregion

		#region LicenceRegKeys
		/// <summary>
		/// Subkey path under HKEY_CLASSES_ROOT whose default value receives a serial that passes
		/// _css.
		/// </summary>
		private static char[] b2 = new char[] {
			'L', 'i', 'c', 'e', 'n', 's', 'e', 's', '\\',
			'8', '8', 'B', '3', '5', '0', '7', 'C', '-', '6', '3', '0', 'C', '-', '4', 'd', 'e', 'e', '-', 'B',
			'9', 'E', '1', '-', 'E', '2', '9', '4', 'D', 'B', '4', '5', '7', '8', 'D', '6'
		};

		/// <summary>
		/// Subkey path under HKEY_CLASSES_ROOT that holds the four values _vl writes and Install
		/// reads back.
		/// </summary>
		private static char[] sr = new char[] {
			'L', 'i', 'c', 'e', 'n', 's', 'e', 's', '\\', 'D', 'B', 'E', 'A', '4', 'D', '4', '2', '-', '0', '7',
			'4', '5', '-', '4', '2', '8', 'e', '-', 'B', '1', '7', 'A', '-', 'A', '5', 'B', '6', 'C', 'A', '3', 'A',
			'B', '3', '4', 'B'
		};
		#endregion

		#region trialRegKeys
		
		/// <summary>
		/// Names of values under sr. Install checks only this one and sregA for existing text.
		/// </summary>
		private static char[] sregS = new char[] {
			'j', 'o', 'r', 'd', 'a', 'n', 'S', 'e'
		};

		private static char[] sregA = new char[] {
			'j', 'o', 'r', 'd', 'a', 'n', 'A', 'u'
		};
		/// <summary>
		/// This name and sregAP are written by _vl but not read anywhere in this class.
		/// </summary>
		private static char[] sregSP = new char[] {
			'j', 'o', 'r', 'd', 'a', 'n', 'P', 'S', 'e'
		};

		private static char[] sregAP = new char[] {
			'j', 'o', 'r', 'd', 'a', 'n', 'P', 'A', 'u'
		};
		#endregion
		
		#region ProcessWindow
		
		#region ProcessWindow
		/// <summary>
		/// Holds the main window handle of the first running process that matches on two counts:
		/// its name starts with one of ProcessNames, and its main window title starts with
		/// StartWithProcessTitle, both compared case-insensitively. If no process matches, Handle
		/// stays IntPtr.Zero. It serves as the owner for the dialogs shown after install.
		/// </summary>
		private class ProcessWindow : IWin32Window
		{
			private IntPtr WindowHandle = IntPtr.Zero;
			public IntPtr Handle 
			{
				get 
				{
					return WindowHandle;
				}
			}
			public ProcessWindow(string[] ProcessNames, string StartWithProcessTitle)
			{
				System.Diagnostics.Process[] allprocesses = System.Diagnostics.Process.GetProcesses();
				if (allprocesses != null)
				{
					foreach (System.Diagnostics.Process process in allprocesses)
					{
						// Set to true when the process name matches one of ProcessNames.
						bool bProcessNotFound = false;
						string processName;
						try { processName = process.ProcessName; } catch (InvalidOperationException) { continue; } // it has ended
						foreach (string procname in ProcessNames)
						{
							if (processName.StartsWith(procname, StringComparison.InvariantCultureIgnoreCase))
							{
								bProcessNotFound = true;
								break;
							}
						}
						if (bProcessNotFound)
						{
							// A process with a matching name but the wrong title is skipped and
							// the scan continues; the first full match ends the scan.
							string AnotherOneInstaller = process.MainWindowTitle;
							if (AnotherOneInstaller != null)
							{
								if (AnotherOneInstaller.StartsWith(StartWithProcessTitle, StringComparison.InvariantCultureIgnoreCase))
								{
									WindowHandle = process.MainWindowHandle;
									break;
								}
							}
						}
					}
				}
			}
		} 
		#endregion
		#endregion
	}
}
