/*
 * Defines bridge element categories. Each category carries a display text, an image, and a Guid
 * parsed from a fixed id string, and equality between categories rests on that Guid alone. Nested
 * abstract classes group small category-type structs. Each struct's static constructor creates its
 * category instances and then gathers them into a shared read-only ValuesStatic list, which its
 * Values property returns. Two static helpers work on text: one turns a sequence of categories
 * into a separator-joined id string, and the other splits such a string and asks a BBridge to
 * resolve each piece back into a category.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Text;
using REX.Bridges.Common.Collections;
using ImageResources = REX.Bridges.Common.Resources.Images.BElementCategory;
using StringResources = REX.Bridges.Common.Resources.Strings.BElementCategory;

namespace REX.Bridges.Common.Bridge.ElementCategory
{
    /// <summary>
    /// Base of every category value. The guid, image and text fields are its whole instance state,
    /// and ElementCategoryType is left to subclasses. It is marked Serializable for the runtime
    /// serializer.
    /// </summary>
    [Serializable]
    public abstract class BElementCategory
    {
        /// <summary>
        /// Used both to join ids in GetElementCategoriesIds and to split them in
        /// GetElementCategories, so changing it changes the text format that both sides write and
        /// read.
        /// </summary>
        public const string ElementCategoriesIdsSeparator = ", ";

        /// <summary>
        /// Parsed once in the constructor. The Id property formats this field directly, while
        /// Equals and GetHashCode go through the virtual Guid property.
        /// </summary>
        private readonly Guid guid;
        /// <summary>
        /// Holds a clone of the image given to the constructor, or null when none was given. The
        /// Image property returns this same stored object on every call rather than a new copy.
        /// </summary>
        private readonly Image image;
        /// <summary>
        /// Display text passed to the constructor, returned unchanged by the Text property.
        /// </summary>
        private readonly string text;

        /// <summary>
        /// Supplied by subclasses. Equals never consults it, so two categories of different types
        /// that share a Guid still compare equal.
        /// </summary>
        public abstract IBElementCategoryType ElementCategoryType { get; }

        /// <summary>
        /// The id must be a string the Guid(string) constructor accepts. A malformed id throws
        /// FormatException and a null id throws ArgumentNullException, so a bad id fails
        /// construction, and inside the static constructors below that failure would break the
        /// whole category-type struct.
        /// </summary>
        protected BElementCategory(string text, string id, Image image)
        {
            this.text = text;
            // Guid parsing ignores case, and Id later formats the value in lowercase. So an id
            // written here in uppercase, such as the Barrier and Deck ids, comes back from Id in
            // lowercase.
            this.guid = new Guid(id);
            if (image != null)
            {
                // Cloning keeps the stored image separate from the caller's object, so disposing
                // or changing the argument after construction does not affect this category's
                // image.
                this.image = (Image)image.Clone();
            }
        }

        /// <summary>
        /// Wraps the given categories in a read-only view. Every static constructor below calls it
        /// with its freshly created instances to build ValuesStatic.
        /// </summary>
        public static ReadOnlyCollection<BElementCategory> CreateReadOnlyCollection(
            params BElementCategory[] items)
        {
            // params turns a call with no arguments into an empty array, but an explicit null
            // still arrives here. It is swapped for an empty array because the ReadOnlyCollection
            // constructor rejects null.
            if(items == null)
            {
                items = new BElementCategory[0];
            }
			// ReadOnlyCollection wraps the array instead of copying it, so callers cannot add,
			// remove or replace entries through the returned collection.
			return new ReadOnlyCollection<BElementCategory>(items);
		}

		/// <summary>
		/// Joins each category's Id with ElementCategoriesIdsSeparator. For two categories with ids
		/// a and b, the builder first holds ", a, b" and the leading separator is then cut, giving
		/// "a, b". An empty sequence gives an empty string, and a null sequence or a null element
		/// throws NullReferenceException.
		/// </summary>
		public static string GetElementCategoriesIds(IEnumerable<BElementCategory> elementCategories)
		{
			StringBuilder result = new StringBuilder();
			const string separator = ElementCategoriesIdsSeparator;
            foreach (BElementCategory category in elementCategories)
			{
				// Every id, including the first, is preceded by the separator, so the loop needs
				// no first-item test. The single surplus separator at the start is removed after
				// the loop.
				result.Append(separator + category.Id);
			}

			// Guards the empty case, where the builder is shorter than the separator and Remove
			// would throw ArgumentOutOfRangeException.
			if (result.Length > 0)
			{
				result.Remove(0, separator.Length);
			}
			return result.ToString();
		}

        /// <summary>
        /// Parses a separator-joined id string and resolves each piece through
        /// bridge.GetElementCategory. Only non-null results are kept, in the order the pieces
        /// appear.
        /// </summary>
        public static BReadOnlyCollection<BElementCategory> GetElementCategories(string elementCategoriesHash, BBridge bridge)
        {
            // Normalizes separators: each comma becomes a comma plus space, and then a double
            // space becomes one space. Tracing "a, b": the first Replace gives "a,  b" and the
            // second gives "a, b". "a,b" becomes "a, b" in one step. A null argument throws
            // NullReferenceException here.
            elementCategoriesHash = elementCategoriesHash.Replace(",", ElementCategoriesIdsSeparator).Replace("  ", " ");
            // StringSplitOptions.None keeps empty pieces, and Split always returns at least one
            // element, so an empty input passes a single empty string to the bridge. Pieces are
            // not trimmed: "a ,b" becomes "a , b" and splits into "a " and "b".
            string[] elementCategoriesIds = elementCategoriesHash.Split(new[] {ElementCategoriesIdsSeparator}, StringSplitOptions.None);

            BCollection<BElementCategory> categories = new BCollection<BElementCategory>();
            foreach (string elementCategoryString in elementCategoriesIds)
            {
                // The id array always has at least one element, so this call always runs at least
                // once, and a null bridge therefore throws NullReferenceException.
                BElementCategory elementCategory = bridge.GetElementCategory(elementCategoryString);
                // Pieces the bridge returns null for are dropped without any signal. The result
                // can therefore be shorter than the number of pieces in the input.
                if(elementCategory != null)
                {
                    categories.Add(elementCategory);
                }
            }
            // Returns the read-only form produced by BCollection.AsReadOnly, so callers receive
            // the categories without a way to modify the collection.
            return categories.AsReadOnly();
        }

        /// <summary>
        /// Two categories are equal when both are BElementCategory instances with the same Guid.
        /// Text, image and concrete type play no part. For example, Girder.SymmetryType.Symmetric
        /// and SpannedElement.SymmetryType.Symmetric are built from the same id string, so they
        /// compare equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            // The as cast yields null for a null argument or for a non-category object, and the
            // ReferenceEquals check turns that into false. Using ReferenceEquals also bypasses any
            // user-defined == operator.
            BElementCategory category = obj as BElementCategory;
            return !ReferenceEquals(category, null) &&
                category.Guid.Equals(Guid);
        }

        /// <summary>
        /// Hashes the Guid property only, which matches Equals, so equal categories always produce
        /// the same hash code.
        /// </summary>
        public override int GetHashCode()
        {
            return Guid.GetHashCode();
        }

        /// <summary>
        /// Abstract with only a protected constructor, so it cannot be created directly. It serves
        /// to group the abutment category-type structs.
        /// </summary>
        public abstract class Abutment
        {
            protected Abutment()
            {
            }

            /// <summary>
            /// A tag type with no instance fields. Its static fields hold the category instances,
            /// Values returns the shared list, and Text names the type for display.
            /// </summary>
            [Serializable]
            public struct Type : IBElementCategoryType
            {
                /// <summary>
                /// Assigned in the static constructor, which the runtime runs before the first
                /// access to any static field of this struct.
                /// </summary>
                public static readonly BElementCategory<Type> NoWings;

                public static readonly BElementCategory<Type> WithWings;

                /// <summary>
                /// Filled last in the static constructor. It lists the categories in the order they
                /// are passed to CreateReadOnlyCollection.
                /// </summary>
                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                /// <summary>
                /// The order of steps matters. ValuesStatic is built from NoWings and WithWings, so
                /// it must come after both assignments; built earlier, it would hold null entries.
                /// </summary>
                static Type()
                {
                    NoWings = new BElementCategory<Type>(StringResources.Abutment_Type_NoWings,
                                                         "80494ac2-cdde-484a-a461-dd010e9f995b",
                                                         ImageResources.Abutment_Type_NoWings);
                    WithWings = new BElementCategory<Type>(StringResources.Abutment_Type_WithWings,
                                                           "9c551c98-99c9-4bd2-ae75-50591f059646",
                                                           ImageResources.Abutment_Type_WithWings);

                    // The list this struct's Values property returns, with NoWings first and
                    // WithWings second.
                    ValuesStatic = CreateReadOnlyCollection(NoWings, WithWings);
                }

                /// <summary>
                /// Compares runtime types only. Any two instances of this struct are equal because
                /// they carry no data, while a boxed instance of a different category-type struct
                /// is not.
                /// </summary>
                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    // A constant hash is consistent with Equals treating every instance of this
                    // struct as equal.
                    return 0;
                }

                public override string ToString()
                {
                    // Returns the localized resource text rather than the struct's type name, so
                    // displaying the type shows a readable label.
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Abutment_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    // Returns the same static collection on every call, so all instances of the
                    // struct share one list.
                    get { return ValuesStatic; }
                }
            }

            /// <summary>
            /// Both categories here are created with a null image, so their Image property returns
            /// null.
            /// </summary>
            [Serializable]
            public struct BearingWallCrossSectionSlope : IBElementCategoryType
            {
                public static readonly BElementCategory<BearingWallCrossSectionSlope> Flat;

                public static readonly BElementCategory<BearingWallCrossSectionSlope> Sloped;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                /// <summary>
                /// Flat and Sloped must be assigned before ValuesStatic is built from them.
                /// </summary>
                static BearingWallCrossSectionSlope()
                {
                    Flat = new BElementCategory<BearingWallCrossSectionSlope>(
                        StringResources.Abutment_BearingWallCrossSectionSlope_Flat,
                        "9addc61f-76ed-450b-8cdb-0fb9ef156580", null);
                    Sloped = new BElementCategory<BearingWallCrossSectionSlope>(
                        StringResources.Abutment_BearingWallCrossSectionSlope_Sloped,
                        "053959e5-067d-4806-b4c3-e758152448d3", null);

                    ValuesStatic = CreateReadOnlyCollection(Flat, Sloped);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Abutment_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }
        }

        /// <summary>
        /// Abstract with only a protected constructor; it groups the barrier category type.
        /// </summary>
        public abstract class Barrier
        {
            protected Barrier()
            {
            }

            [Serializable]
            public struct Type : IBElementCategoryType
            {
                public static readonly BElementCategory<Type> Sloped;

                public static readonly BElementCategory<Type> Unsloped;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                /// <summary>
                /// Unsloped is created and listed first, even though Sloped is declared first.
                /// Values follows the order of the CreateReadOnlyCollection call, not the order of
                /// the field declarations.
                /// </summary>
                static Type()
                {
                    Unsloped = new BElementCategory<Type>(StringResources.Barrier_Type_Unsloped,
                                                          "E4FFBB73-30BF-4973-BC5B-B2945F01C866",
                                                          ImageResources.Barrier_Unsloped);
                    Sloped = new BElementCategory<Type>(StringResources.Barrier_Type_Sloped,
                                                        "95782C0C-24E5-49c9-8531-10290F836D69",
                                                        ImageResources.Barrier_Sloped);

                    // Yields Unsloped, then Sloped.
                    ValuesStatic = CreateReadOnlyCollection(Unsloped, Sloped);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Barrier_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }
        }

        /// <summary>
        /// Groups the bearing pedestal width categories.
        /// </summary>
        public abstract class BearingPedestal
        {
            protected BearingPedestal()
            {
            }

            [Serializable]
            public struct Width : IBElementCategoryType
            {
                /// <summary>
                /// This field and ExtendedToBoundaries are not readonly, so they can be reassigned.
                /// ValuesStatic keeps the instances captured during static construction and does
                /// not follow a later reassignment.
                /// </summary>
                public static BElementCategory<Width> NotExtended;

                public static BElementCategory<Width> ExtendedToBoundaries;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static Width()
                {
                    // Both width categories are created without an image.
                    NotExtended = new BElementCategory<Width>(StringResources.BearingPedestalWidth_NotExtended,
                                                              "1ad280e7-5676-4786-abb7-35fa01d2d58a", null);
                    ExtendedToBoundaries = new BElementCategory<Width>(StringResources.BearingPedestalWidth_ExtendedToBoundaries,
                                                                       "11adf6b5-0031-458e-9de4-7b433e0d5c23", null);

                    ValuesStatic = CreateReadOnlyCollection(NotExtended, ExtendedToBoundaries);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.BElement_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }
        }

        /// <summary>
        /// Groups the top-level kinds of bridge element.
        /// </summary>
        public abstract class BElement
        {
            protected BElement()
            {
            }

            [Serializable]
            public struct Type : IBElementCategoryType
            {
                /// <summary>
                /// Like every category field in this struct, this one is not readonly. Reassigning
                /// it later changes the field but not the ValuesStatic list built in the static
                /// constructor.
                /// </summary>
                public static BElementCategory<Type> Abutment;

                public static BElementCategory<Type> Pier;

                public static BElementCategory<Type> Deck;

                public static BElementCategory<Type> Roadway;

                public static BElementCategory<Type> Bearing;

                public static BElementCategory<Type> BearingPedestal;

                public static BElementCategory<Type> Girder;

                public static BElementCategory<Type> Barrier;

                public static BElementCategory<Type> Haunch;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static Type()
                {
                    // All nine element kinds are created with a null image.
                    Abutment = new BElementCategory<Type>(StringResources.BElementType_Abutment,
                                                          "91900402-7ecc-4a88-9b23-849de611a8fe", null);
                    Pier = new BElementCategory<Type>(StringResources.BElementType_Pier,
                                                      "cc5455ce-bbad-4728-bf22-9815bbb1a6c0", null);
                    Deck = new BElementCategory<Type>(StringResources.BElementType_Deck,
                                                      "50e3d528-193e-402b-ab0c-ca3b5b52a72d", null);
                    Roadway = new BElementCategory<Type>(StringResources.BElementType_Roadway,
                                                         "f56be03e-e3a9-4bff-ad84-d1d9f3a675be", null);
                    Bearing = new BElementCategory<Type>(StringResources.BElementType_Bearing,
                                                         "f5d59056-ec14-4e7a-a0df-066450828cfc", null);
                    BearingPedestal = new BElementCategory<Type>(StringResources.BElementType_BearingPedestal,
                                                                 "197d7c44-6a85-4633-803b-1bcd2a9f8d59", null);
                    Girder = new BElementCategory<Type>(StringResources.BElementType_Girder,
                                                        "3b9221b7-2ea8-4112-a111-ce3179aeceeb", null);
                    Barrier = new BElementCategory<Type>(StringResources.BElementType_Barrier,
                                                         "563ad1c8-cfee-4ebe-9cde-cee356137187", null);
                    Haunch = new BElementCategory<Type>(StringResources.BElementType_Haunch,
                                                        "97B1F0B2-8E8B-11DE-A106-9F2356D89593", null);

                    // Barrier is placed before Bearing here, unlike in the declarations and
                    // assignments. Values therefore enumerates Abutment, Pier, Deck, Roadway,
                    // Barrier, Bearing, BearingPedestal, Girder, Haunch.
                    ValuesStatic = CreateReadOnlyCollection(Abutment, Pier, Deck, Roadway,
                                                            Barrier, Bearing, BearingPedestal, Girder, Haunch);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.BElement_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }
        }

        /// <summary>
        /// Groups the deck shape categories.
        /// </summary>
        public abstract class Deck
        {
            protected Deck()
            {
            }

            [Serializable]
            public struct Type : IBElementCategoryType
            {
                public static readonly BElementCategory<Type> ConstantHeight;

                public static readonly BElementCategory<Type> VariableHeight;

                public static readonly BElementCategory<Type> Flat;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static Type()
                {
                    ConstantHeight = new BElementCategory<Type>(StringResources.Deck_ConstHeight,
                                                                "72AD2C4E-C100-4bd8-9C9F-B294652424D2",
                                                                ImageResources.Deck_ConstHeight);
                    VariableHeight = new BElementCategory<Type>(StringResources.Deck_VariableHeight,
                                                                "1100617F-450F-4a73-872E-1839A58DC4BB",
                                                                ImageResources.Deck_VariableHeight);
                    Flat = new BElementCategory<Type>(StringResources.Deck_Flat,
                                                      "CE7C2BA4-84AA-4af1-BD9C-C2AD932103BA", ImageResources.Deck_Flat);

                    // Three entries, in creation order: ConstantHeight, VariableHeight, Flat.
                    ValuesStatic = CreateReadOnlyCollection(ConstantHeight, VariableHeight, Flat);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Deck_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }
        }

        /// <summary>
        /// Groups two independent girder classifications, symmetry and material, each with its own
        /// struct and value list.
        /// </summary>
        public abstract class Girder
        {
            protected Girder()
            {
            }

            /// <summary>
            /// Uses the same ids, texts and images as SpannedElement.SymmetryType. Because Equals
            /// and GetHashCode use only the Guid, matching values from the two structs are equal
            /// and hash alike.
            /// </summary>
            [Serializable]
            public struct SymmetryType : IBElementCategoryType
            {
                public static readonly BElementCategory<SymmetryType> Symmetric;

                public static readonly BElementCategory<SymmetryType> NonSymmetric;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static SymmetryType()
                {
                    Symmetric = new BElementCategory<SymmetryType>(StringResources.Girder_Symmetric,
                                                                   "6E2B4F86-5BCA-457E-A64B-60E9212E0B8D",
                                                                   ImageResources.Girder_Symmetric);
                    NonSymmetric = new BElementCategory<SymmetryType>(StringResources.Girder_NonSymmetric,
                                                                      "6F8E40DF-2A05-4419-B62C-F1AEA54179CE",
                                                                      ImageResources.Girder_NonSymmetric);

                    // Symmetric first, then NonSymmetric.
                    ValuesStatic = CreateReadOnlyCollection(Symmetric, NonSymmetric);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Girder_SymmetryType; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }

            /// <summary>
            /// The girder material categories, kept separate from SymmetryType so each has its own
            /// Values list.
            /// </summary>
            [Serializable]
            public struct Type : IBElementCategoryType
            {
                public static readonly BElementCategory<Type> Steel;

                public static readonly BElementCategory<Type> Concrete;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static Type()
                {
                    Steel = new BElementCategory<Type>(StringResources.Girder_Steel,
                                                       "D486CA1B-DA70-4C12-A001-3E42831BD681",
                                                       ImageResources.Girder_Steel);
                    Concrete = new BElementCategory<Type>(StringResources.Girder_Concrete,
                                                          "DBB542A2-3152-4F5A-A4A9-E46FE08C024B",
                                                          ImageResources.Girder_Concrete);

                    // Steel first, then Concrete.
                    ValuesStatic = CreateReadOnlyCollection(Steel, Concrete);
                }
                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Girder_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }
        }

        /// <summary>
        /// Groups the haunch shape categories.
        /// </summary>
        public abstract class Haunch
        {
            protected Haunch()
            {
            }

            [Serializable]
            public struct Type : IBElementCategoryType
            {
                public static readonly BElementCategory<Type> Straight;

                public static readonly BElementCategory<Type> AngleOnly;

                public static readonly BElementCategory<Type> AngleAndStraight;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                /// <summary>
                /// Straight, AngleOnly and AngleAndStraight each get their own image and id, and
                /// ValuesStatic is built only after all three exist.
                /// </summary>
                static Type()
                {
                    Straight = new BElementCategory<Type>(StringResources.Haunch_Straight,
                                                          "8E721A02-D775-4BA5-A17E-6771A8C3BEBE",
                                                          ImageResources.Haunch_Straight);
                    AngleOnly = new BElementCategory<Type>(StringResources.Haunch_AngleOnly,
                                                           "99974F77-7787-44B8-A29B-1204011FDAE8", ImageResources.Haunch_Angle);
                    AngleAndStraight = new BElementCategory<Type>(StringResources.Haunch_AngleAndStraight,
                                                                  "50D1B57E-6CE0-402A-B879-8DE5C778F52B", ImageResources.Haunch_AngleAndStraight);

                    ValuesStatic = CreateReadOnlyCollection(Straight, AngleOnly, AngleAndStraight);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Haunch_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }
        }

        /// <summary>
        /// Groups the pier cap cross-section categories.
        /// </summary>
        public abstract class Pier
        {
            protected Pier()
            {
            }

            [Serializable]
            public struct CapCrossSectionSlope : IBElementCategoryType
            {
                public static readonly BElementCategory<CapCrossSectionSlope> Flat;

                public static readonly BElementCategory<CapCrossSectionSlope> Sloped;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static CapCrossSectionSlope()
                {
                    // These use different ids from Abutment.BearingWallCrossSectionSlope's Flat
                    // and Sloped, so the categories are not equal to those despite sharing names.
                    Flat = new BElementCategory<CapCrossSectionSlope>(
                        StringResources.PierCapCrossSectionSlope_Flat,
                        "dd9f0577-161d-4999-af56-fc4fb32b97a7", null);
                    Sloped = new BElementCategory<CapCrossSectionSlope>(
                        StringResources.PierCapCrossSectionSlope_Sloped,
                        "d9cfcb30-7e23-417f-adab-2f3371c479ba", null);

                    ValuesStatic = CreateReadOnlyCollection(Flat, Sloped);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Abutment_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }
        }

        /// <summary>
        /// Groups the roadway height categories.
        /// </summary>
        public abstract class Roadway
        {
            protected Roadway()
            {
            }

            [Serializable]
            public struct Type : IBElementCategoryType
            {
                public static readonly BElementCategory<Type> ConstantHeight;

                public static readonly BElementCategory<Type> VariableHeight;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static Type()
                {
                    // These use their own ids, so they do not compare equal to the Deck
                    // ConstantHeight and VariableHeight categories.
                    ConstantHeight = new BElementCategory<Type>(StringResources.Roadway_ConstHeight,
                                                                "413c3e47-c16e-4f79-85a8-ee02385c3d1e",
                                                                ImageResources.Roadway_ConstHeight);
                    VariableHeight = new BElementCategory<Type>(StringResources.Roadway_VariableHeight,
                                                                "11c237bf-aa2a-4fcc-80ab-dd10387cf309",
                                                                ImageResources.Roadway_VariableHeight);

                    ValuesStatic = CreateReadOnlyCollection(ConstantHeight, VariableHeight);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Roadway_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }
        }

        /// <summary>
        /// Groups the slope categories. Sub and Super derive their entries from the nested Type
        /// struct.
        /// </summary>
        public abstract class Slope
        {
            protected Slope()
            {
            }

            /// <summary>
            /// Declared without an access modifier, so it is private to Slope. Its OneSlope and
            /// TwoSlopes instances are still passed out as the sources for Sub's and Super's
            /// categories.
            /// </summary>
            [Serializable]
            struct Type : IBElementCategoryType
            {
                public static readonly BElementCategory<Type> OneSlope;

                public static readonly BElementCategory<Type> TwoSlopes;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static Type()
                {
                    // These two categories are the sources that Sub and Super wrap.
                    OneSlope = new BElementCategory<Type>(StringResources.Slope_Type_OneSlope,
                                                          "dcee14aa-9d85-42d4-8b16-eaa1bd51df2a",
                                                          ImageResources.Slope_Type_OneSlope);
                    TwoSlopes = new BElementCategory<Type>(StringResources.Slope_Type_TwoSlopes,
                                                           "1014ae54-8a2a-468f-a6ee-eec266402c5b",
                                                           ImageResources.Slope_Type_TwoSlopes);

                    ValuesStatic = CreateReadOnlyCollection(OneSlope, TwoSlopes);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Slope_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }

            /// <summary>
            /// Adds a NoSlope category in front of the two slope categories taken from Slope.Type.
            /// </summary>
            [Serializable]
            public struct Sub : IBElementCategoryType
            {
                public static readonly BElementCategory<Sub> NoSlope;

                public static readonly BElementCategory<Sub> OneSlope;

                public static readonly BElementCategory<Sub> TwoSlopes;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static Sub()
                {
                    // The only category here with its own text and id; the other two come from
                    // Slope.Type.
                    NoSlope = new BElementCategory<Sub>(StringResources.Slope_Type_NoSlope,
                                                        "889a965b-9c74-4468-96ad-4aaad559fd42",
                                                        ImageResources.Slope_Type_NoSlope);
                    // Built through the single-argument constructor from the Slope.Type instance
                    // instead of from text and id. Reading Slope.Type.OneSlope runs Slope.Type's
                    // static constructor first, so its values exist at this point.
                    OneSlope = new BElementCategory<Sub>(Slope.Type.OneSlope);
                    TwoSlopes = new BElementCategory<Sub>(Slope.Type.TwoSlopes);

                    // Yields NoSlope, OneSlope, TwoSlopes.
                    ValuesStatic = CreateReadOnlyCollection(NoSlope, OneSlope, TwoSlopes);
                }
                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Slope_Sub; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }

            /// <summary>
            /// Offers only the two slope categories derived from Slope.Type, with no NoSlope entry.
            /// </summary>
            [Serializable]
            public struct Super : IBElementCategoryType
            {
                public static readonly BElementCategory<Super> OneSlope;

                public static readonly BElementCategory<Super> TwoSlopes;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static Super()
                {
                    // Accessing Slope.Type here triggers its static constructor if Sub has not
                    // already done so.
                    OneSlope = new BElementCategory<Super>(Slope.Type.OneSlope);
                    TwoSlopes = new BElementCategory<Super>(Slope.Type.TwoSlopes);

                    ValuesStatic = CreateReadOnlyCollection(OneSlope, TwoSlopes);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Slope_Super; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }
        }

        /// <summary>
        /// Groups categories for spanned elements: symmetry and path shape.
        /// </summary>
        public abstract class SpannedElement
        {
            protected SpannedElement()
            {
            }

            [Serializable]
            public struct SymmetryType : IBElementCategoryType
            {
                public static readonly BElementCategory<SymmetryType> Symmetric;

                public static readonly BElementCategory<SymmetryType> NonSymmetric;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static SymmetryType()
                {
                    // The id strings match Girder.SymmetryType exactly, so equality and hashing
                    // treat these as the same categories as the Girder ones.
                    Symmetric = new BElementCategory<SymmetryType>(StringResources.Girder_Symmetric,
                                                                   "6E2B4F86-5BCA-457E-A64B-60E9212E0B8D",
                                                                   ImageResources.Girder_Symmetric);
                    NonSymmetric = new BElementCategory<SymmetryType>(StringResources.Girder_NonSymmetric,
                                                                      "6F8E40DF-2A05-4419-B62C-F1AEA54179CE",
                                                                      ImageResources.Girder_NonSymmetric);

                    ValuesStatic = CreateReadOnlyCollection(Symmetric, NonSymmetric);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Girder_SymmetryType; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }

            /// <summary>
            /// The path-shape categories of a spanned element.
            /// </summary>
            [Serializable]
            public struct Type : IBElementCategoryType
            {
                public static readonly BElementCategory<Type> Straight;

                public static readonly BElementCategory<Type> Curved2D;

                public static readonly BElementCategory<Type> Curved3D;

                public static readonly ReadOnlyCollection<BElementCategory> ValuesStatic;

                static Type()
                {
                    // Straight, Curved2D and Curved3D are created with a null image, so their
                    // Image property returns null.
                    Straight = new BElementCategory<Type>(StringResources.SpannedElement_Straight,
                                                          "3723591C-8CB9-11DE-B212-A55756D89593", null);
                    Curved2D = new BElementCategory<Type>(StringResources.SpannedElement_Curved2D,
                                                          "402C8D12-8CB9-11DE-8F41-E45756D89593", null);
                    Curved3D = new BElementCategory<Type>(StringResources.SpannedElement_Curved3D,
                                                          "454AAF4A-8CB9-11DE-87F9-3F5856D89593", null);

                    ValuesStatic = CreateReadOnlyCollection(Straight, Curved2D, Curved3D);
                }

                public override bool Equals(object obj)
                {
                    return ReferenceEquals(obj, null) == false &&
                           GetType() == obj.GetType();
                }

                public override int GetHashCode()
                {
                    return 0;
                }

                public override string ToString()
                {
                    return Text;
                }

                public string Text
                {
                    get { return StringResources.Girder_Type; }
                }

                public ReadOnlyCollection<BElementCategory> Values
                {
                    get { return ValuesStatic; }
                }
            }
        }

        /// <summary>
        /// Virtual, so a subclass can override it. Equals and GetHashCode read this property rather
        /// than the field, so an override changes equality, while Id still formats the private
        /// field.
        /// </summary>
        public virtual Guid Guid
        {
            get { return guid; }
        }

        /// <summary>
        /// Format "D" gives 32 lowercase hex digits in hyphen-separated groups. This is the text
        /// that GetElementCategoriesIds joins.
        /// </summary>
        public virtual string Id
        {
            get { return guid.ToString("D"); }
        }

        /// <summary>
        /// Null for every category created without an image, such as all BElement.Type values.
        /// </summary>
        public virtual Image Image
        {
            get { return image; }
        }

        /// <summary>
        /// The display text given at construction. The nested structs' ToString returns their own
        /// Text, which names the category type, not this value.
        /// </summary>
        public virtual string Text
        {
            get { return text; }
        }
    }
}
