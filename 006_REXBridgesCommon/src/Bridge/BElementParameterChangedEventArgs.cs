using System;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Caches additional informations for the event <see cref="REX.Bridges.Common.Bridge.BElement.ParameterChanged"/>.
    /// </summary>
    public class BElementParameterChangedEventArgs : EventArgs
    {
        private readonly IBParameter m_parameter;

        /// <summary>
        /// The parameter is not checked; with null, Element and BridgeName throw when read.
        /// </summary>
        public BElementParameterChangedEventArgs(IBParameter parameter)
        {
            m_parameter = parameter;
        }

        /// <summary>
        /// Gets the element associated with the changed parameter.
        /// </summary>
        public virtual BElement Element
        {
            // Derived from the parameter on every read rather than stored separately.
            get { return this.Parameter.Element; }
        }

        /// <summary>
        /// Gets the bridge rule name associated with the changed parameter.
        /// </summary>
        public virtual string BridgeName
        {
            get { return this.Parameter.BridgeName; }
        }

        /// <summary>
        /// Gets the changed Parameter.
        /// </summary>
        public virtual IBParameter Parameter
        {
            get
            {
                return m_parameter;
            }
        }
    }
}
