using System;
using System.Collections.Generic;
using Autodesk.Revit.UI;

namespace REX.Common.Parameters
{
    /// <summary>
    /// Contract for storing extension data on host elements. TApplication is the host application
    /// type and TElement its element type. SetValue and GetValue carry the payload as text in
    /// element parameters.
    /// </summary>
    public abstract class REXAbstractParameters<TApplication, TElement>
    {
        #region Constructors

        protected REXAbstractParameters()
        {
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Setup the parameters members and parameter system.
        /// </summary>
        /// <param name="App">Pointer to the Revit API.</param>
        /// <param name="GetExtensionName">Delegate returning the extension name.</param>
        /// <returns>True if the setting was successful, otherwise false.</returns>
        public abstract bool Setup(TApplication App, DelegateGetExtensionName GetExtensionName);

        /// <summary>
        /// Exists the managed application.
        /// </summary>
        /// <param name="App">Pointer to the Revit API.</param>
        /// <returns>True if the AP was not set otherwise false.</returns>
        public abstract bool Exists(TApplication App);

        /// <summary>
        /// Determine if the parameter save system is valid.
        /// </summary>
        /// <returns>True if the parameter save system is valid otherwise false.</returns>
        public abstract bool Valid();

        /// <summary>
        /// Determine if the parameter can contains extension data.
        /// </summary>
        /// <param name="Element">Element to determine.</param>
        /// <param name="ParameterType">Parameter type.</param>
        /// <returns>True if the element can contain extension data otherwise false.</returns>
        public abstract bool ValidParameter(TElement Element, REXParameter.ParameterType ParameterType);

        /// <summary>
        /// Get the document element.
        /// </summary>
        /// <returns>The revit document element.</returns>
        public abstract TElement GetProjectElement();

        /// <summary>
        /// Get element.
        /// </summary>
        /// <param name="Id">Element id.</param>
        /// <returns>Element.</returns>
        public abstract TElement GetElement(Int32 Id);

        /// <summary>
        /// Get element id.
        /// </summary>
        /// <param name="Element">Element.</param>
        /// <returns>Element id.</returns>
        public abstract Int32 GetElementId(TElement Element);

        /// <summary>
        /// Selection dialog opened is determined if user has some element selected.
        /// If user doesn't have some element selected selection mode is determined
        /// from parameter sets. If there are not selected element or recognized mode
        /// this function return false.
        /// </summary>
        /// <returns>True if the selected method is Multiselection. Otherwise false</returns>
        public abstract bool Multiselection();

        /// <summary>
        /// Opened dialog is based on selected option (alternative to the predefined multiselection)
        /// </summary> 
        /// <param name="HostsOnly">Multiple hosts only selected.</param>
        public abstract bool Multiselection(bool HostsOnly);

        /// <summary>
        /// No selection method it is for nothing selected model.
        /// </summary>
        /// <returns>True if the selected method is NoSelection. Otherwise false</returns>
        public abstract bool NoSelection();

        /// <summary>
        /// Determine if there is some element selected else som last element is selected.
        /// </summary>
        /// <param name="Element">Element to determine.</param>
        /// <returns>True if an extension data was recognized otherwise false.</returns>
        public abstract bool IsExtensionsData(TElement Element);

        /// <summary>
        /// The method look up the extension data idx from the selection. For original host all host counterpart was checked. 
        /// For all dependent elements was checked if there are some extension (only if host data are not exist) and
        /// the extension name and all dependent element was stored.
        /// </summary>
        /// <returns>If the extension data was determined the extension name is returned otherwise empty string is returned.</returns>
        public abstract String GetExtensionIdFromSelection();
        /// <summary>
        /// The method look up the extension data idx from the selection. For original host all host counterpart was checked. 
        /// For all dependent elements was checked if there are some extension (only if host data are not exist) and
        /// the extension name and all dependent element was stored.
        /// </summary>
        /// <param name="HostElementRet">If the extension was determined the host element was stored otherwise the Host element was not changed.</param>
        /// <returns>If the extension data was determined the extension name is returned otherwise empty string is returned.</returns>
        public abstract String GetExtensionIdFromSelection(ref TElement HostElementRet);

        /// <summary>
        /// The method look up the extension data idx for an element.
        /// </summary>
        /// <param name="Element">Element to determine.</param>
        /// <param name="HostElementRet">If the extension data was determined the host element was stored otherwise the Host element was not changed.</param>
        /// <returns>If the extension data was determined, the extension name is returned otherwise empty string is returned.</returns>
        public abstract String GetExtensionIdFromElement(TElement Element, ref TElement HostElementRet);

        /// <summary>
        /// The method look up the extension data idx for an element.
        /// </summary>
        /// <param name="Element">Element to determine.</param>
        /// <param name="HostElementRet">If the extension data was determined the host element was stored otherwise the Host element was not changed.</param>
        /// <param name="RecognizeHost">If host element should be, or not should be recognized.</param>
        /// <returns>If the extension data was determined, the extension name is returned otherwise empty string is returned.</returns>
        public abstract String GetExtensionIdFromElement(TElement Element, ref TElement HostElementRet, Boolean RecognizeHost);

        /// <summary>
        /// The method look up the extension data idx from the selection. For original host all host counterpart was checked. 
        /// For all dependent elements was checked if there are some extension and the extension name and all dependent element was stored.
        /// </summary>
        /// <returns>Array of all identified extension names.</returns>
        public abstract String[] GetExtensionsIdFromSelection();

        /// <summary>
        /// The method look up for all extension data idx from the selection. 
        /// For original host all host counterpart was checked. 
        /// For all dependent elements was checked if there are some extension and the 
        /// extension names and all dependent element was stored.
        /// </summary>
        /// <param name="HostElementsRet">If the extensions for host elements was determined the host elements are stored in to collection.</param>
        /// <returns>If the extension data was determined the list with extension names is returned otherwise empty list is returned.</returns>
        public abstract List<String> GetExtensionsListIdFromSelection(ref List<TElement> HostElementsRet);

        /// <summary>
        /// The method look up the all identified extension data idx for an element.
        /// </summary>
        /// <param name="Element">Element to determine.</param>
        /// <param name="HostElementsRet">If the extension data was determined the host element was stored otherwise 
        /// the Host element was not changed.</param>
        /// <returns>If the extension data was determined, the list with extension names 
        /// is returned otherwise empty list is returned.</returns>
        public abstract List<String> GetExtensionsIdFromElement(TElement Element, ref List<TElement> HostElementsRet);

        /// <summary>
        /// The method look up the all identified extension data idx for an element.
        /// </summary>
        /// <param name="Element">Element to determine.</param>
        /// <param name="HostElementsRet">If the extension data was determined the host element was stored otherwise 
        /// the Host element was not changed.</param>
        /// <param name="RecognizeHost">If the host should be recognized and included to searching.</param>
        /// <returns>If the extension data was determined, the list with extension names 
        /// is returned otherwise empty list is returned.</returns>
        public abstract List<String> GetExtensionsIdFromElement(TElement Element, ref List<TElement> HostElementsRet, Boolean RecognizeHost);

        /// <summary>
        /// Set the parameter value.
        /// </summary>
        /// <param name="Element">Element were need to be saved.</param>
        /// <param name="Type">Parameter type.</param>
        /// <param name="Value">String value to be saved.</param>
        /// <returns>True if the save process was successful, otherwise false.</returns>
        public abstract Boolean SetValue(TElement Element, REXParameter.ParameterType Type, ref String Value);

        /// <summary>
        /// Get the parameter value.
        /// </summary>
        /// <param name="Element">Element were need to be loaded.</param>
        /// <param name="Type">Parameter type.</param>
        /// <returns>String value identified in the parameter. Null if the parameter does not exist.</returns>
        public abstract String GetValue(TElement Element, REXParameter.ParameterType Type);

        #endregion Methods
    }
}
