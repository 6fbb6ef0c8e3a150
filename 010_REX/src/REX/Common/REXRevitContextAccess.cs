/*
 * Performs the Revit-specific steps for REXRevitAccess, working on that object's fields.
 * Initialize builds the parameters proxy. Create applies the active document's units, then decides
 * from the extension settings whether parameters stay in use, setting them up or dropping the
 * proxy; Update refreshes units. Event stores or restores the extension's data in the command
 * data's string map for journaling, and routes any other event to regional settings handling when
 * parameters are in use.
 */
using System;
using System.Collections.Generic;
using Autodesk.REX.Common;
using Autodesk.Revit.Collections;
using REX.Common.Revit.Parameters;
using RevitUnitsSettings;

namespace REX.Common
{
    public class REXRevitContextAccess : IREXExtensionAccess, IREXExtensionAccess2
    {
        private REXRevitAccess RAccess;

        public REXRevitContextAccess(REXRevitAccess ContextAccess)
        {
            RAccess = ContextAccess;
        }

        public bool Event(REXAccess.REXAccessEvent Ev)
        {
            if (Ev == REXAccess.REXAccessEvent.SaveJournalingData)
            {
                string[] Rows = null;
                string Suffix = "";
                StringStringMap StrMap = RAccess.CommandData().Data;
                int i = 0;
                // Finds the first unused module-name key: with "REXJournalingModuleName" and
                // "REXJournalingModuleName.1" present, Suffix becomes ".2".
                while (StrMap.Contains("REXJournalingModuleName" + Suffix))
                    Suffix = "." + (++i).ToString();
                RAccess.ThisExtension.System.SaveToStringEx(ref Rows, REXSystem.DataOperationType.All, REXExtensionData.DataMode.ModeJournaling);
                // When serialization yields no rows, nothing is written and the name key is not
                // claimed.
                if (Rows != null && Rows.Length > 0)
                {
                    StrMap["REXJournalingModuleName" + Suffix] = RAccess.ThisExtension.OnGetExtensionName(REXExtensionNameContext.DataSerialization);
                    int j = 0;
                    foreach (string row in Rows)
                    {
                        // With Suffix ".2", rows go to "REXJournalingModuleData.2",
                        // "REXJournalingModuleData.2.1", "REXJournalingModuleData.2.2" and so on.
                        StrMap["REXJournalingModuleData" + Suffix + (j == 0 ? "" : "." + j.ToString())] = row;
                        j++;
                    }
                }
            }
            else if (Ev == REXAccess.REXAccessEvent.LoadJournalingData)
            {
                List<string> Rows = new List<string>();
                int i = 0;
                StringStringMap StrMap = RAccess.CommandData().Data;
                StringStringMapIterator SI = StrMap.ForwardIterator();
                while (SI.MoveNext())
                {
                    // Matches a name key whose value equals this extension's serialization name;
                    // because of the break below, only the first match is loaded.
                    if ((SI.Key.Contains("REXJournalingModuleName")) && ((string)SI.Current == RAccess.ThisExtension.OnGetExtensionName(REXExtensionNameContext.DataSerialization)))
                    {
                        string[] Values = SI.Key.Split('.');
                        string Suffix = "";
                        // Takes the part after the first dot, so "REXJournalingModuleName.2"
                        // yields ".2" for rebuilding the data keys.
                        if (Values.Length > 1)
                            Suffix = "." + Values[1];
                        SI.MoveNext();

                        while (true)
                        {
                            string Row = null;
                            string Key = "REXJournalingModuleData" + Suffix + (i == 0 ? "" : "." + i.ToString());
                            if (StrMap.Contains(Key))
                            {
                                Row = StrMap[Key];
                                if (!string.IsNullOrEmpty(Row))
                                    Rows.Add(Row);
                            }
                            i++;
                            // Reading stops at the first missing data key; an empty row is skipped
                            // without ending the loop.
                            if (Row == null)
                                break;
                        }
                        string[] sRows = Rows.ToArray();
                        if (sRows != null && sRows.Length > 0)
                            RAccess.ThisExtension.System.LoadFromStringEx(ref sRows, REXSystem.DataOperationType.All, REXExtensionData.DataMode.ModeJournaling);
                        break;
                    }
                }
            }
            else
            {
                // Every event other than the two journaling ones is treated as a regional settings
                // change when parameters are in use; the journaling branches always return true.
                if (RAccess.UsingParameters)
                {
                    return RAccess.HandleRegionalSettingsChanged();
                }
            }
            return true;
        }

        public void Initialize()
        {
            // SetupParameters in Create relies on this proxy, so UsingParameters has to be true at
            // this point for parameters to be set up later.
            if (RAccess.UsingParameters)
            {
                RAccess.parametersProxy = new REX.Common.Revit.Parameters.REXParametersProxy();
            }
        }

        /// <summary>
        /// Units are applied first. A settings context matching the product type name then
        /// overrides UsingParameters, and regional settings support forces it back to true.
        /// </summary>
        public bool Create()
        {
            new RevitUnitsExtension(RAccess.ThisExtension).ApplyActiveDocumentUnits();
            REXExtensionSettingsContext SCon = RAccess.ThisExtension.GetSettings().FindContext(RAccess.ThisContext.Product.Type.ToString());

            if (SCon != null)
                RAccess.UsingParameters = SCon.Parameters;
            if (RAccess.ThisExtension.ExtensionContext.Control.RegionalSettingsSupport == true)
            {
                RAccess.UsingParameters = true;
            }

            if (RAccess.UsingParameters == true)
            {
                return RAccess.SetupParameters();
            }
            else
            {
                // Releases the proxy, so REXRevitAccess.Parameters cannot be read afterwards.
                RAccess.parametersProxy = null;
                return true;
            }
        }

        public void Update()
        {
            new RevitUnitsExtension(RAccess.ThisExtension).Refresh();
        }

        /// <summary>
        /// There is nothing to release, so this always succeeds.
        /// </summary>
        public bool Destroy()
        {
            return true;
        }
    }
}
