using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Licensing;
using Microsoft.Win32;
using Shareable.domain;
using Shareable.utils;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AccountActivation.Tests
{
    public class LicenseManagerTests : IDisposable
    {
        static readonly string Db = "AccountActivationTests" + Process.GetCurrentProcess().Id;
        readonly LicenseManager lm;
        readonly Form parent = new Form { Width = 400, Height = 300 };

        public LicenseManagerTests()
        {
            lm = new LicenseManager(true, false, Db);
            lm.SetSuppressErrors(true);
            parent.Show();
        }

        public void Dispose()
        {
            parent.Dispose();
            Directory.Delete(Utilities.GetPubFolder(Db), true);
        }

        [Fact]
        public void MessageBoxesGiveTheAnswer()
        {
            Ui.When("MessageDialog", f => Ui.Click(f, "No"));
            Assert.Equal("No", lm.ShowMessageBox("Title", "Pick one", new[] { "Yes", "No" }));

            Ui.When("MessageBoxForm", f => Ui.Click(f, "Yes"));
            Assert.True(lm.AskYesNo("Sure?", "Title"));

            // The confirmation's button captions are hidden strings, so its dialog has no button to press.
            Ui.When("MessageDialog", f => { Assert.Null(Ui.Find<Button>(f)); f.Close(); });
            Assert.False(lm.AskConfirmation("Sure?"));

            string about = null;
            Ui.When("MessageDialog", f => { about = Ui.Find<RichTextBox>(f).Text; Ui.Click(f, "OK"); });
            lm.ShowAboutBox();
            Assert.StartsWith(lm.GetAppName(), about);
            Assert.Contains("Build #" + lm.GetExecutableSize(), about);
        }

        [Fact]
        public void PopupsShowAndClose()
        {
            DateTime start = DateTime.Now;
            lm.ShowAutoClosePopup(parent, 500, "Saved");
            Assert.True(Ui.IsOpen("TimedMessage"));
            Assert.True(Ui.WaitFor(() => !Ui.IsOpen("TimedMessage"), 5000));
            Assert.InRange((DateTime.Now - start).TotalMilliseconds, 450, 4000);

            lm.ShowPopup(parent, "Working");
            Form popup = Application.OpenForms.Cast<Form>().Single(f => f.GetType().Name == "TimedMessage");
            Assert.True(popup.Visible && !parent.Enabled);
            Assert.Equal("Working", Ui.Find<Label>(popup).Text);
            lm.HidePopup(parent);
            Assert.True(!popup.Visible && parent.Enabled);
            popup.Close();

            lm.ShowNotification("News", "Done", 1);
            Assert.Equal("Done", Ui.Find<Label>(Application.OpenForms.Cast<Form>().Single(f => f.Text == "News")).Text);
            Assert.True(Ui.WaitFor(() => !Ui.IsOpen("TimedMessage"), 5000));
        }

        [Fact]
        public void PromptsGiveWhatWasEntered()
        {
            Ui.When("InputDialog", f => { Ui.Field<TextBox>(f, "txtAnswer").Text = "typed"; Ui.Field<Button>(f, "btnOK").PerformClick(); });
            Assert.Equal("typed", lm.PromptInput("Name?", "default"));
            Ui.When("InputDialog", f => { Ui.Field<TextBox>(f, "txtAnswer").Text = "typed"; Ui.Field<Button>(f, "btnCancel").PerformClick(); });
            Assert.Equal("default", lm.PromptInput("Name?", "default"));

            string typed = null, shown = null;
            Ui.When("TextInputForm", f =>
            {
                var box = Ui.Field<RichTextBox>(f, "txtLanguageText");
                Ui.Type(box, "as ");
                Ui.Field<CheckBox>(f, "chkViet").Checked = true;
                Ui.Type(box, "Vieetj nam");
                typed = box.Text;
                shown = box.Rtf;
                Ui.Field<Button>(f, "btnSubmit").PerformClick();
            });
            string rtf = lm.PromptText("");
            Assert.Equal(shown, rtf);
            Assert.Equal("as Việt nam", typed);
            Ui.When("TextInputForm", f => Ui.Field<Button>(f, "btnClose").PerformClick());
            Assert.Null(lm.PromptText(""));
        }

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

        static AppSetting Setting(string form, string control, string property)
        {
            return new AppSetting { page = form, controlName = control, propertyName = property };
        }

        [Fact]
        public void FormSettingsAreSavedAndLoaded()
        {
            lm.SaveSettingsFile(new[] { Setting("SettingsForm", "txtName", "Text"), Setting("SettingsForm", "chkOn", "Checked"), Setting("SettingsForm", "", "Width") }, Db);
            var form = new SettingsForm { Width = 345 };
            form.txtName.Text = "Lan";
            form.chkOn.Checked = true;
            lm.SaveSettings(form, Db);
            Assert.Contains("Lan", File.ReadAllText(Utilities.GetPubFolder(Db) + "config.dll"));

            var again = new SettingsForm();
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
            Assert.Empty(lm.LoadSettings(form, Db));

            lm.SaveSettingsFile(new[] { Setting("OtherForm", "txtName", "Text"), Setting("SettingsForm", "txtGone", "Text"), Setting("SettingsForm", "txtName", "Text") }, Db);
            form.txtName.Text = "Mai";
            lm.SaveSettings(form, Db);
            AppSetting[] saved = lm.LoadSettings(new SettingsForm(), Db);
            Assert.Equal(new string[] { null, null, "Mai" }, saved.Select(s => s.value));
        }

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
            lm.AddSelectionCheckBoxes(grid);
            Assert.IsType<DataGridViewCheckBoxColumn>(grid.Columns[0]);
            grid.Rows[0].Cells[0].Value = true;
            grid.Rows[2].Cells[0].Value = true;
            Assert.Equal(new[] { items[0], items[2] }, lm.GetCheckedRows<Item>(grid));
            Assert.Equal(new[] { 1, 3 }, lm.GetCheckedIds(grid, "Id"));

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
            Assert.Equal("q", lm.GetSingleListItem<string>(listBox));
        }

        [Fact]
        public void ThreadExceptionsAreLoggedAndShownUnlessSuppressed()
        {
            string log = Utilities.GetPubFolder(Db) + "log.txt";
            var quiet = Run("quiet");
            Assert.True(quiet.Item1 == 0, quiet.Item2);
            Assert.DoesNotContain("shown", quiet.Item2);
            Assert.Contains("quiet crash", File.ReadAllText(log));

            var loud = Run("loud");
            Assert.NotEqual(0, loud.Item1);
            Assert.Contains("shown", loud.Item2);
            Assert.Contains("loud crash", File.ReadAllText(log));
        }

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
                string output = child.StandardOutput.ReadToEnd() + child.StandardError.ReadToEnd();
                Assert.True(child.WaitForExit(60000));
                return Tuple.Create(child.ExitCode, output);
            }
        }

        /// <summary>
        /// The crash test's child process: an exception thrown while a window paints; shown, the error dialog gets its OK pressed.
        /// </summary>
        public static int Main(string[] args)
        {
            var manager = new LicenseManager(true, false, args[0]);
            manager.SetSuppressErrors(args[1] == "quiet");
            Ui.When("MessageDialog", f => { Console.WriteLine("shown"); Console.Out.Flush(); Ui.Click(f, "OK"); });
            var form = new Form();
            form.Paint += (s, e) =>
            {
                if (form.Tag != null) return;
                form.Tag = "thrown";
                form.BeginInvoke(new Action(form.Close));
                throw new InvalidOperationException(args[1] + " crash");
            };
            Application.Run(form);
            return 0;
        }

        [Fact]
        public void AutoStartIsTurnedOnAndOff()
        {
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
