namespace REX.Bridges.Common.Bridge.Validation
{
    /// <summary>
    /// One validation rule of BElementValidator2: checks the element, adds its messages and returns the number of errors found.
    /// </summary>
    public delegate int BElementValidationFunctionDelegate(BElement element, BElementMessages errorMessages);
}
