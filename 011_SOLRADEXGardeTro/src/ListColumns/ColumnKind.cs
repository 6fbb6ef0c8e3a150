namespace ListColumns
{
    //------------------------------------------
    /// <summary>
    /// How two members meet, as RbcsVBox lists it for the connection dialogs: flange to flange,
    /// web parallel to the other member's axis (primary) or web across it (secondary).
    /// </summary>
    enum ColumnKind
    {
        Flange,
        Primary,
        Secondary
    }
}
