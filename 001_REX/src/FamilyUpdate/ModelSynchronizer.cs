/*
 * Builds a reference model of a Revit document's structural content for synchronization.
 * SynchronizeModel is the entry point: it binds the shared ReferenceModel, collects levels first,
 * then family instances (columns, beams and braces), then floors, walls and openings unless the
 * app type is StructAnal, and groups last. Later converters look up what earlier steps stored.
 * Levels are resolved by unique id against the model's level list, openings attach to floors or
 * walls already added, and groups gather members already present. Failures are recorded in the
 * shared ErrorAccumulator, and the converter returns null so the element is skipped.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using REX.ModelSynch;
using REX.ModelSynch.Data;
using REX.ModelSynch.Model;
using REX.ModelSynch.Rvt;
using REX.Common.Revit.Geometry;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using Autodesk.REX.Common;
using Autodesk.Revit.ApplicationServices;
namespace FamilyUpdate
{
    /// <summary>
    /// Holds the Revit handles, the converters and the model being filled for one synchronization
    /// pass. SetReporter must supply the error accumulator before any collect or convert method
    /// runs, because every catch block writes to it.
    /// </summary>
    class ModelSynchronizer
    {
        /// <summary>
        /// Error sink shared by every method; assigned once through SetReporter and left unassigned
        /// by the constructor.
        /// </summary>
        ErrorReporting.ErrorAccumulator errors;
        Autodesk.Revit.ApplicationServices.Application revitApp;
        /// <summary>
        /// Family converter supplied by the caller and shared with modelConverter; its Settings and
        /// ContentMapper dialog settings are changed here and persist on that shared object.
        /// </summary>
        RVTFamilyConverter familyConverter;
        Autodesk.Revit.UI.ExternalCommandData externalCommandData;
        SynRevitUnitConverter unitConverter;
        /// <summary>
        /// Reads parameters, unique ids, floor and wall types and slope data from Revit elements on
        /// behalf of the Convert methods.
        /// </summary>
        App.Conversion.RevitModelConverter modelConverter;
        /// <summary>
        /// Target model for every Convert method; it stays unset until SynchronizeModel assigns it,
        /// so CollectFamilyInstances and the Convert methods depend on that call having happened
        /// first.
        /// </summary>
        ReferenceModel referenceModel;
        REXContext context;
        Document document;

        /// <summary>
        /// The ref parameters are only read; each is copied into a field. The generic cxt object
        /// must be a REXContext or the cast throws before the document is captured.
        /// </summary>
        public ModelSynchronizer( ref Autodesk.Revit.ApplicationServices.Application revit
                                   , ref Autodesk.Revit.UI.ExternalCommandData commandData
                                   , ref RVTFamilyConverter rvtFC
                                   , ref object cxt )
        {
            revitApp = revit;
            familyConverter = rvtFC;
            // The flag is set on the caller's converter, so it stays on for any other user of the
            // same RVTFamilyConverter.
            familyConverter.Settings.MakeCopy4GeomAnalyzing = true; 
            externalCommandData = commandData;
            unitConverter = new SynRevitUnitConverter( revitApp );
            modelConverter = new App.Conversion.RevitModelConverter
                ( revitApp , ref commandData , ref rvtFC );
            // The context is later passed by reference to LaunchMapDialog, which may change it.
            context = (REXContext)cxt;
            // Only the document active in the UI when the object is built is read; switching
            // documents afterwards has no effect on this instance.
            document = commandData.Application.ActiveUIDocument.Document;
        }

        public enum SyncState
        {
            Idle ,
            Busy
        }

        /// <summary>
        /// Accepts a reporter only once. The first call stores it and returns true, and every later
        /// call returns false and keeps the first one.
        /// </summary>
        public bool SetReporter( ref ErrorReporting.ErrorAccumulator reporter )
        {
            if ( errors != null ) return false;
            errors = reporter;
            return true;
        }

        /// <summary>
        /// Converts every Level in the document into a RefLevel and adds it to the given model. It
        /// returns false when the filter throws or any level fails to convert. The progress
        /// argument is not used here.
        /// </summary>
        public bool CollectLevels( ref ReferenceModel model 
                        , ISynchronizationProgress progress )
        {
            bool success = true ;
            // Stays null when FilterElements throws; the check below then ends the method with
            // false after the error has been recorded.
            IEnumerator<Element> levels = null;
            try
            { 
                levels = REXGeomUtility.FilterElements
                    ( document , typeof( Level ) ).GetEnumerator();
            }
            catch ( Exception ex )
            {
                errors.AddFlags( 
                    ErrorReporting.ErrorAccumulator
                               .ErrorFlags.Flag32768 );
                errors.AddError( ex );
            }
            if ( levels == null ) return false;
            levels.Reset();
            while ( levels.MoveNext() )
            {
                Level level = (Level)levels.Current;
                // ConvertLevel returns null only for a null level. In that case the result is
                // marked as failed, but the remaining levels are still added.
                RefLevel refLevel = ConvertLevel( level );
                if ( refLevel == null ) success = false;
                else model.Add( refLevel );
            }
            return success;
        }

        /// <summary>
        /// Gathers every FamilyInstance and, in Synchronize mode for StructAnal, first runs a
        /// mapping pass that fills the content mapper's section list and opens the mapping dialog.
        /// A second pass then converts each instance again and adds it to referenceModel. Both
        /// passes call ConvertFamilyInstance, so each instance is converted twice when the mapping
        /// pass runs. It returns false if filtering fails, no instances exist, or any instance
        /// converts to null.
        /// </summary>
        public bool CollectFamilyInstances( ref ReferenceModel model
                        , ISynchronizationProgress progress
                        , EnumSynchAppType appType , EnumSynchronizationMode mode )
        {
            bool success = true;
            IList<Element> elements = null;
            try
            {
                elements = REXGeomUtility.FilterElements
                     ( document , typeof( FamilyInstance ) );
            }
            catch ( Exception ex )
            {
                errors.AddFlags( 
                    ErrorReporting.ErrorAccumulator
                               .ErrorFlags.Flag65536 );
                errors.AddError( ex );
            }
            // Filtering failed and the error is already recorded, so no instances are processed.
            if ( elements == null ) return false;
            IList<Element> instances = new List<Element>();
            // Keeps only the elements that are really FamilyInstance, because the next loops cast
            // each one directly.
            for ( int i = 0 ; i < elements.Count ; i++ )
            {
                if ( elements[i] is FamilyInstance )
                    instances.Add( elements[i] );
            }
            // An empty document counts as a failure, so SynchronizeModel's combined result becomes
            // false even though nothing went wrong.
            if ( instances.Count == 0 ) return false;
            IEnumerator<Element> enumerator = instances.GetEnumerator();

            // The try block that follows is the body of this if. Outside Synchronize mode with the
            // StructAnal app type, the whole mapping step, including its catch, is skipped.
            if ( mode == EnumSynchronizationMode.Synchronize
                 && appType == EnumSynchAppType.StructAnal )
            try
            {
               // The dialog is set to show only section mapping and to warn with this text if the
               // user tries to leave with unmapped sections.
               string notAllMappedText = REX.ModelSynch.Rvt.Resources.Strings
                           .Texts.NotAllMappedMessage();
                familyConverter.ContentMapper.DialogSettings
                         .SectionSettings.Visible = true;
                familyConverter.ContentMapper.DialogSettings
                         .MaterialSettings.Visible = false;

                familyConverter.ContentMapper.DialogSettings
                         .RebarTypeSettings.Visible = false;

                familyConverter.ContentMapper.DialogSettings
                         .CheckIfAllMappedBeforeLeave = true;
                familyConverter.ContentMapper.DialogSettings
                         .NotAllMappedText = notAllMappedText;
                // First pass: each convertible instance whose section material is steel has its
                // symbol queued for the mapping dialog. Inside this block appType is always
                // StructAnal, so the material test alone decides.
                enumerator.Reset();
                while ( enumerator.MoveNext() )
                {
                    progress.Step(); // Notify progress dialog
                    FamilyInstance instance = 
                        (FamilyInstance)enumerator.Current;
                    RefFamilyInstance refInstance = ConvertFamilyInstance( instance , appType );
                    if ( refInstance == null )
                    {
                        success = false;
                        continue;
                    }
                    // A little bit a hack
                    if ( appType != EnumSynchAppType.StructAnal
                         || refInstance.SectionFT.ft.Material == EMaterial.Steel )
                    {
                        // The symbol, not the instance, is queued, so every instance of one type
                        // adds the same symbol again.
                        FamilySymbol symbol = instance.Symbol;
                        ECategoryType category = 
                           familyConverter.GetCertifiedCategoryOfElement( symbol );
                        // Symbols whose certified category is already Structural_Beam are left out
                        // of the dialog; only the other categories are offered for mapping.
                        if ( category != ECategoryType.Structural_Beam )
                            familyConverter.ContentMapper.DialogSettings
                                  .SectionSettings.Elements.Add( symbol );
                    }
                }
                
                // The dialog opens only when at least one symbol was queued; with an empty list
                // the user sees nothing.
                if ( familyConverter.ContentMapper.DialogSettings.SectionSettings
                               .Elements.Count > 0 )
                {
                    // The progress window is hidden while the modal mapping dialog is open and
                    // shown again afterwards. If LaunchMapDialog throws, the catch below runs and
                    // Show is not called.
                    progress.Hide();
                    bool mapped = 
                    familyConverter.ContentMapper.LaunchMapDialog( ref context );
                    progress.Show();
                }
            }
            catch ( Exception ex )
            {
                errors.AddFlags( 
                        ErrorReporting.ErrorAccumulator
                               .ErrorFlags.Flag16384 );
                errors.AddError( ex );
            }
            // Second pass over the same enumerator after the mapping dialog may have changed the
            // mapper. Instances are converted again, and each result is added to referenceModel
            // rather than to the model argument, which is the same object only when called through
            // SynchronizeModel.
            enumerator.Reset();
            while ( enumerator.MoveNext() )
            {
                FamilyInstance instance = ( FamilyInstance )enumerator.Current;
                // A null here marks failure but does not stop the loop; the filter below keeps
                // non-steel sections out of a StructAnal model.
                RefFamilyInstance refInstance = ConvertFamilyInstance( instance , appType );
                if ( refInstance == null )
                {
                    success = false;
                    continue;
                }
                // A little bit a hack
                if ( appType != EnumSynchAppType.StructAnal
                     || refInstance.SectionFT.ft.Material == EMaterial.Steel )
                    referenceModel.Add( refInstance );    
            }
            // True only if filtering worked, at least one instance existed and every instance in
            // the second pass converted.
            return success;
        }
   
        /// <summary>
        /// Fills the given model in dependency order: levels first, because every later converter
        /// resolves level references through FindLevelByUniqueId. Floors and walls come before
        /// openings so that openings can attach to their hosts, and groups come last so their
        /// members already exist. Each element kind has its own try block. An exception aborts only
        /// the remaining elements of that kind, after recording its flag.
        /// </summary>
        public void SynchronizeModel( ref ReferenceModel model
                                 , ISynchronizationProgress progress
                                 , EnumSynchAppType appType
                                 , EnumSynchronizationMode mode )
        {
            bool success = true;
            //-----------------------------------
            // Start extracting elements geometry
            //-----------------------------------
            progress.SetStage( EnumProgressStage.GeometryLoad );
            // Binds the shared field that CollectFamilyInstances and all Convert methods write
            // into; this must happen before any collection step.
            referenceModel = model;
            // Clean mapper setting objects
            try
            {
                // Clears mapper settings left from an earlier run; the same call repeats at the
                // end of the method, outside any try block.
                familyConverter.Settings.Clean();
            }
            catch ( Exception ex )
            {
                errors.AddFlags( 
                    ErrorReporting.ErrorAccumulator
                                     .ErrorFlags.Flag16384 );
                errors.AddError( ex );
            }
            // Extracting elements related to Levels
            // ( Here I suppose that levels element has unique geometry that means 
            // that every level occupies separate plane in space. )                 
            success &= CollectLevels( ref model , progress );
            // Family instances rely on the levels added just above for their base, top and
            // reference level lookups.
            success &= CollectFamilyInstances( ref model , progress , appType , mode );

            // Floors, walls and openings are skipped for the StructAnal app type, so only levels,
            // family instances and groups reach the model in that case.
            if ( appType != EnumSynchAppType.StructAnal )
            {
                try
                {
                    // Floors are converted before openings because ConvertOpening attaches each
                    // opening to a floor or wall already in referenceModel.
                    foreach ( Element element in REXGeomUtility.FilterElements( 
                                           document , typeof( Floor ) ) )
                    {
                        progress.Step(); // Notify progress dialog
                        Floor floor = (Floor)element;
                        RefFloor refFloor = ConvertFloor( floor );
                        if ( refFloor != null )
                            referenceModel.Add( refFloor );
                    }
                }
                catch ( Exception ex )
                {
                    errors.AddFlags( 
                            ErrorReporting.ErrorAccumulator
                                        .ErrorFlags.Flag131072 );
                    errors.AddError( ex );
                }

                try
                {
                    foreach ( Element element in REXGeomUtility.FilterElements( 
                                            document , typeof( Wall ) ) )
                    {
                        progress.Step(); // Notify progress dialog
                        Wall wall = (Wall)element;
                        RefWall refWall = ConvertWall( wall );
                        if ( refWall != null )
                           referenceModel.Add( refWall );
                    }
                }
                catch ( Exception ex )
                {
                    errors.AddFlags( 
                                ErrorReporting.ErrorAccumulator
                                       .ErrorFlags.Flag262144 );
                    errors.AddError( ex );
                }

                // Must run after the floor and wall loops; an opening whose host was not added
                // converts to null and is dropped.
                try
                { 
                    foreach ( Element element in REXGeomUtility.FilterElements( 
                                                document , typeof( Opening ) ) )
                    {
                        progress.Step(); // Notify progress dialog
                        Opening opening = (Opening)element;
                        RefOpening refOpening = ConvertOpening( opening );
                        if ( refOpening != null )
                           referenceModel.Add( refOpening );
                    }
                }
                catch ( Exception ex )
                {
                     errors.AddFlags( 
                            ErrorReporting.ErrorAccumulator
                                       .ErrorFlags.Flag524288 );
                     errors.AddError( ex );
                }
            }
            
            // Groups run for every app type and last, so GetElemFromUnId can find the members
            // converted above.
            try
            {
                foreach ( Element element in REXGeomUtility.FilterElements( 
                                                 document , typeof( Group ) ) )
                {
                    progress.Step(); // Notify progress dialog
                    Group group = (Group)element;
                    RefGroup refGroup = ConvertGroup( group );
                    if ( refGroup != null )
                        referenceModel.Add( refGroup );
                }
            }
            catch ( Exception ex )
            {
                errors.AddFlags( 
                        ErrorReporting.ErrorAccumulator
                                   .ErrorFlags.Flag8 );
                errors.AddError( ex );
            }

            // Clean mapper setting objects
            familyConverter.Settings.Clean();
        }

        /// <summary>
        /// Linear search of the model's level list for a level with the same unique id, returning
        /// the first match or null. An exception on any single entry is ignored and the search
        /// moves to the next index.
        /// </summary>
        RefLevel FindLevelByUniqueId(string uniqueId)
        {
            // Wraps the string once so each comparison uses RvtUniqueId.IsEqual rather than
            // comparing raw strings.
            RvtUniqueId id = new RvtUniqueId( uniqueId );
            for (int i = 0 
                 ; i < referenceModel.LevelArr.Count ; i++)
            {
                try
                {
                    RefLevel level = referenceModel.LevelArr[i];
                    if ( level.UnId.IsEqual( id ) ) return level;
                }
                catch (Exception)
                {
                }
            }
            return null;
        }
        
        /// <summary>
        /// Dispatches on the instance's structural type. Columns and beams pass the app type on to
        /// section lookup, braces always use StructAnal priority, and footings and every other type
        /// return null. The collect loops count that null as a failed conversion.
        /// </summary>
        public RefFamilyInstance ConvertFamilyInstance( FamilyInstance instance
                                     , EnumSynchAppType appType )
        {
            switch ( instance.StructuralType )
            {
                case StructuralType.Column :
                    return ConvertColumn( instance , appType );
                case StructuralType.Beam :
                    return ConvertBeam( instance , appType );
                case StructuralType.Brace :
                    return ConvertBrace( instance );
                case StructuralType.Footing :
                break;   
            }
            return null;
        }

        /// <summary>
        /// Resolves a Revit element id to a RefLevel by converting it to a unique id first. Any
        /// exception, including one from GetUniqueId, yields null, so callers get an unresolved
        /// level instead of an error.
        /// </summary>
        RefLevel FindLevelById(ElementId id)
        {
            try
            {
                return FindLevelByUniqueId( modelConverter
                        .GetUniqueId( id ) );
            }
            catch (Exception)
            {
            }
            return null ;
        }

        /// <summary>
        /// Wraps the opening in a DataOpening and appends it to the host's opening list, trying
        /// floors before walls with the same id. It returns false when neither list holds the host,
        /// which makes ConvertOpening drop the opening.
        /// </summary>
        public bool AttachOpeningToHost( RefOpening opening,  string hostUniqueId)
        {
            RvtUniqueId hostId = new RvtUniqueId( hostUniqueId );
            DataOpening dataOpening = new DataOpening();
            dataOpening.OpeningRef = opening;
            RefFloor floor = referenceModel.GetFloorFromUnId( hostId );
            if (floor != null)
            {
                floor.openingsArray.Add( dataOpening );
                return true;
            }
            RefWall wall = referenceModel.GetWallFromUnId( hostId );
            if (wall != null)
            {
                wall.openingsArray.Add( dataOpening );
                return true;
            }
            return false;
        }

        #region Built elements(Column,Wall,Beam,Grid,Floor,level)

        /// <summary>
        /// Builds a RefColumn from a column instance. A vertical column uses a point location with
        /// rotation and mirroring; a slanted one uses a two-point line with a cross-section
        /// rotation. Both read base and top levels and offsets, the section type, the material and
        /// the analytical top and bottom projections. It returns null with MissingSection when no
        /// section type is found, or with Flag65536 when anything throws.
        /// </summary>
        public RefColumn ConvertColumn( FamilyInstance instance, EnumSynchAppType appType )
        {
            try
            {
                RefColumn column = null;
                // The RefColumn constructor flag tracks this split: false for a vertical column
                // with a point location, true for a slanted column with a curve location.
                if ( instance.IsSlantedColumn == false )
                {
                    column = new RefColumn( false );
                    column.UnId = new RvtUniqueId( instance.UniqueId );

                    column.location = new DataLocationPoint();
                    var location = ( column.location as DataLocationPoint );
                    var point = ( instance.Location as LocationPoint ).Point ;
                    location.Point = unitConverter.ConvertFromApi( point );
                    // The rotation is stored as read, without the unit converter that the point
                    // passes through.
                    location.Rotation = ( instance.Location as LocationPoint ).Rotation;
                    
                    column.isMirrored = instance.Mirrored;
                }
                else
                {
                    // A slanted column is assumed to have a LocationCurve. Only its two end points
                    // are kept, as a SynLine, so a curved location would become a straight
                    // segment.
                    column = new RefColumn( true );
                    column.UnId = new RvtUniqueId( instance.UniqueId );

                    column.location = new DataLocationCurve();
                    DataLocationCurve location = 
                        ( column.location as DataLocationCurve );
                    location.curve = new SynLine();
                    LocationCurve locationCurve = 
                        (instance.Location as LocationCurve);
                    location.curve.SetEndPoint( 0 
                       , unitConverter.ConvertFromApi( locationCurve.Curve.get_EndPoint(0) ) );
                    location.curve.SetEndPoint( 1
                       , unitConverter.ConvertFromApi( locationCurve.Curve.get_EndPoint(1) ) );

                    // This angle is stored without unit conversion, unlike the level offsets
                    // below.
                    column.sectRotation = modelConverter
                              .GetParameterDouble
                                      ( instance, BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE,
                                      "Cross-Section Rotation" );
                }

                // If the parameter lookup returns null, reading Id throws and the catch below
                // records Flag65536 and returns null.
                var levelElement = modelConverter.GetParameterElement
                                ( instance, BuiltInParameter.FAMILY_BASE_LEVEL_PARAM,
                                  "Base Level" );
                // This resolves only against levels already in referenceModel; a level missing
                // there gives a null LevelRef rather than a failure.
                column.baseLevel.LevelRef = FindLevelById( levelElement.Id );
          
                levelElement = modelConverter.
                    GetParameterElement( instance, BuiltInParameter.FAMILY_TOP_LEVEL_PARAM,
                               "Top Level" );               
                column.topLevel.LevelRef = FindLevelById( levelElement.Id );

                column.baseLevel.Offset = unitConverter.ConvertFromApi
                    (modelConverter.GetParameterDouble( instance , 
                                          BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM,
                                           "Base Offset" ));
                column.topLevel.Offset = unitConverter.ConvertFromApi
                  (modelConverter.GetParameterDouble( instance , 
                                          BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM,
                                          "Top Offset" )); 
             
                column.SectionFT.FamilyName = instance.Symbol.Family.Name;
                column.SectionFT.TypeName = instance.Symbol.Name;
                // A null section means the instance's category has no mapped section, and the
                // column is rejected rather than added without one.
                column.SectionFT.ft = GetSectionFamilyType( instance , appType );
                if ( column.SectionFT.ft == null )
                {
                    errors.AddFlags( 
                        ErrorReporting.ErrorAccumulator
                              .ErrorFlags.MissingSection );
                    return null;
                }

                // Fine detail level is requested so the geometry reports a material when one is
                // set on the element.
                Options options = revitApp.Create.NewGeometryOptions();
                options.DetailLevel = DetailLevels.Fine;
                GeometryElement geometry = instance.get_Geometry( options );
                // Material fallback order: the geometry material, then a "Column Material"
                // parameter, then one named "Material", then the first parameter of Material type,
                // and finally the category's default material.
                Element material = geometry.MaterialElement;
                if ( material == null ) material = modelConverter.GetElementByParameterName( instance , "Column Material" );
                if ( material == null ) material = modelConverter.GetElementByParameterName( instance , "Material" );
                if ( material == null ) material = modelConverter.GetElementByParameterType( instance , ParameterType.Material );
                if ( material == null ) material = instance.Category.Material;
                // The cast throws if GetFamily returns a family type that is not a material. That
                // exception ends in the catch below and rejects the column.
                column.MaterialFT.ft = ( REXFamilyType_Material )familyConverter.GetFamily
                                              ( material , ECategoryType.Material );

                // The one-to-one conversion is used because the facing orientation is a direction,
                // not a length, so it is not scaled.
                column.FacingOrientation = unitConverter.ConvertFromApi1to1( instance.FacingOrientation );
                Autodesk.Revit.DB.ElementId projectionId =
                    modelConverter.GetParameterElementId( instance
                                              , BuiltInParameter.STRUCTURAL_ANALYTICAL_ROD_TOP 
                                              , "Top Vertical Projection" );
                // A negative id is stored as its raw integer; a non-negative id is treated as a
                // level and resolved through FindLevelById.
                if ( projectionId != null )
                {
                    if ( projectionId.IntegerValue < 0 )
                        column.analModelTop.SetParameter( projectionId.IntegerValue );
                    else
                        column.analModelTop.SetParameter( FindLevelById( projectionId ) );

                    // The bottom projection is read only when a top projection id was found. It is
                    // then used without a null check, so a missing bottom parameter throws and
                    // rejects the column.
                    projectionId = modelConverter.GetParameterElementId( instance 
                                                      , BuiltInParameter.STRUCTURAL_ANALYTICAL_ROD_BOTTOM 
                                                      , "Bottom Vertical Projection" );

                    if ( projectionId.IntegerValue < 0 )
                        column.analModelBottom.SetParameter( projectionId.IntegerValue );
                    else
                        column.analModelBottom.SetParameter( FindLevelById( projectionId ) );
                }
                return column;
           }
            catch ( Exception ex )
            {
                errors.AddFlags(
                    ErrorReporting.ErrorAccumulator
                                      .ErrorFlags.Flag65536 );
                errors.AddError( ex );
            }
                       
            return null;
        }

        /// <summary>
        /// Builds a RefBeam from its reference level, location curve, level offsets, vertical and
        /// lateral justification, extensions, section and material. A curve that cannot be
        /// converted returns null without recording an error; a missing section records
        /// MissingSection, and an exception records Flag65536.
        /// </summary>
        public RefBeam ConvertBeam( 
                FamilyInstance instance, EnumSynchAppType appType )
        {
            try
            {
                RefBeam beam = new RefBeam();

                beam.UnId = new RvtUniqueId( instance.UniqueId );

                Element levelElement = modelConverter
                    .GetParameterElement(instance, BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM,
                        "Reference Level" );
                // The reference level is resolved against levels already in referenceModel; an
                // unknown level leaves LevelRef null.
                beam.baseLevel.LevelRef = FindLevelById( levelElement.Id );
                // The beam must have a LocationCurve; if it is some other location, the cast
                // yields null, Curve throws and the catch rejects the beam.
                SynCurve curve = UnitConversion.CurveConverter
                    .ToSynCurve( ( instance.Location as LocationCurve ).Curve );
                if ( curve == null )
                {
                    return null;
                }
                beam.location.curve = curve;

                beam.sectRotation = modelConverter
                                  .GetParameterDouble( instance, BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE,
                                       "Cross-Section Rotation" );

                beam.startOffset = unitConverter.ConvertFromApi
                    (modelConverter.GetParameterDouble( instance , 
                                          BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION,
                                          "Start Level Offset" ));
                beam.endOffset = unitConverter.ConvertFromApi
                     (modelConverter.GetParameterDouble( instance , 
                                             BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION,
                                             "End Level Offset" ));
                // Justification types are kept as raw integers from the parameters, and only the
                // vertical offset value is unit converted.
                beam.justV.justType = modelConverter.GetParameterInt( instance , 
                                      BuiltInParameter.YZ_JUSTIFICATION,
                                      "z-Direction Justification" );
                beam.justV.dJust = unitConverter.ConvertFromApi
                  (modelConverter.GetParameterDouble( instance , 
                                          BuiltInParameter.Z_OFFSET_VALUE,
                                          "z-Direction Offset Value" ));
                beam.justH.justType = modelConverter.GetParameterInt( instance , BuiltInParameter.XY_JUSTIFICATION ,
                                       "Lateral Justification" );
                
                // Extensions are found by parameter name alone, with no built-in parameter to fall
                // back on.
                beam.startExt = unitConverter.ConvertFromApi
                           ( modelConverter.GetDoubleParameterByName( instance , "Start Extension" ) ) ;
                beam.endExt = unitConverter.ConvertFromApi
                         ( modelConverter.GetDoubleParameterByName( instance , "End Extension" ) );

                beam.SectionFT.FamilyName = instance.Symbol.Family.Name;
                beam.SectionFT.TypeName = instance.Symbol.Name;
                // Section priority follows the app type for Rebar-category instances; see
                // GetSectionFamilyType.
                beam.SectionFT.ft = GetSectionFamilyType( instance , appType );
                if ( beam.SectionFT.ft == null )
                {
                    errors.AddFlags( 
                        ErrorReporting.ErrorAccumulator
                                .ErrorFlags.MissingSection );
                    return null;
                }

                // Uses the same material fallback chain as columns, but starts with the "Beam
                // Material" parameter.
                Options options = revitApp.Create.NewGeometryOptions();
                options.DetailLevel = DetailLevels.Fine;
                GeometryElement geometry = instance.get_Geometry( options );
                Element material = geometry.MaterialElement;
                if ( material == null ) material = modelConverter
                                       .GetElementByParameterName( instance , "Beam Material" ) ;
                if ( material == null ) material = modelConverter
                                       .GetElementByParameterName( instance , "Material" );
                if ( material == null ) material = modelConverter
                                       .GetElementByParameterType( instance , ParameterType.Material );
                if ( material == null ) material = instance.Category.Material;
                beam.MaterialFT.ft = ( REXFamilyType_Material )familyConverter
                                        .GetFamily( material , ECategoryType.Material );

                // sectRotation is read again here with the same parameter, so its value is the
                // same as the earlier read.
                beam.sectRotation = modelConverter.GetParameterDouble( 
                        instance, BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE,
                        "Cross-Section Rotation" );

                beam.FacingOrientation = unitConverter
                                    .ConvertFromApi1to1( instance.FacingOrientation );
                // Mirroring is recorded for beams as well as for vertical columns; slanted columns
                // and braces do not set it.
                beam.isMirrored = instance.Mirrored;
                return beam;
            }
            catch (Exception ex)
            {
                errors.AddFlags(
                       ErrorReporting.ErrorAccumulator
                                         .ErrorFlags
                                         .Flag65536 );
                errors.AddError( ex );
            }
            return null;
        }
        
        /// <summary>
        /// Builds a RefBrace like a beam, with a straight line between the two curve end points, a
        /// reference level, extensions, section and material. Section lookup always uses StructAnal
        /// priority, whatever app type the caller passes to ConvertFamilyInstance.
        /// </summary>
        public RefBrace ConvertBrace( FamilyInstance instance )
        {
            try
            {
                RefBrace brace = new RefBrace();
                brace.UnId = new RvtUniqueId( instance.UniqueId );

                // Resolved the same way as the beam's reference level; a level not found in
                // referenceModel leaves the reference null.
                Element levelElement = modelConverter
                                .GetParameterElement( instance 
                                            , BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM
                                            , "Referance Level" );
                brace.referenceLevel.LevelRef = FindLevelById( levelElement.Id );
                
                ( brace.location as DataLocationCurve ).curve = new SynLine();
                ( brace.location as DataLocationCurve ).curve.SetEndPoint( 0 
                    , unitConverter.ConvertFromApi( ( instance.Location as LocationCurve )
                                            .Curve.get_EndPoint(0) ) );
                ( brace.location as DataLocationCurve ).curve.SetEndPoint( 1
                    , unitConverter.ConvertFromApi( ( instance.Location as LocationCurve )
                                                        .Curve.get_EndPoint(1) ) );

                brace.sectRotation = modelConverter.GetParameterDouble( 
                        instance, BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE,
                        "Cross-Section Rotation" );

                brace.startExt = unitConverter.ConvertFromApi
                                ( modelConverter.GetDoubleParameterByName( instance , "Start Extension" ) );
                brace.endExt = unitConverter.ConvertFromApi
                                ( modelConverter.GetDoubleParameterByName( instance , "End Extension" ) );

                brace.SectionFT.FamilyName = instance.Symbol.Family.Name;
                brace.SectionFT.TypeName = instance.Symbol.Name;
                // With StructAnal, a Rebar-category brace prefers a database section over a
                // parametric one.
                brace.SectionFT.ft = GetSectionFamilyType( instance , EnumSynchAppType.StructAnal );
                if ( brace.SectionFT.ft == null )
                {
                    errors.AddFlags( 
                        ErrorReporting.ErrorAccumulator
                                  .ErrorFlags.MissingSection );
                    return null;
                }

                Options options = revitApp.Create.NewGeometryOptions();
                options.DetailLevel = DetailLevels.Fine;
                GeometryElement geometry = instance.get_Geometry( options );
                // The brace material fallback is the same chain as for beams, including the "Beam
                // Material" name.
                Element material = geometry.MaterialElement;
                if ( material == null ) material = modelConverter
                                       .GetElementByParameterName( instance , "Beam Material" );
                if ( material == null ) material = modelConverter
                                       .GetElementByParameterName( instance , "Material" );
                if ( material == null ) material = modelConverter
                                       .GetElementByParameterType( instance , ParameterType.Material );
                if ( material == null ) material = instance.Category.Material;
                brace.MaterialFT.ft = ( REXFamilyType_Material )familyConverter
                                         .GetFamily( material , ECategoryType.Material );

                brace.FacingOrientation = unitConverter.ConvertFromApi1to1
                    ( instance.FacingOrientation );
                return brace;
            }
            catch (Exception ex)
            {
                errors.AddFlags( 
                        ErrorReporting.ErrorAccumulator
                                .ErrorFlags.Flag65536 );
                errors.AddError( ex );
            }
            return null;
        }

        /// <summary>
        /// Builds a RefFloor from its foundation usage, analytical projection, level and height
        /// offset, analytical contours, shared floor type and optional slope. It returns null when
        /// no contour converts, and records Flag8 when anything throws.
        /// </summary>
        public RefFloor ConvertFloor( Floor floor )
        {
            try
            { 
                RefFloor refFloor = new RefFloor();
                // Only Isolated, Strip and Slab are mapped; any other usage leaves RefFloor's
                // default structuralUsage.
                switch ( floor.StructuralUsage )
                {
                    case SlabFoundationType.Isolated:
                        refFloor.structuralUsage = RefFloor.StructuralUsage.isolatedFoundation;
                        break;
                    case SlabFoundationType.Strip:
                        refFloor.structuralUsage = RefFloor.StructuralUsage.stripFoundation;
                        break;
                    case SlabFoundationType.Slab:
                        refFloor.structuralUsage = RefFloor.StructuralUsage.bearingGround;
                        break;
                }
                // Same convention as column projections: a negative id is stored as an integer,
                // and a non-negative one is resolved as a level.
                ElementId projectionId = 
                    modelConverter.GetParameterElementId( floor , 
                                     BuiltInParameter.STRUCTURAL_ANALYTICAL_FLOOR_PROJECTION ,
                                     "Vertical Projection" );
                if ( projectionId != null )
                {
                    if ( projectionId.IntegerValue < 0 )
                        refFloor.vertProjection.SetParameter( projectionId.IntegerValue );
                    else
                        refFloor.vertProjection.SetParameter( FindLevelById( projectionId ) );
                }
                    
                refFloor.UnId = new RvtUniqueId( floor.UniqueId );
                Parameter levelParam = modelConverter.FindParameter( floor ,
                    BuiltInParameter.LEVEL_OF_CONSTRAINT , "Level" );
                // FindParameter is used without a null check; a floor without this parameter
                // throws and is rejected with Flag8.
                refFloor.baseLevel.LevelRef = FindLevelById( levelParam.AsElementId() );
                refFloor.baseLevel.Offset = unitConverter.ConvertFromApi
                    ( modelConverter.GetParameterDouble( floor , 
                                             BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM ,
                                             "Height Offset From Level" ) );

                // The floor must have an analytical model; each profile built from its active
                // curves becomes one solid, and failed profiles are skipped.
                AnalyticalModel analyticalModel = floor.GetAnalyticalModel();
                PlateObject plate = PlateObject.CreateProfile( analyticalModel.GetCurves( 
                                                                 AnalyticalCurveType.ActiveCurves ) );
                for ( int i = 0; i < plate.profiles.Count; i++ )
                {
                    var solid = ConvertContour( plate.profiles[i] );
                    if ( solid != null )
                        refFloor.analyticalModel.singleFloorArrayList.Add( solid ); 
                }
                // A floor whose analytical contours all fail is dropped without an error flag,
                // unlike walls, which are kept without contours.
                if ( refFloor.analyticalModel.singleFloorArrayList.Count == 0 )
                    return null;

                // Floor types are deduplicated by name and foundation flag. An existing type is
                // reused, and a new one is appended with its index taken as the last slot. For
                // example, with 3 types already stored, the new one is read back from index 2.
                DataFloorType floorType = new DataFloorType();
                modelConverter.ReadFloorType( ref floor , ref floorType );
                int typeIndex = referenceModel
                .CheckExistFloorType( floorType.name , floorType.IsFundation );
                if ( typeIndex < 0 )
                {
                    referenceModel.Add( floorType );
                    typeIndex = referenceModel.SizeFloorType() - 1;
                }
                refFloor.floorType = referenceModel.GetFloorType( typeIndex );

                // Only sloped floors get a slope arrow computed into the RefFloor; flat floors
                // keep the default.
                if ( modelConverter
                            .IsSlopedFloor( floor ) )
                {
                    modelConverter.ComputeSlopeArrow( ref refFloor );
                }
                return refFloor;
            }
            catch (Exception ex)
            {
                errors.AddFlags( 
                    ErrorReporting.ErrorAccumulator
                              .ErrorFlags.Flag8 );
                errors.AddError( ex );
            }
            return null;
        }

        /// <summary>
        /// Builds a RefWall from its location line, base constraint, top constraint or unconnected
        /// height, location curve, optional analytical contours, shared wall type and orientation.
        /// It returns null when the location curve does not convert, and records Flag8 when
        /// anything throws.
        /// </summary>
        public RefWall ConvertWall( Wall wall )
        {
            try
            {
                RefWall refWall = new RefWall();
                refWall.UnId = new RvtUniqueId( wall.UniqueId );
               
                // The location line setting is kept as the raw integer value of the parameter.
                refWall.locationLine = modelConverter.GetParameterInt( wall
                                                        , BuiltInParameter.WALL_KEY_REF_PARAM
                                                        , "Location Line" );
                Parameter baseParam = modelConverter.FindParameter(
                                     wall , BuiltInParameter.WALL_BASE_CONSTRAINT ,
                                     "Base Constraint" );
                // FindParameter is used without a null check, so a wall lacking a base constraint
                // throws into the catch and is rejected.
                refWall.baseConstraint.LevelRef = FindLevelById( baseParam.AsElementId() );
                refWall.baseConstraint.Offset = unitConverter
                    .ConvertFromApi( modelConverter
                                     .GetParameterDouble( wall , BuiltInParameter.WALL_BASE_OFFSET , "Base Offset" ) );

                // A negative top id marks an unconnected wall, whose height is stored instead of a
                // level. A non-negative id is a top level, with its offset stored on that level
                // reference.
                ElementId topId = modelConverter.GetParameterElementId( wall ,
                                    BuiltInParameter.WALL_HEIGHT_TYPE , "Top Constraint" );
                if (topId != null)
                {
                    if (topId.IntegerValue < 0)
                    {
                        refWall.topConstraint.SetParameter( topId.IntegerValue );
                        refWall.unconnectedHeight = unitConverter
                                   .ConvertFromApi( modelConverter
                                   .GetParameterDouble( wall , BuiltInParameter.WALL_USER_HEIGHT_PARAM , "Unconnected Height" ) );
                    }
                    else
                    {
                        // If FindLevelById returns null here, writing the offset through
                        // topConstraint.Level may throw and reject the wall.
                        refWall.topConstraint.SetParameter( FindLevelById( topId ) );
                        refWall.topConstraint.Level.Offset = unitConverter
                                   .ConvertFromApi(modelConverter
                                   .GetParameterDouble( wall , BuiltInParameter.WALL_TOP_OFFSET , "Top Offset" ) );
                    }
                }
              
                // Walls must have a LocationCurve; a curve the converter cannot handle drops the
                // wall without an error flag.
                refWall.location.curve = UnitConversion.CurveConverter
                         .ToSynCurve( ( wall.Location as LocationCurve ).Curve );
                if ( refWall.location.curve == null )
                {
                    return null;
                }

                // The analytical model is optional here, so a wall with none, or with no
                // convertible contour, is still returned.
                AnalyticalModel analyticalModel = wall.GetAnalyticalModel();
                if ( analyticalModel != null )
                {
                    PlateObject plate = PlateObject.CreateProfile( 
                                      analyticalModel.GetCurves( AnalyticalCurveType.ActiveCurves ) );
                    if ( plate != null )
                    {
                        for ( int i = 0; i < plate.profiles.Count; i++ )
                        {
                            SingleSolid solid = ConvertContour( plate.profiles[i] );
                            if ( solid != null )
                                refWall.analyticalModel.singleWallArrayList.Add( solid );
                        }
                    }
                }

                // Wall types are deduplicated by name only, using the same
                // append-then-take-last-index scheme as floor types.
                DataWallType wallType = new DataWallType();
                modelConverter.ReadWallType( ref wall , ref wallType );
                int typeIndex = referenceModel
                               .CheckExistWallType( wallType.name );
                if (typeIndex < 0)
                {
                    referenceModel.Add( wallType );
                    typeIndex = referenceModel.SizeWallType() - 1;
                } 
                refWall.wallType = referenceModel.GetWallType( typeIndex );

                // The orientation is copied component by component without unit conversion,
                // because it is a direction.
                refWall.orientation.x = wall.Orientation.X;
                refWall.orientation.y = wall.Orientation.Y;
                refWall.orientation.z = wall.Orientation.Z;
                return refWall;
            }
            catch (Exception ex)
            {
                errors.AddFlags( 
                    ErrorReporting.ErrorAccumulator
                     .ErrorFlags.Flag8 );
                errors.AddError( ex ); 
            }
            return null;
        }

        /// <summary>
        /// Builds a RefOpening from either a rectangle or a list of boundary curves, base and top
        /// constraints with offsets, and unconnected height. If the opening has a host, that host
        /// must already be a floor or wall in referenceModel. Otherwise null is returned and the
        /// opening is not added.
        /// </summary>
        public RefOpening ConvertOpening( Opening opening )
        {
            try
            {
                RefOpening refOpening = new RefOpening();
                refOpening.UnId = new RvtUniqueId( opening.UniqueId );
                // A rectangular boundary stores two corner points; any other boundary stores each
                // curve as a segment.
                refOpening.IsRectangle = opening.IsRectBoundary;
                if(!refOpening.IsRectangle)
                {
                    // A single boundary curve that fails to convert rejects the whole opening, and
                    // no error flag is recorded.
                    for ( int j = 0; j < opening.BoundaryCurves.Size; j++ )
                    {
                        Curve boundary = opening.BoundaryCurves.get_Item( j );
                        SynCurve curve = UnitConversion.CurveConverter.ToSynCurve( boundary );
                        if ( curve == null )
                        {
                            return null;
                        }
                        refOpening.curveArray.AddSegment( curve );
                    }                
                }
                else
                {
                    // The corners are copied into new XYZ values before conversion, so only the
                    // converted copies are stored in the rectangle.
                    XYZ pt0 = new XYZ(opening.BoundaryRect[0].X
                                      , opening.BoundaryRect[0].Y
                                      , opening.BoundaryRect[0].Z);
                    XYZ pt1 = new XYZ(opening.BoundaryRect[1].X
                                      , opening.BoundaryRect[1].Y
                                      , opening.BoundaryRect[1].Z);
                    refOpening.rectangle[0] = unitConverter.ConvertFromApi( pt0 );
                    refOpening.rectangle[1] = unitConverter.ConvertFromApi( pt1 );
                }
                // Constraints are read only when the parameter exists, because openings in floors
                // may not carry the wall constraint parameters.
                Parameter constraint = modelConverter
                                     .FindParameter( opening ,BuiltInParameter.WALL_BASE_CONSTRAINT,
                                                 "Base Constraint" );
                if ( constraint != null ) refOpening.BaseConstraint.LevelRef = FindLevelById( constraint.AsElementId() );
                constraint = modelConverter.FindParameter( opening, BuiltInParameter.WALL_HEIGHT_TYPE,
                                                    "Top Constraint" );
                if ( constraint != null ) refOpening.TopConstraint.LevelRef = FindLevelById( constraint.AsElementId() );
                // The offsets and height are read even when the constraint parameters were missing
                // above; a failing read goes to the catch and records Flag524288.
                refOpening.BaseConstraint.Offset = unitConverter.ConvertFromApi
                    ( modelConverter.GetParameterDouble( opening , 
                                             BuiltInParameter.WALL_BASE_OFFSET ,
                                             "Base Offset" ) );
                refOpening.TopConstraint.Offset = unitConverter.ConvertFromApi
                    ( modelConverter.GetParameterDouble( opening , 
                                         BuiltInParameter.WALL_TOP_OFFSET , "Top Offset" ) );
                refOpening.UnconnectedHeight = unitConverter.ConvertFromApi
                    ( modelConverter.GetParameterDouble( opening , 
                                         BuiltInParameter.WALL_USER_HEIGHT_PARAM , "Unconnected Height" ) );
                // Hostless openings are kept and marked unattached, while hosted ones depend on
                // AttachOpeningToHost finding the host in the model.
                if (opening.Host == null)                
                    refOpening.IsAttachedToHost = false;
                else
                {
                    if ( AttachOpeningToHost( refOpening , opening.Host.UniqueId ))                      
                        refOpening.IsAttachedToHost = true;
                    else
                        return null;
                }
                return refOpening;
            }
            catch (Exception ex)
            {
                errors.AddFlags(  
                        ErrorReporting.ErrorAccumulator
                                 .ErrorFlags.Flag524288 );
                errors.AddError( ex );
            }
            return null;
        }   

        /// <summary>
        /// Copies the unique id and name and stores the elevation after unit conversion. A null
        /// level returns null, which CollectLevels counts as a failure.
        /// </summary>
        public RefLevel ConvertLevel( Level level )
        {
            if ( level == null )
                return null;
            RefLevel refLevel =
                new RefLevel();
            refLevel.UnId = 
               new RvtUniqueId( level.UniqueId );
            refLevel.LevelName = 
                level.Name;
            refLevel.m_elevation =  
                unitConverter.ConvertFromApi( level.Elevation );            
            return refLevel;
        }

        /// <summary>
        /// Collects a group's name, id and members, resolving each member through referenceModel by
        /// unique id. Members that were not converted still get a lookup, and its result is passed
        /// on as is. There is no try block here, so an exception stops the group loop in
        /// SynchronizeModel.
        /// </summary>
        public RefGroup ConvertGroup( Group group )
        {
            RefGroup refGroup = new RefGroup();
            refGroup.UnId = new RvtUniqueId( group.UniqueId );
            refGroup.GroupName = group.Name;

            // The member count is read once before the loop, and each member is then taken by
            // index.
            int count = group.Members.Size;
            for ( int i = 0; i < count; i++ )
            {
                var member = group.Members.get_Item( i );
                string memberUniqueId = member.UniqueId;
                RvtUniqueId refUnId = new RvtUniqueId( memberUniqueId );
                // The lookup covers every kind of element already in the model, which is why
                // groups are processed after all other element types.
                var refElement = referenceModel.GetElemFromUnId( refUnId );
                refGroup.AddElementToGroup( ref refElement );
            }
            return refGroup;
        }

        #endregion

        #region Other actions

        /// <summary>
        /// Picks the section family type from the instance's certified category. A column gets a
        /// parametric section and a beam gets a database section. A Rebar-category instance tries
        /// both, with database first for StructAnal and parametric first otherwise. Any other
        /// category returns null, which callers report as MissingSection.
        /// </summary>
        REXFamilyType_Section GetSectionFamilyType( FamilyInstance instance , 
            EnumSynchAppType appType )
        {
            REXFamilyType_Section section = null;
            try
            {
                // The category is certified on the instance itself here, whereas
                // CollectFamilyInstances certifies the symbol.
                ECategoryType category = familyConverter.GetCertifiedCategoryOfElement( instance );
                if ( category == ECategoryType.Structural_Column )
                    section = ( REXFamilyType_ParamSection )familyConverter.GetFamily
                            ( instance , ECategoryType.Structural_Column );
                if ( category == ECategoryType.Structural_Beam )
                    section = ( REXFamilyType_DBSection )familyConverter.GetFamily
                            ( instance , ECategoryType.Structural_Beam );
                // For the Rebar category, the first lookup's result decides; the second lookup
                // runs only when the first returns null.
                if ( category == ECategoryType.Rebar )
                {
                    if ( appType == EnumSynchAppType.StructAnal )
                    {
                        // Database section settings have priority
                        section = ( REXFamilyType_DBSection )familyConverter.GetFamily
                                ( instance , ECategoryType.Structural_Beam );
                        if ( section == null )
                            section = ( REXFamilyType_ParamSection )familyConverter.GetFamily
                                  ( instance , ECategoryType.Structural_Column );
                    }
                    else
                    {
                        // Parametric section settings have priority
                        section = ( REXFamilyType_ParamSection )familyConverter.GetFamily
                                ( instance , ECategoryType.Structural_Column );
                        if ( section == null )
                            section = ( REXFamilyType_DBSection )familyConverter.GetFamily
                                  ( instance , ECategoryType.Structural_Beam );
                    }
                }
            }
            catch
            {
                // Exceptions are recorded only as Flag16384, without the exception object, and
                // null is returned so the caller reports a missing section.
                errors.AddFlags( 
                    ErrorReporting.ErrorAccumulator
                           .ErrorFlags.Flag16384 );
            }
            return section;
        }

        /// <summary>
        /// Turns one plate contour into a SingleSolid: main-shape curves become the outline and
        /// each hole becomes its own curve array. If any outline curve fails to convert, the whole
        /// solid is null, and callers then skip it.
        /// </summary>
        SingleSolid ConvertContour( PlateContour contour )
        {
            SingleSolid solid = new SingleSolid();
            for ( int i = 0; i < contour.main_shape.Curves.Count; i++)
            {
                var curve = contour.main_shape.Curves[i];
                var synCurve = UnitConversion.CurveConverter.ToSynCurve( curve );
                if ( synCurve == null ) return null;
                solid.curveArray.AddSegment( synCurve );
            }
            // The holes are converted after the outline and added in contour order.
            for ( int i = 0; i < contour.holes.Count; i++)
            {
                solid.holesCurveArrayList.Add( ConvertCurveArray( contour.holes[i] ) );
            }
            return solid;
        }

        /// <summary>
        /// Converts each curve of a plate item into a segment in order; the first curve that fails
        /// to convert makes the whole array null.
        /// </summary>
        DataCurveArray ConvertCurveArray( PlateItem item )
        {
            DataCurveArray curves = new DataCurveArray();
            for ( int i = 0; i < item.Curves.Count; i++)
            {
                var curve = item.Curves[i];
                var synCurve = UnitConversion.CurveConverter.ToSynCurve( curve );
                if ( synCurve == null ) return null;
                curves.AddSegment( synCurve );
            }
            return curves;
        }

        #endregion
        
    }
}
