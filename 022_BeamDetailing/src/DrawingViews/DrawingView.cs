using Autodesk.REX.Common;
using REX.Common;

namespace DrawingViews
{
    /// <summary>
    /// Base of the beam reinforcement outputs in the detailing host (the 3D builder and the 2D
    /// drawer). Execute produces the output; by default it runs Draw, which a 2D drawer
    /// overrides, while the 3D builder overrides Execute itself. The output reports its steps on
    /// the engine's progress window: StartProgress opens it with a header and a step count, and
    /// GetProgress gives the steps.
    /// </summary>
    internal class DrawingView
    {
        private readonly REXExtensionObject appHost;
        private DrawingProgress progress;

        public DrawingView(REXExtensionObject ext)
        {
            appHost = ext;
        }

        /// <summary>
        /// The handler that created the output; it gives the extension and the application.
        /// </summary>
        public REXExtensionObject AppHost
        {
            get { return appHost; }
        }

        public virtual void Execute()
        {
            Draw();
        }

        public virtual void Draw()
        {
        }

        public void StartProgress(string header, int steps)
        {
            IREXProgress engineProgress = appHost.ThisExtension.System.SystemBase.Tools.Prograss;
            engineProgress.Header = header;
            engineProgress.Show(steps);
            progress = new DrawingProgress(engineProgress);
        }

        public DrawingProgress GetProgress()
        {
            if (progress == null)
                progress = new DrawingProgress(appHost.ThisExtension.System.SystemBase.Tools.Prograss);
            return progress;
        }
    }

    /// <summary>
    /// The steps of an output on the engine's progress window: each step shows its text.
    /// </summary>
    internal class DrawingProgress
    {
        private readonly IREXProgress progress;

        public DrawingProgress(IREXProgress progress)
        {
            this.progress = progress;
        }

        public void Step(string text)
        {
            progress.Text = text;
            progress.Step();
        }

        public void Hide()
        {
            progress.Hide();
        }
    }
}
