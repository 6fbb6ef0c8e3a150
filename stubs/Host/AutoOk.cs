// The user at the screen, for runs without one (Xvfb): a module's screens are modal and the program waits
// on them, so once a modal window has shown, it is closed as a user closes it after reading it, by
// pressing its OK button (the button that answers OK or Yes, else the window's visible accept button).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Host
{
    public static class AutoOk
    {
        private static Timer timer;
        private static readonly HashSet<Form> pressed = new HashSet<Form>();

        /// <summary>What the user fills in a window before pressing its OK (a choice, a file name), or null.</summary>
        public static Action<Form> Answer;

        /// <summary>Starts watching for modal windows (call on the thread that shows them).</summary>
        public static void Arm(int intervalMs = 500)
        {
            if (timer != null)
                return;
            timer = new Timer { Interval = intervalMs };
            timer.Tick += OnTick;
            timer.Start();
        }

        /// <summary>Stops watching: for a caller that answers the windows itself.</summary>
        public static void Disarm()
        {
            if (timer == null)
                return;
            timer.Stop();
            timer.Dispose();
            timer = null;
        }

        private static void OnTick(object sender, EventArgs e)
        {
            foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
            {
                if (!form.Visible || !form.Modal || pressed.Contains(form))
                    continue;
                // the topmost modal window only: one a window opened over another is answered first
                if (Application.OpenForms.Cast<Form>().Any(other => other != form && other.Visible && other.Modal && other.Owner == form))
                    continue;
                if (Answer != null)
                    Answer(form);
                Button ok = OkButton(form);
                if (ok == null)
                    continue;
                pressed.Add(form);
                // what a message box says, as the user reads it before pressing (Mono keeps its text in a field of the window)
                System.Reflection.FieldInfo message = form.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
                Console.WriteLine("OK pressed on " + form.GetType().Name + (message != null ? ": " + message.GetValue(form) : ""));
                // pressed from the window's message loop, not from this tick: a window the press opens
                // in turn (a question) is answered by a later tick
                form.BeginInvoke((Action)(() => Press(form, ok)));
                return;
            }
        }

        /// <summary>
        /// Presses the button as the desktop framework does: the button gives the window its answer
        /// (DialogResult) without closing it, its click handlers run, and the window closes after them.
        /// (Mono's window closes at once when it gets an answer, before the handlers have run.)
        /// </summary>
        private static void Press(Form form, Button ok)
        {
            DialogResult answer = ok.DialogResult;
            ok.DialogResult = DialogResult.None;
            System.Reflection.FieldInfo result = typeof(Form).GetField("dialog_result", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
            if (answer != DialogResult.None && result != null)
                result.SetValue(form, answer);
            // an answer the handlers give the window (this.DialogResult = ...) does not close it
            // while they run either: Mono closes a modal window at once when it gets one
            System.Reflection.FieldInfo modal = typeof(Form).GetField("is_modal", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
            bool wasModal = form.Modal;
            if (modal != null)
                modal.SetValue(form, false);
            try
            {
                ok.PerformClick();
            }
            catch (Exception ex)
            {
                // what the desktop shows in its error window; then the window is closed, so that the run ends
                Console.Error.WriteLine("Exception on OK of " + form.GetType().Name + ": " + ex);
                answer = DialogResult.Abort;
                if (result != null)
                    result.SetValue(form, answer);
            }
            finally
            {
                if (modal != null && !form.IsDisposed)
                    modal.SetValue(form, wasModal);
                if (!ok.IsDisposed)
                    ok.DialogResult = answer;
            }
            if (form.IsDisposed || !form.Visible)
            {
                // the handlers ended the window themselves: it keeps the button's answer (Mono's closing
                // events, run each time the answer was set during the handlers, have cleared it)
                if (answer != DialogResult.None && result != null)
                    result.SetValue(form, answer);
            }
            else if (form.DialogResult != DialogResult.None && form.Modal)
                form.DialogResult = form.DialogResult; // now the window closes with its answer
        }

        private static Button OkButton(Form form)
        {
            List<Button> buttons = Buttons(form).Where(b => b.Visible && b.Enabled).ToList();
            Button accept = form.AcceptButton as Button;
            return buttons.FirstOrDefault(b => b.DialogResult == DialogResult.OK)
                ?? buttons.FirstOrDefault(b => b.DialogResult == DialogResult.Yes)
                ?? (accept != null && accept.Visible ? accept : null);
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
