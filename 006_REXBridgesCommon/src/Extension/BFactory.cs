/*
 * Abstract base for objects that build and refresh bridge and road models for an extension;
 * subclasses implement create and update for both BBridge and RoadPart, each returning a success
 * flag.
 */
using RoadDataModel.Road;

using REX.Bridges.Common.Bridge;

using REX.Common;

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
