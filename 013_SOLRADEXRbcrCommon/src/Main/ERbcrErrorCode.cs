/*
 * Error codes that methods store in RbcrError.Code when they return false or null, and that
 * RbcrException carries. The values are implicit and sequential, so inserting a member in the
 * middle renumbers every member after it.
 */
namespace SOLRADEX.RbcrCommon.Main
{
    /// <summary>
    /// Kody bdów numerycznych
    /// </summary>
    public enum ERbcrErrorCode : int
    { 
        /// <summary>
        /// None is 0 and each later member is one more than the previous: NotSpecified is 1,
        /// ParameterNull 2, ParameterZero 3.
        /// </summary>
        None = 0,
        NotSpecified,
        ParameterNull,
        ParameterZero,
        ParameterZeroAll,
        ReferenceIsNull,
        CadReferenceIsNull,
        SolradexReferenceIsNull,
        AutoCadReferenceIsNull,
        WrongTemplate,
        WrongTypeOfObject,
        DivisionByZero,
        InfiniteSolutions,
        CanNotCalculate,
        PointsCollinear,
        /// <summary>
        /// Also reported by SectionPolyline when fewer than two points are given.
        /// </summary>
        IndexOutOfRange,
        ParallelLines,
        ParallelLineAndPlane,
        ProjectionNull,
        CanNotCalculateMatrix,
        WrongMatrixDimensions,
        CanNotInitializeJobSettings,
        CanNotInitializePreferences,
        ServiceIsNull,
        EditorIsNull,
        CanNotCreateObject,
        CanNotSetValue,
        CanNotGetValue,
        IteratorIsNull,
        CanNotConvert,
        CanNotAddToBin,
        CanNotRemoveFromBin,
        CanNotErase,
        /// <summary>
        /// Set when a Draw method wraps an unexpected exception.
        /// </summary>
        CanNotDraw,
        CanNotCreateGroup,
        CanNotCreateEditor,
        CanNotReadBarsDatabase,
        CanNotReadWireFabricsDatabase,
        CanNotReadObjectData,
        CanNotCalculateBoundary,
        ObjNotCreated,
        ObjNotDrawn,
        CanNotOpenObject,
        KeyIsUsed
    }
}
