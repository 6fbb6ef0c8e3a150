/*
 * Holds one COM object in a COMObject and exposes it as interface T. A derived class activates the
 * object through one of the Create methods, reads it through Object or Interface, and ends with
 * Release.
 */
namespace REX.Common
{
	using PlatformUtilities;
	using ModeDefinitions;
	using App.ComActivation;
	using App.Services;

	public class REXCOMProxyClass<T>
	{
		protected COMObject Obj = new COMObject();

		virtual protected void Create(string x86GUID, string x64GUID)
		{			
			// The class id that matches the process bitness is activated.
			if (PlatformHelper.GetPlatformBitness() == ModeHolder.ModeKind.REXBit_x64)
			{
				Obj.CreateClassId(x64GUID);
			}
			else
			{
				Obj.CreateClassId(x86GUID);
			}
		}
		/// <summary>
		/// On 64-bit, the single id is activated through ComActivator instead of by class id.
		/// </summary>
		virtual protected void Create(string x86GUID)
		{
			if (PlatformHelper.GetPlatformBitness() == ModeHolder.ModeKind.REXBit_x64)
			{
				Obj.Object = ComActivator.CreateByClsid(x86GUID);				
			}
			else
			{
				Obj.CreateClassId(x86GUID);
			}
		}
		virtual protected void CreateAsServer(string GUID)
		{
			Obj.Object = ServiceGateway.GetRawValue(GUID);
		}
		public object Object
		{
			get { return Obj.Object; }
		}
		public T Interface
		{
			// A direct cast: it throws InvalidCastException when the object does not implement T.
			get { return (T)Obj.Object;	}
		}
		virtual public void Release()
		{
			Obj.Release();			
		}
	}
}
