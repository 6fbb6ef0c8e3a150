/*
 * Declares import from RSA to RST and export from RST to RSA for an element id, each with an
 * overload that takes DesignSettings. Every import, export and check returns void; only
 * GetOperationStatus and GetErrorMessages return a result.
 */
using System.Collections.Generic;

namespace REX.API.Interfaces
{
    public interface IReinforcementDesign
    {
        void IsElementWithRexReinf(int ElementID);
        void ImportFromRSA2RST(int ElementID, object RsaReinfProject);
        void ImportFromRSA2RST(int ElementID, object RsaReinfProject, REX.API.Reinforcement.Design.DesignSettings Settings);
        void ExportFromRST2RSA(int ElementID, object RsaReinfProject, bool Freeze);
        void ExportFromRST2RSA(int ElementID, object RsaReinfProject, bool Freeze, REX.API.Reinforcement.Design.DesignSettings Settings);
        bool GetOperationStatus();
        List<string> GetErrorMessages();
    }
}
