namespace REX.Bridges.Common.Bridge.Interfaces
{
    /// <summary>
    /// Handles a change of an element's data (parameter, category, family) that elements following it copy.
    /// </summary>
    public delegate void BrinoZaDataChangedEventHandler(object sender, BrinoZaDataChangedEventArgs e);
}
