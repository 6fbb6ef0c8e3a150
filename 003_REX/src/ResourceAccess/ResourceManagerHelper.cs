/*
 * Hands out one shared resource manager for localized strings. The first LoadResources call
 * creates it with the given name and language, falling back to language 1 if loading fails. Every
 * later call returns that same manager, whatever its arguments.
 */
using System.Reflection;
using System.Runtime.InteropServices;
using Autodesk.Common.AResourcesControl;

namespace ResourceAccess
{
    [ComVisible(false)]
    class ResourceManagerHelper
    {
        #region Classes

        // Загружаемые ресурсы 
        private static Manager _mgr;
		#endregion

		#region Members

		private static	Assembly	_exe;
	
		public static Manager	GetDefaultResources()
		{
			return LoadResources		("res"		, 1);
		}

		public static Manager	GetResources	( long lang )
		{
			return LoadResources		("res"		, lang);
		}
		public static Manager	LoadResources	( string resName, long lang)
		{
			if (object.ReferenceEquals(_mgr, null))
			{
				_mgr		= new Manager(ResourceAssembly, lang, resName);
				if (!_mgr.Loaded())
				{
					_mgr.Language = 1L;
					_mgr.Load();
				}
			}
			return _mgr;
		}
		public	static	Assembly	ResourceAssembly
		{
			get
			{
				// Until an assembly is set, resources come from the assembly running this code.
				if (_exe == null)
					return Assembly.GetExecutingAssembly();
				return _exe;
			}
			set
			{
				_exe = value;
			}
		}

		#endregion
    }
}
