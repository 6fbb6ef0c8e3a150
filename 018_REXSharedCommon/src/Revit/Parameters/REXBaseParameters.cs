/*
 * Registers a fixed set of shared parameters from a REX parameter file on Revit element
 * categories, then reads and writes them on elements. Setup points the application's shared
 * parameter file at the REX file and validates two parameter sets, one pass after
 * UseParameters(true) and one after UseParameters(false). It then builds a CategorySet and binds,
 * rebinds or removes the group's definitions, and EndSetup puts the previous file name back on
 * each path after it was saved. After setup, values are read and written through
 * GetElementParameter by the GUIDs copied from the file. Extension ids are looked up on elements
 * or on their Rebar or Opening hosts, and a map of generated element ids to UniqueIds is kept
 * serialized in the Group parameter of the project information.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using REX.Shared.Common.Parameters;
using System.IO;
using Autodesk.REX.Common;
using REX.Shared.Common;

namespace REX.Shared.Common.Revit.Parameters
{
    /// <summary>
    /// Manage의 REXParameters를 기본으로한 Extensions 파라미터 제어 Class 
    /// </summary>
    public class REXBaseParameters : REXParametersControl2<Application, Element>
    {
        /// <summary>
        /// Application handle stored by the protected Setup. Valid returns false, and
        /// ActiveDocument returns null, until it has been set.
        /// </summary>
        protected Application RevitApp;
        /// <summary>
        /// Created from the application the first time Setup or Valid runs, then reused. It
        /// supplies the active UI document and the current selection to every selection helper.
        /// </summary>
        private UIApplication MyUIApp;

        #region REX Parameters

        private string MyREXParametersFile;
        /// <summary>
        /// Shared parameter file name that the application used before Setup changed it.
        /// EndParametersFile writes it back and then clears it.
        /// </summary>
        private string PrevParametersFile;
        /// <summary>
        /// File names of the two parameter sets, built once in the constructor by PathParameters.
        /// GetREXParametersFile chooses between them.
        /// </summary>
        private string MyParametersFileCompatible;
        private string MyParametersFile;
        /// <summary>
        /// Categories used for binding and by GetElements. The public Setup overload that takes
        /// Remove rebuilds this list on each call; until then it is null, and GetElements replaces
        /// it with an empty list.
        /// </summary>
        private List<BuiltInCategory> InstanceCategory;
        #endregion

        #region -     ------     REX Parameters 초기화     ------     - Public Functions -

        /// <summary>
        /// Derives both file names from the version constants. For example, a version name V gives
        /// "REXParams.V.txt", and an empty or null name gives "REXParams.txt".
        /// </summary>
        public REXBaseParameters()
        {
            MyParametersFileCompatible = PathParameters(REXConst.ENG_DedicatedCompatibileVersionName);
            MyParametersFile = PathParameters(REXConst.ENG_DedicatedVersionName);
            MyREXParametersFile = "";
        }
        /// <summary>
        /// 해당 문서에 파라메터들이 등록 되어 있는지 확인.
        /// </summary>
        /// <returns>파라메터가 있으면 True</returns>
        public override bool Exists(Application RevitApp)
        {
            // Runs Setup in check mode with no name delegate and no category list. It validates
            // the parameter file, then only reports whether the Parameters parameter already
            // exists on the project information, and binds nothing.
            return Setup(RevitApp, null, null, true);
        }
        /// <summary>
        /// 해당 문서에 파라메터들 등록. 
        /// </summary>
        /// <returns></returns>
        /// <remarks>반드시 실행할것. 이 함수를 실행 하지 않을 경우 Exetension Parameter 쪽의 기능이 완전하지 않음.</remarks>
        public override bool Setup(Application RevitApp, DelegateGetExtensionName GetExtensionName)
        {
            // Normal entry point: Remove is false, so parameters are bound, or rebound when
            // MustUpdate asks for it.
            return Setup(RevitApp, GetExtensionName, false);
        }
        public bool Setup(Application RevitApp, DelegateGetExtensionName GetExtensionName, bool Remove)
        {
            // Created only on the first call and reused by all later calls on this instance.
            if (MyUIApp == null)
            {
                MyUIApp = new UIApplication(RevitApp);
            }

            // Fixed list of categories to bind to. Numeric entries are cast straight to
            // BuiltInCategory, and GetCategorySet compares every entry by integer id. Some
            // categories occur twice; GetCategorySet still inserts each document category at most
            // once because its inner loop breaks at the first match.
            BuiltInCategory[] SupportedCategories = new BuiltInCategory[]
            {
                (BuiltInCategory)(-2003101),
                BuiltInCategory.OST_Columns,
                (BuiltInCategory)(-2001331),
                BuiltInCategory.OST_Walls,
                BuiltInCategory.OST_Floors,
                BuiltInCategory.OST_StructuralFoundation,
                BuiltInCategory.OST_StructuralColumns,
                BuiltInCategory.OST_StructuralFraming,
                BuiltInCategory.OST_StructuralTruss,
                BuiltInCategory.OST_StructuralStiffener,
                (BuiltInCategory)(-2009030),
                BuiltInCategory.OST_Grids,
                (BuiltInCategory)(-2000051),
                (BuiltInCategory)(-2000898),
                (BuiltInCategory)(-2000300),
                BuiltInCategory.OST_Mass,
                BuiltInCategory.OST_Casework,
                BuiltInCategory.OST_Ceilings,
                BuiltInCategory.OST_CommunicationDevices,
                BuiltInCategory.OST_CurtainWallPanels,
                BuiltInCategory.OST_DataDevices,
                BuiltInCategory.OST_DetailComponents,
                BuiltInCategory.OST_Doors,
                BuiltInCategory.OST_DuctAccessory,
                BuiltInCategory.OST_DuctFitting,
                BuiltInCategory.OST_ElectricalEquipment,
                BuiltInCategory.OST_ElectricalFixtures,
                BuiltInCategory.OST_FireAlarmDevices,
                BuiltInCategory.OST_Floors,
                BuiltInCategory.OST_Furniture,
                BuiltInCategory.OST_GenericModel,
                BuiltInCategory.OST_LightingDevices,
                BuiltInCategory.OST_LightingFixtures,
                (BuiltInCategory)(-2005022),
                BuiltInCategory.OST_MechanicalEquipment,
                BuiltInCategory.OST_NurseCallDevices,
                BuiltInCategory.OST_Parking,
                BuiltInCategory.OST_PipeAccessory,
                BuiltInCategory.OST_PipeFitting,
                BuiltInCategory.OST_PlumbingFixtures,
                (BuiltInCategory)(-2001200),
                BuiltInCategory.OST_Rebar,
                BuiltInCategory.OST_Roofs,
                BuiltInCategory.OST_Rooms,
                BuiltInCategory.OST_SecurityDevices,
                BuiltInCategory.OST_SpecialityEquipment,
                BuiltInCategory.OST_Sprinklers,
                BuiltInCategory.OST_Stairs,
                BuiltInCategory.OST_StructuralColumns,
                BuiltInCategory.OST_StructuralFoundation,
                BuiltInCategory.OST_StructuralFraming,
                BuiltInCategory.OST_StructuralStiffener,
                BuiltInCategory.OST_TelephoneDevices,
                (BuiltInCategory)(-2009600),
                BuiltInCategory.OST_Walls,
                BuiltInCategory.OST_Windows,
                BuiltInCategory.OST_Wire,
                (BuiltInCategory)(-2005012),
                (BuiltInCategory)(-2005025),
                (BuiltInCategory)(-2008084),
                (BuiltInCategory)(-2005028),
                (BuiltInCategory)(-2000460),
                (BuiltInCategory)(-2008017),
                (BuiltInCategory)(-2008061),
                (BuiltInCategory)(-2008003),
                (BuiltInCategory)(-2008014),
                (BuiltInCategory)(-2008038),
                (BuiltInCategory)(-2005003),
                (BuiltInCategory)(-2005004),
                (BuiltInCategory)(-2008086),
                (BuiltInCategory)(-2008004),
                (BuiltInCategory)(-2008048),
                (BuiltInCategory)(-2005026),
                (BuiltInCategory)(-2005006),
                (BuiltInCategory)(-2005013),
                (BuiltInCategory)(-2005024),
                (BuiltInCategory)(-2005255),
                (BuiltInCategory)(-2005254),
                (BuiltInCategory)(-2005253),
                (BuiltInCategory)(-2008088),
                (BuiltInCategory)(-2005008),
                (BuiltInCategory)(-2005251),
                (BuiltInCategory)(-2003405),
                (BuiltInCategory)(-2005027),
                (BuiltInCategory)(-2005009),
                (BuiltInCategory)(-2008078),
                (BuiltInCategory)(-2005017),
                (BuiltInCategory)(-2009011),
                (BuiltInCategory)(-2008056),
                (BuiltInCategory)(-2008060),
                (BuiltInCategory)(-2008047),
                (BuiltInCategory)(-2005021),
                (BuiltInCategory)(-2005010),
                (BuiltInCategory)(-2005250),
                (BuiltInCategory)(-2009020),
                (BuiltInCategory)(-2006080),
                (BuiltInCategory)(-2000266),
                (BuiltInCategory)(-2000480),
                (BuiltInCategory)(-2008080),
                (BuiltInCategory)(-2001269),
                (BuiltInCategory)(-2005016),
                (BuiltInCategory)(-2005014),
                (BuiltInCategory)(-2008100),
                (BuiltInCategory)(-2005023),
                (BuiltInCategory)(-2009040),
                (BuiltInCategory)(-2005018),
                (BuiltInCategory)(-2005019),
                (BuiltInCategory)(-2005015),
                (BuiltInCategory)(-2001355),
                (BuiltInCategory)(-2008076),
                (BuiltInCategory)(-2005030),
                (BuiltInCategory)(-2005011),
                (BuiltInCategory)(-2000450),
                (BuiltInCategory)(-2008057),
                BuiltInCategory.OST_Topography,
                (BuiltInCategory)(-2001342),
                (BuiltInCategory)(-2009526),
                (BuiltInCategory)(-2001341)
            };
            // InstanceCategory is replaced rather than extended. Categories added by
            // QueryCategories handlers during an earlier call therefore do not accumulate.
            List<BuiltInCategory> IN_Categories = new List<BuiltInCategory>(SupportedCategories);
            InstanceCategory = IN_Categories;
            // Subscribers of QueryCategories receive an empty list and may append extra
            // categories. These join the fixed set before the set is filtered against the
            // document.
            if (MyQueryCategories != null)
            {
                List<BuiltInCategory> Categories = new List<BuiltInCategory>();
                MyQueryCategories(Categories);
                InstanceCategory.AddRange(Categories);
            }
            // Check is false on this path, so it always binds or removes. With Remove false, it
            // may still return true early when MustUpdate reports that the existing binding is
            // current.
            return Setup(RevitApp, GetExtensionName, InstanceCategory, false, Remove);
        }
        /// <summary>
        /// REXParameters의 적용 유무를 반환
        /// </summary>
        /// <returns>적용 여부</returns>
        public override bool Valid()
        {
            // True only when Setup has stored an application and the UI has an active document.
            // ActiveDocument depends on this test, and most public members depend on
            // ActiveDocument.
            if (RevitApp == null)
            {
                return false;
            }

            if (MyUIApp == null)
            {
                MyUIApp = new UIApplication(RevitApp);
            }

            if (MyUIApp == null)
            {
                return false;
            }

            if (MyUIApp.ActiveUIDocument == null)
            {
                return false;
            }

            if (MyUIApp.ActiveUIDocument.Document == null)
            {
                return false;
            }

            return true;
        }
        /// <summary>
        /// 활성 문서를 반환
        /// </summary>
        /// <returns>활성 문서. 사용할 수 없으면 null</returns>
        public Document ActiveDocument
        {
            get
            {
                // Recomputed on every access from the active UI document, so it follows whichever
                // document is active at that moment.
                if (Valid())
                {
                    return MyUIApp.ActiveUIDocument.Document;
                }
                return null;
            }
        }
        /// <summary>
        /// 해당 엘리먼트에 파라미터를 적용해도 될지 반환
        /// </summary>
        /// <param name="Element">엘리먼트</param>
        /// <param name="ParameterType">파라미터 타입</param>
        /// <returns></returns>
        public override bool ValidParameter(Element Element, REXParameter.ParameterType ParameterType)
        {
            // The result depends only on whether the element carries the Extensions parameter; the
            // ParameterType argument is not consulted. A null element also gives false, because
            // GetElementParameter returns null for it.
            if (GetElementParameter(Element, REXParameter.ParameterType.Extensions) == null)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// 프로젝트 파라미터를 읽을 Element를 얻는다
        /// </summary>
        /// <returns></returns>
        public override Element GetProjectElement()
        {
            // Needs an active document. ActiveDocument is null otherwise, and this line
            // dereferences it.
            return (Element)ActiveDocument.ProjectInformation;
        }
        /// <summary>
        /// ID에 해당하는 Element를 돌려준다.
        /// </summary>
        /// <param name="Id"></param>
        /// <returns></returns>
        public override Element GetElement(int Id)
        {
            ElementId ElementId = new ElementId(Id);
            // Other methods of this class treat a null result from get_Element as an id with no
            // element in the document.
            return (Element)ActiveDocument.get_Element(ElementId);
        }
        /// <summary>
        /// Element의 ID 값을 돌려줌
        /// </summary>
        /// <param name="Element"></param>
        /// <returns></returns>
        public override int GetElementId(Element Element)
        {
            // Returns the plain integer id. The generated-element record is keyed by this value,
            // and the element's UniqueId is stored alongside it.
            return Element.Id.IntegerValue;
        }
        /// <summary>
        /// 복수 선택되어 있으면 True
        /// </summary>
        /// <returns></returns>
        public override bool Multiselection()
        {
            // Counts distinct hosts rather than raw selected elements.
            return Multiselection(true);
        }
        /// <summary>
        /// 복수 선택되어 있으면 True
        /// </summary>
        /// <returns></returns>
        public override bool Multiselection(bool HostsOnly)
        {
            // Each selected element is mapped to its Rebar or Opening host, or to itself when
            // there is none, and the method returns true when a second distinct id appears. For
            // example, a rebar plus the wall hosting it both map to the wall and give false, while
            // two separate walls give true.
            if (HostsOnly)
            {
                Element HostMemPr = null;
                foreach (Element Element in MyUIApp.ActiveUIDocument.Selection.Elements)
                {
                    Element HostObj = GetHostElement(Element);

                    if (HostObj == null)
                    {
                        HostObj = Element;
                    }
                    if (HostObj != null && HostMemPr == null)
                    {
                        HostMemPr = HostObj;
                    }
                    else if (HostObj != null && HostMemPr != null && HostObj.Id.IntegerValue != HostMemPr.Id.IntegerValue)
                    {
                        return true;
                    }
                }
                return false;
            }

            // Without host mapping, any two selected elements count as a multiple selection.
            return MyUIApp.ActiveUIDocument.Selection.Elements.Size > 1 ? true : false;
        }

        public override bool NoSelection()
        {
            // True only for an empty selection. Like the other selection helpers, it expects
            // MyUIApp to have been created by Setup or Valid.
            return MyUIApp.ActiveUIDocument.Selection.Elements.Size == 0 ? true : false;
        }

        /// <summary>
        /// ID를 얻는다
        /// </summary>
        /// <returns></returns>
        public override string GetExtensionIdFromSelection()
        {
            Element HostElementRet = null;
            // Starts with no preferred host, so the scan begins with the first selected element.
            return GetExtensionIdFromSelection(ref HostElementRet);
        }
        /// <summary>
        /// ID를 얻는다
        /// </summary>
        /// <returns></returns>
        public override string GetExtensionIdFromSelection(ref Element HostElementRet)
        {
            String Extension = "";
            // A host passed in is tried before the selection. GetExtensionIdFromElement may
            // overwrite HostElementRet with the element on which it actually found the id.
            if (HostElementRet != null)
            {
                Extension = GetExtensionIdFromElement(HostElementRet, ref HostElementRet);
                if (Extension != "" && Extension != null)
                {
                    return Extension;
                }
            }
            // The first selected element that yields a non-empty id wins; the remaining elements
            // are not examined.
            foreach (Element Element in MyUIApp.ActiveUIDocument.Selection.Elements)
            {
                Extension = GetExtensionIdFromElement(Element, ref HostElementRet);

                if (Extension != "" && Extension != null)
                {
                    return Extension;
                }
            }
            // When nothing matched, this holds the value from the last attempt, which is empty or
            // null.
            return Extension;
        }
        /// <summary>
        /// 개체로부터 ID를 얻는다
        /// </summary>
        /// <param name="Element">개체</param>
        /// <param name="HostElementRet">HOST가 있는 개체에서 HOST개체를 반환</param>
        /// <remarks>이 함수는 IsComposeElementType==True 인 개체에대하여 HostElementRet에 일단 입력한 Element를 돌리고 거기에 Extension 값이 없으면 다시 부모개체를 찾아 반환합니다.</remarks>
        /// <returns>개체에서 얻은 ID. IsComposeElementType==True 품목에 없으면 HOST개체의 같은 품목에 있는 거.</returns>
        public override string GetExtensionIdFromElement(Element Element, ref Element HostElementRet)
        {
            // Host recognition is on, so a rebar or an opening is looked up through its host.
            return GetExtensionIdFromElement(Element, ref HostElementRet, true);
        }
        /// <summary>
        /// 개체로부터 ID를 얻는다
        /// </summary>
        /// <param name="Element">개체</param>
        /// <param name="HostElementRet">HOST가 있는 개체에서 HOST개체를 반환</param>
        /// <param name="RecognizeHost">HOST인식 유무</param>
        /// <remarks>이 함수는 IsComposeElementType==True 인 개체에대하여 HostElementRet에 일단 입력한 Element를 돌리고 거기에 Extension 값이 없으면 다시 부모개체를 찾아 반환합니다.</remarks>
        /// <returns>개체에서 얻은 ID. IsComposeElementType==True 품목에 없으면 HOST개체의 같은 품목에 있는 거.</returns>
        public override string GetExtensionIdFromElement(Element Element, ref Element HostElementRet, bool RecognizeHost)
        {
            String Extension = "";
            Element HostObj = null;
            if (RecognizeHost)
            {
                // With RecognizeHost, a rebar or opening is replaced by its host. Other elements,
                // and rebars or openings without a host, fall back to themselves.
                HostObj = GetHostElement(Element);
            }
            if (HostObj == null)
            {
                HostObj = Element;
            }
            // Reached only for a null Element, in which case the empty string is returned.
            if (HostObj == null)
            {
                return Extension;
            }

            // Two passes: UseParameters(true), then UseParameters(false), so the element is
            // checked under both parameter sets. Whichever pass ends the method leaves its
            // selection in effect for later calls.
            for (byte b = 0; b < 2; b++)
            {
                UseParameters(b == 0);

                // Reading is allowed only in the states Ok, Copied and Other. Any other state
                // skips this pass entirely.
                REXParameter.ParameterState State = this.State(HostObj, true);
                if (State == REXParameter.ParameterState.Ok ||
                    State == REXParameter.ParameterState.Copied ||
                    State == REXParameter.ParameterState.Other)
                {
                    Extension = GetValue(HostObj, REXParameter.ParameterType.Extension);
                    if (Extension != "" && Extension != null)
                    {
                        // HostElementRet reports the element the id was read from. This may be the
                        // host rather than the element that was passed in.
                        HostElementRet = HostObj;
                        return Extension;
                    }
                    else
                    {
                        // Fallback for an empty Extension parameter. The list lookup also gathers
                        // the names of extension modules, and it runs on the original element,
                        // resolving the host again itself. Its first id and the host paired with
                        // it are returned. That call runs its own two passes and so changes the
                        // selected parameter set.
                        List<Element> HostElementsRet = new List<Element>();
                        List<String> Extensions = GetExtensionsIdFromElement(Element, ref HostElementsRet);
                        if (Extensions != null && Extensions.Count > 0)
                        {
                            HostElementRet = HostElementsRet[0];
                            return Extensions[0];
                        }
                    }

                }
            }

            // Empty, or a null read from the parameter, when neither pass produced an id.
            return Extension;
        }
        /// <summary>
        /// ID를 얻는다
        /// </summary>
        /// <returns></returns>
        public override String[] GetExtensionsIdFromSelection()
        {
            Element HostElementRet = null;
            return GetExtensionsIdFromSelection(ref HostElementRet);
        }

        /// <summary>
        /// ID를 얻는다
        /// </summary>
        /// <param name="HostElementsRet"></param>
        /// <returns></returns>
        public override List<string> GetExtensionsListIdFromSelection(ref List<Element> HostElementsRet)
        {
            // Collects the ids of all selected elements without duplicates. HostElementsRet
            // receives, at each matching position, the element that id came from.
            List<String> LSTExtensions = new List<String>();
            // Both branches run the same loop; the second one only replaces a null list with a new
            // one. A non-empty list passed in keeps its entries at the front, so positions match
            // the returned list only when the list starts empty or null.
            if (HostElementsRet != null && HostElementsRet.Count > 0)
            {
                foreach (Element Element in MyUIApp.ActiveUIDocument.Selection.Elements)
                {
                    // A fresh list per element keeps HostElementsTMP aligned by position with
                    // LSTExtensionsTMP, which the inner loop relies on.
                    List<Element> HostElementsTMP = new List<Element>();
                    List<String> LSTExtensionsTMP = GetExtensionsIdFromElement(Element, ref HostElementsTMP);
                    if (LSTExtensionsTMP != null && LSTExtensionsTMP.Count > 0)
                    {
                        for (int i = 0; i < LSTExtensionsTMP.Count; i++)
                        {
                            // Duplicates are removed across all selected elements. When one id
                            // occurs on several elements, only the first host is kept, and later
                            // ones are skipped together with the id.
                            if (LSTExtensions.Contains(LSTExtensionsTMP[i]) == false)
                            {
                                LSTExtensions.Add(LSTExtensionsTMP[i]);
                                HostElementsRet.Add(HostElementsTMP[i]);
                            }
                        }


                    }
                }
            }
            else
            {
                if (HostElementsRet == null)
                {
                    HostElementsRet = new List<Element>();
                }
                // Same collection as the branch above, on a list that starts empty.
                foreach (Element Element in MyUIApp.ActiveUIDocument.Selection.Elements)
                {
                    List<Element> HostElementsTMP = new List<Element>();
                    List<String> LSTExtensionsTMP = GetExtensionsIdFromElement(Element, ref HostElementsTMP);
                    if (LSTExtensionsTMP != null && LSTExtensionsTMP.Count > 0)
                    {
                        for (int i = 0; i < LSTExtensionsTMP.Count; i++)
                        {
                            if (LSTExtensions.Contains(LSTExtensionsTMP[i]) == false)
                            {
                                LSTExtensions.Add(LSTExtensionsTMP[i]);
                                HostElementsRet.Add(HostElementsTMP[i]);
                            }
                        }


                    }
                }
            }

            return LSTExtensions;
        }

        /// <summary>
        /// 개체로부터 ID를 얻는다
        /// </summary>
        /// <param name="Element"></param>
        /// <param name="HostElementsRet"></param>
        /// <returns></returns>
        public override List<string> GetExtensionsIdFromElement(Element Element, ref List<Element> HostElementsRet)
        {
            // Host recognition is on, as in the single-id variant.
            return GetExtensionsIdFromElement(Element, ref HostElementsRet, true);
        }
        /// <summary>
        /// 개체로부터 ID를 얻는다
        /// </summary>
        /// <param name="Element"></param>
        /// <param name="HostElementsRet"></param>
        /// <param name="RecognizeHost"></param>
        /// <returns></returns>
        public override List<string> GetExtensionsIdFromElement(Element Element, ref List<Element> HostElementsRet, bool RecognizeHost)
        {
            // Gathers every id found on the element or its host, storing the host at the same
            // position in HostElementsRet. HostElementsRet must not be null, because entries are
            // added to it directly.
            List<String> LSTExtensions = new List<String>();
            String Extension = "";
            Element HostObj = null;
            if (RecognizeHost)
            {
                HostObj = GetHostElement(Element);
            }
            if (HostObj == null)
            {
                HostObj = Element;
            }
            if (HostObj == null)
            {
                // Returns null rather than an empty list when there is no element at all; callers
                // check for both.
                return null;
            }

            // Each pass selects one parameter set through UseParameters. Ids from both sets are
            // merged, and duplicates are dropped.
            for (byte b = 0; b < 2; b++)
            {
                UseParameters(b == 0);

                REXParameter.ParameterState State = this.State(HostObj, true);
                if (State == REXParameter.ParameterState.Ok ||
                    State == REXParameter.ParameterState.Copied ||
                    State == REXParameter.ParameterState.Other)
                {
                    // The Extension parameter value is taken only when the state allows it. The
                    // extension modules below are collected on every pass regardless of state.
                    Extension = GetValue(HostObj, REXParameter.ParameterType.Extension);
                    if (Extension != "" && Extension != null && LSTExtensions.Contains(Extension) == false)
                    {
                        LSTExtensions.Add(Extension);
                        HostElementsRet.Add(HostObj);
                    }
                }
                // Names of modules returned by GetExtensions are added as ids too, and modules
                // with an empty name are ignored. For example, an Extension value "A" with modules
                // "A" and "B" gives ["A", "B"], each paired with HostObj.
                List<REXExtensionModule> Modules = GetExtensions(HostObj);
                if (Modules != null)
                {
                    foreach (REXExtensionModule Module in Modules)
                    {
                        if (Module.Name != "")
                        {
                            if (LSTExtensions.Contains(Module.Name) == false)
                            {
                                LSTExtensions.Add(Module.Name);
                                HostElementsRet.Add(HostObj);
                            }
                        }
                    }
                }

            }

            return LSTExtensions;
        }
        /// <summary>
        /// 개체의 최상위 호스트 개체를 구함
        /// </summary>
        /// <param name="Element">개체</param>
        /// <returns>호스트 개체</returns>
        public Element GetHostElement(Element Element)
        {
            // Resolves only Rebar and Opening, each to its direct Host, one level deep; a host
            // that is itself hosted is not followed further. Any other element, a rebar or opening
            // without a host, or null gives null, and callers then fall back to the element
            // itself.
            if (Element != null)
            {
                if (Element is Autodesk.Revit.DB.Structure.Rebar)
                {
                    Rebar Rebar = Element as Autodesk.Revit.DB.Structure.Rebar;
                    if (Rebar != null)
                    {
                        Element Host = Rebar.Host;
                        if (Host != null)
                        {
                            return Host;
                        }
                    }
                }
                if (Element is Autodesk.Revit.DB.Opening)
                {
                    Autodesk.Revit.DB.Opening Opening = Element as Autodesk.Revit.DB.Opening;
                    if (Opening != null)
                    {
                        Element Host = Opening.Host;
                        if (Host != null)
                        {
                            return Host;
                        }
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// 개체에 파라미터를 설정
        /// </summary>
        /// <param name="Element">개체. (fetching)</param>
        /// <param name="Type">파라미터 종류.</param>
        /// <param name="Value">설저해야 하는 파라미터 값 반환 대상</param>
        /// <returns>설정이 성공하면 True</returns>
        public override bool SetValue(Element Element, REXParameter.ParameterType Type, ref String Value)
        {
            // Writes the string through Parameter.Set and returns that call's result. An element
            // without the parameter gives false and nothing is written. Value is passed by ref but
            // is not changed here.
            Parameter Parameter = GetElementParameter(Element, Type);
            if (Parameter != null)
            {
                return Parameter.Set(Value);
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// 개체의 파라미터로 부터 정보를 얻는다.
        /// </summary>
        /// <param name="Element">개체. (fetching)</param>
        /// <param name="Type">파라미터 종류.</param>
        /// <returns>해당 개체의 파라미터의 값</returns>
        public override String GetValue(Element Element, REXParameter.ParameterType Type)
        {
            // Returns "" when the element lacks the parameter. For a present parameter it returns
            // whatever AsString gives, and callers throughout test for both "" and null.
            Parameter Parameter = GetElementParameter(Element, Type);
            if (Parameter != null)
            {
                return Parameter.AsString();
            }
            else
            {
                return "";
            }
        }
        /// <summary>
        /// REXParameters 정보가 저장 되어 있는 공유 매개변수 파일
        /// </summary>
        public String REXParametersFile
        {
            set { MyREXParametersFile = value; }
            get { return MyREXParametersFile; }
        }
        /// <summary>
        /// Handlers receive the list that Setup then appends to InstanceCategory, and they add
        /// their own categories to it.
        /// </summary>
        public delegate void QueryCategoriesEventHandler(List<BuiltInCategory> CategoryList);
        /// <summary>
        /// Private backing event exposed through QueryCategories. Setup tests it for null before
        /// invoking it.
        /// </summary>
        private event QueryCategoriesEventHandler MyQueryCategories;
        public event QueryCategoriesEventHandler QueryCategories
        {
            add { MyQueryCategories += value; }
            remove { MyQueryCategories -= value; }
        }
        #endregion

        #region -     ------     REX Parameters 초기화     ------     - Protected Functions -
        /// <summary>
        /// REXParameters 관련 설정
        /// </summary>
        /// <returns>설치 완료 여부</returns>
        protected virtual bool Setup(Application RevitApp, DelegateGetExtensionName GetExtensionName, List<BuiltInCategory> ListCategory)
        {
            // Binding without check mode and without removal.
            return Setup(RevitApp, GetExtensionName, ListCategory, false);
        }
        /// <summary>
        /// REXParameters 관련 설정
        /// </summary>
        /// <returns>설치 완료 여부</returns>
        protected virtual bool Setup(Application RevitApp, DelegateGetExtensionName GetExtensionName, List<BuiltInCategory> ListCategory, bool Check)
        {
            return Setup(RevitApp, GetExtensionName, ListCategory, Check, false);
        }
        /// <summary>
        /// REXParameters 관련 설정
        /// </summary>
        /// <returns>설치 완료 여부</returns>
        protected virtual bool Setup(Application RevitApp, DelegateGetExtensionName GetExtensionName, List<BuiltInCategory> ListCategory, bool Check, bool Remove)
        {
            // RevitApp is stored on the instance and in AppRef before ActiveDocument is consulted,
            // because Valid reads RevitApp.
            if (RevitApp == null)
            {
                return false;
            }
            this.RevitApp = RevitApp;
            AppRef = RevitApp;
            // May be null, as it is when called from Exists.
            this.GetExtensionName = GetExtensionName;
            if (ActiveDocument == null)
            {
                return false;
            }
            try
            {
                // The shared parameter file name is application-wide state. It is saved here so
                // EndSetup can restore it, and each return path from here on calls EndSetup.
                PrevParametersFile = RevitApp.SharedParametersFilename;
                DefinitionFile Def = null;
                // Validation points the application at each parameter set's file in turn and maps
                // each definition's GUID onto the REXParameter entries. Def ends up as the
                // definition file opened during the second pass.
                if (!ValidateParameters(out Def))
                {
                    EndSetup();
                    return false;
                }
                if (Def == null)
                {
                    EndSetup();
                    return false;
                }

                bool UpdateEnabled = false;
                Element ProjectElement = (Element)ActiveDocument.ProjectInformation;
                // Check mode stops here. Success means the Parameters parameter is present on the
                // project information; bindings and categories are not touched.
                if (Check)
                {
                    if (GetElementParameter(ProjectElement, REXParameter.ParameterType.Parameters) != null)
                    {

                        EndSetup();
                        return true;
                    }
                    else
                    {
                        EndSetup();
                        return false;
                    }
                }
                // An existing Tag parameter means the parameters were bound before. MustUpdate
                // then decides between rebinding, with values carried through the store and
                // restore steps in BindParameters, and returning true unchanged. Without Tag,
                // UpdateEnabled stays false and a plain first binding follows.
                if (Remove == false)
                {
                    if (ProjectElement != null)
                    {
                        if (GetElementParameter(ProjectElement, REXParameter.ParameterType.Tag) != null)
                        {
                            UpdateEnabled = MustUpdate();
                            if (UpdateEnabled == false)
                            {
                                EndSetup();
                                return true;
                            }
                        }
                    }
                }
                // A given list is reduced to document categories that allow bound parameters,
                // while a null list means every such category. An empty set is still used; only a
                // null set aborts setup.
                CategorySet CategorySet = null;
                if (ListCategory != null)
                {
                    CategorySet = GetCategorySet(ListCategory);
                    if (CategorySet == null)
                    {
                        EndSetup();
                        return false;
                    }
                }
                else
                {
                    CategorySet = GetCategorySetAll();
                    if (CategorySet == null)
                    {
                        EndSetup();
                        return false;
                    }
                }

                // Removal uses the same group and category set, and it unbinds every definition in
                // the group.
                if (Remove)
                {
                    RemoveParametersBinding(CategorySet, Def);
                }
                else
                {
                    // Parameters Binding
                    BindParameters(CategorySet, Def, UpdateEnabled);
                }
                // Restore 
                EndSetup();
                return true;
            }
            catch (Exception e)
            {
                // Any exception is logged and reported as false, after the file name has been
                // restored.
                REXLogger.Log(REXLogger.Level.ERROR, "REXParameters.Setup exception!:", e);
                EndSetup();
                return false;
            }
        }
        /// <summary>
        /// REXParameters 관련 설정 정리
        /// </summary>
        /// <returns></returns>
        protected virtual void EndSetup()
        {
            // Logs a failure to restore the file name rather than throwing, because it also runs
            // inside Setup's catch block.
            try
            {
                EndParametersFile();
            }
            catch (Exception e)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "REXParameters.EndSetup exception!:", e);
            }
        }
        #endregion

        #region -     ------     REX Parameters 사용관련    ------     -

        /// <summary>
        /// REX parameter를 가지고 있는 Element를 돌려줌 
        /// </summary>
        /// <returns></returns>
        public IList<Element> GetElements()
        {
            // InstanceCategory is filled only by the public Setup overload with Remove. Before
            // that call it is empty here.
            if (InstanceCategory == null)
            {
                InstanceCategory = new List<BuiltInCategory>();
            }
            FilteredElementCollector ElementCollector = new FilteredElementCollector(ActiveDocument);
            IList<ElementFilter> OrFilters = new List<ElementFilter>();

            foreach (BuiltInCategory category in InstanceCategory)
            {
                OrFilters.Add(new ElementCategoryFilter(category));
            }
            // One category filter per entry, combined with OR, so every element of any listed
            // category is returned whether or not it holds REX values.
            return ElementCollector.WherePasses(new LogicalOrFilter(OrFilters)).ToElements();
        }
        /// <summary>
        /// REX parameter를 가지고 있는 Element를 Dump
        /// </summary>
        public void Dump(ref List<string> TextLines)
        {
            // For each element in state Ok, Copied or Other, appends one line per parameter: the
            // name from GetParameterName, " > ", then the value. For example, name P with value
            // "x" gives "P > x", and an absent parameter gives "P > ".
            IList<Element> ElemList = GetElements();
            foreach (Element ie in ElemList)
            {
                if (ie != null)
                {
                    REXParameter.ParameterState State = this.State(ie, true);
                    if (State == REXParameter.ParameterState.Ok ||
                        State == REXParameter.ParameterState.Copied ||
                        State == REXParameter.ParameterState.Other)
                    {
                        foreach (REXParameter ip in Parameters)
                        {
                            String Value = GetValue(ie, ip.Type);

                            TextLines.Add(GetParameterName(ip.Name) + " > " + Value);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 프로젝트 개체의 지정된 파라미터를 읽어오는 기능을 각종 모듈을 통렵해 구현.
        /// </summary>
        /// <param name="Element"></param>
        /// <param name="Type"></param>
        /// <returns></returns>
        public Parameter GetElementParameter(Element Element, REXParameter.ParameterType Type)
        {
            // The GUID comes from ParameterId for that type. Verify_GUIDs_and_DefinitionGroup is
            // where GUIDs read from the shared parameter file are written into the REXParameter
            // entries.
            Guid ID = ParameterId(Type);
            return GetElementParameter(Element, ID);
        }
        /// <summary>
        /// 프로젝트 개체의 지정된 파라미터를 읽어오는 기능을 각종 모듈을 통렵해 구현.
        /// </summary>
        /// <param name="Element"></param>
        /// <param name="Id"></param>
        /// <returns></returns>
        public Parameter GetElementParameter(Element Element, Guid Id)
        {
            // A GUID lookup finds shared parameters only. A null element, or any exception from
            // Revit, is logged and turned into null, so callers see the same result as for a
            // missing parameter.
            try
            {
                return Element.get_Parameter(Id);
            }
            catch (Exception e)
            {
                REXLogger.Set("");
                REXLogger.Log(REXLogger.Level.ERROR, "REXParameters.GetElementParameter exception!:", e);

            }
            return null;
        }

        /// <summary>
        /// 생성 개체의 목록을 얻음
        /// </summary>
        /// <returns></returns>
        public Dictionary<int, String> LoadGeneratedElements(Application App)
        {
            // The record is a serialized map from integer element id to UniqueId, stored as one
            // string in the Group parameter of the project information. Null comes back when there
            // is no document, when the string is empty or missing, or when LoadFromString reports
            // failure.
            if (App == null)
            {
                return null;
            }
            if (ActiveDocument == null)
            {
                return null;
            }
            Element Element = (Element)ActiveDocument.ProjectInformation;
            if (Element != null)
            {
                // REXSerialization works on a string array, and only element 0 is used.
                String[] ElementsString = new String[1];
                ElementsString[0] = GetValue(Element, REXParameter.ParameterType.Group);
                if (ElementsString[0] != null && ElementsString[0] != "")
                {
                    Dictionary<int, String> Elements = new Dictionary<int, String>();
                    if (REXSerialization.LoadFromString(ref ElementsString, ref Elements))
                    {
                        return Elements;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// 생성 개체 목록 저장
        /// </summary>
        /// <returns></returns>
        public bool SaveGeneratedSelectedElements(Application App)
        {
            // Records every selected element by integer id. The overload it calls verifies the
            // stored entries first.
            if (App == null)
            {
                return false;
            }
            if (ActiveDocument == null)
            {
                return false;
            }

            List<int> Elements = new List<int>();
            foreach (Element Element in MyUIApp.ActiveUIDocument.Selection.Elements)
            {
                Elements.Add(Element.Id.IntegerValue);
            }
            return SaveGeneratedElements(App, Elements);
        }

        /// <summary>
        /// 생성 개체 목록 저장
        /// </summary>
        /// <returns></returns>
        public bool SaveGeneratedElements(Application App, List<int> Elements)
        {
            return SaveGeneratedElements(App, Elements, true);
        }
        /// <summary>
        /// 생성 개체 목록 저장
        /// </summary>
        /// <returns></returns>
        public bool SaveGeneratedElements(Application App, List<int> Elements, bool VerifyDeleted)
        {
            if (App == null)
            {
                return false;
            }
            if (ActiveDocument == null)
            {
                return false;
            }
            // Verification first drops stale entries and may already write the parameter. The load
            // below then reads the cleaned record.
            if (VerifyDeleted)
            {
                VerifyGeneratedElements(App);
            }

            Element Element = (Element)ActiveDocument.ProjectInformation;
            Dictionary<int, String> Elem = LoadGeneratedElements(App);
            ElementId eID;
            Element EL;
            // Each requested id is removed and re-added with its current UniqueId, so a reused id
            // takes the new element's UniqueId. Ids with no element in the document are dropped
            // even if recorded before. Example: record {12:"a"} and request [12, 99] with 99
            // missing gives {12: current UniqueId of 12}.
            if (Elem != null)
            {
                foreach (int Id in Elements)
                {
                    if (Elem.ContainsKey(Id))
                    {
                        Elem.Remove(Id);
                    }
                    eID = new ElementId(Id);
                    EL = ActiveDocument.get_Element(eID);
                    if (EL != null)
                    {
                        Elem.Add(Id, EL.UniqueId);
                    }
                }
            }
            else
            {
                // No usable record yet, so a new map is built from those requested ids that exist
                // in the document.
                Elem = new Dictionary<int, String>();
                foreach (int Id in Elements)
                {
                    eID = new ElementId(Id);
                    EL = ActiveDocument.get_Element(eID);
                    if (EL != null)
                    {
                        Elem.Add(Id, EL.UniqueId);
                    }
                }
            }
            // The whole map is serialized and written back. The result is SetValue's, so false
            // also covers a project information element without the Group parameter.
            String[] ElementsString = new String[1];
            if (REXSerialization.SaveToString(ref ElementsString, ref Elem))
            {
                return SetValue(Element, REXParameter.ParameterType.Group, ref ElementsString[0]);
            }
            return false;
        }

        /// <summary>
        /// 생성 개체 목록에서 요청 개체들을 제외
        /// </summary>
        /// <returns></returns>
        public bool FreeGeneratedElements(Application App, List<int> Elements)
        {
            // Removes the given ids from the record but deletes no elements. Returns true only
            // when something was removed and the write succeeded, and false when there is no
            // record or no listed id was recorded.
            if (App == null)
            {
                return false;
            }
            if (ActiveDocument == null)
            {
                return false;
            }
            Dictionary<int, String> Elem = LoadGeneratedElements(App);
            if (Elem != null)
            {

                // 변화가 있는지 확인

                bool Changed = false;
                // Keys are copied first because removing from a Dictionary while enumerating its
                // Keys throws InvalidOperationException.
                List<int> Keys = new List<int>();
                foreach (int Id in Elem.Keys)
                {
                    Keys.Add(Id);
                }
                foreach (int Id in Keys)
                {
                    if (Elements.Contains(Id))
                    {
                        Elem.Remove(Id);
                        if (Changed == false)
                        {
                            Changed = true;
                        }
                    }
                }
                if (Changed)
                {
                    Element Element = (Element)ActiveDocument.ProjectInformation;
                    if (Element != null)
                    {
                        String[] ElementsString = new String[1];
                        if (REXSerialization.SaveToString(ref ElementsString, ref Elem))
                        {
                            return SetValue(Element, REXParameter.ParameterType.Group, ref ElementsString[0]);
                        }
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// 생성 개체 목록을 비우고. 생성 개체는 모두 제거
        /// </summary>
        /// <returns></returns>
        public bool ClearGeneratedElements(Application App)
        {
            // Passes All=false, so only recorded elements in the current selection are deleted,
            // and an empty selection returns true without doing anything.
            return ClearGeneratedElements(App, false);
        }
        /// <summary>
        /// 생성 개체 목록을 비우고. 특정한 방법으로 처리
        /// </summary>
        /// <returns></returns>
        public bool ClearGeneratedElements(Application App, bool All)
        {
            if (App == null)
            {
                return false;
            }
            if (ActiveDocument == null)
            {
                return false;
            }
            // Selection mode with nothing selected counts as success with nothing to do.
            if (All == false)
            {
                if (MyUIApp.ActiveUIDocument.Selection == null || MyUIApp.ActiveUIDocument.Selection.Elements.Size == 0)
                {
                    return true;
                }
            }


            bool Changed = false;
            Dictionary<int, String> Elem = LoadGeneratedElements(App);
            if (Elem != null)
            {

                List<int> Keys = new List<int>();
                foreach (int Id in Elem.Keys)
                {
                    Keys.Add(Id);
                }
                // All mode deletes every recorded element whose current UniqueId still matches the
                // stored one, leaving alone an id now used by a different element. A failure on
                // one element is swallowed and the loop continues.
                if (All)
                {
                    foreach (int Id in Keys)
                    {
                        try
                        {
                            ElementId ElementId = new ElementId(Id);
                            Element EL = ActiveDocument.get_Element(ElementId);
                            if (EL != null && EL.UniqueId == Elem[Id])
                            {
                                ActiveDocument.Delete(EL);
                                Elem.Remove(Id);
                                if (Changed == false)
                                {
                                    Changed = true;
                                }
                            }
                        }
                        catch 
                        { 
                        }
                    }
                }
                else if (MyUIApp.ActiveUIDocument.Selection != null)
                {
                    // Selection mode deletes only selected elements that are recorded with a
                    // matching UniqueId. The id is read before Delete so its record entry can
                    // still be removed afterwards.
                    foreach (Element EL in MyUIApp.ActiveUIDocument.Selection.Elements)
                    {
                        String UQID;
                        if (Elem.TryGetValue(EL.Id.IntegerValue, out UQID) && UQID == EL.UniqueId)
                        {
                            int DeletedId = EL.Id.IntegerValue;
                            ActiveDocument.Delete(EL);
                            Elem.Remove(DeletedId);
                            if (Changed == false)
                            {
                                Changed = true;
                            }
                        }
                    }
                }
            }
            // The record is rewritten only after a deletion; the result is then the write result,
            // and otherwise false.
            if (Changed)
            {
                Element Element = (Element)ActiveDocument.ProjectInformation;
                if (Element != null)
                {
                    String[] ElementsString = new String[1];
                    if (REXSerialization.SaveToString(ref ElementsString, ref Elem))
                    {
                        return SetValue(Element, REXParameter.ParameterType.Group, ref ElementsString[0]);
                    }
                }
            }
            return Changed;
        }
        /// <summary>
        /// 생성 개체기록 상태와 실제 존재 유무를 파악, 일치 하지 않는 것들은 목록에서 제외
        /// </summary>
        public bool VerifyGeneratedElements(Application App)
        {
            // Drops entries whose element no longer exists, or whose UniqueId differs from the
            // stored one, which catches an integer id reused by another element. For example, id
            // 12 stored with "a" while element 12 now has "b" removes that entry.
            if (App == null)
            {
                return false;
            }
            if (ActiveDocument == null)
            {
                return false;
            }


            bool Changed = false;
            Dictionary<int, String> Elem = LoadGeneratedElements(App);
            if (Elem != null)
            {

                List<int> Keys = new List<int>();
                foreach (int Id in Elem.Keys)
                {
                    Keys.Add(Id);
                }
                foreach (int Id in Keys)
                {
                    try
                    {
                        ElementId ElementId = new ElementId(Id);
                        Element Element = ActiveDocument.get_Element(ElementId);
                        if (Element == null)
                        {
                            Elem.Remove(Id);
                            if (Changed == false)
                            {
                                Changed = true;
                            }
                        }
                        else if (Element.UniqueId != Elem[Id])
                        {
                            Elem.Remove(Id);
                            if (Changed == false)
                            {
                                Changed = true;
                            }
                        }

                    }
                    catch 
                    {   
                    }
                }
            }
            // Written back only on change. The return is then SetValue's result; otherwise it is
            // false.
            if (Changed)
            {
                Element Element = (Element)ActiveDocument.ProjectInformation;
                if (Element != null)
                {
                    String[] ElementsString = new String[1];
                    if (REXSerialization.SaveToString(ref ElementsString, ref Elem))
                    {
                        return SetValue(Element, REXParameter.ParameterType.Group, ref ElementsString[0]);
                    }
                }
            }
            return Changed;
        }
        #endregion
        #region -     ------     REX Parameters 관리     ------     - Private Functions -
        /// <summary>
        /// Selects one parameter set through UseParameters and leaves it selected after returning.
        /// </summary>
        protected bool ParametersBinded(bool Compatible)
        {
            UseParameters(Compatible);
            return ParametersBinded();
        }
        /// <summary>
        /// A Tag parameter on the project information is taken as proof that the parameters are
        /// bound.
        /// </summary>
        protected bool ParametersBinded()
        {
            Element Element = (Element)ActiveDocument.ProjectInformation;
            if (Element != null)
            {
                if (GetElementParameter(Element, REXParameter.ParameterType.Tag) != null)
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Runs for both sets, UseParameters(true) first and then false. Each pass points the
        /// application at that set's file, opens it and maps the GUIDs. The first failure returns
        /// false; on success, Def holds the second set's file and that set stays selected.
        /// </summary>
        private bool ValidateParameters(out DefinitionFile Def)
        {
            Def = null;
            for (byte b = 0; b < 2; b++)
            {
                UseParameters(b == 0);

                SetParametersFile();

                Def = GetDefinitionFile();
                if (Def == null)
                {
                    return false;
                }

                if (Verify_GUIDs_and_DefinitionGroup(Def) == false)
                {
                    return false;
                }
            }
            return true;
        }

        private void SetParametersFile()
        {
            // Changes the application-wide shared parameter file name, which EndParametersFile
            // later restores.
            RevitApp.SharedParametersFilename = GetREXParametersFile();
        }
        private void EndParametersFile()
        {
            // Nothing is restored when no file was set before Setup, so in that case the REX file
            // name stays in the application.
            if (PrevParametersFile != null && PrevParametersFile != "")
            {
                RevitApp.SharedParametersFilename = PrevParametersFile;
                PrevParametersFile = null;
            }
        }

        private String GetREXParametersFile()
        {
            // The directory is REXEnvironment's Etc path for "Revit". The file name is
            // MyParametersFile when Parameters is ParametersCurrent, and
            // MyParametersFileCompatible otherwise.
            REXEnvironment REXEnvironment = new REXEnvironment(REXConst.ENG_DedicatedVersionName);
            if (Parameters == ParametersCurrent)
            {
                return Path.Combine(REXEnvironment.GetPath(REXEnvironment.PathType.Etc, "Revit"), MyParametersFile);
            }
            else
            {
                return Path.Combine(REXEnvironment.GetPath(REXEnvironment.PathType.Etc, "Revit"), MyParametersFileCompatible);
            }
        }

        private DefinitionFile GetDefinitionFile()
        {
            DefinitionFile Def = null;
            // OpenSharedParameterFile reads whatever file the application currently names, so
            // SetParametersFile must run first. A missing file skips the open, logs an error and
            // gives null.
            if (File.Exists(RevitApp.SharedParametersFilename))
            {
                Def = RevitApp.OpenSharedParameterFile();
            }
            if (Def == null)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "No parameters file!:" + RevitApp.SharedParametersFilename);
                return null;
            }
            return Def;
        }

        /// <summary>
        /// The group is matched by its exact name from GetREXParameterGroupName. Each definition's
        /// GUID is copied into every REXParameter whose name matches case-insensitively, while
        /// unmatched parameters keep their previous Id. Returns false only when the group is
        /// absent.
        /// </summary>
        private Boolean Verify_GUIDs_and_DefinitionGroup(DefinitionFile Def)
        {
            DefinitionGroup Group = null;
            string GroupName = GetREXParameterGroupName();
            foreach (DefinitionGroup iGrp in Def.Groups)
            {
                if (iGrp.Name == GroupName)
                {
                    Group = iGrp;
                    break;
                }
            }
            if (Group == null)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "No REX group for parameters!:" + Group);
                return false;
            }

            foreach (ExternalDefinition iDef in Group.Definitions)
            {
                foreach (REXParameter ip in this.Parameters)
                {
                    if (GetParameterName(ip.Name).ToLower() == iDef.Name.ToLower())
                    {
                        ip.Id = iDef.GUID;
                    }
                }
            }
            return true;
        }
        private CategorySet GetCategorySet(List<BuiltInCategory> ListCategory)
        {
            // Inserts only categories that exist in the document's settings and allow bound
            // parameters; a listed category that is absent or disallows binding is skipped without
            // notice. Breaking at the first match means list duplicates are inserted once.
            CategorySet Categories = RevitApp.Create.NewCategorySet();
            if (Categories == null)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "Can't create categories!");
                return null;
            }
            Categories.Clear();

            foreach (Category iCat in ActiveDocument.Settings.Categories)
            {
                foreach (BuiltInCategory Category in ListCategory)
                {
                    int CategoryID = (int)Category;
                    if (iCat.Id.IntegerValue == CategoryID)
                    {
                        if (iCat.AllowsBoundParameters == false)
                        {
                            break;
                        }
                        Categories.Insert(iCat);
                        break;
                    }
                }

            }
            return Categories;
        }
        private CategorySet GetCategorySetAll()
        {
            // Every category in the document settings that allows bound parameters. Setup uses it
            // when no category list is given.
            CategorySet Categories = RevitApp.Create.NewCategorySet();
            if (Categories == null)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "Can't create categories!");
                return null;
            }

            foreach (Category iCat in ActiveDocument.Settings.Categories)
            {
                if (iCat.AllowsBoundParameters == false)
                {
                    continue;
                }
                Categories.Insert(iCat);
            }
            return Categories;
        }
        /// <summary>
        /// Same filter applied to one category. The result is empty when the document lacks that
        /// category or it disallows binding.
        /// </summary>
        private CategorySet GetCategorySet(BuiltInCategory Category)
        {
            CategorySet Categories = RevitApp.Create.NewCategorySet();
            if (Categories == null)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "Can't create categories!");
                return null;
            }
            Categories.Clear();

            int CategoryID = (int)Category;

            foreach (Category iCat in ActiveDocument.Settings.Categories)
            {
                if (iCat.Id.IntegerValue == CategoryID)
                {
                    if (iCat.AllowsBoundParameters == false)
                    {
                        break;
                    }
                    Categories.Insert(iCat);
                    break;
                }
            }
            return Categories;
        }
        /// <summary>
        /// Shared parameter file name for a version: "REXParams." + version + ".txt", or
        /// "REXParams.txt" for an empty or null version.
        /// </summary>
        private string PathParameters(string Version)
        {
            String Ret;
            if (Version != "" && Version != null)
            {
                Ret = "REXParams." + Version + ".txt";
            }
            else
            {
                Ret = "REXParams.txt";
            }
            return Ret;
        }
        /// <summary>
        /// Group name inside the file: "Extensions." + version, or "REX" for an empty or null
        /// version. The validation and binding methods look the group up by this exact name.
        /// </summary>
        private string DirGroup(string Version)
        {
            String Ret;
            if (Version != "" && Version != null)
            {
                Ret = "Extensions." + Version;
            }
            else
            {
                Ret = "REX";
            }
            return Ret;
        }
        /// <summary>
        /// Uses the same Parameters == ParametersCurrent test as GetREXParametersFile, so the group
        /// name and the file always belong to the same set.
        /// </summary>
        private string GetREXParameterGroupName()
        {
            if (Parameters == ParametersCurrent)
            {
                return DirGroup(REXConst.ENG_DedicatedVersionName);
            }
            else
            {
                return DirGroup(REXConst.ENG_DedicatedCompatibileVersionName);
            }
        }
        /// <summary>
        /// Captures the non-empty values of every REX parameter on every instance in
        /// InstanceCategory, keyed by integer element id. Elements without any value get no entry.
        /// An error ends the capture and is logged, keeping whatever was cached so far.
        /// </summary>
        private void StoreParametersData()
        {
            if (ActiveDocument == null)
            {
                return;
            }
            int Count = 0;
            try
            {
                IList<Element> ElemList = GetElements();
            
                foreach (Element ie in ElemList)
                {
                    if (ie != null)
                    {
                        // Created here on first use and discarded again by RestoreParametersData.
                        if (UpdateParametersCache == null)
                        {
                            UpdateParametersCache = new Dictionary<int, Dictionary<REXParameter.ParameterType, string>>();
                        }
                        Dictionary<REXParameter.ParameterType, string> DicCache = new Dictionary<REXParameter.ParameterType, string>();
                        for (int i = 0; i < Parameters.Count; i++)
                        {
                            String Value = GetValue(ie, Parameters[i].Type);
                            if (String.IsNullOrEmpty(Value) == false)
                            {
                                DicCache.Add(Parameters[i].Type, Value);
                            }
                        }
                        if (DicCache.Count > 0)
                        {
                            UpdateParametersCache.Add(ie.Id.IntegerValue, DicCache);
                        }
                        Count++;
                    }
                }
            }
            catch (Exception e)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "Error storing parameters data!", e);
            }
            
        }
        /// <summary>
        /// Writes each cached value back by element id and parameter type, skipping elements no
        /// longer found. The cache is then cleared and set to null, so the next rebind starts
        /// fresh.
        /// </summary>
        private void RestoreParametersData()
        {
            try
            {
                if (UpdateParametersCache == null)
                {
                    return;
                }
                if (ActiveDocument == null)
                {
                    return;
                }
                foreach (int ID in UpdateParametersCache.Keys)
                {
                    ElementId ElementId = new ElementId(ID);
                    Element Element = ActiveDocument.get_Element(ElementId);
                    if (Element != null)
                    {
                        Dictionary<REXParameter.ParameterType, string> Cache = UpdateParametersCache[ID];
                        if (Cache != null)
                        {
                            foreach (REXParameter.ParameterType Type in Cache.Keys)
                            {
                                String Value = Cache[Type];
                                SetValue(Element, Type, ref Value);
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "Error restoring parameters data!", e);
            }
            UpdateParametersCache.Clear();
            UpdateParametersCache = null;
        }
        /// <summary>
        /// Bind required REX Parameters
        /// </summary>
        /// <param name="Categories"></param>
        /// <param name="Def"></param>
        private void BindParameters(CategorySet Categories, DefinitionFile Def)
        {
            // Plain binding without the store, remove and restore cycle.
            BindParameters(Categories, Def, false);
        }
        /// <summary>
        /// Bind required REX Parameters
        /// </summary>
        /// <param name="Categories"></param>
        /// <param name="Def"></param>
        private void BindParameters(CategorySet Categories, DefinitionFile Def, bool Rebind)
        {
            // Binds every definition in the REX group to the category set as an instance binding.
            // With Rebind, values are cached first, each definition's binding is removed and
            // inserted again, and the values are written back. SaveParametersVersion then records
            // the version.
            DefinitionGroup Group = null;
            string GroupName = GetREXParameterGroupName();
            foreach (DefinitionGroup iGrp in Def.Groups)
            {
                if (iGrp.Name == GroupName)
                {
                    Group = iGrp;
                    break;
                }
            }
            if (Group == null)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "No REX group for parameters!:" + Group);
                return;
            }
            // The hooks receive Size - 1 as the length, while OnStepBinding is called once per
            // definition. For example, 8 definitions give OnStartBinding(7) followed by eight
            // steps.
            OnStartBinding(Group.Definitions.Size-1);
            try
            {
                if (Rebind)
                {
                    StoreParametersData();
                }
                BindingMap Bindings = ActiveDocument.ParameterBindings;
                if (Bindings != null)
                {
                    // One InstanceBinding over the whole category set is shared by every
                    // definition.
                    InstanceBinding DefBinding = RevitApp.Create.NewInstanceBinding(Categories);
                    if (DefBinding != null)
                    {
                        
                        foreach (ExternalDefinition Def1 in Group.Definitions)
                        {
                            OnStepBinding();
                            if (Rebind)
                            {
                                Bindings.Remove(Def1);
                            }
                            Definition Definition = Def1 as Definition;
                            if (Definition != null)
                            {
                                try
                                {
                                    // A failed Insert is logged, and the loop moves on to the next
                                    // definition.
                                    Bindings.Insert(Definition, DefBinding);
                                }
                                catch (Exception e)
                                {
                                    REXLogger.Log(REXLogger.Level.ERROR, "Error binding parameter!:" + Def1.Name, e);
                                }
                                if (Definition.Name == "")
                                {
                                    REXLogger.Log(REXLogger.Level.ERROR, "Error binding parameter!:" + Def1.Name);
                                }
                            }
                            else
                            {
                                REXLogger.Log(REXLogger.Level.ERROR, "Error binding parameter! Null definition.");
                            }
                        }
                    }
                }
                // Restoring runs only after all definitions are rebound, so the cached values land
                // on the new bindings.
                if (Rebind)
                {
                    RestoreParametersData();
                }
                SaveParametersVersion();
            }
            catch (Exception e)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "Error binding parameters!", e);
            }
            // Runs whenever OnStartBinding ran, including after a caught exception, so a progress
            // display opened by the hooks is closed.
            OnEndBinding();
        }
        /// <summary>
        /// Remove required REX Parameters
        /// </summary>
        /// <param name="Categories"></param>
        /// <param name="Def"></param>
        private void RemoveParametersBinding(CategorySet Categories, DefinitionFile Def)
        {
            // Removes the binding of every definition in the REX group from the document's binding
            // map, reporting progress through the same hooks as BindParameters.
            DefinitionGroup Group = null;
            string GroupName = GetREXParameterGroupName();
            foreach (DefinitionGroup iGrp in Def.Groups)
            {
                if (iGrp.Name == GroupName)
                {
                    Group = iGrp;
                    break;
                }
            }
            if (Group == null)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "No REX group for parameters!:" + Group);
                return;
            }
            OnStartBinding(Group.Definitions.Size - 1);
            
            try
            {
                
                BindingMap Bindings = ActiveDocument.ParameterBindings;
                if (Bindings != null)
                {
                    InstanceBinding DefBinding = RevitApp.Create.NewInstanceBinding(Categories);
                    if (DefBinding != null)
                    {
                        foreach (ExternalDefinition Def1 in Group.Definitions)
                        {
                            OnStepBinding();
                            // Each definition is removed in turn; an exception ends the loop and
                            // is logged below, leaving any later definitions still bound.
                            Bindings.Remove(Def1);
                        }
                    }
                }
                
            }
            catch (Exception e)
            {
                REXLogger.Log(REXLogger.Level.ERROR, "Error removing parameters!", e);
            }
            OnEndBinding();
        }

        /// <summary>
        /// 바인딩 시작
        /// </summary>
        /// <param name="Length"></param>
        public virtual void OnStartBinding(int Length)
        {
        }
        /// <summary>
        /// 바인딩 진행
        /// </summary>
        public virtual void OnStepBinding()
        {
        }
        /// <summary>
        /// 바인딩 끝
        /// </summary>
        public virtual void OnEndBinding()
        {
        }
        #endregion
    }
}
