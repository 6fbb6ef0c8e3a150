namespace SOLRADEX.GardeTro
{
    /// <summary>
    /// Kind of value an RbcsParameter holds: a number typed in a text box, an entry picked from a
    /// list, or a check box state.
    /// </summary>
    public enum RbcsParameterType
    {
        Numeric,
        List,
        Bool
    }

    /// <summary>
    /// What fills the combo box of a list parameter and how its entry is matched. A parameter made
    /// without one (None) is matched by its plain text.
    /// </summary>
    public enum RbcsParameterComboType
    {
        None,
        Family,
        Material,
        PlateThickness,
        ProfileSection,
        Welding,
        BoltGrade,
        BoltDiameter
    }
}
