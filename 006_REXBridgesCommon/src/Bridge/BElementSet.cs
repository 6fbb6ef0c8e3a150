using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Runtime.Serialization;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using REX.Common;
using REX.Bridges.Common.Extension;
using System.Collections;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Represents a set of <see cref="REX.Bridges.Common.Bridge.BElement"/>.
    /// </summary>
    /// <typeparam name="T"></typeparam>
    [Serializable]
    public abstract class BElementSet<T> : BElement where T : BElement
    {
        private BElements<T> _elements;
        private bool _isNotifyingParameterChanged;
        /// <summary>
        /// Created lazily by NOfElementsParameterCore so that the derived class supplies it and the
        /// value-change handler is attached exactly once.
        /// </summary>
        private BParameter<IBNumber> m_nOfElementsParameterCore; 

        protected abstract void OnAddingNewElement(object sender, AddingNewEventArgs e);

        protected abstract BParameter<IBNumber> GetNOfElementsParameterCore();

        /// <summary>
        /// Gets all parameter for changing <see cref="REX.Bridges.Common.Bridge.BElementSet{T}"/>.
        /// </summary>
        /// <remarks>All <see cref="REX.Bridges.Common.Bridge.BElement"/> have some capabilities to change styles and others.</remarks>
        /// <returns></returns>
        protected abstract IEnumerable<IBParameter> OnGetParameters();

        /// <summary>
        /// Constructs a new BElementSet
        /// </summary>
        /// <param name="bridge">The related Bridge</param>
        /// <param name="initialNumberOfElements">The initial number of elements in the Collection <see cref="REX.Bridges.Common.Bridge.BElementSet{T}"/>.</param>
        public BElementSet(BBridge bridge, int initialNumberOfElements)
            : base(bridge)
        {
            // The collection must exist before AddNew; AddNew raises AddingNew, which runs
            // Elements_AddingNew for each new element.
            this.InitializeCollection();

            for (int i = 0; i < initialNumberOfElements; ++i)
            {
                _elements.AddNew();
            }

            // Sets the count parameter after the elements exist, so the value-changed handler sees
            // a matching count and adds nothing more.
            this.NOfElements = initialNumberOfElements;
        }

        /// <summary>
        /// Constructs a new BElementSet from the given parameter.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public BElementSet(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        #region Serialization
        protected override void OnCreating(SerializationInfo info, StreamingContext context)
        {
            // The collection is rebuilt and its AddingNew handler re-attached, because event
            // subscriptions are not restored by deserialization.
            base.OnCreating(info, context);

            // create the collections
            this.InitializeCollection();

            // restore the elements
            BEx.Deserialize(info, context, "Elements", _elements);

            // be notified again when parameters of the first element are changing
            if (_elements.Count > 0)
            {
                _elements[0].ParameterChanged += new EventHandler<BElementParameterChangedEventArgs>(FirstElementInSet_ParameterChanged);
            }
        }
        #endregion Serialization

        #region Collection
        private void InitializeCollection()
        {
            _elements = new BElements<T>(true, true, true, false);
            _elements.AddingNew += new AddingNewEventHandler(Elements_AddingNew);
        }
        #endregion Collection

        public override IEnumerable<BElement> GetElements()
        {
            foreach (T element in this.Elements)
            {
                yield return element;
            }
        }

        #region AddingNewEventHandler
        private void Elements_AddingNew(object sender, AddingNewEventArgs e)
        {
            // let childs do something
            this.OnAddingNewElement(sender, e);

            // init the new element
            T element = (T) e.NewObject;
            // Index is the position the element will take, since it is not yet in the collection.
            element.Index = this.ElementsCore.Count;

            // first element in set?
            if (this.ElementsCore.Count == 0)
            {
                // init first element
                this.SetParameterValuesFromFirstElement(element);

                // copy name from first element
                this.FamilyName = element.FamilyName;
                // The set takes its names from the first element; later elements copy them from
                // the set.
                this.FamilyTypeName = element.FamilyTypeName;

                // be notified when the family type name is changing
                element.ParameterChanged += new EventHandler<BElementParameterChangedEventArgs>(FirstElementInSet_ParameterChanged);
            }

            // init rest of set
            this.SetParameterValuesOn(element);

            // only after the first element was created set all properties from the first element to all others
            if (this._elements.Count > 0)
            {
                // Only elements after the first get the first element's categories and family
                // name; the first is the source.
                foreach (var c in _elements[0].Categories)
                {
                    element.Update(c);
                }

                T bBridgeElement = _elements[0];
                element.FamilyName = bBridgeElement.FamilyName;
            }
            else
                // listen for FamilyTypeName changes of the first element
                if (this._elements.Count == 0)
                {
                    // This branch runs only for the first element, so only it is watched for
                    // family type name changes.
                    element.FamilyTypeNameChanged +=FirstElement_FamilyTypeNameChanged;
                }
        }
        #endregion AddingNewEventHandler

        /// <summary>
        /// When the first <see cref="REX.Bridges.Common.Bridge.BElement" /> is created in the collection
        /// every other element in the set will get the initial parameters from 
        /// the first element in the set.
        /// </summary>
        /// <param name="sender">The first element in the set.</param>
        /// <param name="e"></param>
        private void FirstElementInSet_ParameterChanged(object sender, BElementParameterChangedEventArgs e)
        {
            // Skips re-reading from the first element while this set is pushing a value to all
            // elements, which would otherwise feed the change back in a loop.
            if (!_isNotifyingParameterChanged)
            {
                this.SetParameterValuesFromFirstElement(sender as T);
            }
        }


        protected void FirstElement_FamilyTypeNameChanged(object sender, EventArgs e)
        {
        }

        protected virtual void SetParameterValuesFromFirstElement(T firstElement)
        {
        }

        /// <summary>
        /// Sets the style for all <seealso cref="BElement"/>'s' in the set
        /// </summary>
        protected void SetParameterValueOnAllElements(IBParameter parameter)
        {
            // Skipped during initialization so elements are not overwritten before the set is
            // fully built.
            if (this.Initializing)
            {
                return;
            }

            if (this._elements != null)
            {
                foreach (T item in this._elements)
                {
                    BElement element = item as BElement;
                    // Elements are matched by bridge name; elements without that parameter are
                    // left as they are.
                    IBParameter itemParameter = element.GetParameterByBridgeName(parameter.BridgeName);

                    if (itemParameter != null)
                    {
                        itemParameter.Value = parameter.Value;
                    }
                }
            }
        }

        /// <summary>
        /// Sets the given category to all the elements in the set.
        /// </summary>
        /// <param name="cat"></param>
        protected void UpdateAllElementsWithCategory(BElementCategory cat)
        {
            if (this.Initializing)
            {
                return;
            }

            foreach (T element in this.Elements)
            {
                element.Update(cat);
            }
        }

        /// <summary>
        /// Sets the style for all <seealso cref="BElement"/>'s' in the set according the values of the bridge
        /// </summary>
        protected void SetParameterValuesOn(T element)
        {
            if (this.Initializing)
            {
                return;
            }

            // Includes the count parameter, since GetParameters always yields it last.
            foreach (var baseRule in this.GetParameters())
            {
                IBParameter styleRule = element.GetParameterByBridgeName(baseRule.BridgeName);
                if (styleRule != null)
                {
                    styleRule.Value = baseRule.Value;
                }
            }
        }

        #region Family
        protected override void OnFamilyNameChanged()
        {
            // ignore when we are initializing
            if (this.Initializing)
            {
                return;
            }

            foreach (T element in this.Elements)
            {
                // Family names flow from the set to every element; the base notification is raised
                // only after all elements are updated.
                element.FamilyName = this.FamilyName;
            }

            base.OnFamilyNameChanged();
        }

        protected override void OnFamilyTypeNameChanged()
        {
            // ignore when we are initializing
            if (this.Initializing)
            {
                return;
            }

            foreach (T element in this.Elements)
            {
                element.FamilyTypeName = this.FamilyTypeName;
            }

            base.OnFamilyTypeNameChanged();
        }
        #endregion Family

        #region Serialization
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            // save all elements
            BEx.Serialize(info, context, "Elements", _elements);
        }
        #endregion Serialization

        public override void NotifyParameterChanged(IBParameter parameter)
        {
            // Blocks FirstElementInSet_ParameterChanged until all elements carry the new value; an
            // exception in between leaves the flag set.
            _isNotifyingParameterChanged = true;

            // raise parameter changed first, e.g. NOfElementVlue is changed
            base.NotifyParameterChanged(parameter);

            // notify all elements parameter is changed
            this.SetParameterValueOnAllElements(parameter);

            _isNotifyingParameterChanged = false;
        }

        protected override void BElementCategoryChangedInternal(ListChangedEventArgs args)
        {
            base.BElementCategoryChangedInternal(args);

            // Only the category at NewIndex is pushed to the elements.
            var cat = this.Categories[args.NewIndex];

            this.UpdateAllElementsWithCategory(cat);
        }

        private BParameter<IBNumber> NOfElementsParameterCore
        {
            get
            {
                if (m_nOfElementsParameterCore == null)
                {
                    m_nOfElementsParameterCore = GetNOfElementsParameterCore();
                    // Attached once only, since the field is assigned a single time.
                    m_nOfElementsParameterCore.ValueChanged += new EventHandler(m_NOfElementsParameterCore_ValueChanged);
                }

                return m_nOfElementsParameterCore;
            }
        }

        void m_NOfElementsParameterCore_ValueChanged(object sender, EventArgs args)
        {
            if (this.Initializing)
            {
                return;
            }

            //  call can be overriden, if false, no further action needed
            bool changing = this.OnNElementsChanging(this.NOfElements, this._elements.Count);

            if (changing)
            {
                // increase count of elements
                if (_elements.Count < this.NOfElements)
                {
                    // New elements are appended up to the requested count and each passes through
                    // Elements_AddingNew.
                    for (int i = _elements.Count; i < this.NOfElements; i++)
                    {
                        _elements.AddNew();
                    }
                }
                // decrease count of elements
                else if (_elements.Count > this.NOfElements)
                {
                    while (_elements.Count > this.NOfElements)
                    {
                        // Removes from the end, so the first element, which the others copy from,
                        // is kept as long as the count stays at least 1.
                        _elements.RemoveAt(_elements.Count - 1);
                    }
                }

                this.OnNElementsChanged(this.NOfElements);
            }
        }

        protected virtual bool OnNElementsChanging(int newValue, int oldValue)
        {
            return true;
        }

        protected virtual void OnNElementsChanged(int newValue)
        {
        }

        #region Properties
        private BParameter<IBNumber> NOfElementsParameter
        {
            get
            {
                // When the derived class does not list the count parameter, reads and writes go to
                // the shared Empty parameter and do not resize the set.
                if (!this.Parameters.Contains(NOfElementsParameterCore))
                    return BParameter<IBNumber>.Empty;
                return NOfElementsParameterCore;
            }
        }

        /// <summary>
        /// Gets the elements as a readonly collection.
        /// </summary>
        public ReadOnlyCollection<T> Elements
        {
            get
            {
                return _elements.AsReadOnly();
            }
        }

        protected BElements<T> ElementsCore
        {
            get
            {
                return _elements;
            }
        }

        public int NOfElements
        {
            // The number value is cast to int, which drops any fraction.
            get { return (int)this.NOfElementsParameter.Value; }
            set { this.NOfElementsParameter.Value = value; }
        }

       
        public IBParameter NumberOfElementsParameter
        {
            get
            {
                return this.NOfElementsParameter;
            }
        }
        public override bool IsCollection
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// Gets the value indicating that this <see cref="BElementSet{T}"/> supports the mechanism to let the element
        /// on first placement to the model be shared, e.g. mirrored, whatever.
        /// </summary>
        /// <remarks>false will returned</remarks>
        public override bool EnableBElementWithFirstMechanism
        {
            get
            {
                return false;
            }
        }
        #endregion Properties

        public override IEnumerable<IBParameter> GetParameters()
        {
            foreach (var parameter in OnGetParameters())
                yield return parameter;

            // Always returned last, after the parameters from the derived class.
            yield return NOfElementsParameterCore;
        }
    }
}
