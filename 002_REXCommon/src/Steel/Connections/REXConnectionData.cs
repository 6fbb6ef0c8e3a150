/*
 * Base for typed steel connection data. It holds the source context, which defaults to node, a
 * serializable set of additional parameters, and flags selecting what gets serialized. Subclasses
 * provide geometry matching, parameter updates from T_Data and content conversion. In preview mode
 * the connection part is always serialized and the additional part never is.
 */
using System.Windows.Forms;
using REX.Common.Geometry;
using REX.Common;
using REX.Common.Steel.Connections;
using REX.API.Steel;
using REX.ContentGenerator;

namespace REX.Common.Steel.Connections
{
    public abstract class REXConnectionData<T_Data> : REXData
    {
        #region parameters

        private ESteelConnectionContext _SourceContext;	

		public ESteelConnectionContext SourceContext
		{
			get
			{
				return _SourceContext;
			}
			set
			{
				_SourceContext = value;
			}
		}

        private REXSerializableObject _AdditionalParameters;

        public REXSerializableObject AdditionalParameters
        {
            get { return _AdditionalParameters; }
            set { _AdditionalParameters = value; }
        }

        private ESerializeContext _SerializeContext;

        public ESerializeContext SerializeContext
        {
            get { return _SerializeContext; }
            set { _SerializeContext = value; }
        }
        #endregion
		public REXConnectionData(REXExtension Ext):base(Ext)
		{
            SourceContext = REX.API.Steel.ESteelConnectionContext.Node;
		}

		public abstract bool IfGeometryFit(T_Data d);
        public abstract void ActualizeParameters(T_Data d);

        public abstract void ConvertContent2General(IContentConverter ContentConverter);
        public abstract void ConvertContent2Context(IContentConverter ContentConverter);



        #region serialize methods
        /// <summary>
        /// Outside preview, SerializeContext is tested as bit flags: a value holding both
        /// Connection and Additional makes this method and IfSerializeAdditional both return true.
        /// </summary>
        public virtual bool IfSerializeConnection()
        {
            if (Mode == DataMode.Preview)
            {
                return true;
            }

            return ((SerializeContext & ESerializeContext.Connection) != 0);
        }
        public virtual bool IfSerializeAdditional()
        {
            if (Mode == DataMode.Preview)
            {
                return false;
            }
            return ((SerializeContext & ESerializeContext.Additional) != 0);
        }
        #endregion
    }
}
