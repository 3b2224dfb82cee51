/*
 * The folder for Db is wiped first so that files from earlier runs don't affect the results, and
 * DialogService.SiteUrl is pointed at the local server before any LicenseManager call. The licence
 * step relies on a timer that watches the open forms for the registration form, fills it in and
 * presses OK.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using App.Storage;
using Licensing;
using Shareable.domain;
using Shareable.utils;
using Stubs;

// Part 003 example: against the stand-in service server, a message that closes itself, a form's settings saved and
// loaded, and the licence check of a professional build refusing the registration typed in.
class Program
{
    const string Db = "AccountActivationExample";

    static void Main()
    {
        // GetPubFolder creates the folder if it is missing, so Delete always finds it.
        Directory.Delete(Utilities.GetPubFolder(Db), true);
        using (var server = new ServiceServer())
        {
            DialogService.SiteUrl = server.Url;
            Console.WriteLine("stand-in service server at " + server.Url);

            var manager = new LicenseManager(false, false, Db);
            var watch = Stopwatch.StartNew();
            manager.ShowNotification("Example", "This message closes by itself.", 1);
            // Messages are pumped by hand because no message loop is running yet; the loop ends
            // once no form is open.
            while (Application.OpenForms.Count > 0)
                Application.DoEvents();
            Console.WriteLine("message shown, closed by itself after " + watch.ElapsedMilliseconds + " ms");

            // Names the one property to remember: Text of txtName on the form named ExampleForm.
            manager.SaveSettingsFile(new[] { new AppSetting { page = "ExampleForm", controlName = "txtName", propertyName = "Text" } }, Db);
            var form = new ExampleForm();
            form.txtName.Text = "Lan";
            manager.SaveSettings(form, Db);
            var again = new ExampleForm();
            // The new form starts with empty text, so the printed value is what LoadSettings put
            // back.
            manager.LoadSettings(again, Db);
            Console.WriteLine("form settings saved and loaded: txtName.Text = " + again.txtName.Text);

            var pro = new LicenseManager(false, true, Db);
            var window = new Form();
            // Timer ticks arrive through whichever message loop is running, so this timer can act
            // on a form shown during CheckLicense below.
            var typist = new Timer { Interval = 100 };
            typist.Tick += (s, e) =>
            {
                // Looks for a visible form of type FieldForm; until one appears, each tick returns
                // and the timer keeps running.
                Form asked = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.GetType().Name == "FieldForm");
                if (asked == null) return;
                // Stopped first so that a later tick doesn't fill the form again.
                typist.Stop();
                asked.Controls.Find("orderId", true)[0].Text = "ORDER-1";
                asked.Controls.Find("serialKey", true)[0].Text = "SERIAL-1";
                // All searches nested controls too, so an OK button inside a panel is still found.
                All(asked).OfType<Button>().First(b => b.Text == "OK").PerformClick();
            };
            window.Shown += (s, e) =>
            {
                typist.Start();
                // The timer is started before the call so that it is already ticking when the
                // registration form opens; the out values are not used.
                pro.CheckLicense(window, DateTime.Now.AddYears(1), out bool sameVersion, out string[] regInfo);
                Console.WriteLine("licence check of a professional build: " + pro.GetAppReg().message);
            };
            // Run blocks until window closes.
            Application.Run(window);
            Console.WriteLine("the licence check ended the run");
        }
    }

    static IEnumerable<Control> All(Control parent)
    {
        // Depth-first walk: each control, then everything inside it, recursively.
        return parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
    }

    class ExampleForm : Form
    {
        public TextBox txtName = new TextBox();

        public ExampleForm()
        {
            // This Name matches the page value written to the settings file.
            Name = "ExampleForm";
            Controls.Add(txtName);
        }
    }
}
