/*
 * Collects the rebar of a selected column into result rows, finds the columns behind a selection,
 * and asks the user whether to go on when column parameters are missing. It also measures the
 * beams and slabs that adjoin the column and moves added and secondary bars and stirrups into the
 * section's own frame. The measuring methods read only the first entry of ColumnModel and its
 * SpacingLayout analysis. Group 1 of that analysis is treated as the main direction and group 0 as
 * the cross direction. ManagedRebars, PendingRebars, BarCatalog and the extension's data object
 * are shared state that these methods read and fill.
 */
namespace RebarExport
{
	using System;
	using System.Collections.Generic;
	using System.Windows.Forms;

	using Autodesk.Revit.DB;
	using Autodesk.Revit.DB.Structure;

	using REX.Common;
	using REX.Common.Revit.Geometry;
	using REX.DReinfColumn.Resources.Strings;

	using App.Dialogs;
	using App.Levels;
	using ColumnReinforcement.Calculation;
	using ReinforcedColumn;
	using Sections;
	using Stirrups;
	using ColumnReinforcement;

	using ParameterState = REX.Common.REXParameter.ParameterState;

	/// <summary>
	/// Генератор арматуры для колонны.
	/// </summary>
	internal partial class ColumnRebarExtension : REXExtensionObject, IDialogHandler
	{
		/// <summary>
		/// Собирает данные о стержнях, принадлежащих выделенной колонне.
		/// </summary>
		/// <returns></returns>
		public bool PrepareRebarData()
		{
			ColumnReinforcementExtension extension = (ColumnReinforcementExtension)ThisExtension;

			// This check reads the same flag as the one after the rows are written, so
			// PrepareNewElems and UndoWork(false) are always called as a pair around the bar
			// reading.
			if (extension.GetExtensionData().IsExtended())
				BarCatalog.PrepareNewElems();

			// The enumerator field is advanced from its current position, and any item that is not
			// a Rebar is skipped without being tracked.
			while (rebarEnumerator.MoveNext())
			{
				Rebar crRebar = rebarEnumerator.Current as Rebar;
				if (crRebar != null)
					TrackManagedRebar(crRebar);
			}

			// Mismatched bars are removed before any row is written, so the result set lists only
			// the bars still in ManagedRebars.
			RemoveStateMismatches();

			#region Запись данных о созанных элементах в репозиторий

			// Each managed rebar becomes one row. Name, diameter and material are filled only when
			// a bar type resolves, and count and length only when their parameters exist;
			// otherwise those fields keep the BarRecord defaults.
			for (int i0 = 0; i0 < ManagedRebars.Count; i0++)
			{
				ColumnReinforcementData.BarRecord currData = new ColumnReinforcementData.BarRecord();
				currData.RowId = ManagedRebars[i0].RebarShape.RebarStyle.ToString();
				currData.RowSource = ManagedRebars[i0].RebarShape.Name;

				RebarBarType crBarType = REXGeomUtility.GetRebarBarType(ManagedRebars[i0], ActiveDocument);
				if (null != crBarType)
				{
					currData.RowName = crBarType.Name;
					currData.RowDiameter = BarCatalog.GetBarDiameter(crBarType);
					currData.RowGroup = BarCatalog.GetBarMaterialName(crBarType);
				}
				Parameter tmpParam = ManagedRebars[i0].get_Parameter(BuiltInParameter.REBAR_ELEM_QUANTITY_OF_BARS);
				if (null != tmpParam)
					currData.RowCount = tmpParam.AsInteger();

				tmpParam = ManagedRebars[i0].get_Parameter(BuiltInParameter.REBAR_ELEM_LENGTH);
				if (null != tmpParam)
				{
					// The raw parameter double goes through the extension's
					// Units.BaseFromInterface with the length unit kind before it is stored in the
					// row.
					currData.RowLength = ((ColumnReinforcementExtension)ThisExtension).Units.BaseFromInterface(tmpParam.AsDouble(), REXUnits.EnumUnits.Dimensions_Length);
				}

				((ColumnReinforcementExtension)ThisExtension).GetExtensionData().ResultSet.Rows.Add(currData);
			}

			#endregion

			if (extension.GetExtensionData().IsExtended())
				BarCatalog.UndoWork(false);

			// This returns true only when at least one bar is managed, exactly one column entry
			// exists and the UI is enabled. For example, two column entries make GetEntryCount
			// return 2, which clears the arbitrary-layout flag and returns false.
			if (ManagedRebars.Count > 0 && ColumnModel.GetEntryCount() == 1 && !extension.ExtensionContext.Control.NoUI)
			{
				return true;
			}
			else
			{
				extension.SetHasArbitraryLayout(false);
				return false;
			}
		}

		/// <summary>
		/// Возвращает список колонн, связанных с выделенными элементами.
		/// </summary>
		/// <returns>Список колонн.</returns>
		private List<FamilyInstance> GetHostColumns()
		{
			List<FamilyInstance> crosCheckedFams = new List<FamilyInstance>();

			// An empty selection returns before ClearEntries, so in that case the ColumnModel
			// entries are left as they were.
			if (selectedElements.Size == 0)
			{
				return crosCheckedFams;
			}

			ColumnModel.ClearEntries();

			// The branches below are not exclusive. Every FamilyInstance, Group and Rebar is also
			// an Element and reaches the fabric check too, so each add goes through
			// AddUniqueInstance.
			foreach (object i in selectedElements)
			{
				FamilyInstance SelElemFamInst = i as FamilyInstance;
				if (SelElemFamInst != null)
				{
					StructuralType eStructuralType = SelElemFamInst.StructuralType;
					if (SelElemFamInst != null && eStructuralType.Equals(StructuralType.Column))
					{
						AddUniqueInstance(crosCheckedFams, SelElemFamInst);
					}
				}
				if (i is Group)
				{
					Group SelElemGroup = i as Group;
					foreach (Element j in SelElemGroup.Members)
					{
						SelElemFamInst = j as FamilyInstance;
						if (SelElemFamInst != null)
						{
							StructuralType eStructuralType = SelElemFamInst.StructuralType;
							if (SelElemFamInst != null && eStructuralType.Equals(StructuralType.Column))
							{
								AddUniqueInstance(crosCheckedFams, SelElemFamInst);
							}
						}
					}
				}
				// For a selected bar, its host id is looked up in the document. A host that is not
				// a FamilyInstance with the Column structural type is ignored.
				if (i is Rebar)
				{
					Rebar SelElemRebar = i as Rebar;
					ElementId idRebarHost = SelElemRebar.Host.Id;
					FamilyInstance testFamily = ActiveDocument.get_Element(idRebarHost) as FamilyInstance;
					if (testFamily != null)
					{
						StructuralType eStructuralType = testFamily.StructuralType;
						if (eStructuralType.Equals(StructuralType.Column))
						{
							AddUniqueInstance(crosCheckedFams, testFamily);
						}
					}
				}
				if (i is Element)
				{
					Element iElem = i as Element;
					// The category id is cast to BuiltInCategory. For fabric reinforcement,
					// GetHostId returning -1 means there is no host to follow.
					BuiltInCategory bicElem = (BuiltInCategory)(iElem.Category.Id.IntegerValue);
					if (bicElem == BuiltInCategory.OST_FabricReinforcement)
					{
						int i0 = ThisExtension.Revit.Parameters.GetHostId(iElem);
						if (i0 != -1)
						{
							ElementId hostById = new ElementId(i0);

							FamilyInstance host = ActiveDocument.get_Element(hostById) as FamilyInstance;
							if (host != null)
							{
								StructuralType hostStructuralType = host.StructuralType;
								if (hostStructuralType.Equals(StructuralType.Column))
								{
									AddUniqueInstance(crosCheckedFams, host);
								}
							}
						}
					}
				}
			}

			return crosCheckedFams;
		}

		/// <summary>
		/// paramStates is indexed by column entry and must have at least GetEntryCount items.
		/// Missing and Other both count as missing, and the first such entry stops the scan.
		/// </summary>
		private void ConfirmMissingParameters(ParameterState[] paramStates)
		{
			DialogResult dlgResult = DialogResult.Yes;
			ParameterState bestParamState = ParameterState.Ok;

			for (int i = 0; i < ColumnModel.GetEntryCount(); i++)
			{
				if (paramStates[i] == ParameterState.Missing || paramStates[i] == ParameterState.Other)
				{
					bestParamState = ParameterState.Missing;
					break;
				}
			}

			// The question is shown only when there are pending bars and some entry is missing a
			// parameter. If the user answers No, an Info-level error with an empty message is
			// reported; Yes, or no dialog at all, does nothing.
			if (PendingRebars.Count != 0 && bestParamState == ParameterState.Missing)
			{
				dlgResult = MessageBox.Show(ThisExtension.ThisApplication.Context2.Control.Parent, Texts.ErrorReinforcementInfo(), Texts.RexModuleDescription(), MessageBoxButtons.YesNo);
			}

			if (DialogResult.No == dlgResult)
			{
				((ColumnReinforcementExtension)ThisExtension).ReportError("", Autodesk.REX.Common.REXErrorLevel.Info);
			}
		}

		/// <summary>
		/// Вычисляет габариты сечения и примыкающих элементов.
		/// </summary>
		/// <param name="outputParams">Данные сечения.</param>
		/// <param name="offset">Смещение.</param>
		/// <param name="center">Отметка центра.</param>
		/// <param name="beamHeight">Высота примыкающего элемента вдоль основного направления.</param>
		/// <param name="sectionHeight">Высота основного направления.</param>
		/// <param name="crossBeamHeight">Высота примыкающего элемента вдоль поперечного направления.</param>
		/// <param name="crossHeight">Высота поперечного направления.</param>
		private void CalculateSectionBounds(SectionData outputParams, out double offset, out double center, out double beamHeight, out double sectionHeight, out double crossBeamHeight, out double crossHeight)
		{
			offset = 0;
			sectionHeight = 0;
			crossHeight = 0;
			beamHeight = 0;
			crossBeamHeight = 0;

			double maxHeight = 0;

			XYZ parTangent = new XYZ(0, 0, 0);

			REXElement iElem = ColumnModel.GetFirstEntryElement();
			SpacingLayout analysis = ColumnModel.GetFirstAnalysis() as SpacingLayout;

			List<REXElement> allTabs = analysis.GetElements(0);
			List<REXElement> allElems = analysis.GetElements(1);

			// The candidate mid-heights start at the column's own end Z (main) and start Z
			// (cross). A side with no adjoining element therefore falls back to the column end.
			double maxHost = iElem.rvtEndPoint.Z, maxInside = iElem.rvtStartPoint.Z, maxBeamHost = iElem.rvtEndPoint.Z, maxBeamInside = iElem.rvtStartPoint.Z;

			foreach (REXElement currTab in allElems)
			{
				XYZ currTangent = REXGeomUtility.SubXYZ(currTab.rvtEndPoint, currTab.rvtStartPoint);
				currTangent = REXGeomUtility.UnitVector(currTangent);

				// A beam's height is its section depth h, and any other element's height is the Z
				// extent of its box. The same rule is used in every loop here.
				if (currTab.typeElement == REXElementType.Beam)
				{
					maxHeight = ((REX.Common.Geometry.REXSectionParams)currTab.sectionBase).Dimens.h;
				}
				else
				{
					maxHeight = currTab.rvtBox[1].Z - currTab.rvtBox[0].Z;
				}

				double tmpX = Math.Abs(REXGeomUtility.DotProduct(currTangent, new XYZ(1, 0, 0)));
				double tmpY = Math.Abs(REXGeomUtility.DotProduct(currTangent, new XYZ(0, 1, 0)));

				// A main element replaces the current one only when it is taller and runs along
				// global X or Y, meaning its unit direction has |dot| within Tolerance of 1. Its
				// mid Z is taken from its contour box.
				if (sectionHeight < maxHeight)
				{
					if (Math.Abs(tmpX - 1) < Tolerance || Math.Abs(tmpY - 1) < Tolerance)
					{
						sectionHeight = maxHeight;
						parTangent = currTangent;

						Autodesk.Revit.DB.XYZArray currBox = REXGeomUtility.GetBoundaryBox(currTab.sectionBase.rvtContourFaceCoord);

						maxHost = currBox[0].Z + (currBox[1].Z - currBox[0].Z) / 2;
					}
				}

				// Slabs are tracked separately as the tallest slab with the mid Z of its start and
				// end points. A slab can also win the main check above.
				if (currTab.typeElement == REXElementType.Slab && beamHeight < maxHeight)
				{
					beamHeight = maxHeight;
					maxBeamHost = currTab.rvtStartPoint.Z + (currTab.rvtEndPoint.Z - currTab.rvtStartPoint.Z) / 2;
				}
			}

			// parLength is fixed before the cross loop. When no main element was found it is 0,
			// and every taller cross element takes the else branch and replaces parTangent.
			double parLength = REXGeomUtility.GetLength(parTangent);

			foreach (REXElement currTab in allTabs)
			{
				XYZ currTangent = REXGeomUtility.SubXYZ(currTab.rvtEndPoint, currTab.rvtStartPoint);
				currTangent = REXGeomUtility.UnitVector(currTangent);

				if (currTab.typeElement == REXElementType.Beam)
				{
					maxHeight = ((REX.Common.Geometry.REXSectionParams)currTab.sectionBase).Dimens.h;
				}
				else
				{
					maxHeight = currTab.rvtBox[1].Z - currTab.rvtBox[0].Z;
				}

				if (crossHeight < maxHeight)
				{
					double tmpCurrScalar = Math.Abs(REXGeomUtility.DotProduct(currTangent, parTangent));

					// Both branches store the same height and mid Z; only the else branch also
					// replaces parTangent.
					if (0 != parLength && Math.Abs(tmpCurrScalar - 1) < Tolerance)
					{
						crossHeight = maxHeight;
						maxInside = currTab.rvtStartPoint.Z + (currTab.rvtEndPoint.Z - currTab.rvtStartPoint.Z) / 2;
					}
					else
					{
						crossHeight = maxHeight;
						parTangent = currTangent;

						maxInside = currTab.rvtStartPoint.Z + (currTab.rvtEndPoint.Z - currTab.rvtStartPoint.Z) / 2;
					}
				}

				if (currTab.typeElement == REXElementType.Slab && crossBeamHeight < maxHeight)
				{
					crossBeamHeight = maxHeight;
					maxBeamInside = currTab.rvtStartPoint.Z + (currTab.rvtEndPoint.Z - currTab.rvtStartPoint.Z) / 2;
				}
			}

			double maxTanHostZ = maxHost + sectionHeight / 2;
			double maxTanInsideZ = maxInside + crossHeight / 2;
			double maxBeamHostZ = maxBeamHost + beamHeight / 2;
			double maxBeamInsideZ = maxBeamInside + crossBeamHeight / 2;

			// A slab whose top lies below the beam's top by more than Tolerance is dropped by
			// zeroing its height. The subtraction after this then turns the slab top into the slab
			// bottom.
			if (maxBeamHostZ - maxTanHostZ < -Tolerance)
				beamHeight = 0;

			if (maxBeamInsideZ - maxTanInsideZ < -Tolerance)
				crossBeamHeight = 0;

			maxBeamHostZ -= beamHeight;
			maxBeamInsideZ -= crossBeamHeight;

			// The beam is remeasured from its bottom up to the slab bottom. Example: beam mid 10
			// with h 0.5 has its top at 10.25, and slab mid 10.3 with h 0.2 has its bottom at
			// 10.2. The height becomes 0.5 + (10.2 − 10.25) = 0.45, and maxHost goes 10 → 9.75 →
			// 9.975.
			if (sectionHeight != 0 && beamHeight != 0)
			{
				maxHost -= sectionHeight / 2;
				sectionHeight = sectionHeight + (maxBeamHostZ - maxTanHostZ);
				maxHost += sectionHeight / 2;
			}

			if (crossHeight != 0 && crossBeamHeight != 0)
			{
				maxInside -= crossHeight / 2;
				crossHeight = crossHeight + (maxBeamInsideZ - maxTanInsideZ);
				maxInside += crossHeight / 2;
			}

			// When the main direction has no X component, meaning it runs along Y, the first entry
			// element is rebuilt with its basis rotated by π/2. outputParams.StrainValues is
			// written only on this path.
			if (REXGeomUtility.GetLength(parTangent) != 0 && Math.Abs(parTangent.X) < Tolerance)
			{
				REX.Common.Revit.Geometry.TransformRvt tmpTransform = new TransformRvt();

				tmpTransform.Origin = iElem.rvtTransform.Origin;
				tmpTransform.BasisX = REXGeomUtility.TransofrmSinglePtFlat2Global(iElem.rvtTransform.BasisX , 0.5 * Math.PI);
				tmpTransform.BasisY = REXGeomUtility.TransofrmSinglePtFlat2Global(iElem.rvtTransform.BasisY , 0.5 * Math.PI);
				tmpTransform.BasisZ = REXGeomUtility.TransofrmSinglePtFlat2Global(iElem.rvtTransform.BasisZ, 0.5 * Math.PI);

				REXAnalyseElement tmpFullElemAnalyser = new REXAnalyseElement(commandData, true);

				iElem = tmpFullElemAnalyser.TransformElem(iElem, tmpTransform);

				outputParams.StrainValues = iElem.sectionBase.dblContourFaceCoord;
			}

			// offset is the bottom of the main element, or of the slab when there is no main
			// element, minus the top of the cross element or cross slab. Example: main bottom 9.75
			// and cross mid 3 with h 0.4 give 9.75 − 3.2 = 6.55 and center 3.
			if (sectionHeight > Tolerance)
			{
				offset = maxHost - sectionHeight / 2;
			}
			else
			{
				offset = maxBeamHost - beamHeight / 2;
			}

			if (crossHeight > Tolerance)
			{
				offset = offset - (maxInside + crossHeight / 2);
				center = maxInside;
			}
			else
			{
				offset = offset - (maxBeamInside + crossBeamHeight / 2);
				center = maxBeamInside;
			}
		}

		/// <summary>
		/// Вычисляет габариты колонны.
		/// </summary>
		/// <param name="columnHeight">Высота колонны.</param>
		/// <param name="beamHeight">Высота примыкающих элементов.</param>
		/// <param name="mainHeight">Высота элементов основного направления.</param>
		private void CalculateBoundingDimensions(out double columnHeight, out double beamHeight, out double mainHeight)
		{
			columnHeight = 0;
			mainHeight = 0;
			beamHeight = 0;

			double crossHeight = 0;
			double crossBeamHeight = 0;
			double maxHeight = 0;

			XYZ parTangent = new XYZ(0, 0, 0);

			// If validation fails, all three outputs stay 0.
			if (!ColumnModel.Validate(true, LevelFlags.Low | LevelFlags.Medium | LevelFlags.High))
			{
				return;
			}

			REXElement iElem = ColumnModel.GetFirstEntryElement();
			SpacingLayout analysis = ColumnModel.GetFirstAnalysis() as SpacingLayout;

			List<REXElement> allTabs = analysis.GetElements(0);
			List<REXElement> allElems = analysis.GetElements(1);

			double maxHost = iElem.rvtEndPoint.Z, maxInside = iElem.rvtStartPoint.Z, maxBeamHost = iElem.rvtEndPoint.Z, maxBeamInside = iElem.rvtStartPoint.Z;

			double startZ = maxInside;
			double endZ = maxHost;

			double tmpZ = 0;

			// The minimum Z bounds start at endZ + 1 and the maximum bounds at startZ. Until an
			// element is recorded, max − min is startZ − endZ − 1, which is not positive whenever
			// endZ ≥ startZ − 1, so that range counts as absent.
			double minMainZ = endZ + 1, maxMainZ = startZ, minBeamZ = endZ + 1, maxBeamZ = startZ;

			foreach (REXElement currTab in allElems)
			{
				XYZ currTangent = REXGeomUtility.SubXYZ(currTab.rvtEndPoint, currTab.rvtStartPoint);
				currTangent = REXGeomUtility.UnitVector(currTangent);

				if (currTab.typeElement == REXElementType.Beam)
				{
					maxHeight = ((REX.Common.Geometry.REXSectionParams)currTab.sectionBase).Dimens.h;
				}
				else
				{
					maxHeight = currTab.rvtBox[1].Z - currTab.rvtBox[0].Z;
				}

				double tmpX1 = Math.Abs(REXGeomUtility.DotProduct(currTangent, new XYZ(1, 0, 0)));
				double tmpY1 = Math.Abs(REXGeomUtility.DotProduct(currTangent, new XYZ(0, 1, 0)));

				// This is the same main-direction choice as in CalculateSectionBounds, but it also
				// widens the main Z range with the winner's box bottom and top.
				if (mainHeight < maxHeight)
				{
					if (Math.Abs(tmpX1 - 1) < Tolerance || Math.Abs(tmpY1 - 1) < Tolerance)
					{
						mainHeight = maxHeight;
						parTangent = currTangent;

						Autodesk.Revit.DB.XYZArray currBox = REXGeomUtility.GetBoundaryBox(currTab.sectionBase.rvtContourFaceCoord);

						maxHost = currBox[0].Z + (currBox[1].Z - currBox[0].Z) / 2;

						tmpZ = currTab.rvtBox[0].Z;

						if (tmpZ < minMainZ)
						{
							minMainZ = tmpZ;
						}

						tmpZ = currTab.rvtBox[1].Z;

						if (tmpZ > maxMainZ)
						{
							maxMainZ = tmpZ;
						}
					}
				}

				// Each new tallest slab widens the slab Z range. A shorter slab that appears later
				// does not widen it.
				if (currTab.typeElement == REXElementType.Slab && beamHeight < maxHeight)
				{
					beamHeight = maxHeight;
					maxBeamHost = currTab.rvtStartPoint.Z + (currTab.rvtEndPoint.Z - currTab.rvtStartPoint.Z) / 2;

					tmpZ = currTab.rvtBox[0].Z;

					if (tmpZ < minBeamZ)
					{
						minBeamZ = tmpZ;
					}

					tmpZ = currTab.rvtBox[1].Z;

					if (tmpZ > maxBeamZ)
					{
						maxBeamZ = tmpZ;
					}
				}
			}

			double parLength = REXGeomUtility.GetLength(parTangent);

			foreach (REXElement currTab in allTabs)
			{
				XYZ currTangent = REXGeomUtility.SubXYZ(currTab.rvtEndPoint, currTab.rvtStartPoint);
				currTangent = REXGeomUtility.UnitVector(currTangent);

				if (currTab.typeElement == REXElementType.Beam)
				{
					maxHeight = ((REX.Common.Geometry.REXSectionParams)currTab.sectionBase).Dimens.h;
				}
				else
				{
					maxHeight = currTab.rvtBox[1].Z - currTab.rvtBox[0].Z;
				}

				if (crossHeight < maxHeight)
				{
					double currScalar = Math.Abs(REXGeomUtility.DotProduct(currTangent, parTangent));

					if (0 != parLength && Math.Abs(currScalar - 1) < Tolerance)
					{
						crossHeight = maxHeight;
						maxInside = currTab.rvtStartPoint.Z + (currTab.rvtEndPoint.Z - currTab.rvtStartPoint.Z) / 2;
					}
					else
					{
						crossHeight = maxHeight;
						parTangent = currTangent;

						maxInside = currTab.rvtStartPoint.Z + (currTab.rvtEndPoint.Z - currTab.rvtStartPoint.Z) / 2;
					}
				}

				if (currTab.typeElement == REXElementType.Slab && crossBeamHeight < maxHeight)
				{
					crossBeamHeight = maxHeight;
					maxBeamInside = currTab.rvtStartPoint.Z + (currTab.rvtEndPoint.Z - currTab.rvtStartPoint.Z) / 2;
				}
			}

			// This adjustment repeats the beam-to-slab logic of CalculateSectionBounds for main
			// and cross elements.
			double maxTanHostZ = maxHost + mainHeight / 2;
			double maxTanInsideZ = maxInside + crossHeight / 2;
			double maxBeamHostZ = maxBeamHost + beamHeight / 2;
			double maxBeamInsideZ = maxBeamInside + crossBeamHeight / 2;

			if (maxBeamHostZ - maxTanHostZ < -Tolerance)
				beamHeight = 0;

			if (maxBeamInsideZ - maxTanInsideZ < -Tolerance)
				crossBeamHeight = 0;

			maxBeamHostZ -= beamHeight;
			maxBeamInsideZ -= crossBeamHeight;

			if (mainHeight != 0 && beamHeight != 0)
			{
				maxHost -= mainHeight / 2;
				mainHeight = mainHeight + (maxBeamHostZ - maxTanHostZ);
				maxHost += mainHeight / 2;
			}

			if (crossHeight != 0 && crossBeamHeight != 0)
			{
				maxInside -= crossHeight / 2;
				crossHeight += maxBeamInsideZ - maxTanInsideZ;
				maxInside += crossHeight / 2;
			}

			if (mainHeight > Tolerance)
			{
				columnHeight = maxHost - mainHeight / 2;
			}
			else
			{
				columnHeight = maxBeamHost - beamHeight / 2;
			}

			if (crossHeight > Tolerance)
			{
				columnHeight = columnHeight - (maxInside + crossHeight / 2);
			}
			else
			{
				columnHeight = columnHeight - (maxBeamInside + crossBeamHeight / 2);
			}

			// The top of the column is chosen from the recorded ranges. With a main range only, it
			// is the main maximum. With both ranges, the column top and the main maximum both
			// become the slab maximum. With a slab range only, it is the slab maximum.
			bool bNotByY = (maxBeamZ - minBeamZ > 0);
			bool bNotByX = (maxMainZ - minMainZ > 0);

			if (bNotByX && !bNotByY)
			{
				if (endZ != maxMainZ)
				{
					endZ = maxMainZ;
				}
			}
			else if (bNotByX && bNotByY)
			{
				if (endZ != maxBeamZ)
				{
					endZ = maxBeamZ;
				}

				if (maxMainZ != maxBeamZ)
				{
					maxMainZ = maxBeamZ;
				}
			}
			else if (bNotByY && endZ != maxBeamZ)
			{
				endZ = maxBeamZ;
			}

			// The flags are recomputed because maxMainZ may have just been raised to the slab
			// maximum.
			bNotByY = (maxBeamZ - minBeamZ > 0);
			bNotByX = (maxMainZ - minMainZ > 0);

			// Example: start 0 and end 3, main box 2.6..3.0 and slab box 2.8..3.1. Both ranges
			// exist, so endZ and maxMainZ become 3.1. The results are column height 3.1, main
			// height 0.5 and beam height 0.3.
			columnHeight = endZ - startZ;

			if (bNotByX)
			{
				mainHeight = maxMainZ - minMainZ;
			}
			else
			{
				mainHeight = 0;
			}

			if (bNotByY)
			{
				beamHeight = maxBeamZ - minBeamZ;
			}
			else
			{
				beamHeight = 0;
			}
		}

		/// <summary>
		/// Переносит стержни и хомуты в локальную систему координат сечения.
		/// </summary>
		/// <param name="section">Данные сечения.</param>
		/// <param name="calculator">Расчет размеров сечения.</param>
		/// <returns>Успешно ли выполнена трансформация.</returns>
		private bool TransformSectionGeometry(SectionData section, ColumnReinforcement.ColumnReinforcementBuilder calculator)
		{
			ColumnReinforcementExtension extension = (ColumnReinforcementExtension)ThisExtension;

			double[] sectionOrigin = new double[3];
			double height = 0;
			double width = 0;
			double flangeHeight = 0;
			double extraDim = 0;
			double flangeWidth = 0;
			double[] axisX = new double[3];
			double[] axisY = new double[3];

			bool result = false;

			try
			{
				// box[0..2] and box[3..5] are used as opposite corners of the section contour, so
				// box[3] − box[0] is the width and box[4] − box[1] is the height.
				double[] box = REX.Common.Geometry.REXGeomUtilityBase.GetBoundaryBox(section.StrainValues);

				switch (section.SectionType)
				{
					// For T and L sections the sizes and axes come from the builder, and each axis
					// is rotated to (z, x, y). This lets the origin formula read the X axis at
					// index 1 and the Y axis at index 2, as in the rectangular case.
					case REX.Common.Geometry.REXSectionType.TSection:
						calculator.GetSectionDimensions(out width, out height, out flangeWidth, out flangeHeight, out axisX, out axisY, out sectionOrigin);
						axisX = new double[] { axisX[2], axisX[0], axisX[1] };
						axisY = new double[] { axisY[2], axisY[0], axisY[1] };
						break;
					case REX.Common.Geometry.REXSectionType.LSection:
						calculator.GetLayoutDimensions(out width, out height, out flangeWidth, out flangeHeight, out extraDim, out axisX, out axisY, out sectionOrigin);
						axisX = new double[] { axisX[2], axisX[0], axisX[1] };
						axisY = new double[] { axisY[2], axisY[0], axisY[1] };
						break;
					// Rectangular and circular sections take their size from the contour box and
					// use fixed axes.
					case REX.Common.Geometry.REXSectionType.Rectangular:
						height = Math.Abs(box[4] - box[1]);
						width = Math.Abs(box[3] - box[0]);
						axisX = new double[] { 0, 1, 0 };
						axisY = new double[] { 0, 0, 1 };
						break;
					case REX.Common.Geometry.REXSectionType.Circular:
						height = Math.Abs(box[4] - box[1]);
						width = Math.Abs(box[3] - box[0]);
						axisX = new double[] { 0, 1, 0 };
						axisY = new double[] { 0, 0, 1 };
						break;
				}

				axisX = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(axisX);
				axisY = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(axisY);

				REX.Common.Geometry.TransformDbl transform = new REX.Common.Geometry.TransformDbl();
				// The origin is set to half the size minus the box centre along each axis.
				// Example: box X from 2 to 6 gives width 4 and centre 4, so origin X is −2, the
				// shift that moves the centre 4 to 2, half the width.
				transform.Origin = new double[] { 0.5 * width - 0.5 * (box[0] + box[3]) * axisX[1], 0.5 * height - 0.5 * (box[1] + box[4]) * axisY[2], 0 };

				// The same transform is applied in turn to added bars, extra bars and stirrups,
				// then to the secondary bars and stirrups.
				ColumnReinforcementData.AddedReinforcement addedBars = extension.GetExtensionData().AddedBars;
				foreach (RebarBars.RebarBar bar in addedBars.Bars())
				{
					bar.Transform(transform);
				}
				foreach (RebarBars.RebarBar bar in addedBars.ExtraBars())
				{
					bar.Transform(transform);
				}
				foreach (StirrupShape stirrup in addedBars.Stirrups())
				{
					stirrup.Transform(transform);
				}

				ColumnReinforcementData.ReinforcementSet secondaryReinf = extension.GetExtensionData().SecondaryReinf;
				foreach (RebarBars.RebarBar bar in secondaryReinf.Bars())
				{
					bar.Transform(transform);
				}
				foreach (StirrupShape stirrup in secondaryReinf.Stirrups())
				{
					stirrup.Transform(transform);
				}

				result = true;
			}
			catch (Exception)
			{
				result = false;
			}

			return result;
		}
	}
}
