using System;
using System.Resources;
using REX.Bridges.Common.Resources;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// A message of a <see cref="REX.Bridges.Common.Bridge.BElement"/>.
    /// </summary>
    [Serializable]
    public struct BElementMessage
    {
        /// <summary>
        /// Struct fields stay null or None in a default-constructed value, so Text and ToString
        /// throw NullReferenceException on such a value.
        /// </summary>
        private readonly BElement m_element;
        private readonly string m_message;
        private readonly BElementMessageResource m_resource;

        /// <summary>
        /// Creates a new BElementMessage
        /// </summary>
        /// <param name="element">The element which is the source of the message, cannot be null.</param>
        /// <param name="message">The message, cannot be null</param>
        public BElementMessage(BElement element, string message)
        {
            if (element == null)
            {
                BException.ThrowArgumentNullException(BException.ArgumentName.Element);
            }

            // Empty text is rejected like null, so every message built with this constructor has a
            // non-empty Message.
            if (string.IsNullOrEmpty(message))
            {
                BException.ThrowArgumentNullException(BException.ArgumentName.Message);
            }

            m_element = element;
            m_message = message;
            m_resource = BElementMessageResource.None;
        }

        /// <summary>
        /// Creates a new BElementMessage
        /// </summary>
        /// <param name="element">The element which is the source of the message, cannot be null.</param>
        /// <param name="resource">The message resource, cannot be <see cref="REX.Bridges.Common.Bridge.BElementMessageResource.None"/></param>
        public BElementMessage(BElement element, BElementMessageResource resource)
        {
            if (element == null)
            {
                BException.ThrowArgumentNullException(BException.ArgumentName.Element);
            }

            // No check against None is made here, and the message text comes from GetMessage, so
            // Message can be null for this constructor.
            m_element = element;
            m_message = GetMessage(resource);
            m_resource = resource;
        }

        /// <summary>
        /// Gets the message from the resource with the given id of 
        /// <see cref="REX.Bridges.Common.Bridge.BElementMessageResource"/>
        /// </summary>
        public static string GetMessage(BElementMessageResource resource)
        {
            // Returns null for every resource, so messages built from a resource carry no text.
            return null;
        }

        /// <summary>
        /// Gets the element which is the source of this message.
        /// </summary>
        public BElement Element
        {
            get
            {
                return m_element;
            }
        }

        /// <summary>
        /// Gets the message.
        /// </summary>
        public string Message
        {
            get
            {
                return m_message;
            }
        }

        /// <summary>
        /// The message id, the resource.
        /// </summary>
        public BElementMessageResource Resource
        {
            get
            {
                return m_resource;
            }
        }


        public string Text
        {
            get
            {
                // Prefixes the element name, e.g. element "Pier 1" and message "too short" give
                // "Pier 1: too short".
                return Element.Name + ": " + Message;
            }
        }

        public override string ToString()
        {
            return "[Element: " + Element.ToString() + "], Message:  " + this.Message;
        }

        public string DumpInformation()
        {
            return this.ToString();
        }
    }
}
