/*
 * Tests LicenseManager's dialogs, popups, form settings, grid and list helpers, licence checks,
 * registration storage and service calls against a local ServiceServer. Modal dialogs are driven
 * by Ui.When timers, which are registered before the call that opens them. Every test uses one
 * database name built from the process id, and Dispose removes that folder and the one with "x"
 * appended. Cases whose run ends the process go through Run, which starts this same assembly under
 * mono with the database name and a mode. Main then plays that mode, and the test reads the
 * child's exit code and console output. Parallel runs are off because the tests share the static
 * server, the folders and Application.OpenForms.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Windows.Forms;
using App.Storage;
using Licensing;
using Microsoft.Win32;
using Mono.Data.Sqlite;
using Renvevik.Domain;
using Renvevik.Membership.domain;
using Shareable.domain;
using Shareable.utils;
using Stubs;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AccountActivation.Tests
{
    /// <summary>
    /// xUnit builds a new instance for each test and disposes it afterwards, so lm and parent are
    /// per test while Db and Server are shared by all.
    /// </summary>
    public class LicenseManagerTests : IDisposable
    {
        /// <summary>
        /// The process id keeps the folder apart from other runs; Run passes this same name to the
        /// child so both read one database.
        /// </summary>
        static readonly string Db = "AccountActivationTests" + Process.GetCurrentProcess().Id;
        /// <summary>
        /// One server for the class; Main starts its own for each child process.
        /// </summary>
        static readonly ServiceServer Server = new ServiceServer();
        readonly LicenseManager lm;
        /// <summary>
        /// Shown owner window: popups use it, and grids and list boxes are placed on it before
        /// their rows and items are read.
        /// </summary>
        readonly Form parent = new Form { Width = 400, Height = 300 };

        public LicenseManagerTests()
        {
            // Set before the manager is constructed so that lm's service calls reach the local
            // test server.
            DialogService.SiteUrl = Server.Url;
            // The second argument selects a professional build, as Main's isPro shows; here it is
            // false.
            lm = new LicenseManager(true, false, Db);
            // With errors suppressed, failures are written to the log rather than shown; the quiet
            // and loud child modes check both sides.
            lm.SetSuppressErrors(true);
            parent.Show();
        }

        public void Dispose()
        {
            parent.Dispose();
            // The settings file (config.dll) and the log (data.db) both live under this folder, so
            // deleting it gives the next test a clean state.
            Directory.Delete(Utilities.GetPubFolder(Db), true);
            Directory.Delete(Utilities.GetPubFolder(Db + "x"), true);
        }

        static string Log()
        {
            // group_concat joins every app_log description with commas, so tests assert on
            // substrings; an empty table yields DBNull, which Convert.ToString turns into "".
            using (var connection = new SqliteConnection("Data Source=" + Utilities.GetPubFolder(Db) + "data.db"))
            using (var command = new SqliteCommand("select group_concat(description) from app_log", connection))
            {
                connection.Open();
                return Convert.ToString(command.ExecuteScalar());
            }
        }

        /// <summary>
        /// fieldsAndValues alternates a TextBox name and its text, e.g. ("orderId", "A-1",
        /// "serialKey", "KEY-1") fills two boxes before OK is pressed.
        /// </summary>
        static void Fill(Form form, params string[] fieldsAndValues)
        {
            for (int i = 0; i < fieldsAndValues.Length; i += 2)
                Ui.Find<TextBox>(form, t => t.Name == fieldsAndValues[i]).Text = fieldsAndValues[i + 1];
            Ui.Click(form, "OK");
        }

        [Fact]
        public void MessageBoxesGiveTheAnswer()
        {
            // Each handler is registered before the blocking call, because the call does not
            // return until its dialog is closed.
            Ui.When("MessageDialog", f => Ui.Click(f, "No"));
            Assert.Equal("No", lm.ShowMessageBox("Title", "Pick one", new[] { "Yes", "No" }));

            Ui.When("MessageBoxForm", f => Ui.Click(f, "Yes"));
            Assert.True(lm.AskYesNo("Sure?", "Title"));

            // The confirmation's button captions are hidden strings, so its dialog has no button to press.
            Ui.When("MessageDialog", f => { Assert.Null(Ui.Find<Button>(f)); f.Close(); });
            Assert.False(lm.AskConfirmation("Sure?"));

            string about = null;
            // The text is read inside the handler, before OK closes the dialog.
            Ui.When("MessageDialog", f => { about = Ui.Find<RichTextBox>(f).Text; Ui.Click(f, "OK"); });
            lm.ShowAboutBox();
            Assert.StartsWith(lm.GetAppName(), about);
            // The build number in the about text is the value GetExecutableSize returns.
            Assert.Contains("Build #" + lm.GetExecutableSize(), about);
        }

        [Fact]
        public void PopupsShowAndClose()
        {
            DateTime start = DateTime.Now;
            // ShowAutoClosePopup returns with the popup still open; it must then close by itself
            // about 500 ms later, with the range allowing 50 ms early and 450 ms late.
            lm.ShowAutoClosePopup(parent, 500, "Saved");
            Assert.True(Ui.IsOpen("TimedMessage"));
            Assert.True(Ui.WaitFor(() => !Ui.IsOpen("TimedMessage"), 5000));
            Assert.InRange((DateTime.Now - start).TotalMilliseconds, 450, 950); // the time passed, not 10 ms a timer tick (ticks come later)

            lm.ShowPopup(parent, "Working");
            // Single also proves the auto-close popup is gone, since two TimedMessage forms would
            // fail it.
            Form popup = Application.OpenForms.Cast<Form>().Single(f => f.GetType().Name == "TimedMessage");
            // The owner is disabled while the popup shows; HidePopup only hides it and re-enables
            // the owner, so the test closes the form itself.
            Assert.True(popup.Visible && !parent.Enabled);
            Assert.Equal("Working", Ui.Find<Label>(popup).Text);
            lm.HidePopup(parent);
            Assert.True(!popup.Visible && parent.Enabled);
            popup.Close();

            // The notification is a TimedMessage titled "News" that must close on its own within
            // the 5 s wait.
            lm.ShowNotification("News", "Done", 1);
            Assert.Equal("Done", Ui.Find<Label>(Application.OpenForms.Cast<Form>().Single(f => f.Text == "News")).Text);
            Assert.True(Ui.WaitFor(() => !Ui.IsOpen("TimedMessage"), 5000));
        }

        [Fact]
        public void PromptsGiveWhatWasEntered()
        {
            // The dialog's fields are private and reached by reflection; OK returns the typed
            // text, Cancel the default.
            Ui.When("InputDialog", f => { Ui.Field<TextBox>(f, "txtAnswer").Text = "typed"; Ui.Field<Button>(f, "btnOK").PerformClick(); });
            Assert.Equal("typed", lm.PromptInput("Name?", "default"));
            Ui.When("InputDialog", f => { Ui.Field<TextBox>(f, "txtAnswer").Text = "typed"; Ui.Field<Button>(f, "btnCancel").PerformClick(); });
            Assert.Equal("default", lm.PromptInput("Name?", "default"));

            string typed = null, shown = null;
            Ui.When("TextInputForm", f =>
            {
                var box = Ui.Field<RichTextBox>(f, "txtLanguageText");
                // Typing goes through character messages so the form's own key handling runs: "as
                // " stays plain, and after chkViet is checked the keys "Vieetj nam" come out as
                // "Việt nam".
                Ui.Type(box, "as ");
                Ui.Field<CheckBox>(f, "chkViet").Checked = true;
                Ui.Type(box, "Vieetj nam");
                typed = box.Text;
                shown = box.Rtf;
                Ui.Field<Button>(f, "btnSubmit").PerformClick();
            });
            // On submit PromptText returns the box's RTF, not its plain text; on close it returns
            // null.
            string rtf = lm.PromptText("");
            Assert.Equal(shown, rtf);
            Assert.Equal("as Việt nam", typed);
            Ui.When("TextInputForm", f => Ui.Field<Button>(f, "btnClose").PerformClick());
            Assert.Null(lm.PromptText(""));
        }

        /// <summary>
        /// Its Name matches the page of the stored settings; public fields let the test set and
        /// read both controls.
        /// </summary>
        class SettingsForm : Form
        {
            public TextBox txtName = new TextBox();
            public CheckBox chkOn = new CheckBox();

            public SettingsForm()
            {
                Name = "SettingsForm";
                Controls.Add(txtName);
                Controls.Add(chkOn);
            }
        }

        /// <summary>
        /// An empty control name refers to the form itself, as the Width entry shows.
        /// </summary>
        static AppSetting Setting(string form, string control, string property)
        {
            return new AppSetting { page = form, controlName = control, propertyName = property };
        }

        [Fact]
        public void FormSettingsAreSavedAndLoaded()
        {
            // The settings file lists what to save; SaveSettings then takes the values from the
            // form and writes them into config.dll in the Db folder.
            lm.SaveSettingsFile(new[] { Setting("SettingsForm", "txtName", "Text"), Setting("SettingsForm", "chkOn", "Checked"), Setting("SettingsForm", "", "Width") }, Db);
            var form = new SettingsForm { Width = 345 };
            form.txtName.Text = "Lan";
            form.chkOn.Checked = true;
            lm.SaveSettings(form, Db);
            Assert.Contains("Lan", File.ReadAllText(Utilities.GetPubFolder(Db) + "config.dll"));

            var again = new SettingsForm();
            // Values come back as strings in file order ("True" for the check box, "345" for
            // Width) and are applied to the new form.
            AppSetting[] settings = lm.LoadSettings(again, Db);
            Assert.Equal(new[] { "Lan", "True", "345" }, settings.Select(s => s.value));
            Assert.Equal("Lan", again.txtName.Text);
            Assert.True(again.chkOn.Checked);
            Assert.Equal(345, again.Width);
        }

        [Fact]
        public void SettingsOfOtherFormsAndMissingControlsAreLeftAlone()
        {
            var form = new SettingsForm();
            // A fresh database folder has no settings file, so nothing is loaded.
            Assert.Empty(lm.LoadSettings(form, Db));

            // Entries for another form or for a control the form lacks keep a null value; only the
            // matching txtName gets "Mai".
            lm.SaveSettingsFile(new[] { Setting("OtherForm", "txtName", "Text"), Setting("SettingsForm", "txtGone", "Text"), Setting("SettingsForm", "txtName", "Text") }, Db);
            form.txtName.Text = "Mai";
            lm.SaveSettings(form, Db);
            AppSetting[] saved = lm.LoadSettings(new SettingsForm(), Db);
            Assert.Equal(new string[] { null, null, "Mai" }, saved.Select(s => s.value));
        }

        /// <summary>
        /// Public, so the grid can bind to its properties; Id is the column GetCheckedIds reads.
        /// </summary>
        public class Item
        {
            public int Id { get; set; }
            public string ItemName { get; set; }
        }

        [Fact]
        public void GridAndListHelpersGiveCheckedAndSelectedItems()
        {
            var items = new List<Item> { new Item { Id = 1, ItemName = "a" }, new Item { Id = 2, ItemName = "b" }, new Item { Id = 3, ItemName = "c" } };
            var grid = new DataGridView { DataSource = items };
            parent.Controls.Add(grid);
            // The check box column is inserted first; GetCheckedRows gives the bound objects of
            // checked rows and GetCheckedIds the Id values, both in row order.
            lm.AddSelectionCheckBoxes(grid);
            Assert.IsType<DataGridViewCheckBoxColumn>(grid.Columns[0]);
            grid.Rows[0].Cells[0].Value = true;
            grid.Rows[2].Cells[0].Value = true;
            Assert.Equal(new[] { items[0], items[2] }, lm.GetCheckedRows<Item>(grid));
            Assert.Equal(new[] { 1, 3 }, lm.GetCheckedIds(grid, "Id"));

            // Columns not listed are hidden, like Id; a listed column gets the width at its
            // position, and its header splits the name into words.
            lm.ConfigureColumns(grid, new[] { "ItemName" }, new[] { 120 });
            Assert.False(grid.Columns["Id"].Visible);
            Assert.True(grid.Columns["ItemName"].Visible);
            Assert.Equal("Item Name", grid.Columns["ItemName"].HeaderText);
            Assert.Equal(120, grid.Columns["ItemName"].Width);

            var list = new CheckedListBox();
            list.Items.AddRange(new object[] { "x", "y" });
            parent.Controls.Add(list);
            lm.SetAllItemsChecked(list, true);
            Assert.Equal(new[] { "x", "y" }, lm.GetCheckedListItems<string>(list));
            var listBox = new ListBox { SelectionMode = SelectionMode.MultiSimple };
            listBox.Items.AddRange(new object[] { "p", "q" });
            parent.Controls.Add(listBox);
            listBox.SetSelected(1, true);
            // In the multi-select box only "q" is selected, and GetSingleListItem returns it.
            Assert.Equal("q", lm.GetSingleListItem<string>(listBox));
        }

        [Fact]
        public void ThreadExceptionsAreLoggedAndShownUnlessSuppressed()
        {
            // Item1 is the exit code and Item2 the joined output, which becomes the failure
            // message if the code is not 0.
            var quiet = Run("quiet");
            Assert.True(quiet.Item1 == 0, quiet.Item2);
            Assert.DoesNotContain("shown", quiet.Item2);
            // Log reads the child's entries, since the child uses the same database name.
            Assert.Contains("quiet crash", Log());

            var loud = Run("loud");
            Assert.NotEqual(0, loud.Item1);
            Assert.Contains("shown", loud.Item2);
            Assert.Contains("loud crash", Log());
        }

        [Fact]
        public void TrialStartsForANonProfessionalBuildWithFreeMinutesOnly()
        {
            // The child prints IsRegistered for a professional and a non-professional manager,
            // both built with the extra arguments 1 and 2.
            Assert.Equal("False True", Run("trial").Item2.Trim());
        }

        [Fact]
        public void LicenceCheckEndsTheRunsItRefuses()
        {
            // Time left, not professional: the run goes on; the version is recorded and is the same the next time.
            lm.CheckLicense(parent, DateTime.Now.AddDays(30), out bool same, out string[] regInfo);
            Assert.False(same);
            Assert.True(parent.Visible);
            lm.CheckLicense(parent, DateTime.Now.AddDays(30), out same, out regInfo);
            Assert.True(same);
            // Professional, nothing stored: the registration is asked for, the licence server refuses it, the run ends.
            var pro = Run("pro");
            Assert.Contains("asked", pro.Item2);
            Assert.Contains("license.checkRegistration refused", pro.Item2);
            Assert.Contains("open forms: 0", pro.Item2);
            // Not professional, a day or less left: the registration is reset, the run ends.
            var expiring = Run("expiring");
            Assert.Contains("stored: True", expiring.Item2);
            Assert.Contains("stored: False", expiring.Item2);
            Assert.Contains("open forms: 0", expiring.Item2);
            // Professional, the licence address answers with a page that is no service answer: refused, the run ends.
            var html = Run("html");
            // The child prints GetAppReg's message, which names XML when the reply is an HTML
            // page.
            Assert.Contains("XML", html.Item2);
            Assert.Contains("open forms: 0", html.Item2);
        }

        [Fact]
        public void RegistrationIsStoredAndCheckedWithTheLicenceServer()
        {
            // With true, LoadRegistrationData asks through a FieldForm and returns the entered
            // values by field name.
            Ui.When("FieldForm", f => Fill(f, "orderId", "A-1", "serialKey", "KEY-1"));
            Assert.Equal("KEY-1", lm.LoadRegistrationData(true, Db)["serialKey"]);
            string[] regInfo = null;
            lm.LoadRegistration(ref regInfo);
            Assert.Equal(new[] { "A-1", "KEY-1" }, regInfo);
            // TryLoadRegInfo is false here while GetAppReg holds the server's refusal with code
            // "error".
            Assert.False(lm.TryLoadRegInfo(out regInfo));
            AppReg appReg = lm.GetAppReg();
            Assert.Equal("A-1", appReg.orderId);
            Assert.Equal("error", appReg.code);
            Assert.Contains("refused", appReg.message);

            // The other database has no key; ClearDbName returns to Db. SetStoredDbName also
            // changes what a new AppDataContext reads, until it is cleared.
            lm.SetDbName(Db + "x");
            Assert.Equal("", lm.GetRegistrationKey());
            lm.ClearDbName(Db + "x");
            Assert.Equal("KEY-1", lm.GetRegistrationKey());
            lm.SetStoredDbName(Db + "x");
            Assert.Null(new AppDataContext().GetAppReg());
            lm.ClearDbName(Db + "x");
            Assert.Equal("KEY-1", new AppDataContext().GetRegistrationKey());
        }

        [Fact]
        public void ServiceCallsGiveTheirDefaultAndLogTheServersMessage()
        {
            // A missing service makes CallService return the last argument, 7, and log the
            // server's message.
            Assert.Equal(7, lm.CallService("reports", "count", new object[] { "x", 2 }, 5, 7));
            Assert.Contains("No service reports.count on this server.", Log());
            // A failed check gives false and an empty newVersion.
            Assert.False(lm.CheckForNewVersion("App", Db, out string newVersion));
            Assert.Equal("", newVersion);
            Assert.Contains("No service version.getLatestVersion", Log());
            // The server answers this fetch with 500; the call returns "" and the code is logged.
            Assert.Equal("", lm.FetchFromServer("news"));
            Assert.Contains("500", Log());
        }

        [Fact]
        public void AccountScreensAreRefusedByTheServer()
        {
            string said = null;
            // The label is read after OK and before Cancel closes the form, so it holds the
            // server's answer.
            Ui.When("LoginForm", f => { Fill(f, "username", "lan", "password", "pw"); said = Ui.Field<Label>(f, "lblMessage").Text; Ui.Click(f, "Cancel"); });
            Assert.Null(lm.ShowRegistrationDialog(parent));
            Assert.StartsWith("membership.login refused", said);

            Ui.When("ActivationForm", f => { Fill(f, "serialKey", "KEY-2"); said = Ui.Field<Label>(f, "lblMessage").Text; Ui.Click(f, "Cancel"); });
            Assert.Null(lm.LoginUser(new User { username = "lan" }, "App"));
            Assert.StartsWith("license.activate refused", said);

            // Pressing Yes on UnregisterForm makes RunLoginDialog give true.
            Ui.When("UnregisterForm", f => Ui.Click(f, "Yes"));
            Assert.True(lm.RunLoginDialog());

            lm.ShowUpdateForm("App", Db, false, true);
            // WaitFor keeps pumping messages inside the handler for up to 5 s until the label
            // shows the latest-version text, then closes the form.
            Ui.When("UpdateCheckForm", f => { Assert.True(Ui.WaitFor(() => Ui.Field<Label>(f, "lblMessage").Text == "This is the latest version.", 5000)); f.Close(); });
            lm.ShowUpdateForm("App", Db, false);
        }

        /// <summary>
        /// Both streams are read asynchronously so a full pipe cannot stall the child; a child
        /// still running after 60 s is killed and fails the test.
        /// </summary>
        static Tuple<int, string> Run(string mode)
        {
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AccountActivation.Tests.exe") + "\" " + Db + " " + mode)
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            };
            using (Process child = Process.Start(start))
            {
                var output = child.StandardOutput.ReadToEndAsync();
                var errors = child.StandardError.ReadToEndAsync();
                bool ended = child.WaitForExit(60000);
                if (!ended) child.Kill();
                Assert.True(ended);
                return Tuple.Create(child.ExitCode, output.Result + errors.Result);
            }
        }

        /// <summary>
        /// The child process of the tests whose run may end: a crash thrown while a window paints (a shown error dialog
        /// gets its OK pressed), the trial start, or a licence check when the window is shown.
        /// </summary>
        public static int Main(string[] args)
        {
            // The database name and mode come from Run.
            string db = args[0], mode = args[1];
            using (var server = new ServiceServer())
            {
                // In html mode the service address is a listener that answers every request with a
                // page instead of the test server.
                DialogService.SiteUrl = mode == "html" ? ServeHtml() : server.Url;
                if (mode == "trial")
                {
                    // Prints both IsRegistered results separated by a space and ends before any
                    // window is shown.
                    Console.WriteLine(new LicenseManager(true, true, db, 1, 2).IsRegistered() + " " + new LicenseManager(true, false, db, 1, 2).IsRegistered());
                    return 0;
                }
                // html counts as professional so the registration is checked against the HTML
                // answer.
                bool isPro = mode == "pro" || mode == "html";
                var manager = new LicenseManager(true, isPro, db);
                // Only loud mode lets the error dialog show.
                manager.SetSuppressErrors(mode != "loud");
                var form = new Form();
                if (mode == "quiet" || mode == "loud")
                {
                    // Flushed so the parent sees "shown" even if the process ends right after the
                    // click.
                    Ui.When("MessageDialog", f => { Console.WriteLine("shown"); Console.Out.Flush(); Ui.Click(f, "OK"); });
                    form.Paint += (s, e) =>
                    {
                        // Tag marks the first throw, so later paints do nothing; BeginInvoke
                        // queues the close so the message loop ends after the exception is
                        // handled.
                        if (form.Tag != null) return;
                        form.Tag = "thrown";
                        form.BeginInvoke(new Action(form.Close));
                        throw new InvalidOperationException(mode + " crash");
                    };
                }
                else
                    form.Shown += (s, e) => CheckInChild(manager, form, db, isPro);
                Application.Run(form);
            }
            return 0;
        }

        /// <summary>
        /// Answers every request on a free port of this machine with an HTML page; gives its address.
        /// </summary>
        static string ServeHtml()
        {
            // FreeUrl gives an address on an unused port, used as the listener prefix.
            string url = ServiceServer.FreeUrl();
            var listener = new HttpListener();
            listener.Prefixes.Add(url);
            listener.Start();
            // A background thread, so it does not keep the child alive; disposing the writer
            // closes the output stream and ends each response.
            new Thread(() =>
            {
                while (true)
                {
                    HttpListenerContext context = listener.GetContext();
                    using (var page = new StreamWriter(context.Response.OutputStream))
                        page.Write("<html><body>Moved</body></html>");
                }
            }) { IsBackground = true }.Start();
            return url;
        }

        static void CheckInChild(LicenseManager manager, Form form, string db, bool isPro)
        {
            // Prints "asked" when the check opens a FieldForm, so the parent can tell the
            // registration was requested.
            Ui.When("FieldForm", f => { Console.WriteLine("asked"); Fill(f, "orderId", "A-1", "serialKey", "KEY-1"); });
            if (!isPro)
            {
                // Stores a registration first so the expiring check has one to reset; the two
                // "stored:" lines show it before and after.
                manager.LoadRegistrationData(false, db);
                Console.WriteLine("stored: " + (manager.GetRegistrationKey() != ""));
                Ui.When("MessageDialog", f => f.Close());
            }
            // Professional runs get 30 days left, the others 0.5, which is a day or less.
            manager.CheckLicense(form, DateTime.Now.AddDays(isPro ? 30 : 0.5), out bool same, out string[] regInfo);
            // GetAppReg can be null, hence the ?. operator.
            Console.WriteLine("stored: " + (manager.GetRegistrationKey() != "") + ", " + manager.GetAppReg()?.message);
            Console.WriteLine("open forms: " + Application.OpenForms.Count);
            // Closes the window if the check left it open, so Application.Run returns.
            if (!form.IsDisposed) form.Close();
        }

        [Fact]
        public void AutoStartIsTurnedOnAndOff()
        {
            // Per-user autostart entries are values under this Run key, named by Db, with the
            // quoted executable path as data.
            const string run = @"Software\Microsoft\Windows\CurrentVersion\Run";
            lm.SetAutoStart(true, Db);
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(run))
                Assert.Equal("\"" + Application.ExecutablePath + "\"", key.GetValue(Db));
            lm.SetAutoStart(false, Db);
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(run))
                Assert.Null(key.GetValue(Db));
        }
    }
}
