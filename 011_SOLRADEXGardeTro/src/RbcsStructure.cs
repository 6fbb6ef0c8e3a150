/*
 * Base class for a structure definition. Subclasses register typed parameters and bolt parameter
 * sets in two collections and override the virtual hooks for naming, generating, the command line,
 * updating and saving or loading. The base versions of those hooks do nothing or return a fixed
 * default: "NONE", false or null. The constructor picks up the shared command and processor before
 * it calls InitParameters. Bolt loading pairs bolt parameter sets with bolts by position, taking
 * the bolts either from the connection or from a supplied list.
 */
using System;

namespace SOLRADEX.GardeTro;

public abstract class RbcsStructure : ICloneable
{
	protected RbcsSOLRADEXCommand SOLRADEXCommand;

	protected RBCSParts.RbcsSOLRADEXProcessor SOLRADEXProcessor;

	private int objectId;

	/// <summary>
	/// Protected so subclasses can read the list directly, while new parameters are normally added
	/// through the AddRbcsParameter overloads.
	/// </summary>
	protected RbcsCollection<RbcsParameter> mParametersCol = new RbcsCollection<RbcsParameter>();

	private RbcsCollection<RbcsBoltParameters> mBoltParametersCol = new RbcsCollection<RbcsBoltParameters>();

	public RbcsCollection<RbcsParameter> Parameters => mParametersCol;

	public RbcsCollection<RbcsBoltParameters> BoltParameters => mBoltParametersCol;

	public virtual int ObjectID
	{
		get
		{
			return objectId;
		}
		set
		{
			objectId = value;
		}
	}

	public RbcsStructure()
	{
		// These are assigned before InitParameters, so an override of InitParameters can already
		// use them. C# runs a subclass's field initializers before this constructor but its
		// constructor body only after it, so the override must not depend on that body.
		SOLRADEXCommand = GardeTro.SOLRADEXCommand;
		SOLRADEXProcessor = GardeTro.SOLRADEXProcessor;
		InitParameters();
	}

	public virtual string Name()
	{
		return "NONE";
	}

	public virtual bool PreGenerate()
	{
		return false;
	}

	public virtual void InitParameters()
	{
	}

	public virtual void SetDefaultParameters()
	{
	}

	public virtual void ReCalcParameters()
	{
	}

	public virtual void SetExtraControls()
	{
	}

	public virtual void Generate()
	{
	}

	public virtual bool CommandLine(bool isModify)
	{
		return false;
	}

	public virtual void Update(bool ToCad)
	{
	}

	public virtual void SaveParameters()
	{
	}

	public virtual void SaveParameters(int ID)
	{
	}

	public virtual void LoadParameters()
	{
	}

	public virtual void LoadParameters(int ID)
	{
	}

	public virtual void SetCloneId(int ID)
	{
	}

	public virtual void SetValidConnection()
	{
	}

	public virtual RbcsConnection Conn()
	{
		return null;
	}

	/// <summary>
	/// Appends the new parameter and returns it so the subclass can keep a typed reference. idx
	/// goes to the parameter's constructor and does not choose a position in the collection.
	/// </summary>
	protected RbcsParameter AddRbcsParameter(int idx, RbcsParameterType ptype)
	{
		RbcsParameter rbcsParameter = new RbcsParameter(idx, ptype);
		mParametersCol.Add(rbcsParameter);
		return rbcsParameter;
	}

	protected RbcsBoltParameters AddRbcsBoltParameters(int idx, RbcsParameter Diameter, RbcsParameter Grade)
	{
		RbcsBoltParameters rbcsBoltParameters = new RbcsBoltParameters(idx, Grade, Diameter);
		mBoltParametersCol.Add(rbcsBoltParameters);
		return rbcsBoltParameters;
	}

	protected RbcsParameter AddRbcsParameter(int idx, RbcsParameterType ptype, RbcsParameterComboType ctype)
	{
		RbcsParameter rbcsParameter = new RbcsParameter(idx, ptype, ctype);
		mParametersCol.Add(rbcsParameter);
		return rbcsParameter;
	}

	protected RbcsParameter AddRbcsParameter(int idx, RbcsParameterType ptype, RbcsParameterComboType ctype, int[] ProfileSectionFiltr)
	{
		RbcsParameter rbcsParameter = new RbcsParameter(idx, ptype, ctype, ProfileSectionFiltr);
		mParametersCol.Add(rbcsParameter);
		return rbcsParameter;
	}

	protected RbcsParameter AddRbcsParameter(int idx, RbcsParameterType ptype, RbcsParameterComboType ctype, string FamilyCattegory)
	{
		RbcsParameter rbcsParameter = new RbcsParameter(idx, ptype, ctype, FamilyCattegory);
		mParametersCol.Add(rbcsParameter);
		return rbcsParameter;
	}

	/// <summary>
	/// Clearing here touches only this instance's collections, because Clone gives each copy
	/// collections of its own.
	/// </summary>
	~RbcsStructure()
	{
		mParametersCol.Clear();
		mBoltParametersCol.Clear();
	}

	/// <summary>
	/// MemberwiseClone is shallow; the clone gets its own parameter and bolt parameter
	/// collections holding the same entries as its source.
	/// </summary>
	public virtual object Clone()
	{
		object obj = MemberwiseClone();
		RbcsStructure rbcsStructure = (RbcsStructure)obj;
		// If the collection were not replaced, MemberwiseClone would leave the clone and its
		// source on one collection, and an Add or Clear on either would show in both.
		rbcsStructure.mParametersCol = new RbcsCollection<RbcsParameter>();
		for (int i = 0; i < mParametersCol.Count; i++)
		{
			rbcsStructure.mParametersCol.Add(mParametersCol[i]);
		}
		rbcsStructure.mBoltParametersCol = new RbcsCollection<RbcsBoltParameters>();
		for (int i = 0; i < mBoltParametersCol.Count; i++)
		{
			rbcsStructure.mBoltParametersCol.Add(mBoltParametersCol[i]);
		}
		return obj;
	}

	public void LoadBoltParameters()
	{
		// Conn returns null in the base class, so this overload needs a subclass whose Conn
		// override returns a connection.
		if (Conn().PartCount == 0)
		{
			return;
		}
		// refIndex is passed by ref on every call so the finder can move on through the
		// connection's connectors. The i-th bolt found fills the i-th bolt parameter set. A slot
		// for which no bolt is returned is left unchanged.
		int refIndex = 0;
		for (int i = 0; i < mBoltParametersCol.Count; i++)
		{
			RBCSParts.RbcsBolt rbcsBolt = (RBCSParts.RbcsBolt)Conn().FindNextConnector<RBCSParts.RbcsBolt>(ref refIndex);
			if (rbcsBolt != null)
			{
				mBoltParametersCol[i].BoltLoad(rbcsBolt.IDConnector);
				mBoltParametersCol[i].BoltSave(mBoltParametersCol[i].BoltId);
			}
		}
	}

	/// <summary>
	/// The supplied list is indexed at the same positions as the bolt parameter sets, so it is
	/// expected to hold at least as many entries. Null entries skip their slot.
	/// </summary>
	public void LoadBoltParameters(RbcsCollection<RBCSParts.RbcsBolt> mBoltCol)
	{
		for (int i = 0; i < mBoltParametersCol.Count; i++)
		{
			RBCSParts.RbcsBolt rbcsBolt = mBoltCol[i];
			if (rbcsBolt != null)
			{
				mBoltParametersCol[i].BoltLoad(rbcsBolt.IDConnector);
				mBoltParametersCol[i].BoltSave(mBoltParametersCol[i].BoltId);
			}
		}
	}
}
