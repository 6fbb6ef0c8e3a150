namespace RebarDescriptionKeys
{
    /// <summary>
    /// Keys for description objects, their attributes and shape texts; values must match the stored
    /// strings exactly.
    /// </summary>
    class DescriptionKeys
    {
        //Constants - description
        internal const string ObjDescShape = "RBCR_OBJ_DESC_SHAPE";								//Default shape of the reinforcement model description
        internal const string ObjDescReinView = "RBCR_OBJ_DESC_REIN_VIEW";							//Default shape of the reinforcement plan view description
        internal const string ObjDescSchem = "RBCR_OBJ_DESC_SCHEM";								//Default shape of the reinforcement description
        /// <summary>
        /// These keys start with RBCT rather than RBCR; the prefix is part of the key and must
        /// stay.
        /// </summary>
        internal const string ObjSymbolStyleSection = "RBCT_OBJ_SYMBOL_STYLE_SECTION";						//Default section style of the detail section mark (scheme mesh)
        internal const string ObjSymbolStyleSectionMark = "RBCT_OBJ_SYMBOL_STYLE_SECTION_MARK";						//Default section style of the detail section mark
        internal const string AttDescPos = "RBCR_ATT_DESC_POS";
        internal const string AttDescText = "RBCR_ATT_DESC_TEXT";
        internal const string AttDescDText = "RBCR_ATT_DESC_DTEXT";
        internal const string AttDescLine = "RBCR_ATT_DESC_LINE";
        internal const string AttDescShape = "RBCR_ATT_DESC_SHAPE";
        internal const string AttDescSwitch = "RBCR_ATT_DESC_SWITCH";
        internal const string AttDescJLine = "RBCR_ATT_DESC_JLINE";
        internal const string AttDescALen = "RBCR_ATT_DESC_ALEN";
        internal const string AttDescElem = "RBCR_ATT_DESC_ELEM";
        internal const string AttStyle = "RBCR_ATT_STYLE";
        internal const string AttSectionDescText = "RBCT_ATT_SECTION_DESC_TEXT";
        internal const string AttSectionMarkText = "RBCT_ATT_SECTION_MARK_TEXT";
        internal const string AttSectionMarkStyle = "RBCT_ATT_SECTION_MARK_STYLE";

        //Constants - description of bar shape
        internal const string ParDescShp = "RBCR_PAR_DESC_SHP";									//Text parameter displayed in bar shape description
        internal const string ParDescSiz = "RBCR_PAR_DESC_SIZ";									//Starting value of rebar shape
        internal const string ParDescPos = "RBCR_PAR_DESC_POS";									//Position where to insert the text displayed in bar shape description
        internal const string ParDescNPos = "RBCR_PAR_DESC_NPOS";									//Variable of nView - for use in description in Reinforcement Plan view
        internal const string ParDescNSiz = "RBCR_PAR_DESC_NSIZ";									//Starting value of rebar shape in Reinforcement Plan view
        internal const string ParDescSidePos = "RBCR_PAR_DESC_SIDEPOS";
        internal const string ParDescESiz = "RBCR_PAR_DESC_ESIZ";
        internal const string ParDescTxtSiz = "RBCR_PAR_DESC_TXT_SIZ";
        internal const string ParDescAddSizes = "RBCR_PAR_DESC_ADDSIZES";
        internal const string ParDescSwitch = "RBCR_PAR_DESC_SWITCH";
        internal const string ParDescMSiz1 = "RBCR_PAR_DESC_MSIZ1";
        internal const string ParDescMSiz2 = "RBCR_PAR_DESC_MSIZ2";
        internal const string ParDescHaveRDist = "RBCR_PAR_DESC_HAVE_RDIST";	

        //Constants - rebar distribution
        internal const string ParDescRDist = "RBCR_PAR_DESC_RDIST";										//Rebar distribution string #22
        /// <summary>
        /// The same text is also ParameterKeys2.ParObjectData; both refer to one entry.
        /// </summary>
        internal const string ParObjectData = "RBCR_PAR_OBJECTDATA";								//Here we save IContentData interface of the rebar distribution
        internal const string ParDescTemplate = "RBCR_PAR_DESC_TEMPLATE";								//Default shape of the rebar distribution description
        internal const string ParDescTemplate2 = "RBCR_PAR_DESC_TEMPLATE2";									//Default shape of the rebar distribution WITH INCLUDED bar mark!!
        
        //Constants - texts
        internal const string ParSize = "RBCT_PAR_SIZE";
        /// <summary>
        /// Named after the AutoCAD dimension variables of the same names.
        /// </summary>
        internal const string DimText = "DIMTXT";												//Parameter "DIMTXT" - see in AutoCAD
        internal const string DimGap = "DIMGAP";													//Parameter "DIMGAP" - see in AutoCAD
        internal const string DimExo = "DIMEXO";
    };
}
