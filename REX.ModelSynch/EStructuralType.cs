namespace REX.ModelSynch
{
    /// <summary>
    /// The structural role of a member. The parts spell the roles differently; the spellings of one
    /// role share its value.
    /// </summary>
    public enum EStructuralType
    {
        eNone = 0,

        Beam = 1,
        eBeam = Beam,
        kBeam = Beam,
        eBeamStructuralType = Beam,

        Column = 2,
        eColumn = Column,
        kColumn = Column,
        eColumnStructuralType = Column,

        Brace = 3,
        eBrace = Brace,
        kBrace = Brace,

        eFooting = 4,

        /// <summary>
        /// A member of no role above.
        /// </summary>
        eOther = 5
    }
}
