/*
 * Declares the automation contract for element data: getting it, comparing it, running templates
 * on it and checking templates. Each operation is offered for raw element objects as well as for
 * REXElementData.
 */
using System.Collections.Generic;

namespace REX.API
{
    public interface IAutomation
    {
        REXElementData GetElementData(object Element);
        int Compare(REXElementData ElementData, REXElementData CmpElementData);
        int Compare(object Element, object CmpElementData);
        List<string> Execute(object Element, string Template);
        List<string> Execute(List<object> Element, string Template, bool Progress);
        bool IsValidTemplate(REXElementData ElementData, string Template);
        bool IsValidTemplate(object Element, string Template);
    }
}
