/*
 * Turns reinforcement geometry held by StirrupShape and RebarBar objects into rebar families
 * through one shared REXFamilyConverter. It then writes the converter's result back onto those
 * objects: shape code, dimensions, placement transform, position and direction. Each placement
 * method follows the same path. It reads a flat x,y,z coordinate array and two signed hook codes,
 * whose absolute value is an angle in degrees and whose sign picks an orientation. It takes or
 * derives a plane normal, calls converter.GetRebar, and finally re-signs the hook codes from the
 * orientations the converter returned. The converter lives from construction until Release closes
 * and nulls it, so no placement call may follow Release.
 */
using System;
using System.Collections.Generic;

using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using REX.ContentGenerator.Geometry;
using REX.Common.Geometry;
using REX.Reinforcement;

using GeometryModel;
using RebarBars;
using RebarGeometry;
using Stirrups;

using AXYZ = REX.Common.Geometry.REXxyz;
using AUtil = REX.Common.Geometry.REXGeomUtilityBase;



namespace RebarPlacement
{
    /// <summary>
    /// Each instance owns one converter for its whole life. The shape database name given at
    /// construction goes to every GetRebar call until SetShapeDbName changes it.
    /// </summary>
    internal class RebarPlacer
    {
        #region MEMBER
        /// <summary>
        /// Created in the constructor with database access off. Every placement method uses it to
        /// build rebar families, and the type-description placements also use it to resolve bar
        /// types. Release closes it and sets it to null.
        /// </summary>
        protected REXFamilyConverter                converter;
        /// <summary>
        /// Holds the last description built by CreateBarTypeDescription or set through
        /// SetBarTypeDescription. The placement methods receive their description as an argument
        /// and never read this field.
        /// </summary>
        protected REXRebarBarTypeDescription        barTypeDescription;

        /// <summary>
        /// Only GetLabel and SetLabel touch this value; no placement method reads or writes it.
        /// </summary>
        protected string                            label;
        /// <summary>
        /// Passed as the shape database name argument of every converter.GetRebar call in this
        /// class.
        /// </summary>
        protected string                            shapeDbName;
						/// <summary>
						/// Only returned by GetDatabasePath. The converter is never given this
						/// path, and its DatabaseAccess is set to none.
						/// </summary>
						protected string                            dbPath;
        #endregion

        //============================================================================
        public RebarPlacer ( string ShapeDbName , string DbPath ) : this( ShapeDbName , DbPath , false )
        { }

        //============================================================================
        public RebarPlacer ( string ShapeDbName , string DbPath , bool UseAllShapeCodes )
        {
            // The settings must be applied before any GetFamily or GetRebar call, because every
            // later placement reads them through this same converter.
            converter = new REXFamilyConverter();
            converter.Settings.DatabaseAccess = EDBAccess.e_None;
            converter.Settings.MirroredShapeAnalysis = false;
            // With UseAllShapeCodes true, CodeFilteredShapeAnalysis is false; with the default
            // false it is true. The two-argument constructor passes false.
            converter.Settings.CodeFilteredShapeAnalysis = !UseAllShapeCodes;

            dbPath       = DbPath;
            shapeDbName   = ShapeDbName;
        }

        //============================================================================
        public void Release()
        {
            // The description field is dropped and the converter is closed and nulled. Any later
            // placement call would dereference a null converter, so this must be the last call on
            // the instance.
            barTypeDescription = null;
            converter.Close();
            converter = null;
        }

        //============================================================================
        public string GetDatabasePath()
        {
            return dbPath;
        }

        //============================================================================
        public string GetLabel()
        {
            return label;
        }

        //============================================================================
        public void SetLabel( string value )
        {
            label = value;
        }

        //============================================================================
        public string GetShapeDbName()
        {
            return shapeDbName;
        }

        //============================================================================
        public void SetShapeDbName( string value )
        {
            shapeDbName = value;
        }

        //============================================================================
        public REXRebarBarTypeDescription GetBarTypeDescription()
        {
            return barTypeDescription;
        }

        //============================================================================
        public void SetBarTypeDescription( REXRebarBarTypeDescription value )
        {
            // Stores a new REXRebarBarTypeDescription built from value, not the caller's instance.
            // GetBarTypeDescription then returns that new object.
            barTypeDescription = new REXRebarBarTypeDescription( value );
        }


        /*************************************/
        /*        STIRRUPS                   */
        /*************************************/
        #region STIRRUP
        
        //============================================================================
        public bool PlaceStirrup ( StirrupShape Stirrup ,
                                    REXRebarBarTypeDescription rebarBarTypeDescr ,
                                    bool Seismic )
        {
            // A null description returns false before the stirrup is read or changed.
            if( rebarBarTypeDescr == null ) return false;
            // StartPoint of this state doubles as the stored plane normal. StartIndex and EndIndex
            // are signed hook codes, and PrimaryCurve holds the points as consecutive x,y,z
            // triples.
            GeometryState rebStr = Stirrup.GetGeometryState();
            // The family is resolved up front. If the cast to a bar type yields null, no rebar is
            // built later, but Direction and a derived normal are still written before the method
            // returns false.
            REXFamilyType rebarTypeFamily = converter.GetFamily( rebarBarTypeDescr , EElementType.e_Rebar , EMaterial.e_RebarSteel , ECategoryType.e_SharedParameterOnly );
            REXFamilyType_RebarBarType rebarBarType = rebarTypeFamily as REXFamilyType_RebarBarType;

            // The curve needs more than one coordinate value. Otherwise nothing is built, the
            // stirrup is not touched, and the method returns false.
            if( rebStr.PrimaryCurve.Length > 1 )
            {
                // hooks of stirrup
                REXFamilyType_RebarHook rebarHook = new REXFamilyType_RebarHook();
                rebarHook.Parameters.Stirrup = true;
                rebarHook.Parameters.Seismic = Seismic;
                // The sign of the start code picks the start hook's orientation: negative gives
                // Right, zero or positive gives Left. For example, -135 gives a Right hook.
                if( rebStr.StartIndex < 0 )
                { // disturbance
                    rebarHook.Parameters.HookOrient = EHookOrient.e_Right;
                }
                else
                { // regular
                    rebarHook.Parameters.HookOrient = EHookOrient.e_Left;
                }
                // Only an absolute value of exactly 90, 135 or 180 selects an angle. Any other
                // value, including 0 or 45, leaves the hook with e_None, so -135 becomes a Right
                // hook at 135 degrees.
                switch( Math.Abs( rebStr.StartIndex ) )
                {
                    case 90:
                        rebarHook.Parameters.Angle = EHookAngles.e_90;
                        break;
                    case 135:
                        rebarHook.Parameters.Angle = EHookAngles.e_135;
                        break;
                    case 180:
                        rebarHook.Parameters.Angle = EHookAngles.e_180;
                        break;
                    default:
                        rebarHook.Parameters.Angle = EHookAngles.e_None;
                        break;
                }
                // The end hook is built independently with the same stirrup and seismic flags as
                // the start hook.
                REXFamilyType_RebarHook rebarHook_2 = new REXFamilyType_RebarHook();
                rebarHook_2.Parameters.Stirrup = true;
                rebarHook_2.Parameters.Seismic = Seismic;
                // The end code uses the opposite sign mapping from the start code: negative gives
                // Left, zero or positive gives Right. For example, EndIndex 90 gives a Right hook
                // at 90 degrees.
                if( rebStr.EndIndex < 0 )
                {
                    rebarHook_2.Parameters.HookOrient = EHookOrient.e_Left;
                }
                else
                {
                    rebarHook_2.Parameters.HookOrient = EHookOrient.e_Right;
                }
                switch( Math.Abs( rebStr.EndIndex ) )
                {
                    case 90:
                        rebarHook_2.Parameters.Angle = EHookAngles.e_90;
                        break;
                    case 135:
                        rebarHook_2.Parameters.Angle = EHookAngles.e_135;
                        break;
                    case 180:
                        rebarHook_2.Parameters.Angle = EHookAngles.e_180;
                        break;
                    default:
                        rebarHook_2.Parameters.Angle = EHookAngles.e_None;
                        break;
                }

                // creation of stirrup
                AXYZ normal;
                // StartPoint is used as the normal when it exists and one of its first three
                // components is greater than 1e-5. Otherwise the normal is derived from the curve
                // and stored back.
                if( ( rebStr.StartPoint != null ) && ( rebStr.StartPoint.Length > 0 ) && ( ( rebStr.StartPoint[0] > 0.00001 ) || ( rebStr.StartPoint[1] > 0.00001 ) || ( rebStr.StartPoint[2] > 0.00001 ) ) )
                {    // proper normal is defined
                    normal = new AXYZ( rebStr.StartPoint[0] , rebStr.StartPoint[1] , rebStr.StartPoint[2] );
                }
                else
                { // it is necessary to compute normal
                    // More than six coordinate values means the curve reaches a third point. The
                    // normal then comes from u (point 0 to point 1) and v (point 1 to point 2),
                    // combined by MultiplyVector in the order v, u, then made unit length.
                    if( rebStr.PrimaryCurve.Length > 6 )
                    {
                        double[] u_vect = AUtil.SubXYZ( AUtil.GetXYZ( rebStr.PrimaryCurve , 1 ) , AUtil.GetXYZ( rebStr.PrimaryCurve , 0 ) );
                        double[] v_vect = AUtil.SubXYZ( AUtil.GetXYZ( rebStr.PrimaryCurve , 2 ) , AUtil.GetXYZ( rebStr.PrimaryCurve , 1 ) );
                        normal = new AXYZ( AUtil.UnitVector( AUtil.MultiplyVector( v_vect , u_vect ) ) );
                    }
                    else
                    {
                        // With too few points to span a plane, world Z is taken as the normal.
                        normal = new AXYZ( 0.0 , 0.0 , 1.0 );
                    }
                    // The derived normal is written into the stirrup at once. It stays there even
                    // if building the rebar fails below, so the next call reuses it instead of
                    // deriving it again.
                    rebStr.StartPoint = normal.getDblArray();
                    Stirrup.SetGeometryState( rebStr );
                }

                REXFamilyType_Rebar familyRebar = null;
                List<AXYZ> points = new List<AXYZ>();
                if( rebarBarType != null )
                {
                    // The count is (Length + 1) / 3 with integer division. For example, 12 values
                    // give 13 / 3 = 4 points, and 6 values give 2.
                    int number_of_points = ( rebStr.PrimaryCurve.Length + 1 ) / 3;
                    for( int i = 0 ; i < number_of_points ; i++ )
                    {
                        points.Add( new AXYZ( rebStr.PrimaryCurve[i * 3] , rebStr.PrimaryCurve[i * 3 + 1] , rebStr.PrimaryCurve[i * 3 + 2] ) );
                    }
                    if( rebStr.IsValid )
                    {   // stirrup is to be closed and we need to add the first point also to its end
                        // Appending the first point again turns, for example, a 4-corner outline
                        // into 5 points, so the polyline ends where it starts.
                        points.Add( new AXYZ( rebStr.PrimaryCurve[0] , rebStr.PrimaryCurve[1] , rebStr.PrimaryCurve[2] ) );
                    }
                    // The true flag, the stirrup-flagged hooks and the instance's shapeDbName go
                    // to the converter. The returned family carries the matched shape, its
                    // transforms, its origin and the final hook orientations.
                    familyRebar = converter.GetRebar( points , normal , rebarBarType , true , rebarHook , rebarHook_2 , shapeDbName );
                }

                // Direction is replaced before the success check, so a failed placement still
                // leaves a fresh array. That array holds the X axis of the stirrup's current
                // Placement.
                Stirrup.Direction = new double[3];
                // The family's local X axis is used only when the family exists and has a Vector.
                if( ( familyRebar != null ) && ( familyRebar.Vector != null ) )
                {
                    familyRebar.Trans3D_Loc.BasisX.CopyTo( Stirrup.Direction , 0 );
                }
                else
                {
                    Stirrup.Placement.BasisX.CopyTo( Stirrup.Direction , 0 );
                }

                // After the direction update, a missing family ends the call with false. The hook
                // signs, mark, dimensions and position are then left unchanged.
                if( familyRebar == null ) return false;

                // storing hook shift and angle together with stirrup parameters
                if( familyRebar.HookStart.Parameters.HookOrient == EHookOrient.e_Left )
                {
                    // The converter may return different hook orientations than were requested, so
                    // each code's sign is rewritten from the result while its magnitude is kept.
                    // Left becomes negative and anything else positive, so 135 with a Left start
                    // hook becomes -135.
                    rebStr.StartIndex = -Math.Abs( rebStr.StartIndex );
                }
                else
                {
                    rebStr.StartIndex = Math.Abs( rebStr.StartIndex );
                }
                if( familyRebar.HookEnd.Parameters.HookOrient == EHookOrient.e_Left )
                {
                    rebStr.EndIndex = -Math.Abs( rebStr.EndIndex );
                }
                else
                {
                    rebStr.EndIndex = Math.Abs( rebStr.EndIndex );
                }

                // REX data
                Stirrup.Mark = familyRebar.Shape.Parameters.Code;
                // The dimensions come from the matched shape's parameters, wrapped in a new
                // REXRebarShapeDimensions.
                Stirrup.Dimensions = new REXRebarShapeDimensions( familyRebar.Shape.Parameters.Dimensions );
                // transformation to global coordinate system
                Stirrup.Placement = new REX.Common.Geometry.TransformDbl( familyRebar.Trans3D_Loc );
                // Position is reset so that neither branch below can leave a value from an earlier
                // call.
                Stirrup.Position = new double[3];
                // A non-empty shape code together with an origin means a placed shape. The
                // position is then the family origin mapped through the local transform into
                // global coordinates.
                if( ( Stirrup.Mark != "" ) && ( familyRebar.Origin != null ) )
                {
                    Stirrup.Placement = new REX.Common.Geometry.TransformDbl( familyRebar.Trans3D_Loc );
                    Stirrup.Position = familyRebar.Origin.getDblArray();
                    Stirrup.Position = AUtil.TransformSinglePt2Global( Stirrup.Position , Stirrup.Placement );
                    // store computed normal
                    familyRebar.Trans3D_Loc.BasisZ.CopyTo( rebStr.StartPoint , 0 );
                }
                else
                {
                    // Without a shape code or an origin, the 2D transform is used instead. The
                    // position falls back to the first curve point, and Direction is overwritten
                    // with that transform's X axis.
                    Stirrup.Placement = new REX.Common.Geometry.TransformDbl( familyRebar.Trans3D_2D );
                    Stirrup.Position = AUtil.GetXYZ( rebStr.PrimaryCurve , 0 );
                    familyRebar.Trans3D_2D.BasisX.CopyTo( Stirrup.Direction , 0 );
                }
                // The re-signed hook codes and any updated normal reach the stirrup only here,
                // after the placement fields are set.
                Stirrup.SetGeometryState( rebStr );

                // compute contour direction - it may have been changed after creation of shape family because the direction affects whether hooks are to be reversed or not
                if( familyRebar.ContourLoc != null )
                {
                    // ContourLoc is cast straight to ContourElem, so any other runtime type would
                    // throw here. The true argument is passed through to GetPointList.
                    List<AXYZ> cont_pts = ( (ContourElem)familyRebar.ContourLoc ).GetPointList( true );
                    // The third point is checked when there are more than two, otherwise the
                    // second.
                    AXYZ pt = ( cont_pts.Count > 2 ) ? cont_pts[2] : cont_pts[1];
                    // direction of hooks should be computed differently if hooks are facing outside of the shape
                    if( ( pt.x < 0 ) && ( cont_pts.Count < 3 ) )
                    {   // reverse direction of hook for open shape
                        // Only a two-point contour whose checked point has negative local x is
                        // flipped. For example, Direction (1,0,0) becomes (-1,0,0).
                        Stirrup.Direction = AUtil.MultiplyVector( Stirrup.Direction , -1 );
                    }
                }

                // True means a family was built and all output fields on the stirrup were updated.
                return true;
            }
            // Reached only when the curve has at most one coordinate value.
            return false;
        }

        //============================================================================
        public bool PlaceBarWithHooks ( StirrupShape Stirrup ,
                                    REXFamilyType_RebarBarType rebarBarType ,
                                    REXFamilyType_RebarHook hook ,
                                    REXFamilyType_RebarHook hook_2 )
        {
            // An empty shape database tag makes the chain below use the GetRebar overload without
            // the extra tag argument.
            return PlaceBarWithHooksAndTag( Stirrup , rebarBarType , hook , hook_2 , "" );
        }

        //============================================================================
        public bool PlaceBarWithHooksAndTag ( StirrupShape Stirrup ,
                                    REXFamilyType_RebarBarType rebarBarType ,
                                    REXFamilyType_RebarHook hook ,
                                    REXFamilyType_RebarHook hook_2 , string ShpDb )
        {
            // Passes false for shapeSelFilteredByCode, and that value then goes to GetRebar.
            return PlaceBarWithHooksAndTagFlag( Stirrup , rebarBarType , hook , hook_2 , ShpDb , false );
        }

        //============================================================================
        public bool PlaceBarWithHooksAndTagFlag ( StirrupShape Stirrup ,
                                    REXFamilyType_RebarBarType rebarBarType ,
                                    REXFamilyType_RebarHook hook ,
                                    REXFamilyType_RebarHook hook_2 , string ShpDb , bool shapeSelFilteredByCode )
        {
            // This variant takes an already resolved bar type and ready-made hooks. It does no
            // family lookup and no hook setup, and a null bar type returns false before the
            // stirrup is read.
            if( null == rebarBarType )
                return false;

            GeometryState rebStr = Stirrup.GetGeometryState();
            if( rebStr.PrimaryCurve.Length > 1 )
            {
                // create normal
                AXYZ normal;
                // Unlike PlaceStirrup, validity here is judged by the length of the vector
                // exceeding 1e-5. Any non-zero direction, including one with negative components,
                // is kept as the normal.
                if( ( rebStr.StartPoint != null ) && ( rebStr.StartPoint.Length > 0 ) && ( AUtil.GetLength( rebStr.StartPoint ) > 0.00001 ) )
                {    // proper normal is defined if not zero normal
                    normal = new AXYZ( rebStr.StartPoint[0] , rebStr.StartPoint[1] , rebStr.StartPoint[2] );
                }
                else
                { // it is necessary to compute normal
                    // Same derivation as in PlaceStirrup: u and v come from the first three curve
                    // points and are combined in the order v, u.
                    if( rebStr.PrimaryCurve.Length > 6 )
                    {
                        double[] u_vect = AUtil.SubXYZ( AUtil.GetXYZ( rebStr.PrimaryCurve , 1 ) , AUtil.GetXYZ( rebStr.PrimaryCurve , 0 ) );
                        double[] v_vect = AUtil.SubXYZ( AUtil.GetXYZ( rebStr.PrimaryCurve , 2 ) , AUtil.GetXYZ( rebStr.PrimaryCurve , 1 ) );
                        normal = new AXYZ( AUtil.UnitVector( AUtil.MultiplyVector( v_vect , u_vect ) ) );
                    }
                    else
                    {
                        normal = new AXYZ( 0.0 , 0.0 , 1.0 );
                    }
                    // The derived normal is saved on the stirrup before the build, so it persists
                    // even if GetRebar returns null.
                    rebStr.StartPoint = normal.getDblArray();
                    Stirrup.SetGeometryState( rebStr );
                }

                // creation of reinforcement family for stirrup
                REXFamilyType_Rebar rebar = null;
                List<AXYZ> points = new List<AXYZ>();
                // Only the stored points are sent. No closing point is appended here, whatever
                // IsValid holds.
                int number_of_points = ( rebStr.PrimaryCurve.Length + 1 ) / 3;
                for( int i = 0 ; i < number_of_points ; i++ )
                {
                    points.Add( new AXYZ( rebStr.PrimaryCurve[i * 3] ,
                                          rebStr.PrimaryCurve[i * 3 + 1] ,
                                          rebStr.PrimaryCurve[i * 3 + 2] ) );
                }

                // A non-empty ShpDb goes to GetRebar as an extra argument after shapeDbName. Both
                // overloads receive shapeSelFilteredByCode.
                if( ShpDb != "" )
                    rebar = converter.GetRebar( points , normal , rebarBarType , true , hook , hook_2 , shapeDbName , ShpDb , shapeSelFilteredByCode );
                else
                    rebar = converter.GetRebar( points , normal , rebarBarType , true , hook , hook_2 , shapeDbName , shapeSelFilteredByCode );

                // As in PlaceStirrup, Direction is rebuilt before the success check. Without a
                // family or its Vector, the stirrup's existing Placement X axis is used.
                Stirrup.Direction = new double[3];
                if( ( rebar != null ) && ( rebar.Vector != null ) )
                {
                    rebar.Trans3D_Loc.BasisX.CopyTo( Stirrup.Direction , 0 );
                }
                else
                {
                    Stirrup.Placement.BasisX.CopyTo( Stirrup.Direction , 0 );
                }

                // A null family ends here with false. The direction and any derived normal have
                // already been written.
                if( rebar == null ) return false;

                // storing hook shift and angle together with stirrup parameters
                if( rebar.HookStart.Parameters.HookOrient == EHookOrient.e_Left )
                {
                    // The magnitude is kept and only the sign follows the returned start hook:
                    // Left becomes negative.
                    rebStr.StartIndex = -Math.Abs( rebStr.StartIndex );
                }
                else
                {
                    rebStr.StartIndex = Math.Abs( rebStr.StartIndex );
                }
                if( rebar.HookEnd.Parameters.HookOrient == EHookOrient.e_Left )
                {
                    rebStr.EndIndex = -Math.Abs( rebStr.EndIndex );
                }
                else
                {
                    rebStr.EndIndex = Math.Abs( rebStr.EndIndex );
                }

                // REX data
                Stirrup.Mark = rebar.Shape.Parameters.Code;
                // The mark and dimensions are copied from the matched shape's parameters whatever
                // the branch below.
                Stirrup.Dimensions = new REXRebarShapeDimensions( rebar.Shape.Parameters.Dimensions );
                // transformation to global coordinate system
                Stirrup.Position = new double[3];
                // A shape code plus an origin selects the local transform. The global position is
                // the origin mapped through that transform, and the local Z axis replaces the
                // stored normal.
                if( ( Stirrup.Mark != "" ) && ( rebar.Origin != ( AXYZ ) null ) )
                {
                    Stirrup.Placement = new REX.Common.Geometry.TransformDbl( rebar.Trans3D_Loc );
                    Stirrup.Position = rebar.Origin.getDblArray();
                    Stirrup.Position = AUtil.TransformSinglePt2Global( Stirrup.Position , Stirrup.Placement );
                    // store computed normal
                    rebar.Trans3D_Loc.BasisZ.CopyTo( rebStr.StartPoint , 0 );
                }
                else
                {
                    // Fallback for no code or no origin: 2D transform, first curve point as
                    // position, and that transform's X axis as Direction.
                    Stirrup.Placement = new REX.Common.Geometry.TransformDbl( rebar.Trans3D_2D );
                    Stirrup.Position = AUtil.GetXYZ( rebStr.PrimaryCurve , 0 );
                    rebar.Trans3D_2D.BasisX.CopyTo( Stirrup.Direction , 0 );
                }
                // Saves the re-signed hook codes and the normal; nothing is saved back before this
                // point except a derived normal.
                Stirrup.SetGeometryState( rebStr );

                // compute contour direction - it may have been changed after creation of shape family because the direction affects whether hooks are to be reversed or not
                if( rebar.ContourLoc != null )
                {
                    // Same contour check as in PlaceStirrup. A non-ContourElem contour would make
                    // this cast throw.
                    List<AXYZ> cont_pts = ( (ContourElem)rebar.ContourLoc ).GetPointList( true );
                    AXYZ pt = ( cont_pts.Count > 2 ) ? cont_pts[2] : cont_pts[1];
                    // direction of hooks should be computed differently if hooks are facing outside of the shape
                    if( ( pt.x < 0 ) && ( cont_pts.Count < 3 ) )
                    {   // reverse direction of hook for open shape
                        // Reverses Direction only for a two-point contour whose second point lies
                        // at negative local x.
                        Stirrup.Direction = AUtil.MultiplyVector( Stirrup.Direction , -1 );
                    }
                }

                // Success means all output fields were refreshed from the converter's family.
                return true;
            }
            // Reached when the curve has fewer than two coordinate values; the stirrup is left as
            // it was.
            return false;
        }

        //============================================================================
        public bool PlaceStirrupByName ( StirrupShape Stirrup , string BarSize , string BarSteel , bool Seismic )
        {
            // Building the description also replaces the shared barTypeDescription field, so
            // GetBarTypeDescription afterwards returns this size and steel.
            REXRebarBarTypeDescription into_rebarBarTypeDescr = CreateBarTypeDescription( BarSize , BarSteel );
            return PlaceStirrup( Stirrup , into_rebarBarTypeDescr , Seismic );
        }

        //============================================================================
        public bool PlaceStirrupByNameDefault ( StirrupShape Stirrup , string BarSize , string BarSteel )
        {
            // Places with non-seismic hooks.
            return PlaceStirrupByName( Stirrup , BarSize , BarSteel , false );
        }

				#endregion

        /*************************************/
        /*        RECTANGULAR LOOPS          */
        /*************************************/
        #region RECTLOOP
				
				//============================================================================
        public bool PlaceRebar ( RebarBar RectLoop ,
                                            REXRebarBarTypeDescription rebarBarTypeDescr ,
                                            bool Seismic )
        {
            // A null description returns false before the bar's shape data is read.
            if( rebarBarTypeDescr == null ) return false;
            // AxisVector of this pattern is the stored normal. Points is a flat x,y,z array, and
            // StartIndex and EndIndex are signed hook codes as for stirrups.
            PointPattern rebRectLoop = RectLoop.GetShapeData();
            REXFamilyType rebarTypeFamily = converter.GetFamily( rebarBarTypeDescr , EElementType.e_Rebar , EMaterial.e_RebarSteel , ECategoryType.e_SharedParameterOnly );
            // A result that is not a bar type leaves rebarBarType null. No family is built then,
            // and the method ends with false after updating Direction.
            REXFamilyType_RebarBarType rebarBarType = rebarTypeFamily as REXFamilyType_RebarBarType;

            // With at most one coordinate value the bar is left untouched and false is returned.
            if( rebRectLoop.Points.Length > 1 )
            {
                // hooks of rectangular loop
                REXFamilyType_RebarHook rebarHook = new REXFamilyType_RebarHook();
                // Hooks here are marked as non-stirrup hooks; the seismic flag is taken from the
                // caller.
                rebarHook.Parameters.Stirrup = false;
                rebarHook.Parameters.Seismic = Seismic;
                // Start code sign: negative gives Right, zero or positive gives Left, as in
                // PlaceStirrup.
                if( rebRectLoop.StartIndex < 0 )
                { // disturbance
                    rebarHook.Parameters.HookOrient = EHookOrient.e_Right;
                }
                else
                { // regular
                    rebarHook.Parameters.HookOrient = EHookOrient.e_Left;
                }
                // Exactly 90, 135 or 180 map to angles; any other magnitude gives e_None. For
                // example, StartIndex 180 becomes a Left hook at 180 degrees.
                switch( Math.Abs( rebRectLoop.StartIndex ) )
                {
                    case 90:
                        rebarHook.Parameters.Angle = EHookAngles.e_90;
                        break;
                    case 135:
                        rebarHook.Parameters.Angle = EHookAngles.e_135;
                        break;
                    case 180:
                        rebarHook.Parameters.Angle = EHookAngles.e_180;
                        break;
                    default:
                        rebarHook.Parameters.Angle = EHookAngles.e_None;
                        break;
                }
                REXFamilyType_RebarHook rebarHook_2 = new REXFamilyType_RebarHook();
                // Like the start hook, the end hook is not flagged as a stirrup hook.
                rebarHook_2.Parameters.Stirrup = false;
                rebarHook_2.Parameters.Seismic = Seismic;
                // End code sign: negative gives Left, zero or positive gives Right. For example,
                // EndIndex -90 gives a Left hook at 90 degrees.
                if( rebRectLoop.EndIndex < 0 )
                {
                    rebarHook_2.Parameters.HookOrient = EHookOrient.e_Left;
                }
                else
                {
                    rebarHook_2.Parameters.HookOrient = EHookOrient.e_Right;
                }
                switch( Math.Abs( rebRectLoop.EndIndex ) )
                {
                    case 90:
                        rebarHook_2.Parameters.Angle = EHookAngles.e_90;
                        break;
                    case 135:
                        rebarHook_2.Parameters.Angle = EHookAngles.e_135;
                        break;
                    case 180:
                        rebarHook_2.Parameters.Angle = EHookAngles.e_180;
                        break;
                    default:
                        rebarHook_2.Parameters.Angle = EHookAngles.e_None;
                        break;
                }

                // creation of rectangular loop
                AXYZ normal;
                // AxisVector is kept as the normal when its length exceeds 1e-5.
                if( ( rebRectLoop.AxisVector != null ) && ( rebRectLoop.AxisVector.Length > 0 ) && ( AUtil.GetLength( rebRectLoop.AxisVector ) > 0.00001 ) )
                {    // proper normal is defined
                    normal = new AXYZ( rebRectLoop.AxisVector[0] , rebRectLoop.AxisVector[1] , rebRectLoop.AxisVector[2] );
                }
                else
                { // it is necessary to compute normal
                    if( rebRectLoop.Points.Length > 6 )
                    {
                        double[] u_vect = AUtil.SubXYZ( AUtil.GetXYZ( rebRectLoop.Points , 1 ) , AUtil.GetXYZ( rebRectLoop.Points , 0 ) );
                        double[] v_vect = AUtil.SubXYZ( AUtil.GetXYZ( rebRectLoop.Points , 2 ) , AUtil.GetXYZ( rebRectLoop.Points , 1 ) );
                        // In this method u and v are combined in the order u, v before being made
                        // unit length.
                        normal = new AXYZ( AUtil.UnitVector( AUtil.MultiplyVector( u_vect , v_vect ) ) );
                    }
                    else
                    {
                        // Fallback normal for fewer than three points is world Z.
                        normal = new AXYZ( 0.0 , 0.0 , 1.0 );
                    }
                    // The derived normal is saved on the bar straight away, even if no family is
                    // built afterwards.
                    rebRectLoop.AxisVector = normal.getDblArray();
                    RectLoop.SetShapeData( rebRectLoop );
                }

                REXFamilyType_Rebar familyRebar = null;
                List<AXYZ> points = new List<AXYZ>();
                if( rebarBarType != null )
                {
                    // Points are read as whole triples: 9 values give (9 + 1) / 3 = 3 points. No
                    // closing point is added for this shape.
                    int number_of_points = ( rebRectLoop.Points.Length + 1 ) / 3;
                    for( int i = 0 ; i < number_of_points ; i++ )
                    {
                        points.Add( new AXYZ( rebRectLoop.Points[i * 3] , rebRectLoop.Points[i * 3 + 1] , rebRectLoop.Points[i * 3 + 2] ) );
                    }
                    // GetRebar receives false as the fourth argument here, where the stirrup
                    // methods pass true.
                    familyRebar = converter.GetRebar( points , normal , rebarBarType , false , rebarHook , rebarHook_2 , shapeDbName );
                }

                // Direction is refreshed before the success check. Without a family or its Vector,
                // it comes from the bar's existing Placement X axis.
                RectLoop.Direction = new double[3];
                if( ( familyRebar != null ) && ( familyRebar.Vector != null ) )
                {
                    familyRebar.Trans3D_Loc.BasisX.CopyTo( RectLoop.Direction , 0 );
                }
                else
                {
                    RectLoop.Placement.BasisX.CopyTo( RectLoop.Direction , 0 );
                }

                // A missing family returns false with the new Direction and any derived normal
                // already stored.
                if( familyRebar == null ) return false;

                // storing hook shift and angle together with rectangular loop parameters
                if( familyRebar.HookStart.Parameters.HookOrient == EHookOrient.e_Left )
                {
                    // Keeps the magnitude and re-signs from the returned start hook: Left becomes
                    // negative. For example, 90 with Left becomes -90.
                    rebRectLoop.StartIndex = -Math.Abs( rebRectLoop.StartIndex );
                }
                else
                {
                    rebRectLoop.StartIndex = Math.Abs( rebRectLoop.StartIndex );
                }
                if( familyRebar.HookEnd.Parameters.HookOrient == EHookOrient.e_Left )
                {
                    rebRectLoop.EndIndex = -Math.Abs( rebRectLoop.EndIndex );
                }
                else
                {
                    rebRectLoop.EndIndex = Math.Abs( rebRectLoop.EndIndex );
                }

                // REX data
                RectLoop.Label = familyRebar.Shape.Parameters.Code;
                // The dimensions come from the matched shape's parameters.
                RectLoop.Dimensions = new REXRebarShapeDimensions( familyRebar.Shape.Parameters.Dimensions );
                // transformation to global coordinate system
                RectLoop.Point = new double[3];
                // A non-empty label plus an origin selects the local transform. The point is the
                // origin in global coordinates, and the local Z axis replaces AxisVector.
                if( ( RectLoop.Label != "" ) && ( familyRebar.Origin != ( AXYZ ) null ) )
                {
                    RectLoop.Placement = new REX.Common.Geometry.TransformDbl( familyRebar.Trans3D_Loc );
                    RectLoop.Point = familyRebar.Origin.getDblArray();
                    RectLoop.Point = AUtil.TransformSinglePt2Global( RectLoop.Point , RectLoop.Placement );
                    // store computed normal
                    familyRebar.Trans3D_Loc.BasisZ.CopyTo( rebRectLoop.AxisVector , 0 );
                }
                else
                {
                    // Otherwise the 2D transform is used, the first input point becomes Point, and
                    // Direction takes that transform's X axis.
                    RectLoop.Placement = new REX.Common.Geometry.TransformDbl( familyRebar.Trans3D_2D );
                    RectLoop.Point = AUtil.GetXYZ( rebRectLoop.Points , 0 );
                    familyRebar.Trans3D_2D.BasisX.CopyTo( RectLoop.Direction , 0 );
                }
                // The shape data with the new hook signs and normal is written back only after the
                // placement fields are set.
                RectLoop.SetShapeData( rebRectLoop );

                // compute contour direction - it may have been changed after creation of shape family because the direction affects whether hooks are to be reversed or not
                if( familyRebar.ContourLoc != null )
                {
                    // ContourLoc must be a ContourElem at runtime, or this cast throws.
                    List<AXYZ> cont_pts = ( (ContourElem)familyRebar.ContourLoc ).GetPointList( true );
                    AXYZ pt = ( cont_pts.Count > 2 ) ? cont_pts[2] : cont_pts[1];
                    // direction of hooks should be computed differently if hooks are facing outside of the shape
                    if( ( pt.x < 0 ) && ( cont_pts.Count < 3 ) )
                    {   // reverse direction of hook for open shape
                        // Only a two-point contour with a negative-x second point flips Direction.
                        RectLoop.Direction = AUtil.MultiplyVector( RectLoop.Direction , -1 );
                    }
                }

                // True means every output field on the bar now reflects the built family.
                return true;
            }
            // Reached only when the point array is too short to hold two coordinate values.
            return false;
        }

        //============================================================================
        public bool PlaceRebarWithHooks ( RebarBar RectLoop ,
                                            REXFamilyType_RebarBarType rebarBarType ,
                                            REXFamilyType_RebarHook hook ,
                                            REXFamilyType_RebarHook hook_2 )
        {
            // The empty tag selects the GetRebar overload without a shape database tag.
            return PlaceRebarWithHooksAndTag( RectLoop , rebarBarType , hook , hook_2 , "" );
        }

        //============================================================================
        public bool PlaceRebarWithHooksAndTag ( RebarBar RectLoop ,
                                            REXFamilyType_RebarBarType rebarBarType ,
                                            REXFamilyType_RebarHook hook ,
                                            REXFamilyType_RebarHook hook_2 , string ShpDb )
        {
            // Passes false for shapeSelFilteredByCode.
            return PlaceRebarWithHooksAndTagFlag( RectLoop , rebarBarType , hook , hook_2 , ShpDb , false );
        }

        //============================================================================
        public bool PlaceRebarWithHooksAndTagFlag ( RebarBar RectLoop ,
                                            REXFamilyType_RebarBarType rebarBarType ,
                                            REXFamilyType_RebarHook hook ,
                                            REXFamilyType_RebarHook hook_2 , string ShpDb , bool shapeSelFilteredByCode )
        {
            // The bar type and hooks must already be prepared, for example with
            // ConfigureRebarHooks. A null bar type returns false before the bar is read.
            if( null == rebarBarType )
                return false;

            PointPattern rebRectLoop = RectLoop.GetShapeData();
            if( rebRectLoop.Points.Length > 1 )
            {
                // create normal
                AXYZ normal;
                // Any AxisVector longer than 1e-5 is kept as the normal.
                if( ( rebRectLoop.AxisVector != null ) && ( rebRectLoop.AxisVector.Length > 0 ) && ( AUtil.GetLength( rebRectLoop.AxisVector ) > 0.00001 ) )
                {    // proper normal is defined if not zero normal
                    normal = new AXYZ( rebRectLoop.AxisVector[0] , rebRectLoop.AxisVector[1] , rebRectLoop.AxisVector[2] );
                }
                else
                { // it is necessary to compute normal
                    if( rebRectLoop.Points.Length > 6 )
                    {
                        double[] u_vect = AUtil.SubXYZ( AUtil.GetXYZ( rebRectLoop.Points , 1 ) , AUtil.GetXYZ( rebRectLoop.Points , 0 ) );
                        double[] v_vect = AUtil.SubXYZ( AUtil.GetXYZ( rebRectLoop.Points , 2 ) , AUtil.GetXYZ( rebRectLoop.Points , 1 ) );
                        // Here u and v are combined in the order v, u.
                        normal = new AXYZ( AUtil.UnitVector( AUtil.MultiplyVector( v_vect , u_vect ) ) );
                    }
                    else
                    {
                        // The fallback normal in this method is world Y rather than world Z.
                        normal = new AXYZ( 0.0 , 1.0 , 0.0 );
                    }
                    // The derived normal is stored on the bar before the build, so it remains even
                    // if GetRebar fails.
                    rebRectLoop.AxisVector = normal.getDblArray();
                    RectLoop.SetShapeData( rebRectLoop );
                }

                // creation of reinforcement family for rectangular loop
                REXFamilyType_Rebar rebar = null;
                List<AXYZ> points = new List<AXYZ>();
                // For example, 12 values give 13 / 3 = 4 points. No closing point is appended.
                int number_of_points = ( rebRectLoop.Points.Length + 1 ) / 3;
                for( int i = 0 ; i < number_of_points ; i++ )
                {
                    points.Add( new AXYZ( rebRectLoop.Points[i * 3] ,
                                          rebRectLoop.Points[i * 3 + 1] ,
                                          rebRectLoop.Points[i * 3 + 2] ) );
                }

                // A non-empty ShpDb is passed after shapeDbName. Both overloads pass the fourth
                // argument false and shapeSelFilteredByCode.
                if( ShpDb != "" )
                    rebar = converter.GetRebar( points , normal , rebarBarType , false , hook , hook_2 , shapeDbName , ShpDb , shapeSelFilteredByCode );
                else
                    rebar = converter.GetRebar( points , normal , rebarBarType , false , hook , hook_2 , shapeDbName , shapeSelFilteredByCode );

                // Direction comes from the family's local X axis when it has a Vector, otherwise
                // from the bar's current Placement.
                RectLoop.Direction = new double[3];
                if( ( rebar != null ) && ( rebar.Vector != null ) )
                {
                    rebar.Trans3D_Loc.BasisX.CopyTo( RectLoop.Direction , 0 );
                }
                else
                {
                    RectLoop.Placement.BasisX.CopyTo( RectLoop.Direction , 0 );
                }

                // A null family stops here with false; only Direction and any derived normal were
                // changed.
                if( rebar == null ) return false;

                // storing hook shift and angle together with rectangular loop parameters
                if( rebar.HookStart.Parameters.HookOrient == EHookOrient.e_Left )
                {
                    // Returned Left orientation makes the start code negative and anything else
                    // positive, with the magnitude kept.
                    rebRectLoop.StartIndex = -Math.Abs( rebRectLoop.StartIndex );
                }
                else
                {
                    rebRectLoop.StartIndex = Math.Abs( rebRectLoop.StartIndex );
                }
                if( rebar.HookEnd.Parameters.HookOrient == EHookOrient.e_Left )
                {
                    rebRectLoop.EndIndex = -Math.Abs( rebRectLoop.EndIndex );
                }
                else
                {
                    rebRectLoop.EndIndex = Math.Abs( rebRectLoop.EndIndex );
                }

                // REX data
                RectLoop.Label = rebar.Shape.Parameters.Code;
                // The dimensions are taken from the matched shape whatever placement branch
                // follows.
                RectLoop.Dimensions = new REXRebarShapeDimensions( rebar.Shape.Parameters.Dimensions );
                // transformation to global coordinate system
                RectLoop.Point = new double[3];
                // A label plus an origin selects the local transform, a global Point from the
                // origin, and the local Z axis as the new AxisVector.
                if( ( RectLoop.Label != "" ) && ( rebar.Origin != ( AXYZ ) null ) )
                {
                    RectLoop.Placement = new REX.Common.Geometry.TransformDbl( rebar.Trans3D_Loc );
                    RectLoop.Point = rebar.Origin.getDblArray();
                    RectLoop.Point = AUtil.TransformSinglePt2Global( RectLoop.Point , RectLoop.Placement );
                    // store computed normal
                    rebar.Trans3D_Loc.BasisZ.CopyTo( rebRectLoop.AxisVector , 0 );
                }
                else
                {
                    // Without a label or an origin, the 2D transform, the first input point and
                    // that transform's X axis are used.
                    RectLoop.Placement = new REX.Common.Geometry.TransformDbl( rebar.Trans3D_2D );
                    RectLoop.Point = AUtil.GetXYZ( rebRectLoop.Points , 0 );
                    rebar.Trans3D_2D.BasisX.CopyTo( RectLoop.Direction , 0 );
                }
                // The re-signed hook codes and any updated AxisVector are saved to the bar here.
                RectLoop.SetShapeData( rebRectLoop );

                // compute contour direction - it may have been changed after creation of shape family because the direction affects whether hooks are to be reversed or not
                if( rebar.ContourLoc != null )
                {
                    // This cast requires ContourLoc to be a ContourElem.
                    List<AXYZ> cont_pts = ( (ContourElem)rebar.ContourLoc ).GetPointList( true );
                    AXYZ pt = ( cont_pts.Count > 2 ) ? cont_pts[2] : cont_pts[1];
                    // direction of hooks should be computed differently if hooks are facing outside of the shape
                    if( ( pt.x < 0 ) && ( cont_pts.Count < 3 ) )
                    {   // reverse direction of hook for open shape
                        // Flips Direction only for a two-point contour whose checked point has
                        // negative local x.
                        RectLoop.Direction = AUtil.MultiplyVector( RectLoop.Direction , -1 );
                    }
                }

                // Success after all bar output fields were updated.
                return true;
            }
            // Reached when the point array holds at most one value.
            return false;
        }

        //============================================================================
        public bool PlaceRebarByName ( RebarBar RectLoop , string BarSize , string BarSteel , bool Seismic )
        {
            // Building the description also overwrites the barTypeDescription field.
            REXRebarBarTypeDescription into_rebarBarTypeDescr = CreateBarTypeDescription( BarSize , BarSteel );
            return PlaceRebar( RectLoop , into_rebarBarTypeDescr , Seismic );
        }

        //============================================================================
        public bool PlaceRebarByNameDefault ( RebarBar RectLoop , string BarSize , string BarSteel )
        {
            // Uses non-seismic hooks.
            return PlaceRebarByName( RectLoop , BarSize , BarSteel , false );
        }

        //============================================================================
        public REXRebarBarTypeDescription CreateBarTypeDescription ( string barSize , string steel )
        {
            // Each call replaces the field with a new object. The returned instance is the one
            // stored, so caller changes to it show through GetBarTypeDescription until the next
            // call.
            barTypeDescription = new REXRebarBarTypeDescription();
            barTypeDescription.BarSize = barSize;
            barTypeDescription.Steel = steel;
            return barTypeDescription;
        }

        //============================================================================
        public bool ConfigureRebarHooks ( RebarBar RectLoop ,
                                      REXFamilyType_RebarHook hook , REXFamilyType_RebarHook hook_2 )
        {
            // parameters of hook at the start of the shape
            if( RectLoop == null ) return false;
            // Each hook is set only when non-null, and the method returns true for any non-null
            // bar, even if both hooks are null.
            if( hook != null )
            {
                // Unlike PlaceRebar, a negative start code gives Left here and a zero or positive
                // one gives Right. For example, -135 gives Left.
                if( RectLoop.GetShapeData().StartIndex < 0 )
                {
                    hook.Parameters.HookOrient = EHookOrient.e_Left;
                }
                else
                {
                    hook.Parameters.HookOrient = EHookOrient.e_Right;
                }

                // Same angle mapping as the placement methods: exactly 90, 135 or 180; any other
                // magnitude gives e_None.
                int u = Math.Abs( RectLoop.GetShapeData().StartIndex );
                switch( u )
                {
                    case 90:
                        hook.Parameters.Angle = EHookAngles.e_90;
                        break;
                    case 135:
                        hook.Parameters.Angle = EHookAngles.e_135;
                        break;
                    case 180:
                        hook.Parameters.Angle = EHookAngles.e_180;
                        break;
                    default:
                        hook.Parameters.Angle = EHookAngles.e_None;
                        break;
                }
                // The seismic flag is always cleared here, whatever the hook held before, and the
                // hook is marked as non-stirrup.
                hook.Parameters.Seismic = false;
                hook.Parameters.Stirrup = false;
            }
            // parameters of hook at the end of the shape
            if( hook_2 != null )
            {
                // A negative end code gives Left, zero or positive gives Right. For example,
                // EndIndex 90 gives a Right hook at 90 degrees.
                if( RectLoop.GetShapeData().EndIndex < 0 )
                {
                    hook_2.Parameters.HookOrient = EHookOrient.e_Left;
                }
                else
                {
                    hook_2.Parameters.HookOrient = EHookOrient.e_Right;
                }

                // The shape data is fetched again for the end code; only its EndIndex is read.
                int u = Math.Abs( RectLoop.GetShapeData().EndIndex );
                switch( u )
                {
                    case 90:
                        hook_2.Parameters.Angle = EHookAngles.e_90;
                        break;
                    case 135:
                        hook_2.Parameters.Angle = EHookAngles.e_135;
                        break;
                    case 180:
                        hook_2.Parameters.Angle = EHookAngles.e_180;
                        break;
                    default:
                        hook_2.Parameters.Angle = EHookAngles.e_None;
                        break;
                }
                // The end hook is also forced non-seismic and non-stirrup.
                hook_2.Parameters.Seismic = false;
                hook_2.Parameters.Stirrup = false;
            }
            return true;
        }

        //============================================================================
        public bool ConfigureStirrupHooks ( StirrupShape Stirrup ,
                                      REXFamilyType_RebarHook hook , REXFamilyType_RebarHook hook_2 )
        {
            // parameters of hook at the start of the shape
            if( Stirrup == null ) return false;
            // A null stirrup returns false. Otherwise each non-null hook is configured, and the
            // method returns true even if both hooks are null.
            if( hook != null )
            {
                // A negative start code gives Left, zero or positive gives Right. For example,
                // StartIndex 135 gives a Right hook at 135 degrees.
                if( Stirrup.GetGeometryState().StartIndex < 0 )
                {
                    hook.Parameters.HookOrient = EHookOrient.e_Left;
                }
                else
                {
                    hook.Parameters.HookOrient = EHookOrient.e_Right;
                }

                // Exactly 90, 135 or 180 select an angle; any other magnitude, including 0, gives
                // e_None.
                int u = Math.Abs( Stirrup.GetGeometryState().StartIndex );
                switch( u )
                {
                    case 90:
                        hook.Parameters.Angle = EHookAngles.e_90;
                        break;
                    case 135:
                        hook.Parameters.Angle = EHookAngles.e_135;
                        break;
                    case 180:
                        hook.Parameters.Angle = EHookAngles.e_180;
                        break;
                    default:
                        hook.Parameters.Angle = EHookAngles.e_None;
                        break;
                }
                // The seismic flag is always cleared, and the hook is marked as a stirrup hook,
                // unlike in ConfigureRebarHooks.
                hook.Parameters.Seismic = false;
                hook.Parameters.Stirrup = true;
            }
            // parameters of hook at the end of the shape
            if( hook_2 != null )
            {
                // The end code uses the same sign rule: negative gives Left, otherwise Right.
                if( Stirrup.GetGeometryState().EndIndex < 0 )
                {
                    hook_2.Parameters.HookOrient = EHookOrient.e_Left;
                }
                else
                {
                    hook_2.Parameters.HookOrient = EHookOrient.e_Right;
                }

                // Only EndIndex is read from a freshly fetched geometry state.
                int u = Math.Abs( Stirrup.GetGeometryState().EndIndex );
                switch( u )
                {
                    case 90:
                        hook_2.Parameters.Angle = EHookAngles.e_90;
                        break;
                    case 135:
                        hook_2.Parameters.Angle = EHookAngles.e_135;
                        break;
                    case 180:
                        hook_2.Parameters.Angle = EHookAngles.e_180;
                        break;
                    default:
                        hook_2.Parameters.Angle = EHookAngles.e_None;
                        break;
                }
                // The end hook is likewise forced non-seismic and marked as a stirrup hook.
                hook_2.Parameters.Seismic = false;
                hook_2.Parameters.Stirrup = true;
            }
            // These hooks can then be passed to PlaceBarWithHooks or its tag variants, which use
            // them without changing them.
            return true;
        }

        #endregion
    }
}
