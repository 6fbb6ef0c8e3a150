/*
 * Moves the parameters of one steel knee joint between the host's COM joint object (RJointKnee)
 * and the extension's Data model, and answers the extension framework's factory callbacks.
 * GetActiveJoint caches the active joint's info (RJCinfo), the knee object and the active design
 * code. ReadRXConnection then fills Data group by group (global flags, bolts, brackets, plates,
 * stiffeners, welds, code parameters) through Read/Get helpers that convert with Units.Base.
 * SetRXConnection runs the mirror Write/Set helpers through Units.Interface, pushes the knee with
 * SetToRobot and saves the extension parameters under the joint's unique id. These helpers share
 * RJCinfo, knee, code_number and UnitSystem, so a joint must be located before any read or write.
 */
using System;

using RobotOM;

using Autodesk.REX.Common;

using REX.DSteelConnB2CEP;
using REX.Common.Steel;
using REX.Common.Steel.Connections;
using EnumUnits = REX.Common.REXUnits.EnumUnits;

using REX.Common;
using REX.Common.Parameters;
using REX.Common.Robot.Tools;
using REX.Common.Robot.Layout;

using ExtensionAccessor;

namespace KneeConnection
{
    /// <summary>
    /// Фабрика коннекций
    /// </summary>
    partial class KneeConnectionFactory : REXConnectionBaseFactory<Data, SteelConnectionExtension>
    {
        #region Const
        const int Message_Mesage = 0;
        const int Message_Error = 1;
        #endregion

        #region Events
        /// <summary>
        /// Событие для информационных сообщений
        /// </summary>
        public event ErrorMessageHandler ErrorRaised;

        /// <summary>
        /// Генерация события
        /// </summary>
        /// <param name="text">Текст сообщения</param>
        /// <param name="msgType">Тип сообщения</param>
        public void ReportMessage(string text, REXErrorLevel msgType)
        {
            // Messages go out only while a handler is attached. InitializeModel, ApplyAndSave and
            // ReloadKneeData attach the main extension's ReportError for the length of their work,
            // so a message raised outside those wrappers is dropped.
            if (ErrorRaised != null)
                ErrorRaised(text, msgType);
        }
        #endregion

        #region Fields

        // Robot application
        public RobotApplication Application = null;
        /// <summary>
        /// Unit system passed to the length conversions in the Read/Write helpers; nothing in this
        /// class assigns it after this initializer.
        /// </summary>
        public EnumUnits UnitSystem = EnumUnits.rmDEFAULT;

        // Получение кода и $RX
        string code_rx = null;
        /// <summary>
        /// Active steel-joint code number, refreshed by GetActiveJoint; the switch in
        /// ReadRXConnection and SetRXConnection uses it to choose which code-parameter block (EC3,
        /// CM66 or PN90) is exchanged.
        /// </summary>
        JointCodeNumber code_number;

        // Активное соединение
        RJointConnectionInfo RJCinfo = null;

        // Тип узла
        bool is_knee = false;

        // Идет передача данных в Robot
        bool is_updating = false;

        /// <summary>
        /// COM joint being edited. GetActiveJoint, CreateConnectionOnSelection and
        /// ReadConnectionFromSelection set it through an as cast, so a non-knee joint leaves it
        /// null. LoadBoltLists, SetRXConnection and ReadRXConnection return false while it is null.
        /// </summary>
        RJointKnee knee;
        #endregion

        #region Properties

        // Код и $RX
        public string GetCodeName() { return code_rx; }
        /// <summary>
        /// True only for a column-to-beam knee. GetActiveJoint updates it only after a knee object
        /// was found, so a failed lookup keeps the earlier value.
        /// </summary>
        public bool GetBeam2ColumnFlag() { return is_knee; }
        public RJointKnee GetKnee() { return knee; }
        public RJointConnectionInfo GetConnectionInfo() { return RJCinfo; }
        #endregion

        #region Constructor / Destructor

        /// <summary>
        /// Конструктор
        /// </summary>
        /// <param name="Extension">Расширения</param>
        public KneeConnectionFactory(REXExtension Extension)
            : base(Extension)
        {
            SteelConnectionExtension thisMainExtension = (SteelConnectionExtension)ThisExtension;

            // GetActiveJoint reads everything through Application.Project, so Application has to
            // be assigned before the call below.
            Application = Extension.Robot.RobotApplication as RobotApplication;

            // Locating the joint at construction prepares code_rx, code_number, RJCinfo and knee
            // before OnCreate runs InitializeModel. The bool result is ignored here; if no knee
            // was found, the later ReadRXConnection returns false.
            GetActiveJoint();
        }
        #endregion

        #region Methods

        #region M1

        /// <summary>
        /// Инициализация данных
        /// </summary>
        public void InitializeModel()
        {
            // The order of the steps below matters: LoadBoltLists fills the bolt diameter and
            // class name arrays that ReadBolts, inside ReadRXConnection, scans for diam_idx and
            // cls_idx. If the read ran first, both indices would stay -1.
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;

            // A delegate built from the same target and method compares equal to this one, so the
            // removal at the end of the method detaches exactly this handler.
            ErrorRaised += new ErrorMessageHandler(mainExtension.ReportError);

            // Считываем данные из базы данных расширения
            LoadDB();

            // Заполнение списков болтов
            LoadBoltLists();

            // Считывание данных из COM объекта
            ReadRXConnection();

            ErrorRaised -= new ErrorMessageHandler(mainExtension.ReportError);
        }

        /// <summary>
        /// Обновление размеров и положения
        /// </summary>
        public void UpdateBracketPositions()
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            // Data is a reference type (it is used with as elsewhere), so mainData is the
            // extension's live instance, and the ref arguments below update ThisData in place.
            Data mainData = mainExtension.ThisData;

            // Обновление размеров
            ((SteelConnectionExtension)ThisExtension).GetBracketsControl().ComputeBracketAngle(ref mainData.BracketUpper, mainData.Beam.angle, true);
            ((SteelConnectionExtension)ThisExtension).GetBracketsControl().ComputeBracketAngle(ref mainData.BracketLower, mainData.Beam.angle, false);

            // The brackets are recomputed from the beam angle first, the upper one with true and
            // the lower one with false. The front plate's lower position is then derived from its
            // height, and OnSetData runs this before the dialogs are refreshed.
            UpdatePlatePosition(ref mainData.Plates);
        }


        /// <summary>
        /// Передача данных в COM объект опорного узла и сохранение
        /// </summary>
        public void ApplyAndSave()
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;

            ErrorRaised += new ErrorMessageHandler(mainExtension.ReportError);
            // save=true makes SetRXConnection apply a changed joint selection from the no-name
            // control. It stores parameters only when the joint already carries this extension's
            // id, and afterwards moves RJCinfo to the info at index -1.
            SetRXConnection(true);
            ErrorRaised -= new ErrorMessageHandler(mainExtension.ReportError);
        }

        /// <summary>
        /// Считывание данных из COM объекта
        /// </summary>
        /// <returns>Результат считывания</returns>
        public bool ReloadKneeData()
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            ErrorRaised += new ErrorMessageHandler(mainExtension.ReportError);

            // Если возникли ошибки выходим
            bool res = GetActiveJoint();
            // GetActiveJoint refreshes RJCinfo, knee and the code first, so the read targets
            // whatever joint is active now. If no knee is active, Data is not touched and false is
            // returned.
            if (res) res = ReadRXConnection();

            ErrorRaised -= new ErrorMessageHandler(mainExtension.ReportError);
            return res;
        }
        /// <summary>
        /// Заполнение списков болтов
        /// </summary>
        public bool LoadBoltLists()
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            Data mainData = mainExtension.ThisData;

            // The name and dimension lists come only from the knee's vectors. Without a knee, the
            // lists already in Data are kept and false is returned.
            if (knee == null) return false;

            // Считывание болтов
            Converter.Convert(knee.BoltsDimensionNamesVector, ref mainData.Bolts.diam);
            Converter.Convert(knee.BoltsClassVector, ref mainData.Bolts.cls);
            // Unlike the two name lists above, the numeric diameters are passed with their element
            // count, the unit system and the extension.
            Converter.Convert(knee.BoltsDimensionsVector, ref mainData.Bolts.diams, knee.BoltsDimensionsVector.Count, UnitSystem, mainExtension);

            return true;
        }
        #endregion

        #region M2

        /// <summary>
        /// Настройка плит
        /// </summary>
        /// <param name="mainData">Параметры плит</param>
        /// <param name="knee">Узел</param>
        private void SetPlates(Data.PlatesParams mainData, RJointKnee knee)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;
            // Each Set/Write helper sends values through Units.Interface, and the matching
            // Get/Read helper uses Units.Base with the same units, factor and type, so each field
            // makes a paired round trip.
            knee.PlatePosition = mainExtensionUnits.Interface(mainData.Front.posUp, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.PlatePositionLow = mainExtensionUnits.Interface(mainData.Front.posDown, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.MaterPlates.Name = mainData.Front.Params.Dimens.materialName;

            // Existence of the front plate is not taken from the plate data. It is forced to the
            // global bolted flag on the passed parameters just before WritePlateDimens copies
            // exist to knee.Plate.
            mainData.Front.Params.Dimens.exist = ((SteelConnectionExtension)ThisExtension).ThisData.Global.isBolted;
            WritePlateDimens(mainData.Front.Params.Dimens, knee.Plate);

            knee.FlanPlatePosUpper = mainExtensionUnits.Interface(mainData.ColumnUp.pos, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.FlanPlatePosLower = mainExtensionUnits.Interface(mainData.ColumnDown.pos, UnitSystem, 1, REXInterfaceType.rmUI);
            // A column flange plate exists on the joint only when it is requested and the joint is
            // bolted. For example, ColumnUp.exist true with isBolted false writes 0.
            knee.FlanPlateUpper.Exist = mainData.ColumnUp.exist && ((SteelConnectionExtension)ThisExtension).ThisData.Global.isBolted ? 1 : 0;
            knee.FlanPlateLower.Exist = mainData.ColumnDown.exist && ((SteelConnectionExtension)ThisExtension).ThisData.Global.isBolted ? 1 : 0;
            // The Dimens.exist flags get the same combined value because WritePlateDimens writes
            // plate.Exist from them. A differing flag would overwrite the Exist set just above.
            mainData.ColumnUp.Params.Dimens.exist = mainData.ColumnUp.exist && ((SteelConnectionExtension)ThisExtension).ThisData.Global.isBolted ? true : false;
            mainData.ColumnDown.Params.Dimens.exist = mainData.ColumnDown.exist && ((SteelConnectionExtension)ThisExtension).ThisData.Global.isBolted ? true : false;
            // Dimensions and the exist flag for the upper and lower flange plates go through the
            // shared plate writer, which also converts the length, width and thickness.
            WritePlateDimens(mainData.ColumnUp.Params.Dimens, knee.FlanPlateUpper);
            WritePlateDimens(mainData.ColumnDown.Params.Dimens, knee.FlanPlateLower);

            // Материалы
            knee.set_Material(IRJointKneeMaterials.mBxP, mainData.Front.Params.Dimens.materialName);
        }

        /// <summary>
        /// Mirror of SetPlates. It reads the plate positions, dimensions and exist flags back into
        /// Data. autoPlateHeight is set true on each read, and the flange exist flags are taken
        /// from the joint as they are, without combining them with isBolted.
        /// </summary>
        private void GetPlates(ref Data.PlatesParams mainData, RJointKnee knee)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;

            // Всегда автоматически
            mainData.Front.autoPlateHeight = true;

            // Плита
            mainData.Front.posUp = mainExtensionUnits.Base(knee.PlatePosition, UnitSystem, 1.0, REXInterfaceType.rmUI);
            mainData.Front.posDown = mainExtensionUnits.Base(knee.PlatePositionLow, UnitSystem, 1.0, REXInterfaceType.rmUI);
            // The front plate uses the same Length→dimY, Width→dimX mapping as the other plates
            // through ReadPlateDimens.
            ReadPlateDimens(ref mainData.Front.Params.Dimens, knee.Plate);

            // Фланцы
            mainData.ColumnUp.pos = mainExtensionUnits.Base(knee.FlanPlatePosUpper, UnitSystem, 1.0, REXInterfaceType.rmUI);
            mainData.ColumnDown.pos = mainExtensionUnits.Base(knee.FlanPlatePosLower, UnitSystem, 1.0, REXInterfaceType.rmUI);
            // Only the integer 1 counts as present; any other value reads as false.
            mainData.ColumnUp.exist = knee.FlanPlateUpper.Exist == 1 ? true : false;
            mainData.ColumnDown.exist = knee.FlanPlateLower.Exist == 1 ? true : false;

            ReadPlateDimens(ref mainData.ColumnUp.Params.Dimens, knee.FlanPlateUpper);
            ReadPlateDimens(ref mainData.ColumnDown.Params.Dimens, knee.FlanPlateLower);

            // Материалы
            mainData.Front.Params.Dimens.materialName = knee.get_Material(IRJointKneeMaterials.mBxP);
        }
        #endregion

        #region M3

        /// <summary>
        /// Sends the bolt grid and spacings to the joint. The diameter and class names are sent
        /// only when their selected index lies inside the loaded list, so an index of -1 (no match
        /// in ReadBolts) leaves the joint's current names unchanged.
        /// </summary>
        private void WriteBolts(Data.BoltsParams mainData, RJointKnee knee)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;

            knee.Bolts.Cols = mainData.cols;
            knee.Bolts.Rows = mainData.rows;
            knee.Bolts.Height1 = mainExtensionUnits.Interface(mainData.dist_h1, UnitSystem, 1, REXInterfaceType.rmUI);

            // Классы и диаметры
            if (mainData.diam_idx >= 0 && mainData.diam_idx < mainData.diam.Length)
                knee.Bolts.DiameterName = mainData.diam[mainData.diam_idx];
            // Same guard for the class: an out-of-range cls_idx, including -1 or an empty list,
            // skips the assignment.
            if (mainData.cls_idx >= 0 && mainData.cls_idx < mainData.cls.Length)
                knee.Bolts.ClassName = mainData.cls[mainData.cls_idx];

            // The spacings are converted with the length unit system, while the per-row bolt
            // quantities on the next line use rmNONE because they are counts.
            Converter.Convert(mainData.horSpac, knee.Bolts.SpacingH, UnitSystem, this.ThisExtension);
            Converter.Convert(mainData.verSpac, knee.Bolts.SpacingV, UnitSystem, this.ThisExtension);
            Converter.Convert(mainData.quantityH, knee.Bolts.QuantityH, EnumUnits.rmNONE, this.ThisExtension);
            Converter.Convert(knee.Bolts.QuantityH, ref mainData.quantityH, knee.Bolts.Rows, EnumUnits.rmNONE, this.ThisExtension);

            // The booleans become 0/1 integers. ReadBolts treats only 1 as true.
            knee.Bolts.EqualSpac = mainData.equalSpac ? 1 : 0;
            knee.Bolts.Symmetry = mainData.symmetry ? 1 : 0;
        }

        /// <summary>
        /// Вспомогательные параметры болтов
        /// </summary>
        /// <param name="mainData">Параметры болтов</param>
        /// <param name="knee">Узел</param>
        private void ReadBolts(ref Data.BoltsParams mainData, RJointKnee knee)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;

            // The horizontal spacing count is Cols/2+1 in integer division. For example, Cols 4
            // gives 3 values and Cols 5 also gives 3. Vertical spacings and per-row quantities are
            // sized by Rows.
            Converter.Convert(knee.Bolts.SpacingH, ref mainData.horSpac, knee.Bolts.Cols / 2 + 1, UnitSystem, this.ThisExtension);
            Converter.Convert(knee.Bolts.SpacingV, ref mainData.verSpac, knee.Bolts.Rows, UnitSystem, this.ThisExtension);
            Converter.Convert(knee.Bolts.QuantityH, ref mainData.quantityH, knee.Bolts.Rows, EnumUnits.rmNONE, this.ThisExtension);

            // Коэффициенты
            mainData.equalSpac = knee.Bolts.EqualSpac == 1 ? true : false;
            mainData.symmetry = knee.Bolts.Symmetry == 1 ? true : false;
            mainData.cols = knee.Bolts.Cols;
            mainData.rows = knee.Bolts.Rows;
            mainData.dist_h1 = mainExtensionUnits.Base(knee.Bolts.Height1, UnitSystem, 1.0, REXInterfaceType.rmUI);
            // The diameter length is only read here; WriteBolts sends the diameter name and never
            // this value.
            mainData.diameter = mainExtensionUnits.Base(knee.Bolts.Diameter, UnitSystem, 1.0, REXInterfaceType.rmUI);

            // Поиск индексов диаметра и класса
            mainData.diam_idx = -1;
            // Exact string search for the joint's diameter name, where the first match wins. With
            // no match, or an empty list, diam_idx stays -1 and diam_selected keeps its previous
            // value.
            for (int i = 0; i < mainData.diam.Length; i++)
            {
                if (mainData.diam[i] == knee.Bolts.DiameterName)
                {
                    mainData.diam_idx = i;
                    mainData.diam_selected = knee.Bolts.DiameterName;
                    break;
                }
            }
            mainData.cls_idx = -1;
            // Same search for the bolt class; with no match cls_idx stays -1, so WriteBolts will
            // not send a class name.
            for (int i = 0; i < mainData.cls.Length; i++)
            {
                if (mainData.cls[i] == knee.Bolts.ClassName)
                {
                    mainData.cls_idx = i;
                    mainData.cls_selected = knee.Bolts.ClassName;
                    break;
                }
            }
        }
        #endregion

        #region M4

        /// <summary>
        /// Таблица размеров плит
        /// </summary>
        /// <param name="mainData">Размеры плиты</param>
        /// <param name="plate">Плита</param>
        private void WritePlateDimens(Data.PlateDimens mainData, RJointPlate plate)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;

            // dimY goes to Length and dimX goes to Width. ReadPlateDimens uses the same mapping,
            // so the axes survive a round trip.
            plate.Length = mainExtensionUnits.Interface(mainData.dimY, UnitSystem, 1, REXInterfaceType.rmUI);
            plate.Width = mainExtensionUnits.Interface(mainData.dimX, UnitSystem, 1, REXInterfaceType.rmUI);
            plate.Thick = mainExtensionUnits.Interface(mainData.thick, UnitSystem, 1, REXInterfaceType.rmUI);
            // Existence becomes 1 or 0; ReadPlateDimens reads only 1 as true.
            plate.Exist = mainData.exist ? 1 : 0;
        }

        /// <summary>
        /// Чтение размеров плиты
        /// </summary>
        /// <param name="mainData">Размеры плиты</param>
        /// <param name="plate">Плита</param>
        private void ReadPlateDimens(ref Data.PlateDimens mainData, RJointPlate plate)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;
            mainData.dimY = mainExtensionUnits.Base(plate.Length, UnitSystem, 1.0, REXInterfaceType.rmUI);
            mainData.dimX = mainExtensionUnits.Base(plate.Width, UnitSystem, 1.0, REXInterfaceType.rmUI);
            mainData.thick = mainExtensionUnits.Base(plate.Thick, UnitSystem, 1.0, REXInterfaceType.rmUI);
            mainData.exist = plate.Exist == 1 ? true : false;
        }
        #endregion

        #region M5

        /// <summary>
        /// Параметры уголков
        /// </summary>
        /// <param name="mainData">Параметры уголка</param>
        /// <param name="bracket">Уголок</param>
        /// <param name="type">Тип усиления</param>
        private void WriteBracket(Data.BracketParams mainData, RJointKneeBracket bracket, IRJointKneeReinfType type)
        {
            type = (IRJointKneeReinfType)mainData.type;
            REXUnits mainExtensionUnits = this.ThisExtension.Units;

            bracket.Height = mainExtensionUnits.Interface(mainData.height, UnitSystem, 1, REXInterfaceType.rmUI);
            bracket.Length = mainExtensionUnits.Interface(mainData.length, UnitSystem, 1, REXInterfaceType.rmUI);
            // The angle uses rmDEGREES and the degree variant of set_AngleExt, while the other
            // bracket dimensions use the length unit system.
            bracket.set_AngleExt(IRJointAngleUnit.ANGLE_DEGREE, mainExtensionUnits.Interface(mainData.angle, EnumUnits.rmDEGREES, 1, REXInterfaceType.rmUI));
            bracket.ThickWeb = mainExtensionUnits.Interface(mainData.web, UnitSystem, 1, REXInterfaceType.rmUI);
            bracket.ThickFlange = mainExtensionUnits.Interface(mainData.flange, UnitSystem, 1, REXInterfaceType.rmUI);
            bracket.Width = mainExtensionUnits.Interface(mainData.width, UnitSystem, 1, REXInterfaceType.rmUI);
            bracket.Material = mainData.materialName;
        }

        /// <summary>
        /// Получение данных из уголков
        /// </summary>
        /// <param name="mainData">Параметры уголка</param>
        /// <param name="bracket">Уголок</param>
        /// <param name="plate">Плита</param>
        /// <param name="vs_type">Тип усиления</param>
        private void ReadBracket(ref Data.BracketParams mainData, RJointKneeBracket bracket, RJointPlate plate, IRJointKneeReinfType vs_type)
        {
            // The joint's reinforcement type is cast to Data's bracket type by number, so the two
            // enumerations must keep the same numeric values.
            mainData.type = (REX.DSteelConnB2CEP.Data.BracketParams.Type)vs_type;

            // Если исходные данные не корректны - ставим другой тип
            // Уголки
            if (mainData.type == Data.BracketParams.Type.bracket)
            {
                // A bracket type with any dimension below 1e-12, such as zero or a negative value,
                // is downgraded to none. For example, Height 0 with type bracket reads as no
                // reinforcement.
                if (bracket.Height < 1.0e-12 ||
                    bracket.Length < 1.0e-12 ||
                    bracket.ThickWeb < 1.0e-12 ||
                    bracket.ThickFlange < 1.0e-12 ||
                    bracket.Width < 1.0e-12) mainData.type = Data.BracketParams.Type.none;
            }

            // Плита
            if (mainData.type == Data.BracketParams.Type.vstiff)
            {
                // A vertical stiffener plate with zero width or length is downgraded to none in
                // the same way.
                if (plate.Width < 1.0e-12 ||
                    plate.Length < 1.0e-12) mainData.type = Data.BracketParams.Type.none;
            }

            REXUnits mainExtensionUnits = this.ThisExtension.Units;

            // For a stiffener plate, the plate's Width becomes height, Length becomes length and
            // Thick becomes web, while angle, flange and width are zeroed. The early return skips
            // reading the bracket dimensions.
            if (mainData.type == Data.BracketParams.Type.vstiff)
            {
                // В качестве материала берем материал уголков
                mainData.materialName = bracket.Material;
                mainData.height = mainExtensionUnits.Base(plate.Width, UnitSystem, 1.0, REXInterfaceType.rmUI);
                mainData.length = mainExtensionUnits.Base(plate.Length, UnitSystem, 1.0, REXInterfaceType.rmUI);
                mainData.angle = 0.0;
                mainData.flange = 0.0;
                mainData.web = mainExtensionUnits.Base(plate.Thick, UnitSystem, 1.0, REXInterfaceType.rmUI);
                mainData.width = 0.0;
                return;
            }

            // Из уголков
            {
                // This block runs for both bracket and none, so a type downgraded to none still
                // carries the bracket's dimensions and material into Data.
                mainData.materialName = bracket.Material;
                mainData.height = mainExtensionUnits.Base(bracket.Height, UnitSystem, 1.0, REXInterfaceType.rmUI);
                mainData.length = mainExtensionUnits.Base(bracket.Length, UnitSystem, 1.0, REXInterfaceType.rmUI);
                mainData.angle = mainExtensionUnits.Base(bracket.get_AngleExt(IRJointAngleUnit.ANGLE_DEGREE), EnumUnits.rmDEGREES, 1.0, REXInterfaceType.rmUI);
                mainData.web = mainExtensionUnits.Base(bracket.ThickWeb, UnitSystem, 1.0, REXInterfaceType.rmUI);
                mainData.flange = mainExtensionUnits.Base(bracket.ThickFlange, UnitSystem, 1.0, REXInterfaceType.rmUI);
                mainData.width = mainExtensionUnits.Base(bracket.Width, UnitSystem, 1.0, REXInterfaceType.rmUI);
            }
        }
        #endregion

        #region M6

        /// <summary>
        /// Параметры Code Params для EC 3
        /// </summary>
        /// <param name="mainData">Параметры кода</param>
        /// <param name="code_params_ec32">Параметры COM</param>
        private void WriteEC32Params(Data.ParamEC32 mainData, RJointKneeCodeParamsEC32 code_params_ec32)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;

            // The EC3 values use fixed units rather than UnitSystem: coefficients use
            // rmCOEFFICIENT and the two beam lengths use rmLENGTH. ReadEC32Params uses the same
            // pair.
            EnumUnits gamma_units = EnumUnits.rmCOEFFICIENT;
            EnumUnits ltb_units = EnumUnits.rmLENGTH;

            code_params_ec32.CategoryToShear = mainData.ShearCtg;
            code_params_ec32.BeamLengthForCalc = mainExtensionUnits.Interface(mainData.LengthCalc, ltb_units, 1, REXInterfaceType.rmUI);
            code_params_ec32.CoeffGammaM0 = mainExtensionUnits.Interface(mainData.Gamma0, gamma_units, 1, REXInterfaceType.rmUI);
            code_params_ec32.CoeffGammaM1 = mainExtensionUnits.Interface(mainData.Gamma1, gamma_units, 1, REXInterfaceType.rmUI);
            code_params_ec32.CoeffGammaM2 = mainExtensionUnits.Interface(mainData.Gamma2, gamma_units, 1, REXInterfaceType.rmUI);
            code_params_ec32.CoeffGammaM3 = mainExtensionUnits.Interface(mainData.Gamma3, gamma_units, 1, REXInterfaceType.rmUI);
            code_params_ec32.CoeffKsi = mainExtensionUnits.Interface(mainData.Ks, gamma_units, 1, REXInterfaceType.rmUI);
            code_params_ec32.CoeffMi = mainExtensionUnits.Interface(mainData.Mi, gamma_units, 1, REXInterfaceType.rmUI);

            // The frame and analysis types travel as integers. ReadEC32Params casts them back, so
            // the Data enumerations must match the joint's integer codes.
            code_params_ec32.FrameType = (int)mainData.FrameType;
            code_params_ec32.GloblalAnalysisType = (int)mainData.GlobAnalType;
            code_params_ec32.RealBeamLength = mainExtensionUnits.Interface(mainData.Length, ltb_units, 1, REXInterfaceType.rmUI);
        }

        /// <summary>
        /// Параметры Code Params для EC 3
        /// </summary>
        /// <param name="mainData">Параметры кода</param>
        /// <param name="code_params_ec32">Параметры COM</param>
        private void ReadEC32Params(ref Data.ParamEC32 mainData, RJointKneeCodeParamsEC32 code_params_ec32)
        {
            // Mirror of WriteEC32Params: same fields and same fixed units, with Base in place of
            // Interface.
            REXUnits mainExtensionUnits = this.ThisExtension.Units;

            EnumUnits gamma_units = EnumUnits.rmCOEFFICIENT;
            EnumUnits ltb_units = EnumUnits.rmLENGTH;

            mainData.ShearCtg = code_params_ec32.CategoryToShear;
            mainData.LengthCalc = mainExtensionUnits.Base(code_params_ec32.BeamLengthForCalc, ltb_units, 1.0, REXInterfaceType.rmUI);
            mainData.Gamma0 = mainExtensionUnits.Base(code_params_ec32.CoeffGammaM0, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.Gamma1 = mainExtensionUnits.Base(code_params_ec32.CoeffGammaM1, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.Gamma2 = mainExtensionUnits.Base(code_params_ec32.CoeffGammaM2, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.Gamma3 = mainExtensionUnits.Base(code_params_ec32.CoeffGammaM3, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.Ks = mainExtensionUnits.Base(code_params_ec32.CoeffKsi, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.Mi = mainExtensionUnits.Base(code_params_ec32.CoeffMi, gamma_units, 1.0, REXInterfaceType.rmUI);

            mainData.FrameType = (REX.DSteelConnB2CEP.Data.ParamEC32.JointFrameType)code_params_ec32.FrameType;
            mainData.GlobAnalType = (REX.DSteelConnB2CEP.Data.ParamEC32.GlobalAnalysisType)code_params_ec32.GloblalAnalysisType;
            mainData.Length = mainExtensionUnits.Base(code_params_ec32.RealBeamLength, ltb_units, 1.0, REXInterfaceType.rmUI);
        }

        /// <summary>
        /// Параметры Code Params
        /// </summary>
        /// <param name="mainData">Параметры кода</param>
        /// <param name="code_params_pn90">Параметры COM</param>
        private void WritePN90Params(Data.ParamPN90 mainData, RJointKneeCodeParamsPN90 code_params_pn90)
        {
            // Flags become 0/1 integers, and the numeric factors below are assigned directly, with
            // no Units call in this direction.
            code_params_pn90.Category = mainData.category;
            code_params_pn90.AutoCalc = mainData.omegaAutoTxt ? 1 : 0;
            code_params_pn90.MultiVarLoad = mainData.variableLoads ? 1 : 0;

            code_params_pn90.ConditionalFactor = mainData.coeff_alfa;
            code_params_pn90.FrictionCoeff = mainData.coeff_friction;

            // Bending has four omega coefficients in each of the TM and RM groups, and tension has
            // three in each of the TN and RN groups. ReadPN90Params reads back the same fields.
            code_params_pn90.Bending_wt1 = mainData.coeff_omegaTM1;
            code_params_pn90.Bending_wt2 = mainData.coeff_omegaTM2;
            code_params_pn90.Bending_wt3 = mainData.coeff_omegaTM3;
            code_params_pn90.Bending_wt4 = mainData.coeff_omegaTM4;

            code_params_pn90.Bending_wr1 = mainData.coeff_omegaRM1;
            code_params_pn90.Bending_wr2 = mainData.coeff_omegaRM2;
            code_params_pn90.Bending_wr3 = mainData.coeff_omegaRM3;
            code_params_pn90.Bending_wr4 = mainData.coeff_omegaRM4;

            code_params_pn90.Tension_wt1 = mainData.coeff_omegaTN1;
            code_params_pn90.Tension_wt2 = mainData.coeff_omegaTN2;
            code_params_pn90.Tension_wt3 = mainData.coeff_omegaTN3;

            code_params_pn90.Tension_wr1 = mainData.coeff_omegaRN1;
            code_params_pn90.Tension_wr2 = mainData.coeff_omegaRN2;
            code_params_pn90.Tension_wr3 = mainData.coeff_omegaRN3;
        }

        /// <summary>
        /// Параметры Code Params
        /// </summary>
        /// <param name="mainData">Параметры кода</param>
        /// <param name="code_params_pn90">Параметры COM</param>
        private void ReadPN90Params(ref Data.ParamPN90 mainData, RJointKneeCodeParamsPN90 code_params_pn90)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;

            EnumUnits gamma_units = EnumUnits.rmCOEFFICIENT;

            // Only the integer 1 reads as true; any other stored value gives false.
            mainData.variableLoads = code_params_pn90.MultiVarLoad == 1 ? true : false;
            mainData.omegaAutoTxt = code_params_pn90.AutoCalc == 1 ? true : false;
            mainData.category = code_params_pn90.Category;
            // The factors are read through Units.Base with rmCOEFFICIENT.
            mainData.coeff_alfa = mainExtensionUnits.Base(code_params_pn90.ConditionalFactor, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_friction = mainExtensionUnits.Base(code_params_pn90.FrictionCoeff, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaTM1 = mainExtensionUnits.Base(code_params_pn90.Bending_wt1, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaTM2 = mainExtensionUnits.Base(code_params_pn90.Bending_wt2, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaTM3 = mainExtensionUnits.Base(code_params_pn90.Bending_wt3, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaTM4 = mainExtensionUnits.Base(code_params_pn90.Bending_wt4, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaRM1 = mainExtensionUnits.Base(code_params_pn90.Bending_wr1, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaRM2 = mainExtensionUnits.Base(code_params_pn90.Bending_wr2, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaRM3 = mainExtensionUnits.Base(code_params_pn90.Bending_wr3, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaRM4 = mainExtensionUnits.Base(code_params_pn90.Bending_wr4, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaTN1 = mainExtensionUnits.Base(code_params_pn90.Tension_wt1, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaTN2 = mainExtensionUnits.Base(code_params_pn90.Tension_wt2, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaTN3 = mainExtensionUnits.Base(code_params_pn90.Tension_wt3, gamma_units, 1.0, REXInterfaceType.rmUI);

            mainData.coeff_omegaRN1 = mainExtensionUnits.Base(code_params_pn90.Tension_wr1, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaRN2 = mainExtensionUnits.Base(code_params_pn90.Tension_wr2, gamma_units, 1.0, REXInterfaceType.rmUI);
            mainData.coeff_omegaRN3 = mainExtensionUnits.Base(code_params_pn90.Tension_wr3, gamma_units, 1.0, REXInterfaceType.rmUI);
        }

        /// <summary>
        /// Параметры Code Params
        /// </summary>
        /// <param name="mainData">Параметры кода</param>
        /// <param name="code_params_cm66">Параметры COM</param>
        private void WriteCM66Params(Data.ParamCM66 mainData, RJointKneeCodeParamsCM66 code_params_cm66)
        {
            // Расчет болтов
            switch (mainData.analBolts)
            {
                // Only the two listed enumeration values are mapped; any other analBolts value
                // leaves the joint's BoltsCalculate unchanged.
                case Data.ParamCM66.AnalisysBolts.bolts_elastic:
                    code_params_cm66.BoltsCalculate = IRJointBoltsCalculateType.cmBoltsCalculateType_Oeb;
                    break;

                case Data.ParamCM66.AnalisysBolts.bolts_plastic:
                    code_params_cm66.BoltsCalculate = IRJointBoltsCalculateType.cmBoltsCalculateType_Opb;
                    break;
            }

            // Проверки стенки колонны
            switch (mainData.analWebColumn)
            {
                // The column web check is mapped in the same way; an unlisted analWebColumn leaves
                // ColumnWebCalculate as it was.
                case Data.ParamCM66.AnalisysWebColumn.CTICM:
                    code_params_cm66.ColumnWebCalculate = IRJointColumnWebCalculateType.cmColumnWebCalculateType_Cticm;
                    break;

                case Data.ParamCM66.AnalisysWebColumn.NF_CM66:
                    code_params_cm66.ColumnWebCalculate = IRJointColumnWebCalculateType.cmColumnWebCalculateType_Cm66;
                    break;
            }

            // Коэффициенты трения
            code_params_cm66.FrictionCoeff = mainData.coeff_friction;
        }

        /// <summary>
        /// Параметры Code Params
        /// </summary>
        /// <param name="mainData">Параметры кода</param>
        /// <param name="code_params_cm66">Параметры COM</param>
        private void ReadCM66Params(ref Data.ParamCM66 mainData, RJointKneeCodeParamsCM66 code_params_cm66)
        {
            // Расчет болтов
            switch (code_params_cm66.BoltsCalculate)
            {
                // A joint value outside the two known cases falls to the default, so reading
                // always yields a defined choice: plastic for bolts, and NF_CM66 for the web check
                // below.
                case IRJointBoltsCalculateType.cmBoltsCalculateType_Oeb:
                    mainData.analBolts = Data.ParamCM66.AnalisysBolts.bolts_elastic;
                    break;
                case IRJointBoltsCalculateType.cmBoltsCalculateType_Opb:
                default:
                    mainData.analBolts = Data.ParamCM66.AnalisysBolts.bolts_plastic;
                    break;
            }

            // Проверки стенки колонны
            switch (code_params_cm66.ColumnWebCalculate)
            {
                // CTICM is chosen only for its exact joint value; anything else reads as NF_CM66.
                case IRJointColumnWebCalculateType.cmColumnWebCalculateType_Cticm:
                    mainData.analWebColumn = Data.ParamCM66.AnalisysWebColumn.CTICM;
                    break;
                case IRJointColumnWebCalculateType.cmColumnWebCalculateType_Cm66:
                default:
                    mainData.analWebColumn = Data.ParamCM66.AnalisysWebColumn.NF_CM66;
                    break;
            }

            // Коэффициенты трения
            mainData.coeff_friction = code_params_cm66.FrictionCoeff;
        }
        #endregion

        #region M7

        /// <summary>
        /// Чтение параметров ребер жесткости
        /// </summary>
        /// <param name="mainData">Параметры ребер</param>
        /// <param name="knee">Узел</param>
        private void ReadStiffeners(ref Data.StiffenersParams mainData, RJointKnee knee)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;

            // Horizontal column stiffeners count as present when either the upper or the lower one
            // exists. WriteStiffeners writes that one flag to both, so a joint with only an upper
            // stiffener has both after the next write.
            mainData.HorClmn.exist = knee.WebColumnStiffenerHUpper.Exist == 1 || knee.WebColumnStiffenerHLower.Exist == 1;
            mainData.HorClmn.upThick = mainExtensionUnits.Base(knee.WebColumnStiffenerHUpper.Thick, UnitSystem, 1.0, REXInterfaceType.rmUI);
            mainData.HorClmn.downThick = mainExtensionUnits.Base(knee.WebColumnStiffenerHLower.Thick, UnitSystem, 1.0, REXInterfaceType.rmUI);

            // Пользовательские
            mainData.HorClmn.materialName = knee.get_Material(IRJointKneeMaterials.mRibbedConnect);

            mainData.VerBeam.exist = knee.WebBeamStiffenerVUpper.Exist == 1 || knee.WebBeamStiffenerVLower.Exist == 1;
            mainData.VerBeam.upThick = mainExtensionUnits.Base(knee.WebBeamStiffenerVUpper.Thick, UnitSystem, 1.0, REXInterfaceType.rmUI);
            mainData.VerBeam.downThick = mainExtensionUnits.Base(knee.WebBeamStiffenerVLower.Thick, UnitSystem, 1.0, REXInterfaceType.rmUI);

            // WebStiffType and StiffDiag.Type are cast to Data enumerations by number, so their
            // integer values must line up with the joint's.
            mainData.AddClmnWeb.type = (REX.DSteelConnB2CEP.Data.StiffenersParams.AdditionalOnColumn.Type)knee.WebStiffType;

            // Диагональные
            mainData.AddClmnWeb.Diagonal.type = (REX.DSteelConnB2CEP.Data.StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type)knee.StiffDiag.Type;
            mainData.AddClmnWeb.Diagonal.thick = mainExtensionUnits.Base(knee.StiffDiag.Thick, UnitSystem, 1.0, REXInterfaceType.rmUI);
            mainData.AddClmnWeb.Diagonal.materialName = knee.StiffDiag.Material;

            // Накладка
            mainData.AddClmnWeb.Plate.bilateral = knee.WebPlate.Type == IRJointWebType.cmTwoBilateralWeb ? true : false;
            mainData.AddClmnWeb.Plate.Dimens.dimX = mainExtensionUnits.Base(knee.WebPlate.Width, UnitSystem, 1, REXInterfaceType.rmUI);
            mainData.AddClmnWeb.Plate.Dimens.dimY = mainExtensionUnits.Base(knee.WebPlate.Height, UnitSystem, 1, REXInterfaceType.rmUI);
            mainData.AddClmnWeb.Plate.Dimens.thick = mainExtensionUnits.Base(knee.WebPlate.Thick, UnitSystem, 1, REXInterfaceType.rmUI);
            // The web plate's exist flag is always set true on read, and WriteStiffeners does not
            // send it back.
            mainData.AddClmnWeb.Plate.Dimens.exist = true;
            mainData.AddClmnWeb.Plate.Dimens.materialName = knee.WebPlate.Material;
        }

        /// <summary>
        /// Заполнение COM для ребер жесткости
        /// </summary>
        /// <param name="mainData">Параметры ребер</param>
        /// <param name="knee">Узел</param>
        private void WriteStiffeners(Data.StiffenersParams mainData, RJointKnee knee)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;

            // Stiffener sizes come from the shared section data in ThisData, not from the
            // stiffener parameters passed in.
            Data mainData2 = ((SteelConnectionExtension)ThisExtension).ThisData;

            knee.WebColumnStiffenerHUpper.Exist = mainData.HorClmn.exist ? 1 : 0;
            knee.WebColumnStiffenerHLower.Exist = mainData.HorClmn.exist ? 1 : 0;
            // The length is the clear web height h - 2·tf and the width is half of (b - tw). For
            // example, a column with h 300, tf 15, b 200 and tw 10 gives length 270 and width 95
            // before conversion.
            knee.WebColumnStiffenerHUpper.Length = mainExtensionUnits.Interface(mainData2.Column.Dimens.h - 2.0 * mainData2.Column.Dimens.tf, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WebColumnStiffenerHUpper.Width = mainExtensionUnits.Interface(0.5 * (mainData2.Column.Dimens.b - mainData2.Column.Dimens.tw), UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WebColumnStiffenerHUpper.Thick = mainExtensionUnits.Interface(mainData.HorClmn.upThick, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WebColumnStiffenerHLower.Thick = mainExtensionUnits.Interface(mainData.HorClmn.downThick, UnitSystem, 1, REXInterfaceType.rmUI);
            // The lower stiffener takes the upper one's size as written (already in the joint's units).
            knee.WebColumnStiffenerHLower.Length = knee.WebColumnStiffenerHUpper.Length;
            knee.WebColumnStiffenerHLower.Width = knee.WebColumnStiffenerHUpper.Width;

            // Пользовательские
            knee.set_Material(IRJointKneeMaterials.mRibbedConnect, mainData.HorClmn.materialName);
            // The horizontal stiffener material is written to both the connecting and the moment
            // rib materials.
            knee.set_Material(IRJointKneeMaterials.mRibbedMoment, mainData.HorClmn.materialName);

            // The vertical beam stiffener uses the same formulas on the beam section, with flange
            // width bf in place of b.
            knee.WebBeamStiffenerVUpper.Length = mainExtensionUnits.Interface(mainData2.Beam.Section.Dimens.h - 2.0 * mainData2.Beam.Section.Dimens.tf, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WebBeamStiffenerVUpper.Width = mainExtensionUnits.Interface(0.5 * (mainData2.Beam.Section.Dimens.bf - mainData2.Beam.Section.Dimens.tw), UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WebBeamStiffenerVUpper.Exist = mainData.VerBeam.exist ? 1 : 0;
            knee.WebBeamStiffenerVLower.Exist = mainData.VerBeam.exist ? 1 : 0;
            knee.WebBeamStiffenerVUpper.Thick = mainExtensionUnits.Interface(mainData.VerBeam.upThick, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WebBeamStiffenerVLower.Thick = mainExtensionUnits.Interface(mainData.VerBeam.downThick, UnitSystem, 1, REXInterfaceType.rmUI);
            // As with the column stiffeners, the lower beam stiffener copies the upper one's
            // converted length and width.
            knee.WebBeamStiffenerVLower.Length = knee.WebBeamStiffenerVUpper.Length;
            knee.WebBeamStiffenerVLower.Width = knee.WebBeamStiffenerVUpper.Width;

            // Диагональные
            knee.StiffDiag.Type = (int)mainData.AddClmnWeb.Diagonal.type;
            // These enumeration values travel as plain integers, the inverse of the casts in
            // ReadStiffeners.
            knee.WebStiffType = (int)mainData.AddClmnWeb.type;
            knee.StiffDiag.Thick = mainExtensionUnits.Interface(mainData.AddClmnWeb.Diagonal.thick, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.StiffDiag.Material = mainData.AddClmnWeb.Diagonal.materialName;

            // Накладка
            knee.WebPlate.Type = (mainData.AddClmnWeb.Plate.bilateral) ? IRJointWebType.cmTwoBilateralWeb : IRJointWebType.cmOneBilateralWeb;
            // Web plate dimX goes to Width and dimY goes to Height, matching ReadStiffeners.
            knee.WebPlate.Width = mainExtensionUnits.Interface(mainData.AddClmnWeb.Plate.Dimens.dimX, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WebPlate.Height = mainExtensionUnits.Interface(mainData.AddClmnWeb.Plate.Dimens.dimY, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WebPlate.Thick = mainExtensionUnits.Interface(mainData.AddClmnWeb.Plate.Dimens.thick, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WebPlate.Material = mainData.AddClmnWeb.Plate.Dimens.materialName;
        }
        #endregion

        #region M8

        /// <summary>
        /// Параметры швов с мат.частью
        /// </summary>
        /// <param name="mainData">Параметры швов</param>
        /// <param name="knee">Узел</param>
        private void ReadWelds(ref Data.WeldsParams mainData, RJointKnee knee)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;
            // Each weld thickness maps one-to-one onto a joint weld, and WriteWelds writes the
            // same fields back.
            mainData.flange = mainExtensionUnits.Base(knee.WeldFlange.Thick, UnitSystem, 1, REXInterfaceType.rmUI);
            mainData.web = mainExtensionUnits.Base(knee.WeldWeb.Thick, UnitSystem, 1, REXInterfaceType.rmUI);
            mainData.stiff = mainExtensionUnits.Base(knee.WeldStiff.Thick, UnitSystem, 1, REXInterfaceType.rmUI);
            // Plate.hor pairs with the web plate's transverse weld and Plate.ver with its
            // longitudinal weld; WriteWelds keeps the same pairing.
            mainData.Plate.hor = mainExtensionUnits.Base(knee.WebPlate.WeldTran.Thick, UnitSystem, 1, REXInterfaceType.rmUI);
            mainData.Plate.ver = mainExtensionUnits.Base(knee.WebPlate.WeldLong.Thick, UnitSystem, 1, REXInterfaceType.rmUI);

            // Only the flange welds of the two brackets are exchanged.
            mainData.BracketUp.flange = mainExtensionUnits.Base(knee.WeldBracketUpFlange.Thick, UnitSystem, 1, REXInterfaceType.rmUI);
            mainData.BracketLow.flange = mainExtensionUnits.Base(knee.WeldBracketDownFlange.Thick, UnitSystem, 1, REXInterfaceType.rmUI);
        }

        /// <summary>
        /// Параметры швов с мат.частью в COM
        /// </summary>
        /// <param name="mainData">Параметры швов</param>
        /// <param name="knee">Узел</param>
        private void WriteWelds(Data.WeldsParams mainData, RJointKnee knee)
        {
            REXUnits mainExtensionUnits = this.ThisExtension.Units;
            knee.WeldFlange.Thick = mainExtensionUnits.Interface(mainData.flange, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WeldWeb.Thick = mainExtensionUnits.Interface(mainData.web, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WeldStiff.Thick = mainExtensionUnits.Interface(mainData.stiff, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WebPlate.WeldTran.Thick = mainExtensionUnits.Interface(mainData.Plate.hor, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WebPlate.WeldLong.Thick = mainExtensionUnits.Interface(mainData.Plate.ver, UnitSystem, 1, REXInterfaceType.rmUI);

            knee.WeldBracketUpFlange.Thick = mainExtensionUnits.Interface(mainData.BracketUp.flange, UnitSystem, 1, REXInterfaceType.rmUI);
            knee.WeldBracketDownFlange.Thick = mainExtensionUnits.Interface(mainData.BracketLow.flange, UnitSystem, 1, REXInterfaceType.rmUI);
        }
        #endregion

        #region M9

        /// <summary>
        /// Шапка
        /// </summary>
        /// <param name="mainData">Общие параметры</param>
        /// <param name="knee">Узел</param>
        private void ReadGlobal(ref Data.GlobalParams mainData, RJointKnee knee)
        {
            // isBolted comes from the connection type, while WriteGlobal sends the separate
            // IsBolted flag.
            mainData.isBolted = knee.Type == IRJointConnectionType.cmBolted ? true : false;
            mainData.isDefComponentMaterialSet = knee.IsDefComponentMaterialSet == 1 ? true : false;
            // Any definition type other than cmConnectionDefTypeJoint counts as coming from the
            // structure, for example the structure type set in CreateConnectionOnSelection.
            // RJCinfo must be non-null here.
            mainData.isFromStructure = RJCinfo.DefType == IRJointConnectionDefType.cmConnectionDefTypeJoint ? false : true;
            mainData.defComponentMaterialName = knee.DefComponentMaterial;

            // Only column-to-beam maps to beam2column; every other KneeType, including
            // beam-to-beam and unknown, maps to beam2column_continue.
            switch (knee.KneeType)
            {
                case IRJointKneeType.cmKneeColumnToBeam: mainData.kneeType = Data.GlobalParams.Type.beam2column; break;
                default: mainData.kneeType = Data.GlobalParams.Type.beam2column_continue; break;
            }
        }

        /// <summary>
        /// Шапка
        /// </summary>
        /// <param name="mainData">Общие параметры</param>
        /// <param name="knee">Узел</param>
        private void WriteGlobal(Data.GlobalParams mainData, RJointKnee knee)
        {
            // Только флаги COM
            knee.IsBolted = mainData.isBolted ? 1 : 0;
            // kneeType and isFromStructure are not written back; they stay as the joint defines
            // them.
            knee.IsDefComponentMaterialSet = mainData.isDefComponentMaterialSet ? 1 : 0;
            knee.DefComponentMaterial = mainData.defComponentMaterialName;
        }

        #endregion

        #region M10

        /// <summary>
        /// Получение вспомогательных данных о толщинах из формы
        /// </summary>
        /// <param name="mainData">Параметры плит</param>
        public void UpdatePlatePosition(ref Data.PlatesParams mainData)
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            Data mainData2 = mainExtension.ThisData;

            // The lower position is whatever height is left of the plate. For example, dimY 500,
            // posUp 50 and a total height of 380 from the plates control give posDown 70; the
            // result is not clamped, so it can be negative.
            mainData.Front.posDown = mainData.Front.Params.Dimens.dimY - mainData.Front.posUp - mainExtension.GetPlatesControl().GetTotalHeight();
        }
        #endregion

        private bool GetActiveJoint()
        {
            // Both settings refer to the steel-joint code type. code_number drives the code
            // switches, and code_rx is what GetCodeName returns.
            code_number = (JointCodeNumber)Application.Project.Preferences.GetActiveCodeNumber(IRobotCodeType.I_CT_STEEL_JOINT);
            code_rx = Application.Project.Preferences.GetActiveCode(IRobotCodeType.I_CT_STEEL_JOINT);

            // Index -1 is used here, and in Get below, to address the active joint.
            RJCinfo = Application.Project.Connections.GetInfo(-1);
            // False is returned when there is no info, no joint, or a joint that is not a knee. In
            // the last case the as cast has already set knee to null, so later reads fail too.
            if (RJCinfo != null)
            {
                // Получение активного узла
                IRJointConnection active_joint = Application.Project.Connections.Get(-1);
                if (active_joint != null)
                {
                    // Проверка типа узла
                    knee = active_joint as RJointKnee;
                    if (knee == null)
                    {
                        return false;
                    }

                    // is_knee is true only for a column-to-beam knee.
                    if (knee.KneeType == IRJointKneeType.cmKneeColumnToBeam)
                        is_knee = true;
                    else
                        is_knee = false;
                }
                else
                    return false;
            }
            else
                return false;

            return true;
        }

        /// <summary>
        /// With no knee it returns false at once. Otherwise it writes every group into the knee,
        /// sends it with SetToRobot when RJCinfo exists, and returns true. save selects whether
        /// parameters are stored conditionally and RJCinfo moves to the next joint, or whether the
        /// joint is re-fetched by number and parameters are stored unconditionally.
        /// </summary>
        public bool SetRXConnection(bool save)
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            Data mainData = mainExtension.ThisData;

            if (knee == null)
                return false;

            // Для узла, заданного вручную, передаем материалы и угол балки
            if ((RJCinfo != null) && (RJCinfo.DefType == IRJointConnectionDefType.cmConnectionDefTypeJoint))
            {
                // Materials and the beam angle are sent only for a joint defined directly; for
                // other definition types the joint keeps its own values.
                knee.Beam.Material = mainData.Beam.Section.materialName;
                knee.Column.Material = mainData.Column.materialName;
                knee.Beam.Angle = this.ThisExtension.Units.Interface(mainData.Beam.angle, EnumUnits.rmDEGREES, 1, REXInterfaceType.rmUI);
                knee.Beam.Angle = mainData.Beam.angle * 180.0 / Math.PI;
                knee.Beam.set_AngleExt(IRJointAngleUnit.ANGLE_DEGREE, this.ThisExtension.Units.Interface(mainData.Beam.angle, EnumUnits.rmDEGREES, 1, REXInterfaceType.rmUI));
            }

            // Шапка
            WriteGlobal(mainData.Global, knee);

            // Болты
            WriteBolts(mainData.Bolts, knee);

            // Уголки
            WriteBracket(mainData.BracketUpper, knee.BracketUp, knee.StiffTypeUp);
            // The reinforcement type from Data is assigned to the joint after WriteBracket has
            // sent the dimensions.
            knee.StiffTypeUp = ((IRJointKneeReinfType)mainData.BracketUpper.type);

            WriteBracket(mainData.BracketLower, knee.BracketLow, knee.StiffTypeLow);
            knee.StiffTypeLow = ((IRJointKneeReinfType)mainData.BracketLower.type);

            // Плиты
            WritePlateDimens(mainData.TensionPlateUpper, knee.TensionPlateUp);
            WritePlateDimens(mainData.TensionPlateLower, knee.TensionPlateLow);
            // GetKnee returns the same knee field, so these calls write into the same joint object
            // as the lines above.
            SetPlates(mainData.Plates, GetKnee());

            // Ребра
            WriteStiffeners(mainData.Stiffeners, GetKnee());

            // Свойства швов сварных
            WriteWelds(mainData.Welds, GetKnee());

            // Код расчета
            switch (this.code_number)
            {
                // Code parameters are exchanged only for the three EURO2004 variants, CM66 and
                // PN03200; any other code, such as EURO or FRANCE, sends none.
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004_FRA:
                    WriteEC32Params(mainData.EC32Params, knee.CodeParamsEC32);
                    WriteEC32Extra(ref knee);
                    break;
                case JointCodeNumber.CM66:
                    WriteCM66Params(mainData.CM66Params, knee.CodeParamsCM66);
                    WriteCM66Extra(ref knee);
                    break;
                case JointCodeNumber.PN03200:
                    WritePN90Params(mainData.PN90Params, knee.CodeParamsPN90);
                    WritePN90Extra(ref knee);
                    break;
                default:
                    break;
            }

            // Without RJCinfo the knee is filled but never sent to the host, and the method still
            // returns true.
            if (RJCinfo != null)
            {
                // Обновление данных узла из шаблона
                if (save)
                {
                    // When saving, a joint chosen in the no-name control replaces RJCinfo, so
                    // SetToRobot targets that joint.
                    if (mainExtension.GetGeneral().JointNoNameControl.WasChanged)
                        RJCinfo = mainExtension.GetGeneral().JointNoNameControl.JointInfo;
                }

                // While the flag is set, OnCommand ignores "RASS:Refresh", so a refresh raised
                // during SetToRobot does not re-read the joint in the middle of a write.
                is_updating = true;			// Запрещаем использование команды Refresh 
                knee.SetToRobot(RJCinfo);
                is_updating = false;

                // On save, parameters are stored only if the joint already carries this
                // extension's id, and RJCinfo then becomes the info at index -1. Without save,
                // RJCinfo is re-fetched by number and parameters are stored unconditionally.
                if (save)
                {
                    // Сохранение параметров расширения
                    if (existingParameters())
                        ThisExtension.Robot.Parameters.SaveToHost(RJCinfo.UniqueId);

                    // Обновление информации о следующем узле
                    RJCinfo = Application.Project.Connections.GetInfo(-1);
                }
                else
                {
                    // Обновление информации об узле
                    RJCinfo = Application.Project.Connections.GetInfo(RJCinfo.Number);

                    // Сохраняем в параметры последние значения
                    ThisExtension.Robot.Parameters.SaveToHost(RJCinfo.UniqueId);
                }
            }

            return true;
        }

        /// <summary>
        /// RJCinfo must be non-null whenever knee is set, because its UniqueId, Node and DefType
        /// are read without a check.
        /// </summary>
        bool ReadRXConnection()
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            Data mainData = mainExtension.ThisData;

            if (knee == null)
                return false;

            // Parameters stored on the joint are loaded only when they belong to this extension,
            // and this happens before any joint value is copied into Data.
            if (existingParameters())
                ThisExtension.Robot.Parameters.LoadFromHost(RJCinfo.UniqueId);

            // Кодируем данные Код, считывание стальных сечений, материалов
            mainData.Global.code = this.code_number;
            mainData.Global.CodeName = this.code_rx;
            // Column and beam sections are read with the joint's node and definition type, so a
            // joint from the structure and a joint defined directly can supply section data
            // differently.
            RobotDataManagers.ReadSectionData(RJCinfo.Node, knee.Column, ref mainData.Column, Application, mainExtension.Units, RJCinfo.DefType);
            RobotDataManagers.ReadSectionData(RJCinfo.Node, knee.Beam, ref mainData.Beam.Section, Application, mainExtension.Units, RJCinfo.DefType);
            // The beam angle is read in degrees through the degree variant of get_AngleExt and
            // converted with rmDEGREES.
            mainData.Beam.angle = this.ThisExtension.Units.Base(knee.Beam.get_AngleExt(IRJointAngleUnit.ANGLE_DEGREE), EnumUnits.rmDEGREES, 1.0, REXInterfaceType.rmUI);

            // Общие параметры
            ReadGlobal(ref mainData.Global, knee);

            // Болты
            ReadBolts(ref mainData.Bolts, knee);

            // Уголки
            ReadBracket(ref mainData.BracketUpper, knee.BracketUp, knee.VStiffUp, knee.StiffTypeUp);
            // Each bracket is read together with its vertical stiffener plate and type, so
            // ReadBracket can fall back to the plate's dimensions.
            ReadBracket(ref mainData.BracketLower, knee.BracketLow, knee.VStiffLow, knee.StiffTypeLow);

            // Растянутые пластины
            ReadPlateDimens(ref mainData.TensionPlateUpper, knee.TensionPlateUp);
            // Tension plates use the same Length→dimY, Width→dimX mapping as the other plates.
            ReadPlateDimens(ref mainData.TensionPlateLower, knee.TensionPlateLow);

            // Плиты
            GetPlates(ref mainData.Plates, knee);

            // Ребра
            ReadStiffeners(ref mainData.Stiffeners, GetKnee());

            // Свойства швов сварных
            ReadWelds(ref mainData.Welds, GetKnee());

            // Параметры расчета
            switch (this.code_number)
            {
                case JointCodeNumber.EURO2004:
                case JointCodeNumber.EURO2004_POL:
                case JointCodeNumber.EURO2004_FRA:
                    ReadEC32Params(ref mainData.EC32Params, knee.CodeParamsEC32);
                    ReadEC32Extra(ref knee);
                    break;
                case JointCodeNumber.CM66:
                    ReadCM66Params(ref mainData.CM66Params, knee.CodeParamsCM66);
                    ReadCM66Extra(ref knee);
                    break;
                case JointCodeNumber.PN03200:
                    ReadPN90Params(ref mainData.PN90Params, knee.CodeParamsPN90);
                    ReadPN90Extra(ref knee);
                    break;
                default:
                    break;
            }

            return true;
        }

        #region Дополнительные параметры кодов

        private bool ReadEC32Extra(ref RJointKnee knee)
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            Data mainData = mainExtension.ThisData;
            return true;
        }

        private bool WriteEC32Extra(ref RJointKnee knee)
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            Data mainData = mainExtension.ThisData;
            return true;
        }

        private bool ReadCM66Extra(ref RJointKnee knee)
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            Data mainData = mainExtension.ThisData;
            return true;
        }

        private bool WriteCM66Extra(ref RJointKnee knee)
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            Data mainData = mainExtension.ThisData;
            return true;
        }

        private bool ReadPN90Extra(ref RJointKnee knee)
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            Data mainData = mainExtension.ThisData;
            return true;
        }

        private bool WritePN90Extra(ref RJointKnee knee)
        {
            SteelConnectionExtension mainExtension = (SteelConnectionExtension)ThisExtension;
            Data mainData = mainExtension.ThisData;
            return true;
        }
        #endregion

        /// <summary>
        /// Установка положения окон
        /// </summary>
        public void PositionDialog()
        {
            // DialogLocation is called with false to update the stored location, and the main form
            // is then moved to that X and Y.
            RobotLayout.DialogLocation(Application, ref ThisData.Global.Location, false);
            ((System.Windows.Forms.Form)ThisMainExtension.GetForm()).Location =
                new System.Drawing.Point(ThisData.Global.Location.X, ThisData.Global.Location.Y);
        }

        #region Error Handles 
        bool existingParameters()
        {
            System.Collections.Generic.List<int> id = new System.Collections.Generic.List<int>();
            // Collects the ids of the extensions attached to the joint's element. The loop returns
            // true when one equals "DSteelConnB2CEP" (CompareTo returns 0). RJCinfo must be
            // non-null.
            System.Collections.Generic.List<string> guids = ThisExtension.Robot.Parameters.GetExtensionsIdFromElement(RJCinfo.UniqueId, ref id);
            foreach (string extId in guids)
                if (extId.CompareTo("DSteelConnB2CEP") == 0)
                    return true;

            return false;
        }
        #endregion

        #endregion

        #region Общие методы (переопределение)

        /// <summary>
        /// Загрузка базы данных
        /// </summary>
        public override void LoadDB()
        {
            // Steel materials are loaded into Global.availableMaterials before the base class
            // loads its own database.
            REX.Common.Robot.Tools.RobotDataManagers.LoadSteelMaterials(ref ThisData.Global.availableMaterials, Application);
            base.LoadDB();
        }

        /// <summary>
        /// Выполнить расчет
        /// </summary>
        /// <returns>
        /// Токен соединения
        /// </returns>
        public override object Execute()
        {
            // Writes without save and returns the joint number as the token; null means no knee
            // was available.
            if (!SetRXConnection(false))
                return null;

            return RJCinfo.Number;
        }

        /// <summary>
        /// Создать COM объект для выбора
        /// </summary>
        /// <returns>
        /// Результат выполнения
        /// </returns>
        public override bool CreateConnectionOnSelection()
        {
            if (RJCinfo == null)
                return false;

            // The knee type is decided from the two bars SetSelection stored in RJCinfo.Elements;
            // unknown stops creation.
            IRJointKneeType knee_type = GetKneeType();

            if (knee_type == IRJointKneeType.cmKneeUnknown)
                return false;

            // The info is prepared as a new structure-defined bolted joint before the COM object
            // is created.
            RJCinfo.Number = 0;
            RJCinfo.DefType = IRJointConnectionDefType.cmConnectionDefTypeStructure;
            RJCinfo.Type = IRJointConnectionType.cmBolted;
            RJCinfo.Name = "Knee";

            // A new bolted connection is created. If it is not a knee, the method returns false,
            // and knee has already been set to null by the cast.
            IRJointConnection object_joint = Application.Project.Connections.Create(IRJointConnectionType.cmBolted);
            if (object_joint == null)
                return false;

            knee = object_joint as RJointKnee;
            if (knee != null)
            {
                knee.KneeType = knee_type;

                // The lower bracket is cleared to zero size. If the joint reports a bracket type
                // there, ReadBracket reads it as none because every dimension is below 1e-12.
                knee.BracketLow.Exist = 0;
                knee.BracketLow.Height = 0.0;
                knee.BracketLow.Length = 0.0;
                knee.BracketLow.ThickWeb = 0.0;
                knee.BracketLow.ThickFlange = 0.0;
                knee.BracketLow.Width = 0.0;

                // Bolt lists are filled before the read, for the same reason as in
                // InitializeModel.
                LoadBoltLists();
                return ReadRXConnection();
            }
            return false;
        }

        /// <summary>
        /// Получить данные COM
        /// </summary>
        /// <returns>Данные коннекции</returns>
        public override object GetConnectionData()
        {
            // The general-content conversion runs on a new Data built from ThisData, not on
            // ThisData itself.
            Data data = new Data(ThisData);
            data.ConvertContent2General(this.ThisMainExtension.ContentConverter);
            return data;
        }

        /// <summary>
        /// Установка приложения
        /// </summary>
        /// <param name="app">Приложение</param>
        public override void SetApplication(object app)
        {
            Application = app as RobotApplication;
        }

        /// <summary>
        /// Установить данные о коннекции
        /// </summary>
        /// <param name="data">Данные коннекции</param>
        /// <returns>Результат операции</returns>
        public override bool SetConnectionData(object data)
        {
            Data mainData = data as Data;
            if (mainData != null)
            {
                // Incoming values are merged into ThisData, whose content is then converted to the
                // context form. A non-Data argument changes nothing and returns false.
                this.ThisMainExtension.ThisData.ActualizeParameters(mainData);
                this.ThisData.ConvertContent2Context(this.ThisMainExtension.ContentConverter);

                return true;
            }

            return false;
        }

        /// <summary>
        /// Установить выбранные элементы
        /// </summary>
        /// <param name="elem">Выбранные элементы</param>
        /// <param name="bySelection">Задание узла по выбранным стержням</param>
        public override void SetSelection(object[] elem, bool bySelection)
        {
            // The info is created on first use; if creation yields null, the selection is dropped.
            if (RJCinfo == null)
                RJCinfo = Application.Project.Connections.CreateInfo();
            if (RJCinfo == null) 
                return;

            if (bySelection)
            {
                // With bySelection, elem must hold at least two bar numbers; only the first two
                // are stored, as elements 1 and 2. Otherwise elem[0] is taken as an existing joint
                // number.
                RJCinfo.Node = 0;
                RJCinfo.Elements.Clear();
                RJCinfo.Elements.AddOne((int)elem[0]);
                RJCinfo.Elements.AddOne((int)elem[1]);
            }
            else
                RJCinfo.Number = (int)elem[0];
        }

        /// <summary>
        /// Получить выбранные элементы
        /// </summary>
        /// <returns>Выбранные элементы</returns>
        public override object[] GetConnectionElements()
        {
            // Returns elements 1 and 2, the order SetSelection stored them in; RJCinfo must be
            // set.
            object[] ss = new object[2];
            ss[0] = RJCinfo.Elements.Get(1);
            ss[1] = RJCinfo.Elements.Get(2);

            return ss;
        }

        /// <summary>
        /// Прочитать коннекцию из выбранных элементов
        /// </summary>
        /// <returns>Результат операции</returns>
        public override bool ReadConnectionFromSelection()
        {
            if (RJCinfo == null) 
                return false;

            // Считывание параметров соединения
            RJCinfo = Application.Project.Connections.GetInfo(RJCinfo.Number);
            if (RJCinfo == null) 
                return false;

            // Специфичная установка для опорного узла
            IRJointConnection object_joint = Application.Project.Connections.Get(RJCinfo.Number);
            if (object_joint == null) 
                return false;
            knee = object_joint as RJointKnee;
            if (knee == null) 
                return false;

            // Bolt lists are filled before the read, as in InitializeModel.
            LoadBoltLists();
            return ReadRXConnection();
        }

        /// <summary>
        /// Удалить коннекцию
        /// </summary>
        public override void RemoveConnection()
        {
            // Проверка на нулевое указание 
            if (RJCinfo == null) 
                return;

            // Удаление соединения
            Application.Project.Connections.Delete(RJCinfo.Number);
        }

        /// <summary>
        /// Сбросить коннект
        /// </summary>
        public override void Reset()
        {
            // Only the connection info is dropped; the knee field keeps its object.
            if (RJCinfo == null) return;
            RJCinfo = null;
        }

        #endregion

        #region C# Методы
        /// <summary>
        /// Получение типа узла в зависимости от выбранных элементов
        /// </summary>
        /// <returns>Тип опорного узла</returns>
        private IRJointKneeType GetKneeType()
        {
            RobotStructure structure = Application.Project.Structure;
            // Both bars must exist in the structure. If either one is missing, the result is
            // cmKneeUnknown.
            if (structure.Bars.Exist((int)RJCinfo.Elements.Get(1)) != 0 &&
                structure.Bars.Exist((int)RJCinfo.Elements.Get(2)) != 0)
            {
                var bar1 = structure.Bars.Get((int)RJCinfo.Elements.Get(1)) as RobotBar;
                var bar2 = structure.Bars.Get((int)RJCinfo.Elements.Get(2)) as RobotBar;

                int bsn1 = bar1.StartNode;
                int ben1 = bar1.EndNode;

                int bsn2 = bar2.StartNode;
                int ben2 = bar2.EndNode;

                // Sharing any end node means column-to-beam. For example, bar 3–7 with bar 7–12
                // shares node 7, while bars with no common node give beam-to-beam.
                if (bsn1 == bsn2 || bsn1 == ben2 || ben1 == bsn2 || ben1 == ben2)
                    return IRJointKneeType.cmKneeColumnToBeam;
                else
                    return IRJointKneeType.cmKneeBeamToBeam;
            }

            return IRJointKneeType.cmKneeUnknown;
        }
        #endregion

        #region REX Factory methods

        /// <summary>
        /// Создание
        /// </summary>
        public override void OnCreate()
        {
            // Инициализация данных и событий для передачи сообщений
            InitializeModel();
        }

        /// <summary>
        /// Запуск соединений
        /// </summary>
        public override void OnRun()
        {
            ApplyAndSave();
        }

        /// <summary>
        /// Установка данных о соединении
        /// </summary>
        public override void OnSetData()
        {
            // Обновление данных о расположении плит
            UpdateBracketPositions();
            // UpdateBracketPositions has just refreshed the bracket and plate values in ThisData,
            // so the joint data and both control dialogs show them.
            ThisMainExtension.SetJointData();
            ThisMainExtension.GetPlatesControl().SetDialog();
            ThisMainExtension.GetBracketsControl().SetDialog();
        }

        /// <summary>
        /// Обработка команд
        /// </summary>
        /// <param name="command">Команда</param>
        public override object OnCommand(ref REXCommand command)
        {
            // Answers the "UserInterface" existence query. In the steel connection product it is
            // true only for the two run contexts, in the UI product only for an empty run context,
            // and null for any other product.
            if (command.Command == REXCommandType.rmEXISTS &&
                command.CommandObject.GetType().Equals(typeof(string)) &&
                (string)command.CommandObject == "UserInterface")
            {
                if (ThisApplication.Context2.Product.Type == REXInterfaceType.rmNEXUS_STEEL_CONNECTION)
                {
                    // The user interface is reported for the create and the modify run contexts.
                    if (ThisMainExtension.ExtensionContext.Control.RunContext == "SOLRADEXCreate" ||
                        ThisMainExtension.ExtensionContext.Control.RunContext == "SOLRADEXModify")
                        return true;
                    else
                        return false;
                }
                else if (ThisApplication.Context2.Product.Type == REXInterfaceType.rmUI)
                {
                    if (ThisMainExtension.ExtensionContext.Control.RunContext == "")
                        return true;
                    else
                        return false;
                }
                return null;
            }

            if (command.Command == REXCommandType.rmCALL_COMMAND)
            {
                // Refresh is skipped while SetRXConnection is sending the joint. Otherwise the
                // joint is reloaded and the images, dialogs and window position are refreshed.
                if (!is_updating && (string)command.CommandObject == "RASS:Refresh")
                {
                    ReloadKneeData();
                    ThisMainExtension.GetMainControl().SetImageList();
                    ThisMainExtension.UpdateDialogs();
                    PositionDialog();
                }
                else if ((string)command.CommandObject == "RASS:UpdateParams")
                {
                    // Reloads the joint and updates the dialogs without touching images or the
                    // window position.
                    ReloadKneeData();
                    ThisMainExtension.UpdateDialogs();
                }
                else if ((string)command.CommandObject == "RASS:CodeChanged")
                {
                    // Считывание данных из коннекции
                    ReloadKneeData();
                    // Panels are rebuilt for the listed codes. EURO keeps the current panels,
                    // and any other code makes the command return false.
                    switch (ThisMainExtension.CodeNumber)
                    {
                        case JointCodeNumber.PN03200:
                        case JointCodeNumber.FRANCE:
                        case JointCodeNumber.CM66:
                        case JointCodeNumber.EURO2004:
                        case JointCodeNumber.EURO2004_POL:
                        case JointCodeNumber.EURO2004_FRA:
                            ThisMainExtension.CreateJointPanels();
                            ThisMainExtension.UpdateFormTitle();
                            ThisMainExtension.SetJointData();
                            ThisMainExtension.AddJointLayout();
                            break;
                        case JointCodeNumber.EURO:
                            break;
                        default:
                            return false;
                    }
                }
                else if ((string)command.CommandObject == "RASS:MaterialsChanged")
                {
                    // Materials are reloaded from the host, in the same way LoadDB does, and the
                    // dialogs are updated.
                    REX.Common.Robot.Tools.RobotDataManagers.LoadSteelMaterials(ref ThisData.Global.availableMaterials, Application);
                    ThisMainExtension.UpdateDialogs();
                }
                else if ((string)command.CommandObject == "RASS:BoltsChanged")
                {
                }
                else if ((string)command.CommandObject == "RASS:UnitsChanged")
                {
                    // A units change is handed to the extension's preferences handling.
                    ThisMainExtension.OnPreferencesChanged();
                }
                else if ((string)command.CommandObject == "RASS:UpdateJointsNoName")
                {
                    ThisMainExtension.GetGeneral().JointNoNameControl.UpdateJointsNoName();
                }
            }
            // Each call command ends here with false; only the UserInterface query can return true
            // or null.
            return false;
        }

        /// <summary>
        /// Настройка элементов управления диалогом
        /// </summary>
        public override void OnCreateLayout()
        {
            // The OR keeps option bits already set in ConstOptions and adds these.
            ThisMainExtension.Layout.ConstOptions |= 32832L;

            // Скрытие ненужных кнопок печати
            ThisMainExtension.UI.HideCommand("ToolStripSeparatorBPrint");
            ThisMainExtension.UI.HideCommand("ToolStripMenuItemPrint");
            ThisMainExtension.UI.HideCommand("toolStripSeparator7");
            ThisMainExtension.UI.HideCommand("MenuItemPrint");
            ThisMainExtension.UI.HideCommand("MenuItemCalculations");
            // Regional settings support is switched off for this extension's context.
            ThisMainExtension.ExtensionContext.Control.RegionalSettingsSupport = false;
        }

        /// <summary>
        /// Установка окон
        /// </summary>
        public override void OnSetDialogs()
        {
            // The dialog position is taken from the stored location, which PositionDialog first
            // updates through DialogLocation.
            PositionDialog();
        }

        /// <summary>
        /// Местоположение диалогов
        /// </summary>
        public override void LocateDialog(bool moveToLocation)
        {
            // Unlike PositionDialog, the caller decides through moveToLocation, and the form is
            // not moved here.
            RobotLayout.DialogLocation(Application, ref ThisData.Global.Location, moveToLocation);
        }

        /// <summary>
        /// Получение кодового номера коннекции
        /// </summary>
        /// <returns>Кодовый номер</returns>
        public override JointCodeNumber GetCodeNumber()
        {
            // The code comes from Data, which ReadRXConnection fills from code_number.
            return this.ThisData.Global.code;
        }
        #endregion
    }
}
