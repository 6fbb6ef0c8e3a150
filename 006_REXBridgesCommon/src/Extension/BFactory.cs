using RoadDataModel.Road;
using RoadDataModel.RoadParts.Model;
using RoadDataModel.Tunnel;

using REX.Bridges.Common.Plan;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Event;
using REX.Bridges.Common.Element;
using REX.Bridges.Common.RoadModel;

using REX.Common;
using REX.Common.XML;

namespace REX.Bridges.Common.Extension
{
    public abstract class BFactory : BExtensionObject
    {
        #region Init

        public abstract bool Create(BBridge bridge);
        public abstract bool Create(RoadPart road);
        public abstract bool Update(BBridge bridge);
        public abstract bool Update(RoadPart road);

        #endregion

        #region Constructors

        public BFactory(BExtension extension)
            : base(extension)
        {

        }

        #endregion
    }
}
