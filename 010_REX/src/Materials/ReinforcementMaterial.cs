/*
 * Reinforcement material record that adds seven numeric properties to the base record and compares
 * them with a tolerance. The default constructor resets everything and sets the base Poisson ratio
 * to 0.3 through the base setter, which leaves the field named PoissonRatio at zero. The copy
 * constructor copies both of them. Equality first defers to the base record's operator, then
 * checks each added field.
 */
using System;

namespace Materials
{
	internal class ReinforcementMaterial : Materials.MaterialRecord
	{
		public double Damping;

		public double Viscosity;

		public double Conductivity;

		public double ElasticModulus;

		public double ThermalExpansion;

		public double Hardness;

		public double PoissonRatio;

		public ReinforcementMaterial()
		{
			Reset();
			MaterialType = App.Families.FamilyKind.Language;
			Damping = 0.0;
			Viscosity = 0.0;
			Conductivity = 0.0;
			ElasticModulus = 0.0;
			ThermalExpansion = 0.0;
			Hardness = 0.0;
			PoissonRatio = 0.0;
			SetPoissonRatio(0.3);
		}

		public ReinforcementMaterial(ReinforcementMaterial Material)
		{
			// A null argument skips Reset and the MaterialType assignment, leaving only what field
			// defaults and the base constructor set.
			if (null != Material)
			{
				Conductivity = Material.Conductivity;
				ElasticModulus = Material.ElasticModulus;
				ThermalExpansion = Material.ThermalExpansion;
				SetName(Material.GetName());
				SetPoissonRatio(Material.GetPoissonRatio());
				Viscosity = Material.Viscosity;
				Hardness = Material.Hardness;
				PoissonRatio = Material.PoissonRatio;
				SetThermalExpansion(Material.GetThermalExpansion());
				MaterialType = Material.GetMaterialType();
				SetDensity(Material.GetDensity());
				Damping = Material.Damping;
			}
		}

		public override void Reset()
		{
			base.Reset();
			Damping = 0.0;
			Viscosity = 0.0;
			Conductivity = 0.0;
			ElasticModulus = 0.0;
			ThermalExpansion = 0.0;
			Hardness = 0.0;
			PoissonRatio = 0.0;
		}

		/// <summary>
		/// Both null gives true and exactly one null gives false. With two objects, each added
		/// field may differ by up to 1E-05: Damping 0.10000 and 0.100008 compare equal, but 0.10000
		/// and 0.10002 do not.
		/// </summary>
		public static bool operator ==(ReinforcementMaterial left, ReinforcementMaterial right)
		{
			if ((object)left != null && (object)right != null)
			{
				// The casts select the base type's inequality instead of recursing into this
				// operator.
				if ((Materials.MaterialRecord)left != (Materials.MaterialRecord)right)
				{
					return false;
				}
				if (Math.Abs(left.Damping - right.Damping) > 1E-05)
				{
					return false;
				}
				if (Math.Abs(left.Viscosity - right.Viscosity) > 1E-05)
				{
					return false;
				}
				if (Math.Abs(left.Conductivity - right.Conductivity) > 1E-05)
				{
					return false;
				}
				if (Math.Abs(left.ElasticModulus - right.ElasticModulus) > 1E-05)
				{
					return false;
				}
				if (Math.Abs(left.ThermalExpansion - right.ThermalExpansion) > 1E-05)
				{
					return false;
				}
				if (Math.Abs(left.Hardness - right.Hardness) > 1E-05)
				{
					return false;
				}
				if (Math.Abs(left.PoissonRatio - right.PoissonRatio) > 1E-05)
				{
					return false;
				}
			}
			if ((object)left == null && (object)right != null)
			{
				return false;
			}
			if ((object)left != null && (object)right == null)
			{
				return false;
			}
			return true;
		}

		public static bool operator !=(ReinforcementMaterial left, ReinforcementMaterial right)
		{
			// Reuses the overloaded == above, so null handling and tolerance are the same for
			// both.
			if (left == right)
			{
				return false;
			}
			return true;
		}
	}
}
