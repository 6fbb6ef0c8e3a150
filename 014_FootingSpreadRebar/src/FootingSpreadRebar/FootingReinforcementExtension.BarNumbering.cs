/*
 * Gives each longitudinal and transverse footing bar an index into a shared table of distinct bar
 * definitions, then turns a calculation result into bar sets of the extension's footing data. The
 * two renumbering methods walk the bar lists and build a bar description, either from Revit rebar
 * and hook types or from the family database. They pass it to AddBarFromRevitType or
 * AddBarFromDatabase, which return the index of a matching entry or append a new one. Those add
 * methods keep the rcadBars array and data.Segments in step, growing both by one element and
 * filling the new bar through FillBarFromRevitType or FillBarFromDatabase. TransferResults later
 * reads data.Segments by the stored bar indices to resolve family types, so the segments must
 * already hold an entry for every bar index it meets.
 */
using FootingReinforcement;
using RexExtensions;
namespace FootingSpreadRebar {
    using BarGeometry = FootingReinforcement.BarGeometry;
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Производит заготовку арматуры в фундаменте.
    /// </summary>
    internal partial class FootingReinforcementExtension : REX.Common.REXExtensionObject, IExportCommand {
        /// <summary>
        /// Присваивает стержням номера по типам арматуры Revit.
        /// </summary>
        /// <param name="longitudinalBars">Продольные стержни.</param>
        /// <param name="transverseBars">Поперечные стержни.</param>
        /// <param name="materials">Материалы.</param>
        /// <param name="data">Контейнер объекта программы каркасов.</param>
        /// <param name="rcadBars">Типы стержней.</param>
        private void RenumberBarsByRevitTypes(ref System.Collections.Generic.List<BarGeometry> longitudinalBars, ref System.Collections.Generic.List<HookParametersRecord> transverseBars, ref System.Collections.Generic.List<NamedItem> materials, ref PointGeometryData data, ref Rcad.Common.RCAD_DB_Bar[] rcadBars) {
            // Shape and hook types are reused across iterations. The two segments are reset at the
            // top of each pass, so a bar with zero Size does not inherit the previous bar's hook
            // segments.
            Autodesk.Revit.DB.Structure.RebarBarType barType;
            Autodesk.Revit.DB.Structure.RebarHookType firstHook = null;
            Autodesk.Revit.DB.Structure.RebarHookType secondHook = null;
            // Updated copies collect here and replace the list contents at the end, because a List
            // cannot be changed while it is being enumerated.
            System.Collections.Generic.List<BarGeometry> processedBars = new System.Collections.Generic.List<BarGeometry>();
            System.Collections.Generic.List<HookParametersRecord> processedRecords = new System.Collections.Generic.List<HookParametersRecord>();
            BarBendingShape shape = null;
            Geometry.PolarSegment secondSegment = null;
            Geometry.PolarSegment firstSegment = null;
            foreach (BarGeometry bar in longitudinalBars) {
                secondSegment = null;
                firstSegment = null;
                BarGeometry current = bar;
                string grade = bar.Grade;
                // The grade string selects the material by name. That material is cast to
                // RebarBarData to build a bar item, with the bar diameter used for all three
                // diameter arguments.
                NamedItem material = FindByName(materials, grade);
                BarItem item = new BarItem(bar.Diameter, bar.Diameter, bar.Diameter, (RebarBarData)material);
                string shapeName = LoadDesignDescription(bar.Size, grade);
                string secondLabel = BuildHookAngleLabel(bar.SecondHookAngle);
                string firstLabel = BuildHookAngleLabel(bar.FirstHookAngle);
                shape = new BarBendingShape(shapeName, bar.Size, item);
                // A hook segment is built only for a non-zero Size, since its length is the hook
                // length divided by Size; for example, a hook length of 120 with Size 12 gives a
                // relative length of 10. With Size zero both segments stay null and are passed to
                // GetHookType as null.
                if (bar.Size != 0) {
                    secondSegment = new Geometry.PolarSegment(secondLabel, bar.SecondHookAngle, bar.SecondHookLength / bar.Size);
                }
                if (bar.Size != 0) {
                    firstSegment = new Geometry.PolarSegment(firstLabel, bar.FirstHookAngle, bar.FirstHookLength / bar.Size);
                }
                // The bar type comes from the bending shape and each hook type from its segment,
                // both with the standard rebar style. The returned index is written into the copy
                // so that later steps can look up data.Segments by it.
                barType = Controller.GetBarType(shape);
                secondHook = Controller.GetHookType(secondSegment, Autodesk.Revit.DB.Structure.RebarStyle.Standard);
                firstHook = Controller.GetHookType(firstSegment, Autodesk.Revit.DB.Structure.RebarStyle.Standard);
                current.BarIndex = AddBarFromRevitType(ref data, ref rcadBars, grade, Autodesk.Revit.DB.Structure.RebarStyle.Standard, barType, firstHook, secondHook);
                processedBars.Add(current);
            }
            // Transverse records go through the same steps as the longitudinal bars, using their
            // own grade, Size and hook values.
            foreach (HookParametersRecord record in transverseBars) {
                secondSegment = null;
                firstSegment = null;
                HookParametersRecord current = record;
                string grade = record.Grade;
                NamedItem material = FindByName(materials, grade);
                BarItem item = new BarItem(record.Diameter, record.Diameter, record.Diameter, (RebarBarData)material);
                string shapeName = LoadDesignDescription(record.Size, grade);
                string secondLabel = BuildHookAngleLabel(record.SecondHookAngle);
                string firstLabel = BuildHookAngleLabel(record.FirstHookAngle);
                shape = new BarBendingShape(shapeName, record.Size, item);
                if (record.Size != 0) {
                    secondSegment = new Geometry.PolarSegment(secondLabel, record.SecondHookAngle, record.SecondHookLength / record.Size);
                }
                if (record.Size != 0) {
                    firstSegment = new Geometry.PolarSegment(firstLabel, record.FirstHookAngle, record.FirstHookLength / record.Size);
                }
                barType = Controller.GetBarType(shape);
                secondHook = Controller.GetHookType(secondSegment, Autodesk.Revit.DB.Structure.RebarStyle.Standard);
                firstHook = Controller.GetHookType(firstSegment, Autodesk.Revit.DB.Structure.RebarStyle.Standard);
                current.BarIndex = AddBarFromRevitType(ref data, ref rcadBars, grade, Autodesk.Revit.DB.Structure.RebarStyle.Standard, barType, firstHook, secondHook);
                processedRecords.Add(current);
            }
            // Both lists are emptied and refilled in their original order, so each bar keeps its
            // position in its list and only its BarIndex changes.
            transverseBars.Clear();
            longitudinalBars.Clear();
            foreach (BarGeometry processed in processedBars) {
                longitudinalBars.Add(processed);
            }
            foreach (HookParametersRecord processed in processedRecords) {
                transverseBars.Add(processed);
            }
        }
        /// <summary>
        /// Перераспределяет номера стержней.
        /// </summary>
        /// <param name="longitudinalBars">Продольные стержни.</param>
        /// <param name="transverseBars">Шпильки и хомуты.</param>
        /// <param name="materials">Материалы.</param>
        /// <param name="data">Контейнер объекта программы вязки.</param>
        /// <param name="rcadBars">Типы арматуры от вяжущей программы.</param>
        private void RenumberBarsByDatabase(ref System.Collections.Generic.List<BarGeometry> longitudinalBars, ref System.Collections.Generic.List<HookParametersRecord> transverseBars, ref System.Collections.Generic.List<NamedItem> materials, ref PointGeometryData data, ref Rcad.Common.RCAD_DB_Bar[] rcadBars) {
            // Uses the same two-pass renumbering as RenumberBarsByRevitTypes, but the shape, bar
            // item and hook segments come from the family database instead of Revit types.
            System.Collections.Generic.List<BarGeometry> processedBars = new System.Collections.Generic.List<BarGeometry>();
            System.Collections.Generic.List<HookParametersRecord> processedRecords = new System.Collections.Generic.List<HookParametersRecord>();
            BarBendingShape shape = null;
            BarItem item = null;
            Geometry.PolarSegment firstSegment = null;
            Geometry.PolarSegment secondSegment = null;
            foreach (BarGeometry bar in longitudinalBars) {
                BarGeometry current = bar;
                // The group name is looked up from Size and grade, and then the shape and its bar
                // item are found in that group. The item comes back through the out parameter and
                // is passed on to the add call.
                shape = FindGroupAndBar(FindGroupNameForBar(current.Size, current.Grade), current.Grade, out item);
                firstSegment = CreateHookSegment(current.FirstHookAngle);
                secondSegment = CreateHookSegment(current.SecondHookAngle);
                // The flag false marks a longitudinal bar, so AddBarFromDatabase uses the item's
                // ordinary bend diameter rather than its stirrup bend diameter.
                current.BarIndex = AddBarFromDatabase(ref data, ref rcadBars, false, shape, item, firstSegment, secondSegment);
                processedBars.Add(current);
            }
            foreach (HookParametersRecord record in transverseBars) {
                HookParametersRecord current = record;
                shape = FindGroupAndBar(FindGroupNameForBar(current.Size, current.Grade), current.Grade, out item);
                firstSegment = CreateHookSegment(current.FirstHookAngle);
                secondSegment = CreateHookSegment(current.SecondHookAngle);
                // The flag true marks a transverse bar. It selects the stirrup bend diameter and
                // is also passed on when hook names are resolved.
                current.BarIndex = AddBarFromDatabase(ref data, ref rcadBars, true, shape, item, firstSegment, secondSegment);
                processedRecords.Add(current);
            }
            transverseBars.Clear();
            longitudinalBars.Clear();
            foreach (BarGeometry processed in processedBars) {
                longitudinalBars.Add(processed);
            }
            foreach (HookParametersRecord processed in processedRecords) {
                transverseBars.Add(processed);
            }
        }
        /// <summary>
        /// Applies the same settings to each element index from zero up to the count reported by
        /// ElementCounter. The count is read again on every pass, and a count of zero leaves
        /// everything untouched.
        /// </summary>
        private void ApplyToAllElements(ref ElementSettings settings) {
            int index;
            for (index = 0; index < ElementCounter.GetCount(); index++) {
                ElementCounter.ApplyTo(index, settings);
            }
        }
        /// <summary>
        /// Добавление стержня.
        /// </summary>
        /// <param name="data">Контейнер объекта программы арматуры.</param>
        /// <param name="rcadBars">Стержни.</param>
        /// <param name="material">Обозначение сорта.</param>
        /// <param name="style">Тип заготовки.</param>
        /// <param name="barType">Тип диаметра.</param>
        /// <param name="firstHook">Тип изгиба.</param>
        /// <param name="secondHook">Вторая сторона изгиба скобы.</param>
        /// <returns>Номер нового стержня.</returns>
        private int AddBarFromRevitType(ref PointGeometryData data, ref Rcad.Common.RCAD_DB_Bar[] rcadBars, string material, Autodesk.Revit.DB.Structure.RebarStyle style, Autodesk.Revit.DB.Structure.RebarBarType barType, Autodesk.Revit.DB.Structure.RebarHookType firstHook, Autodesk.Revit.DB.Structure.RebarHookType secondHook) {
            // A grade equal to the resource placeholder text means no material was chosen, so the
            // name is taken from the Revit bar type. If that yields an empty string, the
            // empty-material resource text is used instead.
            if (material == REX.DReinfFootingSpread.Resources.Strings.Texts.FormTypeMaterialNullText()) {
                material = Controller.GetMaterialName(barType);
            }
            if (material == "") {
                material = REX.DReinfFootingSpread.Resources.Strings.Texts.EmptyMaterialText();
            }
            // The hook bend diameter is set equal to the bar bend diameter. Hook angles are
            // converted from radians to whole degrees; for example, π/2 gives 90 and 3π/4 gives
            // 135.
            double diameter = Controller.GetBarDiameter(barType);
            double bendDiameter = Controller.GetBendDiameter(barType, style);
            double hookBendDiameter = bendDiameter;
            int firstAngle = (int)System.Math.Round(Controller.GetHookAngle(firstHook) * 180 / System.Math.PI);
            int secondAngle = (int)System.Math.Round(Controller.GetHookAngle(secondHook) * 180 / System.Math.PI);
            // An existing segment matches when the diameter, both bend diameters and both hook
            // angles agree within 0.00001 and the material names are equal. Its position is
            // returned at once, so identical bars share one index. For example, two bars of the
            // same diameter and grade with 90 and 135 degree hooks both get index 0 when entry 0
            // holds those values.
            int index = -1;
            if (data.Segments != null) {
                for (int existing = 0; existing < data.Segments.Length; existing++) {
                    if (System.Math.Abs(data.Segments[existing].Diameter - diameter) < 0.00001 && System.Math.Abs(data.Segments[existing].BendDiameter - bendDiameter) < 0.00001 && System.Math.Abs(data.Segments[existing].HookBendDiameter - hookBendDiameter) < 0.00001 && System.Math.Abs(data.Segments[existing].FirstHookAngle - firstAngle) < 0.00001 && System.Math.Abs(data.Segments[existing].SecondHookAngle - secondAngle) < 0.00001 && data.Segments[existing].Material == material) {
                        return existing;
                    }
                }
            }
            if (index == -1) {
                // The new index is the current length of rcadBars, or zero when it is null. Both
                // arrays are rebuilt one element longer and the old entries are copied, which
                // relies on data.Segments holding at least as many entries as rcadBars; the add
                // methods grow the two arrays together. For example, with 3 bars stored the new
                // bar gets index 3 and both arrays reach length 4.
                index = rcadBars != null ? rcadBars.Length : 0;
                Rcad.Common.RCAD_DB_Bar[] newBars = new Rcad.Common.RCAD_DB_Bar[index + 1];
                GeometrySegment[] newSegments = new GeometrySegment[index + 1];
                for (int copied = 0; copied < index; copied++) {
                    newBars[copied] = rcadBars[copied];
                    newSegments[copied] = data.Segments[copied];
                }
                // The new segment keeps the Revit bar and hook types next to the values used for
                // matching, so TransferResults can read them back by index.
                newSegments[index].Diameter = diameter;
                newSegments[index].BendDiameter = bendDiameter;
                newSegments[index].HookBendDiameter = hookBendDiameter;
                newSegments[index].Material = material;
                newSegments[index].FirstHook = firstHook;
                newSegments[index].SecondHook = secondHook;
                newSegments[index].BarType = barType;
                newSegments[index].FirstHookAngle = firstAngle;
                newSegments[index].SecondHookAngle = secondAngle;
                // The Rcad bar is filled with the first hook type when there is one and with the
                // second otherwise, so its hook lengths come from a single hook type.
                if (firstHook != null) {
                    FillBarFromRevitType(ref newBars[index], material, style, barType, firstHook);
                } else {
                    FillBarFromRevitType(ref newBars[index], material, style, barType, secondHook);
                }
                // Both references are replaced through ref parameters, so the caller sees the
                // grown arrays.
                rcadBars = newBars;
                data.Segments = newSegments;
            }
            return index;
        }
        /// <summary>
        /// Добавление стержня.
        /// </summary>
        /// <param name="data">Контейнер объекта программы арматуры.</param>
        /// <param name="rcadBars">Стержни.</param>
        /// <param name="isTransverse">Тип стержня.</param>
        /// <param name="shape">Тип диаметра.</param>
        /// <param name="item">Тип заготовки.</param>
        /// <param name="firstSegment">Тип изгиба.</param>
        /// <param name="secondSegment">Вторая сторона изгиба скобы.</param>
        /// <returns>Номер нового стержня.</returns>
        private int AddBarFromDatabase(ref PointGeometryData data, ref Rcad.Common.RCAD_DB_Bar[] rcadBars, bool isTransverse, BarBendingShape shape, BarItem item, Geometry.PolarSegment firstSegment, Geometry.PolarSegment secondSegment) {
            // The diameter comes from the shape. The bend diameter depends on the kind of bar: the
            // item's bend diameter for longitudinal bars and its stirrup bend diameter for
            // transverse ones.
            double diameter = shape.GetDiameter();
            double bendDiameter = 0;
            if (!isTransverse) {
                bendDiameter = item.GetBendDiameter();
            } else {
                bendDiameter = item.GetStirrupBendDiameter();
            }
            double hookBendDiameter = item.GetHookBendDiameter();
            // A missing hook segment counts as an angle of zero, so a bar without hooks matches
            // only entries stored with zero angles.
            int firstAngle = 0;
            if (firstSegment != null) {
                firstAngle = (int)System.Math.Round(firstSegment.GetAngle() * 180 / System.Math.PI);
            }
            int secondAngle = 0;
            if (secondSegment != null) {
                secondAngle = (int)System.Math.Round(secondSegment.GetAngle() * 180 / System.Math.PI);
            }
            // Matching uses the same tolerance and fields as AddBarFromRevitType, comparing
            // against the material name of the bar item.
            int index = -1;
            if (data.Segments != null) {
                for (int existing = 0; existing < data.Segments.Length; existing++) {
                    if (System.Math.Abs(data.Segments[existing].Diameter - diameter) < 0.00001 && System.Math.Abs(data.Segments[existing].BendDiameter - bendDiameter) < 0.00001 && System.Math.Abs(data.Segments[existing].HookBendDiameter - hookBendDiameter) < 0.00001 && System.Math.Abs(data.Segments[existing].FirstHookAngle - firstAngle) < 0.00001 && System.Math.Abs(data.Segments[existing].SecondHookAngle - secondAngle) < 0.00001 && data.Segments[existing].Material == item.GetMaterial().GetName()) {
                        return existing;
                    }
                }
            }
            if (index == -1) {
                // The arrays grow the same way as in AddBarFromRevitType: the index equals the old
                // rcadBars length, both arrays get one more element, and the earlier entries are
                // copied over.
                index = rcadBars != null ? rcadBars.Length : 0;
                Rcad.Common.RCAD_DB_Bar[] newBars = new Rcad.Common.RCAD_DB_Bar[index + 1];
                GeometrySegment[] newSegments = new GeometrySegment[index + 1];
                for (int copied = 0; copied < index; copied++) {
                    newBars[copied] = rcadBars[copied];
                    newSegments[copied] = data.Segments[copied];
                }
                newSegments[index].Diameter = diameter;
                newSegments[index].BendDiameter = bendDiameter;
                newSegments[index].HookBendDiameter = hookBendDiameter;
                newSegments[index].Material = item.GetMaterial().GetName();
                // The database hook segments and the bending shape go into the same fields that
                // AddBarFromRevitType fills with Revit hook and bar types.
                newSegments[index].FirstHook = firstSegment;
                newSegments[index].SecondHook = secondSegment;
                newSegments[index].BarType = shape;
                newSegments[index].FirstHookAngle = firstAngle;
                newSegments[index].SecondHookAngle = secondAngle;
                // A hook name is resolved for each segment that is present, from its angle in
                // radians, the size name, the material name and the transverse flag. An absent
                // segment leaves its name unset.
                if (firstSegment != null) {
                    newSegments[index].FirstHookName = Controller.ResolveHookName(firstSegment.GetAngle(), shape.GetSizeName(), item.GetMaterial().GetName(), isTransverse);
                }
                if (secondSegment != null) {
                    newSegments[index].SecondHookName = Controller.ResolveHookName(secondSegment.GetAngle(), shape.GetSizeName(), item.GetMaterial().GetName(), isTransverse);
                }
                // The Rcad bar data is read from the family database for this size and steel. If
                // no family is found, the new array element keeps its default values.
                FillBarFromDatabase(ref newBars[index], shape, item);
                rcadBars = newBars;
                data.Segments = newSegments;
            }
            return index;
        }
        /// <summary>
        /// Заполняет характеристики Rcad-стержня по типу арматуры Revit.
        /// </summary>
        /// <param name="bar">Rcad-стержень.</param>
        /// <param name="material">Обозначение сорта.</param>
        /// <param name="style">Тип заготовки.</param>
        /// <param name="barType">Тип диаметра.</param>
        /// <param name="hookType">Тип изгиба.</param>
        private void FillBarFromRevitType(ref Rcad.Common.RCAD_DB_Bar bar, string material, Autodesk.Revit.DB.Structure.RebarStyle style, Autodesk.Revit.DB.Structure.RebarBarType barType, Autodesk.Revit.DB.Structure.RebarHookType hookType) {
            // A zero diameter from the bar type leaves the Rcad bar untouched. Otherwise each
            // value passes through GetSupportedUserConstant with a unit key before it is stored.
            double diameter = Controller.GetBarDiameter(barType);
            if (diameter != 0) {
                NamedItem steel = Controller.GetMaterial(barType);
                bar.Diameter = GetSupportedUserConstant(diameter, "UC_SectionDiam");
                // The bar and stirrup bend former diameters get the same value, and the hook bend
                // former diameter comes from the same bend diameter call.
                bar.BarBendFormerDiam = GetSupportedUserConstant(Controller.GetBendDiameter(barType, style), "UC_Coeff");
                bar.StirrupBendFormerDiam = bar.BarBendFormerDiam;
                bar.HookBendFormerDiam = GetSupportedUserConstant(Controller.GetBendDiameter(barType, style), "UC_Coeff");
                bar.Steel = material;
                // Mass per length is the material density times the cross-section area π·d²/4. For
                // example, a diameter of 0.02 gives an area of about 0.000314, and a missing
                // material gives a mass of zero.
                double area = System.Math.PI * diameter * diameter / 4.0;
                bar.Mass = steel != null ? steel.GetDensity() : 0;
                bar.Mass = GetSupportedUserConstant(bar.Mass * area, "UC_ForceDistLen");
                // The hook lengths for 90, 180 and 135 degrees are derived from the bar type, the
                // chosen hook type and the unconverted diameter.
                bar.BarHookLen90 = GetHook90Or270Length(barType, hookType, diameter);
                bar.BarHookLen180 = GetHook180Length(barType, hookType, diameter);
                bar.BarHookLen135 = GetHook45Or135Length(barType, hookType, diameter);
            }
        }
        /// <summary>
        /// Заполняет характеристики Rcad-стержня по типу стержня из базы семейств.
        /// </summary>
        /// <param name="bar">Rcad-стержень.</param>
        /// <param name="shape">Размеры арматуры.</param>
        /// <param name="item">Обозначение сорта арматуры.</param>
        private void FillBarFromDatabase(ref Rcad.Common.RCAD_DB_Bar bar, BarBendingShape shape, BarItem item) {
            // A family converter looks up the rebar bar type by the controller's standard name and
            // directory, the item's steel name and the shape's size name.
            REX.ContentGenerator.Converters.REXFamilyConverter converter = new REX.ContentGenerator.Converters.REXFamilyConverter();
            converter.Settings.DatabaseAccess = (REX.ContentGenerator.Converters.EDBAccess)1;
            REX.ContentGenerator.Families.REXRebarBarTypeDescription description = new REX.ContentGenerator.Families.REXRebarBarTypeDescription(((NamingSource)Controller).GetStandardName());
            ((REX.ContentGenerator.Families.REXDBDescription)description).Directory = ((IDirectoryProvider)Controller).GetDirectory();
            description.Steel = item.GetMaterial().GetName();
            description.BarSize = shape.GetSizeName();
            // When no family is found, the bar keeps its current values. Otherwise its diameter,
            // three bend former diameters and its 90, 135 and 180 degree hook lengths are read
            // from the family parameters and converted with their unit keys.
            REX.ContentGenerator.Families.REXFamilyType family = converter.GetFamily((REX.ContentGenerator.Families.REXDBDescription)description, (REX.ContentGenerator.Families.EElementType)0, (REX.ContentGenerator.Families.EMaterial)0, (REX.ContentGenerator.Families.ECategoryType)5);
            if (family != null) {
                REX.ContentGenerator.Families.REXFamilyType_RebarBarType rebarType = family as REX.ContentGenerator.Families.REXFamilyType_RebarBarType;
                bar.Diameter = GetSupportedUserConstant(rebarType.Parameters.BarDiameter, "UC_SectionDiam");
                bar.Steel = description.Steel;
                bar.BarBendFormerDiam = GetSupportedUserConstant(rebarType.Parameters.StandardBendDiamBar, "UC_Coeff");
                bar.StirrupBendFormerDiam = GetSupportedUserConstant(rebarType.Parameters.StirrupBendDiamBar, "UC_Coeff");
                bar.HookBendFormerDiam = GetSupportedUserConstant(rebarType.Parameters.StandardBendDiamHook, "UC_Coeff");
                bar.BarHookLen90 = GetSupportedUserConstant(rebarType.Parameters.BarHook.Angle90, "UC_SectionDiam");
                bar.BarHookLen135 = GetSupportedUserConstant(rebarType.Parameters.BarHook.Angle135, "UC_SectionDiam");
                bar.BarHookLen180 = GetSupportedUserConstant(rebarType.Parameters.BarHook.Angle180, "UC_SectionDiam");
            }
            description = null;
            // The converter is closed whether or not a family was found.
            converter.Close();
        }
        /// <summary>
        /// Переносит стержни из результата расчета в наборы стержней.
        /// </summary>
        /// <param name="result">Результат расчета.</param>
        /// <param name="data">Контейнер объекта программы арматуры.</param>
        private bool TransferResults(CalculationResult result, PointGeometryData data) {
            // The family database is opened under the database name supplied by the controller.
            return TransferResults(result, data, Controller.GetDatabaseName());
        }
        private bool TransferResults(CalculationResult result, PointGeometryData data, string databaseName) {
            // Results are appended to the bar sets of the extension's footing data. Nothing here
            // clears those sets first, so calling this twice adds the entries twice.
            ExtensionHost host = (ExtensionHost)(object)this.ThisExtension;
            FootingReinforcement.FootingReinforcementData reinforcement = host.GetData();
            FamilyDatabase database = new FamilyDatabase(databaseName, ((IDirectoryProvider)Controller).GetDirectory());
            REX.ContentGenerator.Families.REXFamilyType_RebarBarType barFamily = null;
            REX.ContentGenerator.Families.REXFamilyType_RebarHook firstHookFamily = null;
            REX.ContentGenerator.Families.REXFamilyType_RebarHook secondHookFamily = null;
            Autodesk.Revit.DB.Structure.RebarBarType barType = null;
            Autodesk.Revit.DB.Structure.RebarHookType firstHook = null;
            Autodesk.Revit.DB.Structure.RebarHookType secondHook = null;
            // Holds the name of the last added bar, which is passed to SetBarFamily for the next
            // bar.
            string previousName = "";
            for (int index = 0; index < result.RebarBarCount; index++) {
                // Each bar is built from result.BarSource, and its hook parameters supply the bar
                // index into data.Segments.
                RebarBar rebarBar = new RebarBar(result.BarSource);
                HookParametersRecord record = rebarBar.GetHookParameters();
                // Family types are resolved only from the first bar and reused for every later bar
                // in this loop. The main and secondary bars below resolve the types for their own
                // bar index.
                if (index == 0) {
                    barType = data.Segments[record.BarIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                    firstHook = data.Segments[record.BarIndex].FirstHook as Autodesk.Revit.DB.Structure.RebarHookType;
                    secondHook = data.Segments[record.BarIndex].SecondHook as Autodesk.Revit.DB.Structure.RebarHookType;
                    Controller.GetFamilyTypes(barType, firstHook, secondHook, out barFamily, out firstHookFamily, out secondHookFamily);
                }
                // Hooks are set before the family, using the types resolved for the first bar.
                database.SetBarHooks(rebarBar, firstHookFamily, secondHookFamily);
                database.SetBarFamily(rebarBar, barFamily, firstHookFamily, secondHookFamily, previousName, true);
                reinforcement.BarSets.GetRebarBars().Add(rebarBar);
                previousName = rebarBar.Name;
            }
            // Each main bar entry resolves its family types from its own bar index, which must be
            // a valid position in data.Segments. The name of the previous main entry is handed to
            // SetEntryFamily.
            if (result.MainBars != null) {
                string previousMainName = "";
                for (int index = 0; index < result.MainBars.Length; index++) {
                    BarEntry entry = new BarEntry(result.MainBars[index]);
                    BarGeometry geometry = entry.GetGeometry();
                    barType = data.Segments[geometry.BarIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                    firstHook = data.Segments[geometry.BarIndex].FirstHook as Autodesk.Revit.DB.Structure.RebarHookType;
                    secondHook = data.Segments[geometry.BarIndex].SecondHook as Autodesk.Revit.DB.Structure.RebarHookType;
                    Controller.GetFamilyTypes(barType, firstHook, secondHook, out barFamily, out firstHookFamily, out secondHookFamily);
                    database.SetEntryHooks(entry, firstHookFamily, secondHookFamily);
                    database.SetEntryFamily(entry, barFamily, firstHookFamily, secondHookFamily, previousMainName);
                    reinforcement.BarSets.GetMainBarEntries().Add(entry);
                    previousMainName = entry.Name;
                }
            }
            if (result.SecondaryBars != null) {
                string previousSecondaryName = "";
                int previousBarIndex = -1;
                for (int index = 0; index < result.SecondaryBars.Length; index++) {
                    BarEntry entry = new BarEntry(result.SecondaryBars[index]);
                    BarGeometry geometry = entry.GetGeometry();
                    // Secondary entries resolve family types again only when the bar index differs
                    // from the previous entry's. For indices 2, 2, 3 the types are looked up
                    // twice, and the second entry reuses those of the first.
                    if (index == 0 || geometry.BarIndex != previousBarIndex) {
                        previousBarIndex = geometry.BarIndex;
                        barType = data.Segments[geometry.BarIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                        firstHook = data.Segments[geometry.BarIndex].FirstHook as Autodesk.Revit.DB.Structure.RebarHookType;
                        secondHook = data.Segments[geometry.BarIndex].SecondHook as Autodesk.Revit.DB.Structure.RebarHookType;
                        Controller.GetFamilyTypes(barType, firstHook, secondHook, out barFamily, out firstHookFamily, out secondHookFamily);
                    }
                    database.SetEntryHooks(entry, firstHookFamily, secondHookFamily);
                    database.SetEntryFamily(entry, barFamily, firstHookFamily, secondHookFamily, previousSecondaryName);
                    reinforcement.BarSets.GetSecondaryBarEntries().Add(entry);
                    previousSecondaryName = entry.Name;
                }
            }
            // Curves are wrapped and added as they are, with no family lookup. Each of the three
            // curve groups is skipped when it is null.
            if (result.SingleCurve != null) {
                CurveEntry single = new CurveEntry(result.SingleCurve);
                reinforcement.BarSets.GetSingleCurves().Add(single);
            }
            if (result.FirstCurves != null) {
                for (int index = 0; index < result.FirstCurves.Length; index++) {
                    CurveEntry curve = new CurveEntry(result.FirstCurves[index]);
                    reinforcement.BarSets.GetFirstCurveSet().Add(curve);
                }
            }
            if (result.SecondCurves != null) {
                for (int index = 0; index < result.SecondCurves.Length; index++) {
                    CurveEntry curve = new CurveEntry(result.SecondCurves[index]);
                    reinforcement.BarSets.GetSecondCurveSet().Add(curve);
                }
            }
            // The family database is closed after all sets are filled, and every path that reaches
            // this point returns true.
            database.Close();
            return true;
        }
    }
}
