/*
 * Holds property and item names as string constants, grouped in nested classes named after the
 * types that own those properties. Callers write, for example,
 * BPropertyName.Bridge.BElement.Station instead of a literal. No class here holds state or
 * methods, and every constructor is protected and empty. All members but one are const, so their
 * values are compiled into each caller; BBearing's single member is static readonly and is read at
 * run time instead.
 */
using System;

namespace REX.Bridges.Common
{
    public abstract class BPropertyName
    {
        protected BPropertyName()
        { }

        /// <summary>
        /// An explicit static constructor, even an empty one, stops the type from being marked
        /// beforefieldinit. The same pattern repeats on every nested class.
        /// </summary>
        static BPropertyName()
        { }

        /// <summary>
        /// Inside BPropertyName, the simple name Bridge resolves to this nested class, not to the
        /// REX.Bridges.Common.Bridge namespace.
        /// </summary>
        public abstract class Bridge
        {
            protected Bridge()
            { }

            static Bridge()
            { }

            public abstract class BBearing
            {
                protected BBearing()
                { }
                static BBearing()
                { }

                /// <summary>
                /// Because this is static readonly rather than const, its value cannot be used in
                /// attribute arguments or switch case labels.
                /// </summary>
                public static readonly string ValidationRulesPropertyName = "ValidationRules";
            }

            public abstract class BBridge
            {
                protected BBridge()
                { }

                static BBridge()
                { }

                public const string RoadEndStation = "RoadEndStation";
                public const string RoadStartStation = "RoadStartStation";
                public const string RevitIdsPropertyName = "RevitIds";
                /// <summary>
                /// This value is "Id", while BElement.Id is "ID". Case-sensitive comparisons treat
                /// the two as different names.
                /// </summary>
                public const string Id = "Id";
                public const string BridgeExtensionDescription = "BridgeExtensionDescription";
                public const string IsImperial = "IsImperial";
            }

            public abstract class BElement
            {
                public const string AzimuthPropertyName = "Azimuth";
                public const string BackStation = "BackStation";
                public const string Bridge = "Bridge";
                public const string Categories = "Categories";
                public const string CategoriesIds = "CategoriesIds";
                public const string CategoriesImage = "CategoriesImage";
                public const string Civil3DId = "Civil3DId";
                public const string DisplayIndex = "DisplayIndex";
                public const string FamilyName = "FamilyName";
                public const string FamilyTypeName = "FamilyTypeName";
                /// <summary>
                /// The uppercase "ID" also appears at the end of FirstElementId's value below.
                /// </summary>
                public const string Id = "ID";
                public const string Index = "Index";
                public const string Location = "Location";
                public const string Name = "Name";
                public const string Parameters = "Parameters";
                public const string PreviousAzimuth = "PreviousAzimuth";
                public const string RevitId = "RevitId";
                public const string Side = "Side";
                public const string SkewAngle = "SkewAngle";
                public const string Station = "Station";
                public const string StationCount = "StationCount";
                
                public const string CopyFromFirst = "CopyFromFirst";
                public const string IsFirst = "IsFirst";
                public const string FirstElementId = "FirstElementID";

                /// <summary>
                /// Here the constructors follow the constants, unlike in the other nested classes;
                /// member order has no effect on const values.
                /// </summary>
                protected BElement()
                { }

                static BElement()
                { }
            }

            public abstract class BElementSet
            {
                protected BElementSet()
                { }

                static BElementSet()
                { }

                public const string ElementsPropertyName = "Elements";
            }

            public abstract class BMassElement
            {
                protected BMassElement()
                { }

                static BMassElement()
                { }

                public const string JoinElementId = "JoinElementId";
            }

            public abstract class BOnSupportElement
            {
                protected BOnSupportElement()
                { }

                static BOnSupportElement()
                { }

                public const string SupportID = "SupportID";
            }

            public abstract class BParameter
            {
                protected BParameter()
                { }

                static BParameter()
                { }

                /// <summary>
                /// Nested one level deeper, so callers write BParameter.GroupNames.Dimensions and
                /// similar paths.
                /// </summary>
                public abstract class GroupNames
                {
                    protected GroupNames()
                    { }

                    static GroupNames()
                    { }

                    public const string Dimensions = "Dimensions";
                    public const string Other = "Other";
                    public const string General = "General";
                    public const string BearingSet = "BearingSet";
                    public const string BearingSetLeft = "BearingSetLeft";
                    public const string BearingSetRight = "BearingSetRight";
                    public const string WingWalls = "WingWalls";
                    public const string Civil3D = "Civil3D";
                    public const string BearingPedestalDimensions = "BearingPedestalDimensions";
                    public const string BearingDimensions = "BearingDimensions";
                    public const string GirderDimensions = "GirderDimensions";
                    public const string GirderSet = "GirderSet";
                    public const string Haunch = "Haunch";
                    public const string SpannedElementSet = "SpannedElementSet";
                }

                public const string EmptyName = "Empty";
            }

            /// <summary>
            /// Derives from BElement, so every BElement constant is also reachable through
            /// BSupport. For example, BSupport.Station is "Station". Its own constants add the
            /// names ending in Item plus PGLToGroundDistance.
            /// </summary>
            public abstract class BSupport : BElement
            {
                protected BSupport()
                { }

                static BSupport()
                { }

                public const string StationComboBoxItem = "StationComboBoxItem";
                public const string SkewAngleEditBoxItem = "SkewAngleEditBoxItem";
                public const string AzimuthEditBoxItem = "AzimuthEditBoxItem";
                public const string DisplayGroundLevelEditBoxItem = "DisplayGroundLevelEditBoxItem";
                public const string PGLToGroundDistance = "PGLToGroundDistance";
            }

            public abstract class BSupportWithBearings
            {
                protected BSupportWithBearings()
                { }

                static BSupportWithBearings()
                { }

                public const string BearingsPropertyName = "Bearings";
            }
        }

        public abstract class Collections
        {
            protected Collections()
            { }

            static Collections()
            { }

            public abstract class BElementCategories
            {
                protected BElementCategories()
                { }

                static BElementCategories()
                { }

                /// <summary>
                /// ElementCategoriesHashName is the only name in this file ending in "Hash".
                /// </summary>
                public const string ElementCategoriesHashName = "ElementCategoriesHash";
                public const string VisibleTypesPropertyName = "VisibleTypes";
            }
        }

        public abstract class Extension
        {
            protected Extension()
            { }

            static Extension()
            { }

            public abstract class BDataSerializable
            {
                protected BDataSerializable()
                { }

                static BDataSerializable()
                { }

                /// <summary>
                /// Unlike the value names that follow, this one is a context name, with the value
                /// "DataRef".
                /// </summary>
                public const string DataRefContextName = "DataRef";
                public const string BridgeValueName = "Bridge";
                public const string RoadHostIdValueName = "RoadHostId";
                public const string RoadValueName = "Road";
                public const string OtherValueName = "Other";
            }

            public abstract class BExtensionChildObject
            {
                protected BExtensionChildObject()
                { }

                static BExtensionChildObject()
                { }

                public const string ExtensionParentObjectPropertyName = "ExtensionParentObject";
            }

            public abstract class BExtensionControlBridge
            {
                protected BExtensionControlBridge()
                { }

                static BExtensionControlBridge()
                { }

                /// <summary>
                /// Layout item names are plain words. Decks, Roadways, Barriers, Abutments and
                /// Piers match the plural values of ArgumentNames apart from capitalisation.
                /// </summary>
                public const string DataLayoutItemName = "Data";
                public const string BridgeLayoutItemName = "BridgeLayout";
                public const string SuperstructureLayoutItemName = "Superstructure";
                public const string DecksLayoutItemName = "Decks";
                public const string RoadwaysLayoutItemName = "Roadways";
                public const string BarriersLayoutItemName = "Barriers";
                public const string GirdersLayoutItemName = "Girders";
                public const string GirderTypeLayoutItemName = "GirderType";

                public const string SubstructureLayoutItemName = "Substructure";
                public const string AbutmentsLayoutItemName = "Abutments";
                public const string PiersLayoutItemName = "Piers";
                public const string BearingsLayoutItemName = "Bearings";
            }

            public abstract class BExtensionObject
            {
                protected BExtensionObject()
                { }

                static BExtensionObject()
                { }

                public const string ExtensionPropertyName = "Extension";
            }
        }

        public abstract class Forms
        {
            protected Forms()
            { }

            static Forms()
            { }

            public abstract class BComboBox
            {
                protected BComboBox()
                { }

                static BComboBox()
                { }

                /// <summary>
                /// BEditBox defines an identical constant. The two are separate members, so
                /// changing one leaves the other as it is.
                /// </summary>
                public const string UnitsDefinitionName = "UnitsDefinition";
            }

            public abstract class BDataGridView
            {
                protected BDataGridView()
                { }

                static BDataGridView()
                { }

                public const string DataGridViewPropertyName = "DataGridView";
                public const string CellTemplatePropertyName = "CellTemplate";
            }

            public abstract class BEditBox
            {
                protected BEditBox()
                { }

                static BEditBox()
                { }
                public const string UnitsDefinitionName = "UnitsDefinition";
            }

            public abstract class BFlowLayoutPanel
            {
                protected BFlowLayoutPanel()
                { }

                static BFlowLayoutPanel()
                { }

                public const string StretchName = "Stretch";
            }
        }

        /// <summary>
        /// Has its own nested Extension class, so inside REXContext the name Extension resolves to
        /// that class and not to BPropertyName.Extension.
        /// </summary>
        public abstract class REXContext
        {
            protected REXContext()
            { }

            static REXContext()
            { }

            public abstract class Extension
            {
                protected Extension()
                { }

                static Extension()
                { }

                public abstract class References
                {
                    protected References()
                    { }

                    static References()
                    { }

                    /// <summary>
                    /// The only value here with a prefix and an underscore.
                    /// </summary>
                    public const string ModuleDescription = "REX_ModuleDescription";
                }
            }
        }


        public abstract class Utilities
        {
            protected Utilities()
            { }

            static Utilities()
            { }

            public abstract class BEx
            {
                protected BEx()
                { }

                static BEx()
                { }

                /// <summary>
                /// Holds "Count", the same text as ArgumentName.Count's enum name but not as
                /// ArgumentNames.Count, which is "count".
                /// </summary>
                public const string CountName = "Count";
            }
        }
    }
}
