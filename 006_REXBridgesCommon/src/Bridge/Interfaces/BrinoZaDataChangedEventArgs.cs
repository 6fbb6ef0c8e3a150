/*
 * Carries the details of one data change to event handlers: the kind of change, the parameter and
 * category involved, and the family and family type names.
 */
using REX.Bridges.Common.Bridge.ElementCategory;
using System;

namespace REX.Bridges.Common.Bridge.Interfaces
{
  public class BrinoZaDataChangedEventArgs : EventArgs
  {
    // Alias, Properties 
    private IBParameter _parameter=default(IBParameter);
    private BElementCategory _category=default(BElementCategory);
    private string _familyName=default(string);
    private string _familyTypeName=default(string);
    private BrinoZaDataChangeType _datachangeType=default(BrinoZaDataChangeType);

    // Methods 
    public BrinoZaDataChangedEventArgs(BrinoZaDataChangeType datachangeType, IBParameter parameter, BElementCategory category, string FamilyName, string FamilyTypeName)
    {
      // The FamilyName and FamilyTypeName parameters have the same names as the properties, so
      // this. is needed to assign the properties instead of the parameters themselves.
      Parameter = parameter; Category = category; this.FamilyName = FamilyName; this.FamilyTypeName = FamilyTypeName; DataChangeType = datachangeType;
    }

    // Properties 
    public IBParameter Parameter { get { return _parameter; } protected set { _parameter = value; } }
    /// <summary>
    /// Setters are protected, so after construction only subclasses can change the values;
    /// arguments are stored as given, null included.
    /// </summary>
    public BElementCategory Category { get { return _category; } protected set { _category = value; } }
    public string FamilyName { get { return _familyName; } protected set { _familyName = value; } }
    public string FamilyTypeName { get { return _familyTypeName; } protected set { _familyTypeName = value; } }
    public BrinoZaDataChangeType DataChangeType { get { return _datachangeType; } protected set { _datachangeType = value; } }
  }
}
