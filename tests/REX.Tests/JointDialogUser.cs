using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Autodesk.REX.Controls.CREXToolbox;
using RobotOM;

namespace REX.Tests
{
    // The analysis program with one joint open, and the user at a joint module's modal screen: the
    // screen is filled in as a user fills it and closed with its OK button.
    public static class JointDialogUser
    {
        /// <summary>A new structure in a newly started program (nodes, bars with section and material).</summary>
        public static void NewStructure(string section, string material, params double[][] nodes)
        {
            RobotApplicationClass.StopRunning();
            RobotHost.Start();
            RobotHost.AddLabel(IRobotLabelType.I_LT_BAR_SECTION, section);
            RobotHost.AddLabel(IRobotLabelType.I_LT_MATERIAL, material);
            for (int i = 0; i < nodes.Length; i++)
                RobotHost.AddNode(i + 1, nodes[i][0], nodes[i][1], nodes[i][2]);
        }

        /// <summary>The connection of the number, as the program keeps it.</summary>
        public static RJointConnection Joint(int number)
        {
            return RobotHost.Application.Project.Connections.Get(number);
        }

        /// <summary>
        /// Calls the start; each modal window it shows is handed to fill and then closed with its OK
        /// button. Returns the start's result and the type names of the windows answered.
        /// </summary>
        public static bool Run(Func<bool> start, Action<Form> fill, List<string> answered)
        {
            Host.AutoOk.Disarm(); // this user answers the windows, not the Host's
            HashSet<Form> seen = new HashSet<Form>();
            Exception failed = null;
            bool result;
            using (Timer timer = new Timer { Interval = 300 })
            {
                timer.Tick += delegate
                {
                    Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Modal && !seen.Contains(f));
                    Button ok = form == null ? null : Buttons(form).FirstOrDefault(b => b.Visible && b.Enabled && (b.DialogResult == DialogResult.OK || b.DialogResult == DialogResult.Yes));
                    if (ok == null)
                        return;
                    seen.Add(form);
                    answered.Add(form.GetType().Name);
                    // a failure while filling is reported after the run; the window is still
                    // answered, so the run does not wait for a user who never comes
                    try
                    {
                        if (fill != null)
                            fill(form);
                    }
                    catch (Exception e)
                    {
                        failed = e;
                    }
                    ok.PerformClick();
                };
                timer.Start();
                result = start();
            }
            if (failed != null)
                throw new InvalidOperationException("filling in " + answered.LastOrDefault() + " failed", failed);
            return result;
        }

        /// <summary>The control of the name anywhere on the window.</summary>
        public static T Find<T>(Form form, string name) where T : Control
        {
            return form.Controls.Find(name, true).OfType<T>().First();
        }

        /// <summary>Selects the pages of the form's toolbox in turn until the named control is on the one shown.</summary>
        public static void ShowPageWith(Form form, string name)
        {
            HostToolbox toolbox = Find<HostToolbox>(form, "Toolbox");
            foreach (var page in toolbox.Items.Cast<Toolbox.Item>().Concat(toolbox.Categories.Cast<Toolbox.Tab>().SelectMany(c => c.Items.Cast<Toolbox.Item>())))
                if (form.Controls.Find(name, true).Length == 0)
                    page.Select();
        }

        private static IEnumerable<Button> Buttons(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                if (child is Button)
                    yield return (Button)child;
                foreach (Button inner in Buttons(child))
                    yield return inner;
            }
        }
    }
}
