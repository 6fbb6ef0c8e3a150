/*
 * Keeps an ordered list of BElementMessage values under a bridge. Adds return the index of the
 * first new message, reads and removals work by index or by a count taken from the end, and text
 * dumps list every message. All operations go through ElementMessagesCore, which creates the list
 * on first use. Removing messages shifts the indexes of later messages down, so an index returned
 * by Add is only valid until something before it is removed.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Collections.ObjectModel;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// A collection of messages sent by an element.
    /// </summary>
    [Serializable]
    public class BElementMessages : BExtensionChildObject
    {
        /// <summary>
        /// Created on first access by ElementMessagesCore. Clear empties it rather than replacing
        /// it, so the cached read-only wrapper keeps pointing at the live list.
        /// </summary>
        private List<BElementMessage> m_elements;
        private ReadOnlyCollection<BElementMessage> m_elementsReadonly;

        public BElementMessages(BBridge bridge)
            : base(bridge)
        {
        }

        #region Add
        /// <summary>
        /// Returns Count as it was before the add. For example, with 3 existing messages the new
        /// one gets index 3. The BElementMessage constructor throws on a null element or a null or
        /// empty message.
        /// </summary>
        public virtual int Add(BElement element, string message)
        {
            var item = new BElementMessage(element, message);
            int index = this.AddCore(item);

            return index;
        }

        /// <summary>
        /// Null or empty strings are skipped, not rejected. If nothing remains, nothing is added
        /// and -1 is returned. For example, {"a", "", "b"} added to 2 existing messages adds 2
        /// messages and returns 2.
        /// </summary>
        public virtual int Add(BElement element, IEnumerable<string> messages)
        {
            if (messages == null)
            {
                BException.ThrowArgumentNullException(BException.ArgumentName.Messages);
            }

            bool emptyArg = true;
            List<BElementMessage> items = new List<BElementMessage>();
            foreach (string message in messages)
            {
                if (!string.IsNullOrEmpty(message))
                {
                    emptyArg = false;

                    var item = new BElementMessage(element, message);
                    items.Add(item);
                }
            }

            int index = emptyArg ? -1 : this.AddCore(items);

            return index;
        }

        public virtual int Add(BElement element, params string[] messages)
        {
            // The cast selects the IEnumerable overload; without it this call would resolve back
            // to this same method.
            return Add(element, (IEnumerable<string>) messages);
        }

        protected virtual int AddCore(BElementMessage elementMessage)
        {
            int index = this.Count;
            this.ElementMessagesCore.Add(elementMessage);

            return index;
        }

        protected virtual int AddCore(IEnumerable<BElementMessage> elementMessages)
        {
            if (elementMessages == null)
            {
                BException.ThrowArgumentNullException(BException.ArgumentName.Messages);
            }

            int index = this.Count;
            foreach (BElementMessage elementMessage in elementMessages)
            {
                this.ElementMessagesCore.Add(elementMessage);
            }

            return index;
        }
        #endregion Add

        #region Clear
        public virtual void Clear()
        {
            this.ElementMessagesCore.Clear();
        }
        #endregion Clear

        #region Get
        /// <summary>
        /// Takes the last count messages. With 5 messages and count 2, index is 3 and messages 3
        /// and 4 are returned. A count larger than Count gives a negative index, so GetAt throws.
        /// </summary>
        public virtual ReadOnlyCollection<BElementMessage> Get(int count)
        {
            int index = this.Count - count;

            return GetAt(index, count);
        }

        public virtual BElementMessage GetAt(int index)
        {
            if (index < 0 || index > this.Count - 1)
            {
                BException.ThrowIndexOutOfRanceException<int>(BException.ArgumentName.Index, index, -1, this.Count);
            }

            BElementMessage item = this.ElementMessagesCore[index];

            return item;
        }

        /// <summary>
        /// Index must lie in 0..Count-1 and count must be at least 1 without running past the end,
        /// so an empty collection always throws. GetRange copies the range, so the returned
        /// collection does not follow later changes.
        /// </summary>
        public virtual ReadOnlyCollection<BElementMessage> GetAt(int index, int count)
        {
            if (index < 0 || index > this.Count - 1)
            {
                BException.ThrowIndexOutOfRanceException<int>(BException.ArgumentName.Index, index, -1, this.Count);
            }

            if (count < 1 || index + count > this.Count)
            {
                BException.ThrowIndexOutOfRanceException<int>(BException.ArgumentName.Count, count, 0, this.Count - index);
            }

            ReadOnlyCollection<BElementMessage> items = this.ElementMessagesCore.GetRange(index, count).AsReadOnly();

            return items;
        }
        #endregion 

        #region Remove
        /// <summary>
        /// Removes the last count messages under the same range rules as Get.
        /// </summary>
        public virtual ReadOnlyCollection<BElementMessage> Remove(int count)
        {
            int index = this.Count - count;

            return RemoveAt(index, count);
        }

        public virtual BElementMessage RemoveAt(int index)
        {
            // Reading through GetAt first validates the index, so a bad index throws before
            // anything is removed.
            BElementMessage item = this.GetAt(index);

            this.ElementMessagesCore.RemoveAt(index);

            return item;
        }

        public virtual ReadOnlyCollection<BElementMessage> RemoveAt(int index, int count)
        {
            // The range is validated and copied before RemoveRange runs, which lets the removed
            // messages be returned.
            ReadOnlyCollection<BElementMessage> items = this.GetAt(index, count);

            this.ElementMessagesCore.RemoveRange(index, count);

            return items;
        }
        #endregion Remove

        public override string ToString()
        {
            return this.GetType().Name + "; count=" + this.Count;
        }

        public string DumpInformation()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(this.ToString());

            foreach (BElementMessage msg in this.ElementMessagesCore)
            {
                sb.AppendLine(msg.DumpInformation());
            }

            return sb.ToString();
        }

        #region Properties
        /// <summary>
        /// The as cast yields null when the extension parent is not a BBridge.
        /// </summary>
        public virtual REX.Bridges.Common.Bridge.BBridge Bridge
        {
            get
            {
                return this.ExtensionParentObject as BBridge;
            }
        }

        public virtual int Count
        {
            get
            {
                return this.ElementMessagesCore.Count;
            }
        }

        protected List<BElementMessage> ElementMessagesCore
        {
            get
            {
                if (m_elements == null)
                {
                    m_elements = new List<BElementMessage>();
                }

                return m_elements;
            }
        }

        /// <summary>
        /// Gets the messages as <see cref="System.Collections.ObjectModel.ReadOnlyCollection{BElementMessage}"/>
        /// </summary>
        public ReadOnlyCollection<BElementMessage> Messages
        {
            get
            {
                // The wrapper is built once over the same list, so it reflects every later add,
                // remove and clear.
                if (m_elementsReadonly == null)
                {
                    m_elementsReadonly = ElementMessagesCore.AsReadOnly();
                }

                return m_elementsReadonly;
            }
        }

        /// <summary>
        /// Gets the messages as multi line text, never null.
        /// </summary>
        public string Text
        {
            // Lines are numbered from 1, each as "n. ElementName: message". With no messages the
            // result is an empty string.
            get
            {
                StringBuilder sb = new StringBuilder();

                int lineIndex = 1;
                foreach (var message in this.ElementMessagesCore)
                {
                    sb.AppendLine(lineIndex + ". " + message.Text);

                    lineIndex++;
                }

                return sb.ToString();
            }
        }
        #endregion Properties
    }
}
