/*
 * Parameter editor for column mount types. When a value is set, it casts the context handler to
 * the column rebar extension, fetches mount parameters filtered by the two strings and reloads the
 * grid with them. The dialog title comes from a resource string.
 */
using System.Collections.Generic;
using PropertyGridExtensions;
using ParameterEditing;
using REX.Common;
using REX.Common.Revit.Concrete;
namespace ColumnMounts
{
    internal class MountParamsCommand : ParameterEditor
    {

        internal MountParamsCommand(CustomPropertyGrid grid, REXExtension ext)
            : base(grid, ext)
        {
        }
        #region Constructors 

        static MountParamsCommand()
        {
        }
        #region Overrides 

        internal override void SetParameterValue(string a, string b)
        {
            RebarExport.ColumnRebarExtension c = GetExtensionContext().GetContextHandler() as RebarExport.ColumnRebarExtension;
            List<MountParam> d = c.GetMountParamsWithFilter(a, b);
            LoadParameters(d);
        }

        protected override string GetTitle()
        {
            return REX.DReinfColumn.Resources.Strings.Texts.MountTypeDlg();
        }

        #endregion

        #endregion
    }

}
