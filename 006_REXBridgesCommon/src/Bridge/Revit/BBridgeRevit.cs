/*
 * Builds, refreshes, updates and prunes the Revit side of a bridge by running filtered queries
 * over the bridge's elements and calling each element's Revit object. Create first makes mass
 * family documents and then creates the creatable elements that have no Revit object yet. Update
 * updates the elements already in Revit and records the family instances that succeed.
 * DeleteUnused removes instances whose ids no element still holds. Progress goes through the
 * shared ProgressBridge, which is reset with Show before each pass.
 */
using System;
using System.Collections.Generic;

using Autodesk.Revit.DB;
using Autodesk.REX.Common;

using REX.Bridges.Common.Extension.Revit;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Extension;
using RoadDataModel.Road;
using REX.Bridges.Common.Bridge.Context;

namespace REX.Bridges.Common.Bridge.Revit
{
  public class BBridgeRevit : BExtensionChildObject<BBridge>, IBBridgeProduct
  {
    // Methods 
    public BBridgeRevit(BBridge bridge) : base(bridge) { }

    public virtual bool Create()
    {
      bool good = true;
      bool result;

      // The list is built before the mass pass runs, so the set of elements without Revit objects
      // is fixed at this point.
      List<BElement> creatablenorevit = new List<BElement>(GetElementsCreatableNoRevit());

      List<BElement> mass = new List<BElement>(GetElementsMass());
      int countmass = mass.Count;
      Extension.ProgressBridge.Show(countmass);
      int indexmass = 0;
      foreach (BElement element in mass)
      {
        indexmass++;
        Extension.ProgressBridge.StepCreatingFamilyDocument(indexmass, countmass, element);
        // The Revit object of each mass element must implement IBElementRevitMass, or this cast
        // throws.
        result = ((IBElementRevitMass)element.Revit).CreateMassFamilyDocument();
        // A failure clears good but the loop goes on, so every element is still attempted.
        good &= result;
      }

      int countcreatablenorevit = creatablenorevit.Count;
      Extension.ProgressBridge.Show(countcreatablenorevit);
      int indexcreatablenorevit = 0;
      foreach (BElement element in creatablenorevit)
      {
        indexcreatablenorevit++;
        Extension.ProgressBridge.StepCreatingFamilyInstance(indexcreatablenorevit, countcreatablenorevit, element);
        result = element.Revit.Create();
        good &= result;
      }

      // The combined result in good is returned to callers.
      return good;
    }

    /// <summary>
    /// The query is lazy, so each enumeration asks the bridge for its elements again.
    /// </summary>
    public virtual IEnumerable<BElement> GetElementsRevit()
    {
      foreach (BElement element in this.Bridge.GetElements().GetAll().GetRevit())
        yield return element;
    }

    public virtual IEnumerable<BElement> GetElementsCreatableNoRevit()
    {
      foreach (BElement element in this.Bridge.GetElements().GetAll().GetCreatable().GetNoRevit())
        yield return element;
    }

    public virtual IEnumerable<BElement> GetElementsMass()
    {
      foreach (BElement element in this.Bridge.GetElements().GetAll().GetMass())
        yield return element;
    }

    public virtual bool CanRefresh()
    {
      bool can = true;

      foreach (BElement element in GetElementsRevit())
      {
        // The result is true only when every Revit element can refresh; with no elements it stays
        // true.
        can &= element.Revit.CanRefresh();
      }

      return can;
    }

    public virtual void Refresh()
    {
      foreach (BElement element in GetElementsRevit())
      {
        element.Revit.Refresh();
      }
    }

    public virtual bool Update()
    {
      bool good = true;
      // This list only supplies the count for the progress display; the loop below runs the query
      // again.
      List<BElement> list = new List<BElement>(GetElementsRevit());
      int count = list.Count;
      Extension.ProgressBridge.Show(count);
      int index = 0;
      foreach (BElement element in GetElementsRevit())
      {
        index++;
        Extension.ProgressBridge.StepUpdatingFamilyInstance(index, count, element);
        bool result = element.Revit.Update();
        good &= result;
        // Only family instances that updated successfully are added to the results.
        if (result)
          this.ExtensionRevit.Results.Elements.Add(((IBElementRevitExtended)element.Revit).FamilyInstance);
      }

      return good;
    }

    public virtual void DeleteUnused()
    {
      var revitIdsKeep = new List<int>();
      foreach (BElement element in GetElementsRevit())
        revitIdsKeep.Add(element.RevitId);

      // For example, with bridge ids 5, 7 and 9 and current elements holding 5 and 9, only the
      // instance for 7 is deleted, and only if it can still be found.
      foreach (var id in this.Bridge.RevitIds)
      {
        if (!revitIdsKeep.Contains(id))
        {
          var familyInstance = ExtensionRevit.GetFamilyInstance(id);
          if(familyInstance != null)
            Document.Delete(familyInstance);
        }
      }
    }

    // Alias, Properties 
    public virtual BBridge Bridge { get { return this.Parent; } }
    public virtual Document Document { get { return this.ExtensionRevit.Document; } }
    public virtual BExtensionRevit ExtensionRevit { get { return this.Extension.ExtensionRevit; } }
    public virtual REXInterfaceType ProductType { get { return REXInterfaceType.Revit; } }
    public virtual string Name
    {get
        {
          string name = String.Empty;
          if (this.Extension.Data.Road != null)
          {
            name = this.Extension.Data.Road.ObjectName;
          }
          return name;
        }
    }
  }
}
