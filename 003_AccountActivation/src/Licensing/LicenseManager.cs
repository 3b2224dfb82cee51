/*
 * Provides a Windows Forms application with licensing, trial timing, settings persistence, dialogs
 * and grid and list helpers through one LicenseManager instance. Most of its members forward to
 * static DialogService calls or to the object returned by DialogService.GetDataContext().
 * Construction adds process-wide exception handlers, pushes the pro, test and database-name flags
 * into DialogService, and registers the instance with DialogService.SetSettings. For a non-pro
 * build with a positive minute range, the constructor reads a stored trial record. It may end the
 * process if that record is still active, and otherwise starts a one-minute timer that writes a
 * new record and exits once a random number of minutes has passed. Form settings and form data
 * move between controls and objects by reflection over fields matched by name.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using Shareable.domain;
using Shareable.services.ws;
using Shareable.utils;
using Shareable;
using Shareable.services;
using Renvevik.Domain;
using Renvevik.Common;
using App.Storage;
using AccountActivation;
using Interop;

using Windows = System.Windows.Forms;

namespace Licensing
{
	/// <summary>
	/// Instance fields hold only the wait popup and saved button text; the trial timer, trial data
	/// and error-suppression flag are static and shared by every instance in the process.
	/// </summary>
	public class LicenseManager
	{
		#region Variables
		
		/// <summary>
		/// Static, so SetSuppressErrors on any instance changes both exception handlers of every
		/// instance; when true they still write the log but skip the dialog and the process kill.
		/// </summary>
		private static bool suppressErrors = false;

		/// <summary>
		/// Assigned only by StartTrialTimer on the trial path; it stays null when no trial range
		/// applies.
		/// </summary>
		private static System.Timers.Timer trialTimer = null;
		/// <summary>
		/// Set once per trial start by ScriptHelper.RandomNumber from the caller's range; the
		/// elapsed handler compares against it and also stores it in the trial record.
		/// </summary>
		private static int trialMinutes = 0;
		/// <summary>
		/// Set when the class's static fields are initialized, before the first constructor runs,
		/// so trial time is counted from that moment and not from the timer start.
		/// </summary>
		private static DateTime startTime = DateTime.Now;
		/// <summary>
		/// Built from the public folder and the database name; read during construction and written
		/// when the trial runs out, and null unless the trial branch ran.
		/// </summary>
		private static string trialFilePath;

		/// <summary>
		/// Created on the first ShowPopup call and reused after that; HidePopup needs ShowPopup to
		/// have run on the same instance first.
		/// </summary>
		private TimedMessage waitPopup;
		/// <summary>
		/// Holds one button's text at a time, written by BeginButtonProcessing and read back by
		/// EndButtonProcessing when it gets no replacement text.
		/// </summary>
		private string originalButtonText;
		
		/// <summary>
		/// Used as the caption and message of the dialog that both exception handlers show before
		/// they kill the process.
		/// </summary>
		private string errorCaption = "";
		private string errorMessage = "";

		#endregion
		#region Initialization

		/// <summary>
		/// Same as the five-argument constructor with zero trial minutes, so Initialize skips the
		/// trial branch and no timer starts.
		/// </summary>
		public LicenseManager(bool isTest, bool isPro, string applicationDBName)
		{
			this.Initialize(isTest, isPro, applicationDBName, 0, 0);
		}

		/// <summary>
		/// The two minute values bound the random trial length; a trial applies only when isPro is
		/// false, freeMinMinutes is positive and freeMaxMinutes is not smaller.
		/// </summary>
		public LicenseManager(bool isTest, bool isPro, string applicationDBName, int freeMinMinutes, int freeMaxMinutes)
		{
			this.Initialize(isTest, isPro, applicationDBName, freeMinMinutes, freeMaxMinutes);
		}

		private void Initialize(bool isTest, bool isPro, string applicationDBName, int freeMinMinutes, int freeMaxMinutes)
		{
			// Handlers are added for each instance and never removed, so every LicenseManager
			// constructed adds another pair to the process.
			AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(this.OnUnhandledException);
			Windows.Application.ThreadException += new ThreadExceptionEventHandler(this.OnThreadException);
			// These setters run before the trial code below, which reads GetAppDbName and
			// GetUserFullName back from DialogService.
			DialogService.SetProfessional(isPro);
			DialogService.SetTestMode(isTest);
			DialogService.SetAppDbName(applicationDBName);
			DialogService.SetSettings(this);
			// Pro builds, and callers passing a zero or negative minimum, skip all trial handling.
			if (!isPro && freeMinMinutes > 0)
			{
				// The same path is reused later when the elapsed handler writes the trial record.
				trialFilePath = Utilities.GetPubFolder(DialogService.GetAppDbName()) + "" + DialogService.GetAppDbName() + "";
				// An inverted range, such as min 10 and max 5, leaves trialFilePath set but reads
				// no record and starts no timer.
				if (freeMaxMinutes >= freeMinMinutes)
				{
					try
					{
						// This sets the DialogService flag that IsRegistered returns through
						// IsTimeUp, and it is set before the record is read.
						DialogService.SetTimeUp(true);
						// If ReadObject returns null the check is skipped; if it or one of the
						// casts below throws, the empty catch also falls through to starting a
						// fresh trial.
						Dictionary<string, object> data = ScriptHelper.ReadObject<Dictionary<string, object>>(trialFilePath, null);
						if (data != null)
						{
							// Unboxing casts throw when the stored values have other types, and
							// the surrounding catch absorbs that.
							DateTime lastStart = (DateTime)data[""];
							int minutes = (int)data[""];
							// Example: a record written 20.7 minutes ago with 45 minutes stored
							// gives elapsed 20.7, which is under 45, and remaining 45 - 20 = 25
							// after the int cast truncates.
							TimeSpan elapsed = DateTime.Now - lastStart;
							// Only a record younger than its stored minute count blocks this run;
							// an older record lets a new trial begin.
							if (elapsed.TotalMinutes < minutes)
							{
								int remaining = minutes - (int)elapsed.TotalMinutes;
								string answer = this.ShowMessageBox(DialogService.GetUserFullName(), "" + remaining.ToString() + "", new string[] { "", "" });
								if (answer.Contains(""))
								{
									// Calls ClearSession on the object DialogService.GetSettings
									// returns, which here resets the DialogService user.
									DialogService.GetSettings().ClearSession();
								}
								// ShowExpiredNotice kills the current process, so nothing after
								// this call runs, including the timer start below.
								this.ShowExpiredNotice();
							}
						}
					}
					catch
					{
					}
					trialMinutes = ScriptHelper.RandomNumber(freeMinMinutes, freeMaxMinutes);
					// With 60000 ms the elapsed handler runs once a minute, so the trial ends up
					// to about one minute after trialMinutes have passed.
					this.StartTrialTimer(60000);
				}
			}
		}

		/// <summary>
		/// Replaces the static timer with a new one; System.Timers.Timer raises Elapsed on a
		/// thread-pool thread, not on the UI thread.
		/// </summary>
		private void StartTrialTimer(int interval)
		{
			trialTimer = new System.Timers.Timer();
			trialTimer.Interval = (double)interval;
			trialTimer.Elapsed += new System.Timers.ElapsedEventHandler(this.OnTrialTimerElapsed);
			trialTimer.Start();
		}

		/// <summary>
		/// Each tick returns at once while the time since startTime is under trialMinutes. Example:
		/// with trialMinutes 30, a tick at 29.5 minutes returns, and a tick at 30.2 minutes stops
		/// the timer, stores the record and exits.
		/// </summary>
		private void OnTrialTimerElapsed(object sender, System.Timers.ElapsedEventArgs e)
		{
			TimeSpan elapsed = DateTime.Now - startTime;
			if (elapsed.TotalMinutes < trialMinutes)
			{
				return;
			}
			// Stopped first so that a later tick cannot repeat the write and the dialog while the
			// message box is still open.
			trialTimer.Stop();
			// The record holds the current time and the trial length; Initialize compares them on
			// the next start and blocks a restart until that many minutes have passed.
			Dictionary<string, object> data = new Dictionary<string, object>();
			data.Add("", DateTime.Now);
			data.Add("", trialMinutes);
			ScriptHelper.WriteObject(data, trialFilePath);
			// The dialog is shown from the timer's worker thread; Application.Exit then asks the
			// message loops to close once the user dismisses it.
			this.ShowMessageBox(DialogService.GetUserFullName(), "", new string[] { "" });
			Windows.Application.Exit();
		}

		#endregion
		#region GUI Utilities

		/// <summary>
		/// Returns Color.Empty on cancel, so callers can test IsEmpty to tell a cancel from a
		/// chosen color.
		/// </summary>
		public Color PickColor()
		{
			Color color = Color.Empty;
			ColorDialog colorDialog = new ColorDialog();
			
			if (colorDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				color = colorDialog.Color;
			}
			colorDialog.Dispose();
			
			return color;
		}

		/// <summary>
		/// A minimized form is hidden, with the tray icon shown, only when toTray is true; a form
		/// in Normal state hides the icon; a maximized form changes nothing.
		/// </summary>
		public void SetTrayMode(bool toTray, Windows.Form form, Windows.NotifyIcon notifyIcon)
        {
            if (form.WindowState == FormWindowState.Minimized)
            {
                if (toTray)
                {
                    notifyIcon.Visible = true;
                    form.Hide();
                }
                // Returns without touching the icon when toTray is false, so the icon keeps the
                // visibility it already had.
                return;
            }
            if (form.WindowState == System.Windows.Forms.FormWindowState.Normal)
            {
                notifyIcon.Visible = false;
            }
        }
		
		#endregion
		
		#region Message Boxes

		public void SetAutoStart(bool enable, string applicationDBName)
		{
			if (enable)
			{
				AutoStart.Enable(applicationDBName);
				return;
			}
			AutoStart.Disable(applicationDBName);
		}

		/// <summary>
		/// Writes the static flag that both unhandled-exception handlers read.
		/// </summary>
		public void SetSuppressErrors(bool yesNo)
		{
			LicenseManager.suppressErrors = yesNo;
		}

		public bool IsErrorSuppressed()
		{
			return LicenseManager.suppressErrors;
		}

		/// <summary>
		/// Runs LicenseFiles.HandleProStartup again with the pro flag stored at construction.
		/// </summary>
		public void Refresh()
		{
			LicenseFiles.HandleProStartup(DialogService.IsProfessional());
		}

		/// <summary>
		/// Returns the DialogService time-up flag, which Initialize sets to true on the trial path.
		/// </summary>
		public bool IsRegistered()
		{
			return DialogService.IsTimeUp();
		}

		/// <summary>
		/// regInfo is passed by reference so the data context can replace the caller's array.
		/// </summary>
		public void LoadRegistration(ref string[] regInfo)
		{
			DialogService.GetDataContext().LoadRegistration(ref regInfo);
		}

		public string GetRegistrationKey()
		{
			return DialogService.GetDataContext().GetRegistrationKey();
		}

		public AppReg GetAppReg()
		{
			return DialogService.GetDataContext().GetAppReg();
		}

		public void ShowNotification(string title, string message, int timeoutInSeconds)
		{
			DialogService.ShowTimedMessage(title, message, timeoutInSeconds);
		}

		/// <summary>
		/// A non-pro build needs more than one whole day left before expiredDate. A pro build needs
		/// loadable registration info and gets one chance to enter it through the field dialog.
		/// Each failure calls Application.Exit, which only asks the message loop to close, so
		/// execution goes on to the version check.
		/// </summary>
		private void VerifyLicense(Windows.Form form, DateTime expiredDate, out bool sameVersion, out string[] regInfo)
		{
			regInfo = new string[0];
			if (!DialogService.IsProfessional())
			{
				TimeSpan remaining = expiredDate - DateTime.Now;
				// TimeSpan.Days truncates toward zero, so 1 day 23 hours left gives 1 and expires,
				// as does any past date, which gives zero or negative days.
				if (remaining.Days <= 1)
				{
					this.ShowMessageBox(string.Concat("", ""));
					// The data context resets the registration before the exit request is made.
					DialogService.GetDataContext().ResetRegistration();
					Windows.Application.Exit();
				}
			}
			else if (!this.TryLoadRegInfo(out regInfo))
			{
				// The dictionary returned by the field dialog is ignored; only the second
				// TryLoadRegInfo decides whether to request an exit.
				this.LoadRegistrationData(DialogService.IsProfessional(), DialogService.GetAppDbName());
				if (!this.TryLoadRegInfo(out regInfo))
				{
					Windows.Application.Exit();
				}
			}
			// Runs on every path, even after an exit request, and sets sameVersion from the data
			// context.
			DialogService.GetDataContext().CheckSameVersion(out sameVersion);
		}

		/// <summary>
		/// Public entry point over VerifyLicense; the form argument is passed on, but VerifyLicense
		/// does not use it.
		/// </summary>
		public void CheckLicense(Windows.Form form, DateTime expiredDate, out bool sameVersion, out string[] regInfo)
		{
			this.VerifyLicense(form, expiredDate, out sameVersion, out regInfo);
		}

		public void SetDbName(string applicationDBName)
		{
			DialogService.GetDataContext().SetDbName(applicationDBName);
		}

		public void ClearDbName(string applicationDBName)
		{
			DialogService.GetDataContext().ClearDbName(applicationDBName);
		}
		
		#endregion
		#region Forms

        /// <summary>
        /// Loads the AppSetting array from XML in config.dll in the public folder. For each entry
        /// whose page equals the form's Name, it copies a value by reflection. Loading writes
        /// setting.value into the property; saving reads the property into setting.value and then
        /// rewrites the whole file.
        /// </summary>
        private AppSetting[] ProcessSettings(Windows.Form form, bool isSaving, string applicationDBName)
        {
            string filename = Utilities.GetPubFolder(applicationDBName) + "config.dll";
            AppSetting[] array = new AppSetting[0];
            // Without the file, the array stays empty, the loop does nothing, and a save writes an
            // empty array back.
            if (FileManager.Exists(filename))
            {
                array = (AppSetting[])XMLUtility.Deserialize(filename);
            }
            // If Deserialize returns null, nothing is applied or written and null is returned to
            // the caller.
            if (array != null)
            {
                string formName = form.Name;
                Type formType = form.GetType();
                string text = "";
                foreach (AppSetting setting in array)
                {
                    // Entries for other pages are left as they are, so a save writes them back
                    // unchanged.
                    if (setting.page != formName)
                    {
                        continue;
                    }
                    try
                    {
                        text = setting.propertyName;
                        // A non-empty controlName targets a property of that control field; an
                        // empty one targets a property of the form itself.
                        if (setting.controlName != "")
                        {
                            // IgnoreCase together with NonPublic finds private designer fields
                            // even when the stored name differs in case, such as btnok for a field
                            // named btnOK.
                            FieldInfo field = formType.GetField(setting.controlName, BindingFlags.IgnoreCase | BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);
                            if (field == null)
                            {
                                // An entry naming a control the form lacks is skipped and stays
                                // unchanged in the file.
                                continue;
                            }
                            if (!isSaving)
                            {
                                Reflection.SetProperty(field.GetValue(form), text, setting.value);
                            }
                            else
                            {
                                // Values are stored as strings through Utility.GetString, so the
                                // file holds text for every property type.
                                setting.value = Utility.GetString(Reflection.GetProperty(field.GetValue(form), text));
                            }
                        }
                        else
                        {
                            if (!isSaving)
                            {
                                Reflection.SetProperty(form, text, setting.value);
                            }
                            else
                            {
                                setting.value = Utility.GetString(Reflection.GetProperty(form, text));
                            }
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
                // Rewrites every entry, including those of other pages, with the values gathered
                // above.
                if (isSaving)
                {
                    FileManager.WriteText(filename, XMLUtility.Serialize(array));
                }
            }
            return array;
		}

		/// <summary>
		/// Overwrites config.dll with the given array without reading or merging the existing
		/// entries; File.WriteAllText creates or truncates the file.
		/// </summary>
		public void SaveSettingsFile(AppSetting[] settings, string applicationDBName)
        {
            string filename = Utilities.GetPubFolder(applicationDBName) + "config.dll";
            File.WriteAllText(filename, XMLUtility.Serialize(settings));
		}
		
		public AppSetting[] LoadSettings(Windows.Form form, string applicationDBName)
        {
            return this.ProcessSettings(form, false, applicationDBName);
		}
		
		public void SaveSettings(Windows.Form form, string applicationDBName)
        {
            this.ProcessSettings(form, true, applicationDBName);
		}

        /// <summary>
        /// Runs for exceptions on the UI thread. The exception text is logged first; unless errors
        /// are suppressed, a dialog is shown and the process is then killed, so no finally blocks
        /// or exit events run.
        /// </summary>
        private void OnThreadException(object sender, ThreadExceptionEventArgs e)
        {
            string str = e.Exception.ToString();
            DialogService.GetDataContext().WriteLog("" + str);
            if (this.IsErrorSuppressed()) { return; }
            DialogService.ShowButtonDialog(errorCaption, errorMessage, new string[] { "OK" });
            Process.GetCurrentProcess().Kill();
        }
		
		/// <summary>
		/// Same handling for exceptions on any thread; when errors are suppressed this only logs,
		/// and the runtime's own unhandled-exception handling follows after it returns.
		/// </summary>
		private void OnUnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            string str = e.ExceptionObject.ToString();
            DialogService.GetDataContext().WriteLog("" + str);
            if (this.IsErrorSuppressed()) { return; }
            DialogService.ShowButtonDialog(errorCaption, errorMessage, new string[] { "OK" });
            Process.GetCurrentProcess().Kill();
		}
		
		/// <summary>
		/// Starts the given path as a process and disposes the Process object right after the
		/// start, without waiting for it.
		/// </summary>
		public void OpenFolder(string folderPath)
		{
			Process process = new Process();
			process.StartInfo.FileName = folderPath;
			process.Start();
			process.Dispose();
		}

		public void OpenDataFolder()
		{
			string folderPath = DialogService.GetDataContext().GetDataFolder();
			this.OpenFolder(folderPath);
		}
		
		public string FetchFromServer(string urlToServer)
        {
            return DialogService.GetDataContext().FetchFromServer(urlToServer);
		}
		
		/// <summary>
		/// Builds a URL from the serial id and opens it through OpenUrl.
		/// </summary>
		public void OpenSerialUrl(int serialId)
        {
            this.OpenUrl("" + serialId.ToString());
        }

        public void OpenUrl(string url)
        {
            Helper.OpenUrl(url);
        }

        /// <summary>
        /// Calls a protected web service method.
        /// </summary>
        /// <typeparam name="T">The type of return value from the web service.</typeparam>
        /// <param name="serviceName"></param>
        /// <param name="methodName"></param>
        /// <param name="args">The arguments that need to pass to the web service, following the order in the web service.</param>
        /// <param name="timeoutSeconds"></param>
        /// <param name="defaultValue"></param>
        /// <returns></returns>
        public T CallService<T>(string serviceName, string methodName, object[] args, int timeoutSeconds, T defaultValue)
        {
            // Starts as defaultValue, so an exception leaves the caller's default in place;
            // failures are reported through DialogService, not thrown.
            T result = defaultValue;
            try
            {
                string text = "";
                // text is filled by reference during the request; a non-empty message is reported
                // while the result is still returned.
                result = HttpServiceUtility.RequestResult_ProtectedServices<T>(defaultValue, ref text, "", timeoutSeconds, serviceName, methodName, args);
                if (!string.IsNullOrEmpty(text))
                {
                    DialogService.ReportMessage(text);
                }
            }
            catch (Exception ex)
            {
                DialogService.ReportMessage(Utility.GetString(ex));
            }
            return result;
		}
		
		/// <summary>
		/// AllowFullOpen false hides the custom-color section; on cancel, defaultColor comes back
		/// unchanged.
		/// </summary>
		public Color PickColorWithDefault(Color defaultColor)
		{
			Color color = defaultColor;
            ColorDialog colorDialog = new ColorDialog();
			colorDialog.AllowFullOpen = false;
            if (colorDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                color = colorDialog.Color;
            }
            colorDialog.Dispose();
            return color;
		}
		
		public bool ConfirmAction()
		{
			return this.AskYesNo("", "");
		}

		/// <summary>
		/// True only when the user clicks Yes; closing the box any other way gives false.
		/// </summary>
		public bool AskYesNo(string message, string title)
        {
            if (System.Windows.Forms.MessageBox.Show(message, title, MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
            {
                return true;
            }
            return false;
        }

		/// <summary>
		/// Busy-waits and pumps the message queue with DoEvents until numSeconds of UTC time have
		/// passed, keeping a CPU core busy. Zero or negative values return at once. Other UI
		/// handlers can run during the wait.
		/// </summary>
		public void WaitSeconds(int numSeconds)
		{
			DateTime end = DateTime.UtcNow.AddSeconds(numSeconds);
            while (DateTime.UtcNow < end)
            {
                Windows.Application.DoEvents();
            }
		}

		/// <summary>
		/// Hides the list while it selects each item and shows it again at the end; on a
		/// single-selection ListBox, each SetSelected(true) moves the one selection, so only the
		/// last item ends up selected.
		/// </summary>
		public void SetAllListItemsSelected(Windows.ListBox lstBox, bool trueFalse)
        {
            lstBox.Visible = false;
            for (int i = 0; i < lstBox.Items.Count; i++)
            {
                lstBox.SetSelected(i, trueFalse);
            }
            lstBox.Visible = true;
		}
		
		public void SetListItemsSelected(Windows.ListBox lstBox, bool trueFalse)
		{
			this.SetAllListItemsSelected(lstBox, trueFalse);
		}

		/// <summary>
		/// Same hide, loop and show pattern as the list selection helper, setting each item's
		/// checked state instead.
		/// </summary>
		public void SetAllItemsChecked(Windows.CheckedListBox lstBox, bool trueFalse)
        {
            lstBox.Visible = false;
            for (int i = 0; i < lstBox.Items.Count; i++)
            {
                lstBox.SetItemChecked(i, trueFalse);
            }
            lstBox.Visible = true;
		}

		/// <summary>
		/// Returns true when any item is selected; otherwise it shows errorMessage in an error box
		/// only when the message is non-empty, and returns false.
		/// </summary>
		public bool ValidateListSelection(Windows.ListBox listbox, string errorMessage)
        {
            if (listbox.SelectedIndex >= 0)
            {
                return true;
            }
            if (!string.IsNullOrEmpty(errorMessage))
            {
                System.Windows.Forms.MessageBox.Show(errorMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            return false;
		}
		
		/// <summary>
		/// Removes the control box and the minimize and maximize buttons and fixes the border, so
		/// the user cannot resize or close the form from its frame.
		/// </summary>
		public void LockFormStyle(Windows.Form form)
        {
            form.ControlBox = false;
            form.MinimizeBox = false;
            form.MaximizeBox = false;
            form.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
		}

		/// <summary>
		/// Kills the current process at once without showing anything; Initialize calls it to end a
		/// run while an earlier trial record is still active.
		/// </summary>
		public void ShowExpiredNotice()
		{
			Process.GetCurrentProcess().Kill();
		}
		
		public void ShowErrorMessage()
		{
			MessageBox.Show("Not allowed", "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
		}
		
		/// <summary>
		/// Returns an empty string on cancel, so callers test for an empty result and not for null.
		/// </summary>
		public string ShowSaveFileDialog(string defaultFilename, string filter)
		{
			SaveFileDialog saveFileDialog = new SaveFileDialog();
			saveFileDialog.FileName = defaultFilename;
			saveFileDialog.Filter = filter;
			if (saveFileDialog.ShowDialog() != System.Windows.Forms.DialogResult.OK)
			{
				return "";
			}
			return saveFileDialog.FileName;
		}
		
		/// <summary>
		/// Uses the single-selection path, which always returns a one-element array, so index 0 is
		/// in range even on cancel.
		/// </summary>
		public string ShowOpenFileDialog(string defaultExtension, string filter)
		{
			return this.SelectFiles(defaultExtension, filter, false)[0];
		}

		public string[] SelectFiles(string defaultExtension, string filter)
		{
			return this.SelectFiles(defaultExtension, filter, true);
		}

		public string[] SelectFiles(string filter)
		{
			return this.SelectFiles("", filter, true);
		}

		public string[] SelectFiles()
		{
			return this.SelectFiles("", "", true);
		}

		/// <summary>
		/// On cancel, multi-select returns an empty array, while single-select returns one empty
		/// entry to keep index 0 valid.
		/// </summary>
		private string[] SelectFiles(string defaultExtension, string filter, bool multiSelect)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog();
            openFileDialog.DefaultExt = defaultExtension;
            openFileDialog.Filter = filter;
            openFileDialog.Multiselect = multiSelect;
            if (openFileDialog.ShowDialog() != System.Windows.Forms.DialogResult.OK)
            {
                if (multiSelect)
                {
                    return new string[0];
                }
                return new string[1]
                {
                    ""
                };
            }
            if (multiSelect)
            {
                return openFileDialog.FileNames;
            }
            return new string[1]
            {
                openFileDialog.FileName
            };
		}

		/// <summary>
		/// Returns an empty string when the dialog is cancelled.
		/// </summary>
		public string SelectFolder(string description)
		{
			FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();
			folderBrowserDialog.Description = description;
			string text = "";
            if (folderBrowserDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                text = folderBrowserDialog.SelectedPath;
            }
            return text;
		}
		
		#endregion
		#region Data Listing
		
		/// <summary>
		/// Copies every item, selected or not, casting each to T; an item of another type throws
		/// InvalidCastException.
		/// </summary>
		public T[] GetListItems<T>(Windows.ListBox list)
		{
			List<T> items = new List<T>();
			foreach (T item in list.Items)
			{
				items.Add(item);
			}
			return items.ToArray();
		}

		/// <summary>
		/// Checks the cell in column 0 of each row and collects the bound objects of checked rows.
		/// EndEdit first commits a box the user is still editing, so a box just clicked counts. Any
		/// failure empties the whole result, such as column 0 not being a check box (the as-cast
		/// gives null) or an item that cannot be cast to T.
		/// </summary>
		public T[] GetCheckedRows<T>(Windows.DataGridView grid)
        {
            List<T> list = new List<T>();
            grid.EndEdit();
            try
            {
                foreach (Windows.DataGridViewRow row in grid.Rows)
                {
                    DataGridViewCheckBoxCell checkBoxCell = row.Cells[0] as DataGridViewCheckBoxCell;
                    // A null value, as in a row never touched, is treated as unchecked.
                    if (checkBoxCell.Value != null)
                    {
                        if (Utility.GetBool(checkBoxCell.Value))
                        {
                            list.Add((T)row.DataBoundItem);
                        }
                    }
                }
            }
            catch
            {
                list = new List<T>();
            }
			return list.ToArray();
		}

		/// <summary>
		/// Same scan as GetCheckedRows, but it collects the idColumnName cell of each checked row
		/// through Utility.GetInt; an unknown column name throws and gives an empty array.
		/// </summary>
		public int[] GetCheckedIds(Windows.DataGridView grid, string idColumnName)
        {
            List<int> ids = new List<int>();
            grid.EndEdit();
            try
            {
                foreach (Windows.DataGridViewRow row in grid.Rows)
                {
                    DataGridViewCheckBoxCell checkBoxCell = row.Cells[0] as DataGridViewCheckBoxCell;
                    if (checkBoxCell.Value != null)
                    {
                        if (Utility.GetBool(checkBoxCell.Value))
                        {
                            ids.Add(Utility.GetInt(row.Cells[idColumnName].Value));
                        }
                    }
                }
            }
            catch
            {
                ids = new List<int>();
            }
			return ids.ToArray();
		}

		/// <summary>
		/// Returns only the selected items, in SelectedItems order, each cast to T.
		/// </summary>
		public T[] GetAllListItems<T>(Windows.ListBox list)
		{
			List<T> items = new List<T>();
			foreach (T selectedItem in list.SelectedItems)
			{
				items.Add(selectedItem);
			}
			return items.ToArray();
		}

		/// <summary>
		/// Returns default(T) when nothing is selected, so for value types an empty selection looks
		/// the same as a selected default value.
		/// </summary>
		public T GetSelectedComboItem<T>(Windows.ComboBox ddl)
		{
			T result = default(T);
			if (ddl.SelectedIndex >= 0)
			{
				result = (T)ddl.SelectedItem;
			}
			return result;
		}

		public T[] GetCheckedListItems<T>(Windows.CheckedListBox checkedListBox)
		{
			List<T> list = new List<T>();
			foreach (T checkedItem in checkedListBox.CheckedItems)
			{
				list.Add(checkedItem);
			}
			return list.ToArray();
		}

		/// <summary>
		/// Returns the item only when exactly one is selected; no selection or several selections
		/// give default(T).
		/// </summary>
		public T GetSingleListItem<T>(Windows.ListBox list)
		{
			T result = default(T);
			T[] array = this.GetAllListItems<T>(list);
			if (array.Length == 1)
			{
				result = array[0];
			}
			return result;
		}

		/// <summary>
		/// Casts each selected row's bound object; a row without one gives null, which throws when
		/// T is a value type.
		/// </summary>
		public T[] GetSelectedRows<T>(Windows.DataGridView grid)
		{
			List<T> list = new List<T>();
			foreach (DataGridViewRow row in grid.SelectedRows)
			{
				list.Add((T)row.DataBoundItem);
			}
			return list.ToArray();
		}

		public T GetSelectedRowItem<T>(Windows.DataGridView grid)
		{
			return this.GetSelectedRowItem<T>(grid, default(T), false, "No item is selected!");
		}

		public T GetSelectedRowItem<T>(Windows.DataGridView grid, T defaultValue)
		{
			return this.GetSelectedRowItem<T>(grid, defaultValue, false, "No item is selected!");
		}

		/// <summary>
		/// Returns the item of the single selected row, or defaultValue otherwise. When showError
		/// is set, the message appears unless a non-null item different from defaultValue was
		/// found. Example: with defaultValue null, one selected row returns that row silently,
		/// while two selected rows return null and show errorMessage.
		/// </summary>
		public T GetSelectedRowItem<T>(Windows.DataGridView grid, T defaultValue, bool showError, string errorMessage = "No item is selected!")
        {
            T val = defaultValue;
            T[] array = this.GetSelectedRows<T>(grid);
            if (array.Length == 1)
            {
                val = array[0];
            }
            if (showError)
            {
                // A null val skips the Equals call and leaves showError true, so the message is
                // shown.
                if (val != null)
                {
                    if (!val.Equals(defaultValue))
                    {
                        showError = false;
                    }
                }
                if (showError)
                {
                    this.ShowMessage(errorMessage);
                }
            }
            return val;
		}

		public void BindCheckedList<T>(Windows.CheckedListBox chkList, T[] items, string displayMember)
		{
			chkList.DataSource = items;
			chkList.DisplayMember = displayMember;
		}

		public void LogMessage(string message)
		{
			DialogService.ReportMessage(message);
		}
		
		/// <summary>
		/// Returns DialogService.GetUserFullName, the same value ShowMessageBox(string) and the
		/// trial dialogs use as their caption.
		/// </summary>
		public string GetAppName()
		{
			return DialogService.GetUserFullName();
		}

		public string GetAppVersion()
		{
			return DialogService.GetUserEmail();
		}

		public string GetAppKey()
		{
			return DialogService.GetUserStatus();
		}

		public float GetDisplayScale()
		{
			return DialogService.GetUsageRatio();
		}

		public void ClearSession()
		{
            DialogService.ResetUser();
		}

		/// <summary>
		/// For a non-pro build, runs CheckForUpdate without auto navigation; if the answer contains
		/// "success", it resets the user and requests an exit. It returns true exactly when
		/// isCurrentVersionPro is false, whatever the answer.
		/// </summary>
		public bool CheckProUpgrade(bool isCurrentVersionPro)
        {
            if (!isCurrentVersionPro)
            {
                string text = this.CheckForUpdate(false);
                if (text.Contains("success"))
                {
                    DialogService.ResetUser();
                    Windows.Application.Exit();
                }
            }
            return !isCurrentVersionPro;
		}
		
		public string GetRegistrationStatus()
		{
			return DialogService.GetUserToken();
		}
		
		/// <summary>
		/// Screen.FromRectangle picks the screen holding the largest part of the form's bounds, so
		/// full screen fills the monitor the form mostly sits on.
		/// </summary>
		private Windows.Screen GetCurrentScreen(System.Windows.Forms.Form form)
		{
			return Windows.Screen.FromRectangle(new Rectangle(form.Location, form.Size));
		}
		
		public string GetMachineId()
		{
			return DialogService.GetAppUserKey();
		}
		
		/// <summary>
		/// Full screen first sets Normal state, so the borderless form takes the screen bounds
		/// instead of staying maximized. Leaving full screen restores the sizable border but not
		/// the earlier size or position.
		/// </summary>
		public void SetFullScreen(Windows.Form form, bool fullscreen)
        {
            if (fullscreen)
            {
                form.WindowState = System.Windows.Forms.FormWindowState.Normal;
                form.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
                form.Bounds = this.GetCurrentScreen(form).Bounds;
                return;
            }
            form.WindowState = System.Windows.Forms.FormWindowState.Normal;
            form.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
		}
		
		#endregion
		#region Buttons

		/// <summary>
		/// Saves the text, disables the button and repaints at once with DoEvents, so the change
		/// shows before the caller's long work blocks the UI thread.
		/// </summary>
		public void BeginButtonProcessing(Windows.Button button, string processingText = "Processing...")
		{
            this.originalButtonText = button.Text;
            button.Enabled = false;
            button.Text = processingText;
            Windows.Application.DoEvents();
		}
		
		/// <summary>
		/// An empty text restores the text BeginButtonProcessing saved, so both calls should wrap
		/// the same button.
		/// </summary>
		public void EndButtonProcessing(Windows.Button button, string text = "")
		{
            if (string.IsNullOrEmpty(text))
            {
                text = this.originalButtonText;
            }
            button.Text = text;
            button.Enabled = true;
            Windows.Application.DoEvents();
        }

        public string PromptInput(string message, string defaultValue)
        {
            return DialogService.PromptInput(message, defaultValue);
        }
		#endregion

		#region Membership GUI
		/// <summary>
		/// Shows the field dialog and returns its entries; VerifyLicense calls this when pro
		/// registration info cannot be loaded.
		/// </summary>
		public Dictionary<string, string> LoadRegistrationData(bool isPro, string applicationDBName)
        {
            return DialogService.ShowFieldDialog(isPro, applicationDBName);
        }

        public void ShowApplicationForm(int applicationId)
        {
            new ApplicationForm(applicationId)
            {
                StartPosition = Windows.FormStartPosition.CenterParent
            }.ShowDialog();
        }

		public void ShowMainForm()
        {
            this.CenterAndShow(new MainForm());
		}

        public void ShowActivationForm()
        {
            this.CenterAndShow(new ActivationForm());
		}

        /// <summary>
        /// When ignoreProCheck is true, RequestCancel is called on the form before it is shown
        /// modally.
        /// </summary>
        public void ShowUpdateForm(string currentName, string applicationDBName, bool silentMode, bool ignoreProCheck = false, string customMessage = "")
        {
            var frm = new UpdateCheckForm(currentName, applicationDBName, silentMode, customMessage);
            if (ignoreProCheck)
            {
                frm.RequestCancel();
            }
            frm.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            frm.ShowDialog();
		}

        public void ShowProfileForm()
        {
            var frm = new InfoForm();
            frm.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            frm.ShowDialog();
		}

		/// <summary>
		/// Shows a two-button message box and returns the clicked button's text; with autoGotoUrl,
		/// a non-empty answer also clears the session. CheckProUpgrade tests this text for
		/// "success".
		/// </summary>
		public string CheckForUpdate(bool autoGotoUrl = false)
        {
            string caption = "";
            string message = "";
            string[] buttons = new string[] { "", "" };
            string result = this.ShowMessageBox(caption, message, buttons);
            if (autoGotoUrl)
            {
                if (result != "")
                {
                    this.ClearSession();
                }
            }
            return result;
		}
		
		public void SetStoredDbName(string applicationDBName)
		{
			DialogService.GetDataContext().SetStoredDbName(applicationDBName);
		}

		/// <summary>
		/// TopMost keeps the modal form above other windows while ShowDialog blocks until it
		/// closes.
		/// </summary>
		public void CenterAndShow(Windows.Form form)
		{
			form.StartPosition = Windows.FormStartPosition.CenterParent;
			form.TopMost = true;
			form.ShowDialog();
		}

		/// <summary>
		/// Same placement as CenterAndShow, but modeless, so the call returns at once.
		/// </summary>
		public void ShowAsDialog(Windows.Form form)
		{
			form.StartPosition = Windows.FormStartPosition.CenterParent;
			form.TopMost = true;
			form.Show();
		}

		public void RefreshRegistrationView()
		{
			DialogService.GetDataContext().RefreshRegistrationView();
		}

		/// <summary>
		/// Asks the user only when the data context reports a stored key and returns the clicked
		/// button's text; otherwise it returns an empty string.
		/// </summary>
		public string GetStoredKey()
		{
			string result = "";
			if (DialogService.GetDataContext().HasStoredKey())
			{
				string message = "";
				result = this.ShowMessageBox("", message, new string[] { "", "" });
			}
			return result;
		}

		public string ShowMessage(string message)
		{
			return this.ShowMessageBox("", message, new string[] { "" });
		}

		public string ShowMessageBox(string message)
		{
			return this.ShowMessageBox(DialogService.GetUserFullName(), message, new string[] { "" });
		}

		/// <summary>
		/// Shows MessageDialog modally and on top, then reads GetResult before disposing the
		/// dialog, so the clicked text is taken while the object still exists.
		/// </summary>
		public string ShowMessageBox(string caption, string message, string[] buttons)
		{
			string result = "";
			MessageDialog dialog = new MessageDialog(caption, message, buttons);
			dialog.StartPosition = Windows.FormStartPosition.CenterParent;
			dialog.TopMost = true;
			dialog.ShowDialog();
			result = dialog.GetResult();
			dialog.Dispose();
			return result;
		}

		/// <summary>
		/// The params form lets callers list buttons inline, such as ShowMessageBox2(caption, text,
		/// "Yes", "No").
		/// </summary>
		public string ShowMessageBox2(string caption, string message, params string[] buttons)
		{
			return this.ShowMessageBox(caption, message, buttons);
		}

        /// <summary>
        /// Builds one delimited string per public property with a non-null value, joining a control
        /// name from Utilities.GetControlName, the value text and the property name;
        /// TransferFormData splits these strings back into parts. Properties holding null are left
        /// out.
        /// </summary>
        private string[] GetPropertyEntries(object obj)
        {
            List<string> entries = new List<string>();
            PropertyInfo[] properties = obj.GetType().GetProperties();
            for (int i = 0; i < properties.Length; i++)
            {
                PropertyInfo property = properties[i];
                string name = property.Name;
                name = name.Replace("", "");
                object value = property.GetValue(obj, null);
                if (value != null)
                {
                    entries.Add(string.Concat(new string[] { Utilities.GetControlName(name), "", Utility.GetString(value), "", name }));
                }
            }
            return entries.ToArray();
        }

        /// <summary>
        /// For each entry, finds a form field named from parts[0], with a second lookup when the
        /// first one misses. It then pushes parts[2] into the control property or reads the control
        /// property into the object property named parts[3]. An entry that splits into fewer than
        /// four parts throws, and the catch swallows that.
        /// </summary>
        private void TransferFormData(Windows.Form form, object obj, bool getData)
        {
            FieldInfo fieldInfo;
            Type formType = form.GetType();

            string[] entries = GetPropertyEntries(obj);
            string[] parts;
            string propertyName = "";

            foreach (string rawField in entries)
            {
                parts = Regex.Split(rawField, "");
                try
                {
                    // propertyName is reset for each entry before the lookups pick the property
                    // the matched control uses.
                    propertyName = "";

                    fieldInfo = formType.GetField("" + parts[0], BindingFlags.IgnoreCase | BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);
                    if (fieldInfo == null)
                    {
                        propertyName = "";
                        fieldInfo = formType.GetField("" + parts[0], BindingFlags.IgnoreCase | BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);
                    }
                    if (fieldInfo == null)
                    {
                        continue;
                    }

                    if (getData == false)
                    {
                        // Loading passes the value's string form, leaving any type conversion to
                        // Reflection.SetProperty.
                        Reflection.SetProperty(fieldInfo.GetValue(form), propertyName, parts[2]);
                    }
                    else
                    {
                        var controlValue = Reflection.GetProperty(fieldInfo.GetValue(form), propertyName);
                        Reflection.SetProperty(obj, parts[3], controlValue);
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Copies the object's non-null property values into the matching form controls.
        /// </summary>
        public void LoadFormData(Windows.Form form, object obj)
        {
            TransferFormData(form, obj, false);
        }

        /// <summary>
        /// Copies control values back into the object; properties that held null when the call
        /// began are skipped by GetPropertyEntries, so they are never filled.
        /// </summary>
        public void SaveFormData(Windows.Form form, object obj)
        {
            TransferFormData(form, obj, true);
        }
		#endregion
		#region DataGrid Utility

		/// <summary>
		/// Linear search using Equals on each item's property value, returning -1 when there is no
		/// match. A null property value throws on Equals. Boxed values also compare by type, so int
		/// 5 does not equal long 5.
		/// </summary>
		public int FindItemIndex<T>(T[] items, string propertyName, object value)
        {
            int index = 0;
            foreach (T item in items)
            {
                if (Reflection.GetProperty(item, propertyName).Equals(value))
                {
                    return index;
                }
                index++;
            }
            return -1;
		}

		/// <summary>
		/// Returns column 0 of the first selected row as an int, or 0 when nothing is selected or
		/// the conversion throws; after AddSelectionCheckBoxes, column 0 is the check box column.
		/// </summary>
		public int GetFirstRowId(Windows.DataGridView grid)
        {
            int result = 0;
            try
            {
                DataGridViewRow row = grid.SelectedRows[0];
                result = Utility.GetInt(row.Cells[0].Value);
            }
            catch { }
            return result;
		}

		public void HideAllColumns(Windows.DataGridView grid)
        {
            int num = 0;
            while (num < grid.Columns.Count)
            {
                grid.Columns[num].Visible = false;
                num++;
            }
		}

		public void ConfigureColumns(Windows.DataGridView grid, string[] columnNames)
		{
			this.ConfigureColumns(grid, columnNames, null);
		}

		/// <summary>
		/// Only sets Selected on the row; an index outside the rows throws
		/// ArgumentOutOfRangeException.
		/// </summary>
		public void SetRowVisible(Windows.DataGridView grid, int index)
		{
			grid.Rows[index].Selected = true;
		}

		public void FillColumn(Windows.DataGridView grid, string columnName)
		{
			grid.Columns[columnName].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
		}

		/// <summary>
		/// Shows only columns named in columnNames, titles them through Utilities.GetLabel and
		/// hides the rest. Sizes apply in the order the matching columns appear in the grid, and a
		/// size of 0 means fill. Example: grid columns Id, Name, Date with names {Date, Name} and
		/// sizes {80, 0} hide Id, give Name 80 and set Date to fill.
		/// </summary>
		public void ConfigureColumns(Windows.DataGridView grid, string[] columnNames, int[] columnSizes)
        {
            List<String> list = new List<String>();
            list.AddRange(columnNames);
            int sizeIndex = 0;
            for (int i = 0; i < grid.Columns.Count; i++)
            {
                // A blank name at position i skips grid column i entirely and leaves its
                // visibility and size as they were; the position is matched against the grid
                // column index, not against a name.
                if (columnNames.Length != 0 && i < columnNames.Length && string.IsNullOrWhiteSpace(columnNames[i]))
                {
                    continue;
                }
                if (list.Contains(grid.Columns[i].Name))
                {
                    grid.Columns[i].Visible = true;
                    grid.Columns[i].HeaderText = Utilities.GetLabel(grid.Columns[i].Name);
                    if (columnSizes != null && columnSizes.Length > sizeIndex)
                    {
                        int size = columnSizes[sizeIndex];
                        if (size == 0)
                        {
                            grid.Columns[i].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                        }
                        else
                        {
                            grid.Columns[i].Width = size;
                        }
                    }
                    // Advances for every shown column, even without sizes, so later sizes stay
                    // lined up with the shown columns.
                    sizeIndex++;
                }
                else
                {
                    grid.Columns[i].Visible = false;
                }
            }
		}

		/// <summary>
		/// Inserts a check box column at index 0 unless column 0 already is one, places a
		/// select-all box over its header, and makes the other cells read-only. With
		/// alwaysShowCheckbox, another column is inserted even when one already exists.
		/// </summary>
		public void AddSelectionCheckBoxes(Windows.DataGridView grid, bool alwaysShowCheckbox = false)
        {
            // Holds the manager and the grid for the header click, since the MouseClick delegate
            // only passes sender and event args.
            var handler = new CheckBoxClickHandler();
            handler.owner = this;
            handler.grid = grid;
            bool createCheckListbox = false;
            // If the checkbox column does not exist
            if (!(handler.grid.Columns[0] is Windows.DataGridViewCheckBoxColumn))
            {
                createCheckListbox = true;
            }
            if (alwaysShowCheckbox)
            {
                createCheckListbox = true;
            }
            if (createCheckListbox)
            {
                // Create the CheckBox column.
                Windows.DataGridViewCheckBoxColumn dataGridViewCheckBoxColumn = new Windows.DataGridViewCheckBoxColumn();
                // This name must match the key ToggleAllCheckBoxes uses to look up each row's
                // cell; otherwise that lookup throws.
                dataGridViewCheckBoxColumn.Name = "";
                dataGridViewCheckBoxColumn.HeaderText = "";
                dataGridViewCheckBoxColumn.Width = 30;
                handler.grid.Columns.Insert(0, dataGridViewCheckBoxColumn);
                // Align column headers to center.
                handler.grid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                // Set select mode to Full Row
                handler.grid.SelectionMode = Windows.DataGridViewSelectionMode.FullRowSelect;
                // The grid is made editable so the new cells can be toggled; the loop below locks
                // the other cells again.
                handler.grid.ReadOnly = false;
                // Create a CheckBox.
                Windows.CheckBox CheckBoxForHeader = new Windows.CheckBox();
                // Header box position: with column width 30 and box width 15, x is (30 - 10) / 2 =
                // 10 and y is 15 / 2 = 7 using integer division.
                CheckBoxForHeader.Size = new Size(15, 15);
                CheckBoxForHeader.Margin = new Padding(0);
                CheckBoxForHeader.Padding = new Padding(0);
                CheckBoxForHeader.BackColor = Color.Transparent;
                CheckBoxForHeader.MouseClick += new Windows.MouseEventHandler(handler.OnCheckBoxClicked);
                CheckBoxForHeader.Name = "";
                // Add the checkbox at the Header.
                handler.grid.Controls.Add(CheckBoxForHeader);
                // Location of the CheckBox.
                CheckBoxForHeader.Location = new Point((dataGridViewCheckBoxColumn.Width - (CheckBoxForHeader.Size.Width - 5)) / 2, CheckBoxForHeader.Size.Height / 2);
            }
            // Only rows present now are locked; rows added later keep their columns' default
            // read-only state.
            foreach (DataGridViewRow row in handler.grid.Rows)
            {
                foreach (DataGridViewCell cell in row.Cells)
                {
                    if (cell.ColumnIndex != 0)
                    {
                        cell.ReadOnly = true;
                    }
                }
            }
        }

        /// <summary>
        /// Sets the cell of every row to the header box's state, then EndEdit commits any cell
        /// still being edited so the grid shows the new values.
        /// </summary>
        private void ToggleAllCheckBoxes(Object sender, EventArgs e, Windows.DataGridView grid)
        {
            // Check/uncheck the checkboxes in the Rows.
            Windows.CheckBox currentCheckbox = (Windows.CheckBox)sender;
            foreach (Windows.DataGridViewRow item in grid.Rows)
            {
                Windows.DataGridViewCheckBoxCell selCell = item.Cells[""] as Windows.DataGridViewCheckBoxCell;
                selCell.Value = currentCheckbox.Checked;
            }
            grid.EndEdit();
        }
		
		/// <summary>
		/// MultiSelect with full-row selection lets GetSelectedRows and GetCheckedRows work on
		/// several whole rows.
		/// </summary>
		public void ConfigureGridStyle(Windows.DataGridView grid)
		{
			grid.RowHeadersVisible = false;
			grid.SelectionMode = Windows.DataGridViewSelectionMode.FullRowSelect;
			grid.AllowUserToAddRows = false;
			grid.AllowUserToDeleteRows = false;
			grid.AllowUserToResizeRows = false;
			grid.AllowUserToOrderColumns = false;
			grid.MultiSelect = true;
		}
		#endregion
		#region Popup

		/// <summary>
		/// Two-button confirmation that turns the returned button text into a bool, false unless
		/// the comparison below matches.
		/// </summary>
		public bool AskConfirmation(string message)
        {
            bool result = false;
            string answer = this.ShowMessageBox("", message, new string[] { "", "" });
            if (answer == "")
            {
                result = true;
            }
            return result;
		}

		/// <summary>
		/// Creates a new TimedMessage on each call and shows it centered and modeless; closing it
		/// after the given milliseconds is left to TimedMessage.
		/// </summary>
		public void ShowAutoClosePopup(Windows.Form parent, int numMilliSecondsAutoClose, string message)
		{
			TimedMessage popup = new TimedMessage(numMilliSecondsAutoClose, message);
			this.ShowCentered(parent, popup);
		}

		/// <summary>
		/// Reuses one popup for each manager, centers it over parent and disables parent until
		/// HidePopup runs. It then pumps messages so the popup paints before the caller's blocking
		/// work.
		/// </summary>
		public void ShowPopup(Windows.Form parent, string message)
        {
            if (this.waitPopup == null)
            {
                this.waitPopup = new TimedMessage(0, "");
            }
            this.waitPopup.SetMessage(message);
            this.waitPopup.ShowInTaskbar = false;
            this.ShowCentered(parent, this.waitPopup);
            parent.Enabled = false;
            Windows.Application.DoEvents();
		}

		public void HideForm(Windows.Form form)
		{
			this.HidePopup(form);
		}

		/// <summary>
		/// Hides the shared popup, then re-enables and focuses the given form.
		/// </summary>
		public void HidePopup(Windows.Form form)
        {
            this.waitPopup.Hide();
            form.Enabled = true;
            form.Focus();
            Windows.Application.DoEvents();
		}

		/// <summary>
		/// Centers by arithmetic on current bounds. Example: a parent at Left 100 with Width 800
		/// and a popup Width 300 gives Left 100 + 250 = 350.
		/// </summary>
		private void ShowCentered(Windows.Form parentForm, Windows.Form popupForm)
        {
            popupForm.StartPosition = Windows.FormStartPosition.Manual;
            popupForm.Left = parentForm.Left + (parentForm.Width - popupForm.Width) / 2;
            popupForm.Top = parentForm.Top + (parentForm.Height - popupForm.Height) / 2;
            popupForm.Show();
		}

		public void ShowAboutBox(string title = "About", string message = "<arg1>\nCreated by: Example Studio\nWebsite: www.product.example\nBuild #<arg2>\n")
        {
            // Formats only when the text contains '<', passing the user full name and the
            // executable size as the two arguments in that order; a message without it is shown as
            // is.
            if (message.Contains("<"))
            {
                message = ScriptHelper.FormatText(message, new object[2]
                {
                    DialogService.GetUserFullName(),
                    GetExecutableSize()
                });
            }
            DialogService.ShowButtonDialog(title, message, new string[] { "OK" });
        }
		#endregion
		#region Application Core

		/// <summary>
		/// Throws away the version text that the out overload returns.
		/// </summary>
		public bool CheckForNewVersion(string applicationName, string applicationDBName)
		{
			string text = "";
			return this.CheckForNewVersion(applicationName, applicationDBName, out text);
		}

		public bool CheckForNewVersion(string applicationName, string applicationDBName, out string newVersion)
        {
            return DialogService.GetDataContext().CheckForNewVersion(applicationName, applicationDBName, out newVersion);
        }

        /// <summary>
        /// Get Exe file Length.
        /// </summary>
        /// <returns></returns>
        public long GetExecutableSize()
        {
            // Returns the size in bytes of the running executable; FileInfo.Length throws
            // FileNotFoundException if the file is missing.
            string filename = Windows.Application.ExecutablePath;
            FileInfo fileInfo = new FileInfo(filename);
            return fileInfo.Length;
        }

		/// <summary>
		/// Validate registration information.
		/// </summary>
		/// <param name="regInfo"></param>
		/// <returns></returns>
        public bool TryLoadRegInfo(out string[] regInfo)
        {
            return DialogService.GetDataContext().TryLoadRegInfo(out regInfo);
		}
		#endregion
		#region Membership
		public Renvevik.Membership.domain.User ShowRegistrationDialog(Windows.Form parent, string description = "", bool allowRegister = true, string defaultUsername = "", string defaultPassword = "", string internetError = "The $appName requires an active Internet connection. If you're using a firewall or anti-virus software, please make sure that it is not blocking $appName.")
		{
			// The default internetError text, with its $appName markers, is passed to
			// ShowLoginDialog unchanged.
			return DialogService.ShowLoginDialog(parent, description, allowRegister, defaultUsername, defaultPassword, internetError);
		}

		public void OpenRegistrationPage()
		{
			DialogService.GetDataContext().OpenRegistrationPage();
		}

		public void DisableButton(Windows.Button button, string message)
        {
            button.Text = message;
            button.Enabled = false;
		}

		public string FormatHtml(string html)
		{
			return DialogService.ShowHtmlDialog(html);
		}
		
		/// <summary>
		/// Builds a relative page path and opens it non-modally. Example: database name notes with
		/// isViet gives viet/notesvi.
		/// </summary>
		public void ShowHelp(string applicationDBName, bool isViet, Windows.FormBorderStyle formStyle, int width = 600, int height = 550)
        {
            string url = "viet/" + applicationDBName;
            if (isViet)
            {
                url = url + "vi";
            }
            this.ShowWebWindow("", url, width, height, formStyle, false);
		}

		/// <summary>
		/// Example: database name notes gives view-html/notes, opened non-modally.
		/// </summary>
		public void ShowSupportPage(string applicationDBName, Windows.FormBorderStyle formStyle, int width = 600, int height = 550)
        {
            string url = "view-html/" + applicationDBName;
            this.ShowWebWindow("", url, width, height, formStyle, false);
		}

		public void UploadFile(string uploadUrl, string toPath, bool isUnique)
		{
			DialogService.ShowUploadDialog(uploadUrl, toPath, isUnique);
		}

		public void SelectType(int typeId)
		{
			DialogService.ShowTypeDialog(typeId);
		}
		
		public void ResetAll()
		{
			DialogService.ShowMainDialog();
		}

		public void SetUsername(string username)
		{
			DialogService.ShowUserDialog(username);
		}

		/// <summary>
		/// Shows UnregisterForm modally, reads its result after it closes, then calls Close on it.
		/// </summary>
		public bool RunLoginDialog()
        {
            UnregisterForm form = new UnregisterForm();
            this.CenterAndShow(form);
            bool result = form.GetResult();
            form.Close();
            return result;
		}

        /// <summary>
        /// Takes the order id and serial key from the stored AppReg, using empty strings when there
        /// is none. It then activates through the DialogService settings object with the pro flag
        /// set at construction.
        /// </summary>
        public Renvevik.Membership.domain.User LoginUser(Renvevik.Membership.domain.User user, string applicationName)
        {
            string orderId = "";
            string serialKey = "";
            AppReg appReg = DialogService.GetSettings().GetAppReg();
            if (appReg != null)
            {
                orderId = appReg.orderId;
                serialKey = appReg.serialKey;
            }
            user = DialogService.GetSettings().ActivateUser(user, applicationName, DialogService.IsProfessional(), orderId, serialKey);
            return user;
        }

        public Renvevik.Membership.domain.User ActivateUser(Renvevik.Membership.domain.User user, string applicationName, bool isPro, string orderId = "", string serialKey = "")
		{
			return DialogService.ShowActivationDialog(user, applicationName, isPro, orderId, serialKey);
		}

		public void ShowWebWindow(string applicationName, string url, int width, int height, Windows.FormBorderStyle style, bool isModal = true)
		{
			DialogService.ShowWebWindow(applicationName, url, width, height, style, isModal);
		}

		public void ShowHtmlWindow(string applicationName, string html, int width, int height, Windows.FormBorderStyle style, bool isModal = true)
		{
			DialogService.ShowHtmlWindow(applicationName, html, width, height, style, isModal);
		}
		
		/// <summary>
		/// Opens a fixed 500 by 500 modal window; pageKey abc gives view-url/abc/.
		/// </summary>
		public void ShowPage(string pageKey, Windows.FormBorderStyle style)
		{
			string url = "view-url/" + pageKey + "/";
			DialogService.GetSettings().ShowWebWindow("", url, 500, 500, style, true);
		}

		public void SaveUser(string applicationName, Renvevik.Membership.domain.User user)
		{
			DialogService.ShowUserProfile(applicationName, user);
		}

		public void ClearUser(string applicationName)
		{
			DialogService.ShowStartupDialog(applicationName);
		}

        /// <summary>
        /// Returns the form's submitted RTF, read after the modal dialog has closed.
        /// </summary>
        public string PromptText(string defaultText)
        {
            string result = "";
            var inputForm = new TextInputForm(defaultText);
            this.CenterAndShow(inputForm);
            result = inputForm.GetSubmittedRtf();
            inputForm.Close();
            return result;
        }

		public void ShowOptionsForm()
		{
			this.CenterAndShow(new OptionsForm());
		}
		#endregion

		/// <summary>
		/// Carries the owner and the grid into the header box's MouseClick and forwards it to the
		/// owner's private ToggleAllCheckBoxes, which a nested class is allowed to call.
		/// </summary>
		private sealed class CheckBoxClickHandler
		{
			public LicenseManager owner;
			public Windows.DataGridView grid;

			internal void OnCheckBoxClicked(object sender, Windows.MouseEventArgs e)
			{
				owner.ToggleAllCheckBoxes(sender, e, grid);
			}
		}
	}
}
