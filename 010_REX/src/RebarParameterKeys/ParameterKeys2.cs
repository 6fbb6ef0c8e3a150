namespace RebarParameterKeys
{
    /// <summary>
    /// Parameter keys kept with rebar data; values are stored under these exact strings, so
    /// renaming any text cuts off data saved earlier.
    /// </summary>
    static class ParameterKeys2
    {
        #region Database Constants
        //Constants - basic [more...]
        internal const string ParLong = "RBCR_PAR_LONG";								//40
        internal const string ParLongLong = "RBCR_PAR_LONG_LONG";							//40 ... Double - bar extended length (calculated from segments)
        internal const string ParBarType = "RBCR_PAR_BAR_TYPE";							//40 ... Object - datatype of the IBarType class
        internal const string ParBarEtyp = "RBCR_PAR_BAR_ETYP";							//40 ... String - bar type
        internal const string ParBarCover = "RBCR_PAR_BAR_COV";									//40 ... Double - dimension of bar
        internal const string ParBarCount = "RBCR_PAR_BAR_COUNT";						//55 ... Integer - number of bars to create
        /// <summary>
        /// The text is spelt as stored; it has to stay that way to match saved parameters.
        /// </summary>
        internal const string ParBarIsContinuous = "RBCR_PAR_BAR_ISCONTINOUS";					//40 ... Bool - We use this parameter when bar is continous rebar
        internal const string ParBarSpace = "RBCR_PAR_BAR_SPACE";
        internal const string ParClass = "RBCR_PAR_CLASS";								//40 ... Object - bar diameter object class
        internal const string ParDiameter = "RBCR_PAR_DIAMETER";							//40 ... Double - diameter of bar
        internal const string ParDiameterReal = "RBCR_PAR_DIAMETER_REAL";	
        internal const string ParBarLap = "RBCR_PAR_BAR_LAP";							//40 ... Double - bar lap dimension
        internal const string ParLength = "RBCR_PAR_LENGTH";							//40
        internal const string ParBoundarySegmentCover = "RBCR_PAR_BOUNDARYSEGMENT_COVER";				//40 ... Double - covering dimension of segment
        internal const string ParBoundarySegmentNodeCover = "RBCR_PAR_BOUNDARYSEGMENT_NODECOVER";			//40 ... Double - covering dimension in node of segment
        internal const string ParBoundarySegmentType = "RBCR_PAR_BOUNDARYSEGMENT_TYPE";				//40 ... Enum - see EnumCurveType in Revit API
        internal const string ParBoundarySegmentFirstPoint = "RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT";		//40 ... XYZ - see Revit API
        internal const string ParBoundarySegmentLastPoint = "RBCR_PAR_BOUNDARYSEGMENT_LASTPOINT";			//40 ... XYZ - see Revit API
        internal const string ParBoundarySegmentCurveSecondPoint = "RBCR_PAR_BOUNDARYSEGMENT_CURVESECONDPOINT";	//40 ... XYZ - see Revit API
        internal const string ParBoundarySegmentCircleThirdPoint = "RBCR_PAR_BOUNDARYSEGMENT_CIRCLETHIRDPOINT";	//40 ... XYZ - see Revit API
        internal const string ParBendRadius = "RBCR_PAR_BEND_RADIUS";						//40 ... Double - bar bend radius (not used in table!)
        internal const string ParBoundarySegmentHaveCover = "RBCR_PAR_BOUNDARYSEGMENT_HAVE_COVER";		//40
        internal const string ParBoundarySegmentHaveNodeCover = "RBCR_PAR_BOUNDARYSEGMENT_HAVE_NODECOVER";	//40 ... Boolean - We use this parameter when bar is continous rebar
        internal const string ParBarHookA1 = "RBCR_PAR_BAR_HOOKA1";						//40 ... Double - dimension of rebar bend (not used in current release)
        internal const string ParBarHookA2 = "RBCR_PAR_BAR_HOOKA2";						//40 ... Double - dimension of rebar bend (not used in current release)
        internal const string ParBarHookL1 = "RBCR_PAR_BAR_HOOKL1";						//40 ... Double - dimension of rebar bend (not used in current release)
        internal const string ParBarHookL2 = "RBCR_PAR_BAR_HOOKL2";						//40 ... Double - dimension of rebar bend (not used in current release)
        internal const string ParBarAlpha = "RBCR_PAR_BAR_ALPHA";							//40 ... Double - dimension of rebar bend (not used in current release)
        internal const string ParPointPoint = "RBCR_PAR_POINT_POINT";
        internal const string ParHardPointerLong = "RBCR_PAR_HARDPOINTER_LONG";
        /// <summary>
        /// The text is spelt as stored; it has to stay that way to match saved parameters.
        /// </summary>
        internal const string ParEntityRepresentationName = "RBCR_PAR_ENTITY_REPREZENTATION_NAME";
        /// <summary>
        /// Distribution keys make up group 50.
        /// </summary>
        internal const string ParDistrPoint = "RBCR_PAR_DISTR_POINT";								//50 ... Double - Distribution of bar to rebar position
        internal const string ParDistrBarNum = "RBCR_PAR_DISTR_BARNUM";						//50 ... Integer - Distribution of bar to number of distribution
        internal const string ParDistrSpace = "RBCR_PAR_DISTR_SPACE";						//50 ... Distribution of bar to spacing
        internal const string ParDistrOff1 = "RBCR_PAR_DISTR_OFF1";								//50 ... Double - Distribution of bar to starting offset
        internal const string ParDistrOff2 = "RBCR_PAR_DISTR_OFF2";								//50 ... Double - Distribution of bar to ending offset
        internal const string ParDistrAs = "RBCR_PAR_DISTR_AS";							//50 ... Double - Distribution of bar to spacing value
        internal const string ParZonePoint = "RBCR_PAR_ZONEPOINT";
        internal const string ParRollStep = "RBCR_PAR_ROLLSTEP";
        internal const string ParDoubleDouble = "RBCR_PAR_DOUBLE_DOUBLE";
        internal const string ParBarTabletHavePosition = "RBCR_PAR_BARTABLET_HAVEPOSITION";
        internal const string ParBarTabletPosition = "RBCR_PAR_BARTABLET_POSITION";
        internal const string ParBarTabletCountPosition = "RBCR_PAR_BARTABLET_COUNTPOSITION";
        internal const string ParBarTabletHaveNumber = "RBCR_PAR_BARTABLET_HAVENUMBER";
        internal const string ParBarTabletNumber = "RBCR_PAR_BARTABLET_NUMBER";
        internal const string ParBarTabletHaveSpace = "RBCR_PAR_BARTABLET_HAVESPACE";
        internal const string ParBarTabletSpace = "RBCR_PAR_BARTABLET_SPACE";
        internal const string ParBarTabletHaveDiameter = "RBCR_PAR_BARTABLET_HAVEDIAMETER";
        internal const string ParBarTabletHaveLength = "RBCR_PAR_BARTABLET_HAVELENGTH";
        internal const string ParBarTabletHaveSteelType = "RBCR_PAR_BARTABLET_HAVESTEELTYPE";
        internal const string ParBarTabletHaveShape = "RBCR_PAR_BARTABLET_HAVESHAPE";
        internal const string ParBarTabletHaveCode = "RBCR_PAR_BARTABLET_HAVECODE";
        internal const string ParBarTabletHaveComment = "RBCR_PAR_BARTABLET_HAVECOMMENT";
        internal const string ParBarTabletComment = "RBCR_PAR_BARTABLET_COMMENT";
        internal const string ParTabletAngle = "RBCR_PAR_TABLETANGLE";								//Angle of bar on axis of table 
        internal const string ParDescPosition = "RBCR_PAR_DESCPOSITION";
        internal const string ParPosFirstMaxFree = "RBCR_PAR_POS_FIRST_MAX_FREE";
        internal const string ParVecEnum = "RBCR_PAR_VEC_ENUM";
        internal const string ParBarLengthAve = "RBCR_PAR_BAR_LENGTH_AVE";
        /// <summary>
        /// The same text is also in DescriptionKeys.ParObjectData; both name one stored entry, so
        /// change them together.
        /// </summary>
        internal const string ParObjectData = "RBCR_PAR_OBJECTDATA";
        internal const string ParOrigin = "RBCR_PAR_ORIGIN";
        internal const string ParTableDrawLocal = "RBCR_PAR_TABLEDRAW_LOCAL";
        internal const string ParTableDrawList = "RBCR_PAR_TABLEDRAW_LIST";
        internal const string ParAngle = "RBCR_PAR_ANGLE";
        internal const string ParName = "RBCR_PAR_NAME";
        internal const string ParMultiplier = "RBCR_PAR_MULTIPLIER";
        //Constants - advanced
        internal const string ParIsPrincipal = "RBCR_PAR_ISPRINCIPAL";
        internal const string ParLayerName = "RBCR_PAR_LAYER_NAME";								//10
        internal const string ParLevel = "RBCR_PAR_LEVEL";							//10
        internal const string ParOffset = "RBCR_PAR_OFFSET";									//10

        internal const string ParSectionDiam = "RBCR_PAR_SECTION_DIAM";
        internal const string ParSectionWidth = "RBCR_PAR_SECTION_WIDTH";
        internal const string ParSectionHeight = "RBCR_PAR_SECTION_HEIGHT";
        internal const string ParBarId = "RBCR_PAR_BAR_ID";

        //Constants - Stirrup
        internal const string ParStirrupId = "RBCR_PAR_STIRRUP_ID";						//30
        internal const string ParStirrupSpace = "RBCR_PAR_STIRRUP_SPACE";							//30
        internal const string ParStirrupType = "RBCR_PAR_STIRRUP_TYPE";						//30

        internal const string ParCount = "RBCR_PAR_COUNT";							//Table - general number of pieces
        internal const string ParComment = "RBCR_PAR_COMMENT";							//Table - comment
        internal const string ParSegment = "RBCR_PAR_SEGMENT";
        #endregion
    };
}
