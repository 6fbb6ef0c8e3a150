using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace REX.Common
{
    public partial class REXUI
    {
        /// <summary>
        /// Names of the command group: items added to the menus and toolbars with this list are
        /// shown and hidden together.
        /// </summary>
        public List<string> CommandItems = new List<string>();

        /// <summary>
        /// File of the user's saved form settings for a control (its name), in the user's REX folder.
        /// </summary>
        private static string UserSettingsFile(Control control)
        {
            string folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "REX");
            string name = control == null || string.IsNullOrEmpty(control.Name) ? "REXForm" : control.Name;
            return Path.Combine(folder, name + ".form");
        }

        /// <summary>
        /// Applies the size the user left the main form at (width and height saved by
        /// SaveFormUserSettings), when there is one; the form is never made smaller than its
        /// minimum size.
        /// </summary>
        public void SetupFormFromUserSettings(Control control)
        {
            Form form = GetForm();
            if (form == null)
                return;
            try
            {
                string file = UserSettingsFile(control);
                if (!File.Exists(file))
                    return;
                string[] parts = File.ReadAllText(file).Split(';');
                int width, height;
                if (parts.Length >= 2 && int.TryParse(parts[0], out width) && int.TryParse(parts[1], out height))
                    form.Size = new Size(System.Math.Max(width, form.MinimumSize.Width), System.Math.Max(height, form.MinimumSize.Height));
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Saves the main form's size for SetupFormFromUserSettings.
        /// </summary>
        public void SaveFormUserSettings(Control control)
        {
            Form form = GetForm();
            if (form == null)
                return;
            try
            {
                string file = UserSettingsFile(control);
                Directory.CreateDirectory(Path.GetDirectoryName(file));
                File.WriteAllText(file, form.Width + ";" + form.Height);
            }
            catch (Exception)
            {
            }
        }
    }
}
