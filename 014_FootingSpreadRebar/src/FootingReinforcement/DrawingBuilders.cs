using System;
using System.Collections;

using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Geometry;
using Rcad.Common;
using REX.Common.Reinforcement;

namespace FootingReinforcement
{
    /// <summary>
    /// A builder of the footing's model or drawing in the detailing host: it runs in one Execute
    /// and reports its steps on the extension's progress bar.
    /// </summary>
    internal abstract class IDrawingBuilder
    {
        private readonly REXExtensionObject extensionContext;

        protected IDrawingBuilder(REXExtensionObject ext)
        {
            extensionContext = ext;
        }

        /// <summary>
        /// The handler the builder works for (its extension, application and context).
        /// </summary>
        protected REXExtensionObject ExtensionContext
        {
            get { return extensionContext; }
        }

        protected REXExtensionObject extensionObject
        {
            get { return extensionContext; }
        }

        public abstract void Execute();

        protected IREXProgress GetProgressBar()
        {
            return extensionContext.ThisExtension.System.SystemBase.Tools.Prograss;
        }

        protected void InitProgressBar(string header, int steps)
        {
            IREXProgress progress = GetProgressBar();
            progress.Show(steps);
            progress.Header = header;
        }
    }

    /// <summary>
    /// A builder that places the footing's bars as shapes of the detailing host's bar placement
    /// (BuildRebarLayout) on the footing's model, instead of the calculated reinforcement.
    /// </summary>
    internal abstract class PlacementBase : RebarFootingDrawing.FootingSpreadDrawingGenerator
    {
        protected PlacementBase(RCADSystem sys, SortedList listpar, EUnit unit, EUnit massunit, REXExtensionObject ext)
            : base(sys, listpar, unit, massunit, ext)
        {
        }

        public override void Execute()
        {
            PlaceRebars();
        }

        /// <summary>
        /// Builds the footing's body, places the bars and hands the model to the host.
        /// </summary>
        public virtual void PlaceRebars()
        {
            ConvertGeometry();
            ro3dModel = new AREXRO3d();
            CreateMainElement();
            BuildReinforcement();
            if (generateReinforcement) BuildRebarLayout();
            CopyRo3dManager();
            GetProgressBar().Hide();
        }

        protected abstract void BuildRebarLayout();
    }

    /// <summary>
    /// The plan drawing of the footing (the default builder of the detailing host).
    /// </summary>
    internal class PlanDrawer : RebarFootingDrawing.FootingSpreadDrawingGenerator
    {
        public PlanDrawer(RCADSystem sys, SortedList listpar, EUnit unit, EUnit massunit, REXExtensionObject ext)
            : base(sys, listpar, unit, massunit, ext)
        {
        }
    }

    /// <summary>
    /// Where a bar placement puts an element: its placement's origin and basis.
    /// </summary>
    internal static class PlacementHelper
    {
        public static RCADPoint GetOrigin(RebarElement element)
        {
            double[] o = element.Placement.Origin;
            return new RCADPoint(o[0], o[1], o[2]);
        }

        public static RCADVector[] GetBasis(RebarElement element)
        {
            TransformDbl t = element.Placement;
            return new RCADVector[]
            {
                new RCADVector(t.BasisX[0], t.BasisX[1], t.BasisX[2]),
                new RCADVector(t.BasisY[0], t.BasisY[1], t.BasisY[2]),
                new RCADVector(t.BasisZ[0], t.BasisZ[1], t.BasisZ[2])
            };
        }
    }

    /// <summary>
    /// The reinforcement a bar placement reads: the bar sets and whether the main bars are
    /// overridden by hand.
    /// </summary>
    internal class RebarLayout : REXData
    {
        public BarSetBase BarSets = new BarSetBase();
        public SecondaryBarSet SecondaryBars = new SecondaryBarSet();
        public bool IsManualOverride;

        public RebarLayout(REXExtension Ext)
            : base(Ext)
        {
            // the computed bars are registered and drawn, unless a run turns them off (formwork
            // only) or takes them from the analysis program's footing
            BarSets.SetDataEnabled(true);
        }
    }

    /// <summary>
    /// An extension whose data a bar placement can read.
    /// </summary>
    internal interface IRebarHost
    {
        RebarLayout GetCurrentExtensionDataObject();
    }
}
