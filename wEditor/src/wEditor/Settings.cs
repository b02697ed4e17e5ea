/*
 * Declares per-user settings that read and write their values through the base class indexer by
 * property name. Each setting starts from its DefaultSettingValue string until it is assigned. The
 * program shares one wrapped instance, and a handler added in the constructor refreshes every held
 * value just before saving.
 */
using System.Configuration;
using System.Drawing;
using System.Windows.Forms;

namespace wEditor
{
    /// <summary>
    /// The editor's user settings, kept per user by the settings provider and written by Save().
    /// </summary>
    internal sealed class Settings : ApplicationSettingsBase
    {
        /// <summary>
        /// Synchronized returns a thread-safe wrapper around the new instance, and Default hands
        /// out only that wrapper, so every part of the program shares the same settings object.
        /// </summary>
        private static readonly Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default => defaultInstance;

        /// <summary>
        /// Mono's provider writes a setting still on its default as an empty value, so each one
        /// is given its value before a save.
        /// </summary>
        public Settings()
        {
            // Assigning each value to itself marks it as changed and no longer using its default.
            // The provider then writes the actual value instead of leaving it empty.
            SettingsSaving += (s, e) => { foreach (SettingsPropertyValue value in PropertyValues) value.PropertyValue = value.PropertyValue; };
        }

        /// <summary>
        /// The default string is converted to the property type when first read, so "True" becomes
        /// the bool true.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("True")]
        public bool HtmlEditorClosed { get => (bool)this[nameof(HtmlEditorClosed)]; set => this[nameof(HtmlEditorClosed)] = value; }

        /// <summary>
        /// Rectangle's type converter reads "0, 0, 1280, 800" in X, Y, width, height order, giving
        /// a window at the top-left corner that is 1280 by 800.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("0, 0, 1280, 800")]
        public Rectangle WindowPosition { get => (Rectangle)this[nameof(WindowPosition)]; set => this[nameof(WindowPosition)] = value; }

        /// <summary>
        /// "Normal" is parsed as the name of a FormWindowState member.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("Normal")]
        public FormWindowState WindowState { get => (FormWindowState)this[nameof(WindowState)]; set => this[nameof(WindowState)] = value; }

        /// <summary>
        /// "0, 0" converts to a Point with X 0 and Y 0.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("0, 0")]
        public Point SearchLocation { get => (Point)this[nameof(SearchLocation)]; set => this[nameof(SearchLocation)] = value; }

        [UserScopedSetting, DefaultSettingValue("")]
        public string StartCSS { get => (string)this[nameof(StartCSS)]; set => this[nameof(StartCSS)] = value; }

        [UserScopedSetting, DefaultSettingValue("")]
        public string phpfolder { get => (string)this[nameof(phpfolder)]; set => this[nameof(phpfolder)] = value; }

        [UserScopedSetting, DefaultSettingValue("")]
        public string projectsfolder { get => (string)this[nameof(projectsfolder)]; set => this[nameof(projectsfolder)] = value; }

        [UserScopedSetting, DefaultSettingValue("")]
        public string SVNApp { get => (string)this[nameof(SVNApp)]; set => this[nameof(SVNApp)] = value; }

        /// <summary>
        /// Panel flags start false, so both panels begin hidden until the user changes them.
        /// </summary>
        [UserScopedSetting, DefaultSettingValue("False")]
        public bool ftppanelstatus { get => (bool)this[nameof(ftppanelstatus)]; set => this[nameof(ftppanelstatus)] = value; }

        [UserScopedSetting, DefaultSettingValue("False")]
        public bool snipanelstatus { get => (bool)this[nameof(snipanelstatus)]; set => this[nameof(snipanelstatus)] = value; }

        [UserScopedSetting, DefaultSettingValue("")]
        public string spotclick { get => (string)this[nameof(spotclick)]; set => this[nameof(spotclick)] = value; }

        [UserScopedSetting, DefaultSettingValue("")]
        public string RunOnce { get => (string)this[nameof(RunOnce)]; set => this[nameof(RunOnce)] = value; }

        [UserScopedSetting, DefaultSettingValue("localhost")]
        public string dbhost { get => (string)this[nameof(dbhost)]; set => this[nameof(dbhost)] = value; }

        [UserScopedSetting, DefaultSettingValue("root")]
        public string dbuser { get => (string)this[nameof(dbuser)]; set => this[nameof(dbuser)] = value; }

        [UserScopedSetting, DefaultSettingValue("")]
        public string dbpass { get => (string)this[nameof(dbpass)]; set => this[nameof(dbpass)] = value; }

        /// <summary> The program's site: it publishes version.txt and wEditorSetup.exe. </summary>
        [UserScopedSetting, DefaultSettingValue("http://127.0.0.1:8000/")]
        public string updateurl { get => (string)this[nameof(updateurl)]; set => this[nameof(updateurl)] = value; }
    }
}
