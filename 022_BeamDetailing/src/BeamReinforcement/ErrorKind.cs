namespace BeamReinforcement
{
    /// <summary>
    /// The kind of an error item; BeamReinforcementExtension.TryGetErrorMessage maps each kind to
    /// its message.
    /// </summary>
    internal enum ErrorKind
    {
        None = 0,
        HookType,
        HookUnsupported,
        GeometryCheck,
        ShapeType,
        ElementSpan
    }
}
