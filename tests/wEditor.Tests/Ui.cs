using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace wEditor.Tests
{
    /// <summary>
    /// Drives Form1 the way a user does: builds it as Main does, clicks its items and answers
    /// its dialogs. Each test starts from default settings and an empty recent list.
    /// </summary>
    internal static class Ui
    {
        public static Form1 Start(params string[] args)
        {
            Form1 form = new Form1(args);
            form.Show();
            Pump();
            return form;
        }

        /// <summary>
        /// Starts as on a first run: no user.config (Mono keeps it in a folder named after the
        /// test domain) and no recent list.
        /// </summary>
        public static void Reset()
        {
            foreach (string config in Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create), "user.config", SearchOption.AllDirectories))
                if (config.Contains(AppDomain.CurrentDomain.FriendlyName + "_")) File.Delete(config);
            Settings.Default.Reload();
            File.Delete(Path.Combine(Application.StartupPath, "recent.txt"));
        }

        public static void Pump()
        {
            for (int i = 0; i < 10; i++)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
        }

        public static T Get<T>(object owner, string name)
        {
            Type type = owner.GetType();
            FieldInfo field = type.GetField(name, BindingFlags.NonPublic | BindingFlags.Instance);
            if (field != null) return (T)field.GetValue(owner);
            return (T)type.GetProperty(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        public static object Call(Form1 form, string method, params object[] args)
        {
            object result = typeof(Form1).GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, args);
            Pump();
            return result;
        }

        public static void Click(Form1 form, string item)
        {
            Get<ToolStripItem>(form, item).PerformClick();
            Pump();
        }

        public static Extended.TsFile[] Tabs(Form1 form)
        {
            return Get<ToolStrip>(form, "FileToolStrip").Items.Cast<Extended.TsFile>().ToArray();
        }

        public static Extended.TsFile Current(Form1 form)
        {
            return Get<Extended.TsFile>(form, "inEdit");
        }

        /// <summary>
        /// Runs answer on the next modal dialog (message box or file dialog) while it is shown.
        /// </summary>
        public static void OnDialog(Action<Form> answer)
        {
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                Form dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal);
                if (dialog == null || !dialog.Visible) return;
                timer.Stop();
                timer.Dispose();
                answer(dialog);
            };
            timer.Start();
        }

        public static void Press(Form dialog, string button)
        {
            Controls(dialog).OfType<Button>().First(b => b.Text.Replace("&", "") == button).PerformClick();
        }

        /// <summary> Types a full path into a file dialog and confirms it. </summary>
        public static void ChooseFile(Form dialog, string path, string button)
        {
            Controls(dialog).OfType<ComboBox>().First(c => c.GetType() == typeof(ComboBox) && c.DropDownStyle == ComboBoxStyle.DropDown).Text = path;
            Press(dialog, button);
        }

        private static IEnumerable<Control> Controls(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                yield return child;
                foreach (Control inner in Controls(child)) yield return inner;
            }
        }

        /// <summary> A path inside the repository, found above the test's folder. </summary>
        public static string RepoPath(params string[] parts)
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!Directory.Exists(Path.Combine(dir, "stubs"))) dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar));
            return Path.Combine(new[] { dir }.Concat(parts).ToArray());
        }

        public static string TempFile(string name, string text)
        {
            string dir = Path.Combine(Path.GetTempPath(), "wEditorTests");
            Directory.CreateDirectory(dir);
            string path = Path.Combine(dir, name);
            File.WriteAllText(path, text);
            return path;
        }
    }
}
