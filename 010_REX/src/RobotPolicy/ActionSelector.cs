/*
 * Turns a fixed robot code plus small integer inputs into numeric layout descriptions, and turns a
 * RebarLayout into a flat set of numeric observation values. The robot code is set once in the
 * constructor, and every method switches on it first. GetOutputLayout, GetTargetValues,
 * GetStateMapping, GetAlternateLayout and GetMirroredLayout are lookup tables keyed on the values
 * 0, 90, 135 and 180. They return a code, an index array, a system number, a two-element sign
 * array and, in GetTargetValues, a two-element position, all through out parameters.
 * BuildObservation reads the layout's shape code, converts segment components from radians to
 * whole degrees and normalizes direction vectors. Many codes the lookup methods produce also
 * appear among the shape codes that BuildObservation lists. No state is kept beyond the robot
 * code, so calls need no order.
 */
using System;
using System.Windows.Forms;
using REX.Common.Robot.Reinforcement;
using App.Steps;
using Geometry;
using RebarModel;
using VectorMath;

namespace RobotPolicy
{
    /// <summary>
    /// Holds one robot code, fixed at construction, and answers every lookup for that code. Nothing
    /// else is stored. For the lookup methods, the same inputs always give the same outputs,
    /// however many calls came before. BuildObservation additionally depends on the RebarLayout it
    /// is given.
    /// </summary>
    class ActionSelector
    {
        /// <summary>
        /// Degrees per radian (180 divided by pi). BuildObservation multiplies a segment's X
        /// component by it and casts to int, which truncates toward zero: 1.5708 rad gives 90.0002
        /// and then 90, and -2.3562 gives -135.0011 and then -135. The final step of
        /// BuildObservation makes negatives positive, so that last value ends up as 135.
        /// </summary>
        const double RadToDeg = 57.2957795131;
        /// <summary>
        /// Read only by the outer switch of each method. A value other than BA, BS or PN sends
        /// every method down its fallback path: default outputs and a return of true.
        /// GetOutputLayout additionally forces its system number to 0 in that case.
        /// </summary>
        private eRobotRnfCode code;

        /// <summary>
        /// Stores the code unchanged. Values outside BA, BS and PN are accepted here and only show
        /// up later as the fallback outputs described on the field.
        /// </summary>
        public ActionSelector(eRobotRnfCode _Code)
        {
            this.code = _Code;
        }

        /// <summary>
        /// Looks up a code, an index array, a system number and a two-element sign array from the
        /// robot code, the StepKind c and the pair a, b. For BA and PN, and for BS Review, only the
        /// equal pairs (0,0), (90,90), (135,135) and (180,180) match. Any other pair leaves the
        /// defaults set below. The method returns true on every path, so a miss shows only as
        /// _BarCode still being 999 and _BarProp still being null.
        /// </summary>
        public bool GetOutputLayout(int a, int b, StepKind c,
            bool _bIsFrame, out ushort _BarCode, out int _BarSystem, out int[] _BarProp, out double[] _BarFlip)
        {
            // Defaults are system 3, code 999 and no index array. Stirrup and Tie matches never
            // change the system, so their results carry this 3. The fallback for an unknown robot
            // code overwrites it with 0.
            _BarSystem = 3;
            _BarCode = 999;
            _BarProp = null;
            // A new {1, 1} array is made on each call, so nothing a call returns is shared with
            // another call. Pin matches replace this reference with a fresh {1, -1} array instead
            // of writing into it.
            double[] _flip = new double[] { 1, 1 };
            _BarFlip = _flip;
            switch (code)
            {
                // BA gives each step kind its own table keyed on the equal pair. Example: Review
                // with a = 90 and b = 90 yields code 422, indices {1, 0, 100, 2, 101} and system
                // 2. Review with a = 90 and b = 0 matches no entry and returns code 999, null
                // indices and the default system 3.
                case eRobotRnfCode.BA:
                    switch (c)
                    {
                        // Review is the only BA step kind that sets the system to 2. The entries
                        // 100 and 101 appear only for the 90 and 135 pairs, and at different
                        // positions in the two arrays. The 0 pair has three plain indices and the
                        // 180 pair has two.
                        case StepKind.Review:

                            if (a == 0 && b == 0)
                            {
                                _BarCode = 221;
                                _BarProp = new int[] { 1, 0, 2 };
                                _BarSystem = 2;
                            }
                            else if (a == 90 && b == 90)
                            {
                                _BarCode = 422;
                                _BarProp = new int[] { 1, 0, 100, 2, 101 };
                                _BarSystem = 2;
                            }
                            else if (a == 135 && b == 135)
                            {
                                _BarCode = 429;
                                _BarProp = new int[] { 1, 0, 2, 100, 101 };
                                _BarSystem = 2;
                            }
                            else if (a == 180 && b == 180)
                            {
                                // The 180 pair gives code 400 with only two indices. PN gives 420
                                // with five indices for the same pair, and GetAlternateLayout
                                // gives 420 for both BA and PN. BuildObservation lists 400 and 420
                                // together, filling both vectors from the Y direction.
                                _BarCode = 400;
                                _BarProp = new int[] { 1, 0 };
                                _BarSystem = 2;
                            }

                            break;
                        // Stirrup maps the 0 and 90 pairs to the same code 500, the 135 pair to
                        // 520 and the 180 pair to 522. Every match uses indices {0, 1} and keeps
                        // the default system 3. BuildObservation's BA and PN branches mark all
                        // three of these shape codes as closed.
                        case StepKind.Stirrup:

                            if (a == 0 && b == 0)
                            {
                                _BarCode = 500;
                                _BarProp = new int[] { 0, 1 };
                            }
                            else if (a == 90 && b == 90)
                            {
                                _BarCode = 500;
                                _BarProp = new int[] { 0, 1 };
                            }
                            else if (a == 135 && b == 135)
                            {
                                _BarCode = 520;
                                _BarProp = new int[] { 0, 1 };
                            }
                            else if (a == 180 && b == 180)
                            {
                                _BarCode = 522;
                                _BarProp = new int[] { 0, 1 };
                            }
                            break;
                        // This table mirrors the Stirrup table value for value. Nothing shares the
                        // two, so a change to one must be made in the other to keep them equal.
                        case StepKind.Tie:

                            if (a == 0 && b == 0)
                            {
                                _BarCode = 500;
                                _BarProp = new int[] { 0, 1 };
                            }
                            else if (a == 90 && b == 90)
                            {
                                _BarCode = 500;
                                _BarProp = new int[] { 0, 1 };
                            }
                            else if (a == 135 && b == 135)
                            {
                                _BarCode = 520;
                                _BarProp = new int[] { 0, 1 };
                            }
                            else if (a == 180 && b == 180)
                            {
                                _BarCode = 522;
                                _BarProp = new int[] { 0, 1 };
                            }
                            break;
                        // Every matched pair gives the same result: code 624, the five indices 0
                        // to 4, system 4 and a new flip array {1, -1}. The pair must still be one
                        // of the four equal pairs. For example, (0, 90) falls through to the
                        // defaults, with code 999, system 3 and flip {1, 1}.
                        case StepKind.Pin:

                            if (a == 0 && b == 0)
                            {
                                _BarCode = 624;
                                _BarProp = new int[] { 0, 1, 2, 3, 4 };
                                _BarSystem = 4;
                                double[] _flip0 = new double[] { 1, -1 };
                                _BarFlip = _flip0;
                            }
                            else if (a == 90 && b == 90)
                            {
                                _BarCode = 624;
                                _BarProp = new int[] { 0, 1, 2, 3, 4 };
                                _BarSystem = 4;
                                double[] _flip0 = new double[] { 1, -1 };
                                _BarFlip = _flip0;
                            }
                            else if (a == 135 && b == 135)
                            {
                                _BarCode = 624;
                                _BarProp = new int[] { 0, 1, 2, 3, 4 };
                                _BarSystem = 4;
                                double[] _flip0 = new double[] { 1, -1 };
                                _BarFlip = _flip0;
                            }
                            else if (a == 180 && b == 180)
                            {
                                _BarCode = 624;
                                _BarProp = new int[] { 0, 1, 2, 3, 4 };
                                _BarSystem = 4;
                                double[] _flip0 = new double[] { 1, -1 };
                                _BarFlip = _flip0;
                            }
                            break;
                        // Any other StepKind keeps every default, including system 3, code 999 and
                        // null indices.
                        default:
                            break;
                    }
                    break;
                // For BS, Review still requires an equal pair. Stirrup, Tie and Pin do not test a
                // and b at all and always return their fixed result.
                case eRobotRnfCode.BS:
                    switch (c)
                    {
                        case StepKind.Review:

                            if (a == 0 && b == 0)
                            {
                                _BarCode = 38;
                                _BarProp = new int[] { 1, 0, 2 };
                                _BarSystem = 2;
                            }
                            else if (a == 90 && b == 90)
                            {
                                // In the BS Review table, the 90 and 135 pairs share code 55 and
                                // the same five indices. BA and PN instead give 422 and 429 for
                                // these two pairs.
                                _BarCode = 55;
                                _BarProp = new int[] { 1, 0, 100, 2, 101 };
                                _BarSystem = 2;
                            }
                            else if (a == 135 && b == 135)
                            {
                                _BarCode = 55;
                                _BarProp = new int[] { 1, 0, 100, 2, 101 };
                                _BarSystem = 2;
                            }
                            else if (a == 180 && b == 180)
                            {
                                // The 180 pair gives code 72 with two indices. BuildObservation's
                                // BS branch fills both vectors for shape code 72 from the layout's
                                // Y direction, with the second one negated.
                                _BarCode = 72;
                                _BarProp = new int[] { 1, 0 };
                                _BarSystem = 2;
                            }

                            break;
                        // Code 60 with indices {0, 1}, whatever a and b are; the system stays at
                        // the default 3. Shape code 60 is one of the BS codes that
                        // BuildObservation marks as closed.
                        case StepKind.Stirrup:

                            _BarCode = 60;
                            _BarProp = new int[] { 0, 1 };

                            break;
                        // Same fixed result as BS Stirrup, again independent of a and b.
                        case StepKind.Tie:

                            _BarCode = 60;
                            _BarProp = new int[] { 0, 1 };
                            break;
                        // BS Pin returns code 55 with indices {2, 1, 0, 3, 4}. It sets the system
                        // explicitly to 3, the same as the default. The flip stays {1, 1}, unlike
                        // BA and PN Pin, which switch to {1, -1} and system 4.
                        case StepKind.Pin:

                            _BarCode = 55;
                            _BarProp = new int[] { 2, 1, 0, 3, 4 };
                            _BarSystem = 3;
                            break;
                        default:
                            break;
                    }
                    break;
                // PN matches BA for Review except at the 180 pair, which gives 420 with five
                // indices instead of 400 with two. PN also appends 100 to every Stirrup and Tie
                // index array, giving {0, 1, 100}. Its Pin table is identical to BA's.
                case eRobotRnfCode.PN:
                    switch (c)
                    {
                        case StepKind.Review:
                            if (a == 0 && b == 0)
                            {
                                _BarCode = 221;
                                _BarProp = new int[] { 1, 0, 2 };
                                _BarSystem = 2;
                            }
                            else if (a == 90 && b == 90)
                            {
                                _BarCode = 422;
                                _BarProp = new int[] { 1, 0, 100, 2, 101 };
                                _BarSystem = 2;
                            }
                            else if (a == 135 && b == 135)
                            {
                                _BarCode = 429;
                                _BarProp = new int[] { 1, 0, 2, 100, 101 };
                                _BarSystem = 2;
                            }
                            else if (a == 180 && b == 180)
                            {
                                _BarCode = 420;
                                _BarProp = new int[] { 1, 0, 100, 2, 101 };
                                _BarSystem = 2;
                            }

                            break;
                        // Same codes as the BA Stirrup table (500, 500, 520, 522); only the index
                        // arrays carry the extra 100.
                        case StepKind.Stirrup:

                            if (a == 0 && b == 0)
                            {
                                _BarCode = 500;
                                _BarProp = new int[] { 0, 1, 100 };
                            }
                            else if (a == 90 && b == 90)
                            {
                                _BarCode = 500;
                                _BarProp = new int[] { 0, 1, 100 };
                            }
                            else if (a == 135 && b == 135)
                            {
                                _BarCode = 520;
                                _BarProp = new int[] { 0, 1, 100 };
                            }
                            else if (a == 180 && b == 180)
                            {
                                _BarCode = 522;
                                _BarProp = new int[] { 0, 1, 100 };
                            }
                            break;
                        // Identical to PN Stirrup, copied separately, so both tables have to be
                        // edited together.
                        case StepKind.Tie:
                            if (a == 0 && b == 0)
                            {
                                _BarCode = 500;
                                _BarProp = new int[] { 0, 1, 100 };
                            }
                            else if (a == 90 && b == 90)
                            {
                                _BarCode = 500;
                                _BarProp = new int[] { 0, 1, 100 };
                            }
                            else if (a == 135 && b == 135)
                            {
                                _BarCode = 520;
                                _BarProp = new int[] { 0, 1, 100 };
                            }
                            else if (a == 180 && b == 180)
                            {
                                _BarCode = 522;
                                _BarProp = new int[] { 0, 1, 100 };
                            }
                            break;
                        // Each equal pair gives 624, indices 0 to 4, system 4 and flip {1, -1}. In
                        // BuildObservation's PN branch, 624 falls in the length-only group, while
                        // the BA branch fills both vectors for it.
                        case StepKind.Pin:
                            if (a == 0 && b == 0)
                            {
                                _BarCode = 624;
                                _BarProp = new int[] { 0, 1, 2, 3, 4 };
                                _BarSystem = 4;
                                double[] _flip0 = new double[] { 1, -1 };
                                _BarFlip = _flip0;
                            }
                            else if (a == 90 && b == 90)
                            {
                                _BarCode = 624;
                                _BarProp = new int[] { 0, 1, 2, 3, 4 };
                                _BarSystem = 4;
                                double[] _flip0 = new double[] { 1, -1 };
                                _BarFlip = _flip0;
                            }
                            else if (a == 135 && b == 135)
                            {
                                _BarCode = 624;
                                _BarProp = new int[] { 0, 1, 2, 3, 4 };
                                _BarSystem = 4;
                                double[] _flip0 = new double[] { 1, -1 };
                                _BarFlip = _flip0;
                            }
                            else if (a == 180 && b == 180)
                            {
                                _BarCode = 624;
                                _BarProp = new int[] { 0, 1, 2, 3, 4 };
                                _BarSystem = 4;
                                double[] _flip0 = new double[] { 1, -1 };
                                _BarFlip = _flip0;
                            }
                            break;
                        default:
                            break;
                    }
                    break;
                // For any robot code other than BA, BS and PN, the system is reset to 0 while the
                // code stays 999 and the indices stay null. This is the only path on which
                // GetOutputLayout reports system 0.
                default:
                    _BarCode = 999;
                    _BarSystem = 0;
                    break;

            }

            // Returns true whether or not anything matched.
            return true;


        }

        /// <summary>
        /// Picks a code from a alone and builds a two-element position from b, c and d. Slot 1 is
        /// always d. Slot 0 is b for PN and b + c for BA and BS. Example: BA with a = 90, b = 100,
        /// c = 25, d = 40 gives code 8001 and {125, 40}. PN with the same values gives 8001 and
        /// {100, 40}.
        /// </summary>
        public bool GetTargetValues(int a, double b, double c, double d,
            out ushort _BarCode, out double[] _BarPos)
        {
            _BarCode = 999;

            // The position array is allocated zeroed and handed to the caller before the switch;
            // the cases then write into it through _BarPos. If a is not 0, 90, 135 or 180, or the
            // robot code is unknown, the caller gets code 999 and {0, 0}, even though b, c and d
            // were supplied.
            double[] _pos = new double[2];
            _BarPos = _pos;

            switch (code)
            {
                // PN uses b directly, without adding c. The codes are 800 for 0, 8001 for 90, and
                // 8002 for both 135 and 180.
                case eRobotRnfCode.PN:
                    switch (a)
                    {
                        case 0:
                            _BarCode = 800;
                            _BarPos[0] = b;
                            _BarPos[1] = d;
                            break;
                        case 90:

                            _BarCode = 8001;
                            _BarPos[0] = b;
                            _BarPos[1] = d;
                            break;
                        case 135:

                            _BarCode = 8002;
                            _BarPos[0] = b;
                            _BarPos[1] = d;
                            break;
                        case 180:

                            _BarCode = 8002;
                            _BarPos[0] = b;
                            _BarPos[1] = d;
                            break;
                    }
                    break;
                // BA uses the same four codes as PN but adds c to b. Example: a = 180, b = 40, c =
                // 10, d = 5 gives 8002 and {50, 5}. In BuildObservation, shape code 800 fills
                // nothing, while 8001 and 8002 fill both vectors from the negated Y direction.
                case eRobotRnfCode.BA:
                    switch (a)
                    {
                        case 0:
                            _BarCode = 800;
                            _BarPos[0] = (b + c);
                            _BarPos[1] = d;
                            break;
                        case 90:

                            _BarCode = 8001;
                            _BarPos[0] = (b + c);
                            _BarPos[1] = d;
                            break;
                        case 135:

                            _BarCode = 8002;
                            _BarPos[0] = (b + c);
                            _BarPos[1] = d;
                            break;
                        case 180:

                            _BarCode = 8002;
                            _BarPos[0] = (b + c);
                            _BarPos[1] = d;
                            break;
                    }
                    break;
                // BS has its own codes 9930, 9931 and 9932, again with 135 and 180 sharing one;
                // the position is b + c and d. Example: a = 0, b = 100, c = 25, d = 40 gives 9930
                // and {125, 40}. BuildObservation's BS branch fills nothing for 9930 and uses the
                // negated Y direction for 9931 and 9932.
                case eRobotRnfCode.BS:
                    switch (a)
                    {
                        case 0:
                            _BarCode = 9930;
                            _BarPos[0] = (b + c);
                            _BarPos[1] = d;
                            break;
                        case 90:

                            _BarCode = 9931;
                            _BarPos[0] = (b + c);
                            _BarPos[1] = d;
                            break;
                        case 135:

                            _BarCode = 9932;
                            _BarPos[0] = (b + c);
                            _BarPos[1] = d;
                            break;
                        case 180:

                            _BarCode = 9932;
                            _BarPos[0] = (b + c);
                            _BarPos[1] = d;
                            break;
                    }
                    break;
                // Unknown robot code: code 999 and position {0, 0}.
                default:
                    break;

            }

            // Returns true even when a matched no case.
            return true;


        }

        /// <summary>
        /// Maps an ordered pair (a, b), each taken from 0, 90, 135 and 180, to a code, an index
        /// array and a flip, separately for each robot code. The system output is set to 0 at the
        /// start and no case changes it. A value outside the four, in either position, leaves code
        /// 999, null indices and flip {1, 1}.
        /// </summary>
        public bool GetStateMapping(int a, int b, out ushort _BarCode, out int _BarSystem, out int[] _BarProp, out double[] _BarFlip)
        {

            _BarSystem = 0;
            _BarCode = 999;
            _BarProp = null;
            // Cases write -1 into element 0 of this array in place. The array is allocated per
            // call, so that write never reaches another call's result.
            double[] _flip = new double[] { 1, 1 };
            _BarFlip = _flip;

            switch (code)
            {
                // BA flip rule: element 0 becomes -1 exactly when a is less than b, as in (0, 90)
                // or (90, 180). It stays 1 on the diagonal and whenever a is greater than b. Codes
                // mostly agree for (a, b) and (b, a), with the index order differing. The
                // exception is 0 with 180, which gives 120 one way and 103 the other.
                case eRobotRnfCode.BA:
                    switch (a)
                    {
                        // In the a = 0 row, (0, 0) gives code 0 with the single index 0 and no
                        // flip. Every other b flips element 0, because a is then smaller than b.
                        case 0:

                            switch (b)
                            {
                                // Code 0 is also a BA and PN shape code for which BuildObservation
                                // fills nothing and still returns true.
                                case 0:
                                    _BarCode = 0;
                                    _BarProp = new int[] { 0 };
                                    break;
                                case 90:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 0, 101 };
                                    _BarFlip[0] = -1;
                                    break;
                                case 135:
                                    _BarCode = 102;
                                    _BarProp = new int[] { 0 };
                                    _BarFlip[0] = -1;
                                    break;
                                case 180:
                                    _BarCode = 120;
                                    _BarProp = new int[] { 0, 101 };
                                    _BarFlip[0] = -1;
                                    break;
                            }
                            break;
                        // Example: (90, 135) gives 222 with indices {0, 101, 100} and flip {-1,
                        // 1}. The reverse pair (135, 90) gives 222 with {0, 100, 101} and flip {1,
                        // 1}. So the order of a and b shows up only in the index order and the
                        // sign.
                        case 90:
                            switch (b)
                            {
                                case 0:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 0, 100 };

                                    break;
                                case 90:
                                    _BarCode = 221;
                                    _BarProp = new int[] { 0, 100, 101 };

                                    break;
                                case 135:
                                    _BarCode = 222;
                                    _BarProp = new int[] { 0, 101, 100 };
                                    _BarFlip[0] = -1;
                                    break;
                                case 180:
                                    _BarCode = 224;
                                    _BarProp = new int[] { 0, 101, 100 };
                                    _BarFlip[0] = -1;
                                    break;
                            }
                            break;
                        // Here (135, 0) and (135, 135) return the one-element array {0}. The PN
                        // table gives {0, 100} and {0, 100, 101} for the same two pairs.
                        case 135:
                            switch (b)
                            {
                                case 0:
                                    _BarCode = 102;
                                    _BarProp = new int[] { 0 };
                                    break;
                                case 90:
                                    _BarCode = 222;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                                case 135:
                                    _BarCode = 202;
                                    _BarProp = new int[] { 0 };
                                    break;
                                case 180:
                                    _BarCode = 223;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    _BarFlip[0] = -1;
                                    break;
                            }
                            break;
                        // There is no flip anywhere in this row, since a is never less than b when
                        // a is 180. (180, 0) gives 103 with {0}, and (180, 180) gives 220 with {0,
                        // 100, 101}.
                        case 180:
                            switch (b)
                            {
                                case 0:
                                    _BarCode = 103;
                                    _BarProp = new int[] { 0 };
                                    break;
                                case 90:
                                    _BarCode = 224;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                                case 135:
                                    _BarCode = 223;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                                case 180:
                                    _BarCode = 220;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                            }
                            break;
                    }
                    break;
                // BS treats 90 and 135 alike: their rows are identical, and in row 0 their columns
                // share code 37. Element 0 flips for (0, 90), (0, 135), (0, 180), (90, 180) and
                // (135, 180). It does not flip for (90, 135), which returns the same 35 and {0} as
                // the diagonal.
                case eRobotRnfCode.BS:
                    switch (a)
                    {
                        case 0:

                            switch (b)
                            {
                                case 0:
                                    _BarCode = 20;
                                    _BarProp = new int[] { 0 };
                                    break;
                                case 90:
                                    _BarCode = 37;
                                    _BarProp = new int[] { 0, 100 };
                                    _BarFlip[0] = -1;
                                    break;
                                // (0, 135) shares code 37 with (0, 90) but returns indices {1, 0}.
                                // It is the only BS entry whose array does not start with 0.
                                case 135:
                                    _BarCode = 37;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarFlip[0] = -1;
                                    break;
                                case 180:
                                    _BarCode = 39;
                                    _BarProp = new int[] { 0, 101 };
                                    _BarFlip[0] = -1;
                                    break;
                            }
                            break;
                        case 90:

                            switch (b)
                            {
                                case 0:
                                    _BarCode = 37;
                                    _BarProp = new int[] { 0, 100 };
                                    break;
                                case 90:
                                    _BarCode = 35;
                                    _BarProp = new int[] { 0 };
                                    break;
                                case 135:
                                    _BarCode = 35;
                                    _BarProp = new int[] { 0 };
                                    break;
                                case 180:
                                    _BarCode = 85;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    _BarFlip[0] = -1;
                                    break;
                            }
                            break;
                        case 135:

                            switch (b)
                            {
                                case 0:
                                    _BarCode = 37;
                                    _BarProp = new int[] { 0, 100 };
                                    break;
                                case 90:
                                    _BarCode = 35;
                                    _BarProp = new int[] { 0 };
                                    break;
                                case 135:
                                    _BarCode = 35;
                                    _BarProp = new int[] { 0 };
                                    break;
                                case 180:
                                    _BarCode = 85;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    _BarFlip[0] = -1;
                                    break;
                            }
                            break;
                        // (180, 0) gives 39 with {0, 100}, while (0, 180) gives 39 with {0, 101}
                        // and a flip. (180, 90) and (180, 135) give 85 without a flip, and (180,
                        // 180) gives 33.
                        case 180:

                            switch (b)
                            {
                                case 0:
                                    _BarCode = 39;
                                    _BarProp = new int[] { 0, 100 };
                                    break;
                                case 90:
                                    _BarCode = 85;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                                case 135:
                                    _BarCode = 85;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                                case 180:
                                    _BarCode = 33;
                                    _BarProp = new int[] { 0 };
                                    break;
                            }
                            break;
                    }
                    break;
                // PN equals BA except for four pairs. (0, 135) and (135, 0) map to 105 instead of
                // 102. (180, 0) maps to 120 instead of 103, which makes PN's codes the same for
                // (a, b) and (b, a). The 135 diagonal returns {0, 100, 101} instead of {0}. The
                // a-less-than-b flip rule is the same as BA's.
                case eRobotRnfCode.PN:
                    switch (a)
                    {
                        case 0:

                            switch (b)
                            {
                                case 0:
                                    _BarCode = 0;
                                    _BarProp = new int[] { 0 };
                                    break;
                                case 90:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 0, 101 };
                                    _BarFlip[0] = -1;
                                    break;
                                // Code 105 here; BuildObservation's PN branch handles shape code
                                // 105 by setting only the length and _BarProp 1.
                                case 135:
                                    _BarCode = 105;
                                    _BarProp = new int[] { 0, 101 };
                                    _BarFlip[0] = -1;
                                    break;
                                case 180:
                                    _BarCode = 120;
                                    _BarProp = new int[] { 0, 101 };
                                    _BarFlip[0] = -1;
                                    break;
                            }
                            break;
                        case 90:
                            switch (b)
                            {
                                case 0:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 0, 100 };

                                    break;
                                case 90:
                                    _BarCode = 221;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                                case 135:
                                    _BarCode = 222;
                                    _BarProp = new int[] { 0, 101, 100 };
                                    _BarFlip[0] = -1;
                                    break;
                                case 180:
                                    _BarCode = 224;
                                    _BarProp = new int[] { 0, 101, 100 };
                                    _BarFlip[0] = -1;
                                    break;
                            }
                            break;
                        case 135:
                            switch (b)
                            {
                                case 0:
                                    _BarCode = 105;
                                    _BarProp = new int[] { 0, 100 };
                                    break;
                                case 90:
                                    _BarCode = 222;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                                case 135:
                                    _BarCode = 202;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                                case 180:
                                    _BarCode = 223;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    _BarFlip[0] = -1;
                                    break;
                            }
                            break;
                        case 180:
                            switch (b)
                            {
                                case 0:
                                    _BarCode = 120;
                                    _BarProp = new int[] { 0, 100 };
                                    break;
                                case 90:
                                    _BarCode = 224;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                                case 135:
                                    _BarCode = 223;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                                case 180:
                                    _BarCode = 220;
                                    _BarProp = new int[] { 0, 100, 101 };
                                    break;
                            }
                            break;
                    }
                    break;
            }

            // Returns true on every path, including unmatched values and unknown robot codes.
            return true;


        }

        /// <summary>
        /// Returns one layout per value of a, keyed on a and the robot code only. Codes and index
        /// arrays match GetOutputLayout's Review results for the equal pair (a, a): BA and PN take
        /// PN's 420 for 180, and BS uses the BS Review table. What differs is the system number and
        /// a flip of {1, -1} on every match.
        /// </summary>
        public bool GetAlternateLayout(int a, int b, out ushort _BarCode, out int _BarSystem, out int[] _BarProp, out double[] _BarFlip)
        {

            // Unmatched a or an unknown robot code returns system 0, code 999, null indices and
            // flip {1, 1}.
            _BarSystem = 0;
            _BarCode = 999;
            _BarProp = null;
            double[] _flip = new double[] { 1, 1 };
            _BarFlip = _flip;

            switch (code)
            {
                // PN and BA share one table by falling through. All four matches set system 1 and
                // write -1 into element 1. Example: a = 135 gives 429, {1, 0, 2, 100, 101}, system
                // 1 and flip {1, -1}.
                case eRobotRnfCode.PN:
                case eRobotRnfCode.BA:
                    switch (a)
                    {
                        case 0:
                            _BarCode = 221;
                            _BarProp = new int[] { 1, 0, 2 };
                            _BarSystem = 1;
                            _BarFlip[1] = -1;
                            break;
                        case 90:
                            _BarCode = 422;
                            _BarProp = new int[] { 1, 0, 100, 2, 101 };
                            _BarSystem = 1;
                            _BarFlip[1] = -1;
                            break;
                        case 135:
                            _BarCode = 429;
                            _BarProp = new int[] { 1, 0, 2, 100, 101 };
                            _BarSystem = 1;
                            _BarFlip[1] = -1;
                            break;
                        case 180:
                            _BarCode = 420;
                            _BarProp = new int[] { 1, 0, 100, 2, 101 };
                            _BarSystem = 1;
                            _BarFlip[1] = -1;
                            break;
                    }
                    break;
                // BS sets system 1 for 0 and 180, but 2 for 90 and 135, which share code 55. Every
                // match writes -1 into element 1.
                case eRobotRnfCode.BS:
                    switch (a)
                    {
                        case 0:
                            _BarCode = 38;
                            _BarProp = new int[] { 1, 0, 2 };
                            _BarSystem = 1;
                            _BarFlip[1] = -1;
                            break;
                        case 90:
                            _BarCode = 55;
                            _BarProp = new int[] { 1, 0, 100, 2, 101 };
                            _BarSystem = 2;
                            _BarFlip[1] = -1;
                            break;
                        case 135:
                            _BarCode = 55;
                            _BarProp = new int[] { 1, 0, 100, 2, 101 };
                            _BarSystem = 2;
                            _BarFlip[1] = -1;
                            break;
                        case 180:
                            _BarCode = 72;
                            _BarProp = new int[] { 1, 0 };
                            _BarSystem = 1;
                            _BarFlip[1] = -1;
                            break;
                    }
                    break;

            }

            // True on every path.
            return true;


        }

        /// <summary>
        /// Looks up a layout for a pair whose order depends on isFrame. With isFrame set, y is b
        /// and x is a; otherwise y is a and x is b. Every matched entry sets system 1 and flips
        /// element 1, and a few also flip element 0. Example for BA, a = 135, b = 0: with isFrame
        /// true, y = 0 and x = 135 give 222, {1, 101, 0}, flip {-1, -1}. With isFrame false, y =
        /// 135 and x = 0 give 222, {0, 100, 1}, flip {1, -1}.
        /// </summary>
        public bool GetMirroredLayout(int a, int b, bool isFrame,
            out ushort _BarCode, out int _BarSystem, out int[] _BarProp, out double[] _BarFlip)
        {

            // Defaults before the swap: system 0, code 999, null indices.
            _BarSystem = 0;
            _BarCode = 999;
            _BarProp = null;
            int x; int y;

            double[] _flip = new double[] { 1, 1 };
            _BarFlip = _flip;

            // The 2 set for frames survives only when no entry matches, because every matched
            // entry overwrites the system with 1. A non-frame miss therefore reports 0 and a frame
            // miss reports 2.
            if (isFrame)
            {
                _BarSystem = 2;
                y = b; x = a;
            }
            else
            {
                y = a;
                x = b;
            }
            switch (code)
            {
                // PN and BA share this table. Row y = 0 varies with x, giving 104, 221, 222 and
                // 224. Rows 90, 135 and 180 give 104 with {1, 0} for every x, except x = 0 in rows
                // 135 and 180, which give 222 and 224 with {0, 100, 1}. Element 0 flips only for y
                // = 0 with x = 135 or 180.
                case eRobotRnfCode.PN:
                case eRobotRnfCode.BA:

                    switch (y)
                    {
                        case 0:

                            switch (x)
                            {
                                case 0:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 90:
                                    _BarCode = 221;
                                    _BarProp = new int[] { 1, 0, 101 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 135:
                                    _BarCode = 222;
                                    _BarProp = new int[] { 1, 101, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[0] = -1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 180:
                                    _BarCode = 224;
                                    _BarProp = new int[] { 1, 101, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[0] = -1;
                                    _BarFlip[1] = -1;
                                    break;
                            }
                            break;
                        case 90:
                            switch (x)
                            {
                                case 0:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 90:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 135:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 180:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                            }
                            break;
                        case 135:
                            switch (x)
                            {
                                case 0:
                                    _BarCode = 222;
                                    _BarProp = new int[] { 0, 100, 1 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 90:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 135:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 180:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                            }
                            break;
                        case 180:
                            switch (x)
                            {
                                case 0:
                                    _BarCode = 224;
                                    _BarProp = new int[] { 0, 100, 1 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 90:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 135:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 180:
                                    _BarCode = 104;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                            }
                            break;
                    }

                    break;
                // For BS, almost every entry is 52 with {1, 0, 100, 101}. The exceptions are (y,
                // x) = (0, 0), giving 37 with {1, 0}, and the two entries pairing 0 with 180,
                // giving 85 with {1, 101, 0} and both flip elements at -1.
                case eRobotRnfCode.BS:

                    switch (y)
                    {
                        case 0:

                            switch (x)
                            {
                                case 0:
                                    _BarCode = 37;
                                    _BarProp = new int[] { 1, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 90:
                                    _BarCode = 52;
                                    _BarProp = new int[] { 1, 0, 100, 101 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 135:
                                    _BarCode = 52;
                                    _BarProp = new int[] { 1, 0, 100, 101 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 180:
                                    _BarCode = 85;
                                    _BarProp = new int[] { 1, 101, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[0] = -1;
                                    _BarFlip[1] = -1;
                                    break;
                            }
                            break;
                        case 90:

                            // Stacked case labels give one result for all four x values; any other
                            // x still leaves the defaults.
                            switch (x)
                            {
                                case 0:
                                case 90:
                                case 135:
                                case 180:
                                    _BarCode = 52;
                                    _BarProp = new int[] { 1, 0, 100, 101 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                            }
                            break;
                        case 135:

                            switch (x)
                            {
                                case 0:
                                case 90:
                                case 135:
                                case 180:
                                    _BarCode = 52;
                                    _BarProp = new int[] { 1, 0, 100, 101 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                            }
                            break;
                        case 180:

                            switch (x)
                            {
                                case 0:
                                    _BarCode = 85;
                                    _BarProp = new int[] { 1, 101, 0 };
                                    _BarSystem = 1;
                                    _BarFlip[0] = -1;
                                    _BarFlip[1] = -1;
                                    break;
                                case 90:
                                case 135:
                                case 180:
                                    _BarCode = 52;
                                    _BarProp = new int[] { 1, 0, 100, 101 };
                                    _BarSystem = 1;
                                    _BarFlip[1] = -1;
                                    break;
                            }
                            break;
                    }

                    break;

            }
            // Returns true whether or not an entry matched.
            return true;
        }

        /// <summary>
        /// Reads a RebarLayout's shape code and, for the current robot code, fills up to nine
        /// outputs from its segments and direction vectors. The switch only chooses which outputs a
        /// shape code fills and from which axis. The reading is the same throughout: whole degrees
        /// from a segment's X, length from Segments[1].Z, spacing from Segments[0].Y, and _BarType
        /// and _BarDiameter from the last segment's X and Y. Returns false for a shape code not
        /// listed under the robot code; otherwise it returns true after a shared final adjustment.
        /// </summary>
        public bool BuildObservation(RebarLayout a, out int _BarMode, out int _BarType, out double _BarSpacing,
            out double _BarDiameter, out double _BarLength, out double[] _BarFirst, out double[] _BarSecond,
            out int _BarProp, out bool _BarIsClosed)
        {


            // Supplies Normalize for the direction arrays.
            AngleMath _mathOps = new AngleMath();
            new VectorOps();


            // Every output gets a neutral value first. Shape codes that fill only some fields, or
            // none, therefore still return zeros, false and two zero three-element arrays.
            _BarProp = 0;
            _BarMode = 0; _BarType = 0;
            _BarSpacing = 0; _BarDiameter = 0; _BarLength = 0;

            // Two separate zeroed arrays, so a case that fills only one vector leaves the other at
            // (0, 0, 0) instead of sharing it.
            double[] _first = new double[3];
            _BarFirst = _first;
            double[] _second = new double[3];
            _BarSecond = _second;

            _BarIsClosed = false;



            // An unknown robot code skips this switch entirely. The method then returns true with
            // every output at its starting value, since the final adjustments change nothing for
            // zeros.
            switch (code)
            {
                case eRobotRnfCode.BA:
                    // Locals declared in one case section share the scope of the whole switch
                    // block. That is why the shape code holder and each temporary array carry
                    // distinct names.
                    ushort forSwitch = a.GetShapeCode();

                    switch (forSwitch)
                    {
                        // 0 and 800 are accepted but fill nothing, so the call returns true with
                        // all-zero outputs. Without these labels they would reach the default and
                        // return false.
                        case 0:
                        case 800:
                            break;
                        // This group sets _BarProp 1, _BarMode, _BarLength, _BarSpacing and a
                        // normalized copy of the Z direction in _BarFirst; _BarType, _BarDiameter
                        // and _BarSecond stay zero. Example: Segments[1] with X = 1.5708 and Z =
                        // 600 and Segments[0].Y = 150 give mode 90, length 600 (before the
                        // diameter is subtracted at the end) and spacing 150.
                        case 101:
                        case 102:
                        case 103:
                        case 120:
                        case 223:
                        case 224:
                        case 21120:
                        case 21220:
                        case 21223:
                        case 21224:
                        case 22120:
                        case 22220:
                        case 22223:
                        case 22224:

                            _BarProp = 1;

                            // Reading Segments[1] requires at least two segments. Its X is taken
                            // as radians and truncated to whole degrees.
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();

                            // The Z direction is copied component by component into a plain array.
                            // The output becomes whatever Normalize returns for that array.
                            double[] sw0 = new double[3];
                            sw0[0] = a.GetDirectionZ().GetX();
                            sw0[1] = a.GetDirectionZ().GetY();
                            sw0[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw0;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            break;
                        // Length-only group: _BarProp 1 and Segments[1].Z. 221 and 104 come from
                        // the lookup tables above.
                        case 104:
                        case 105:
                        case 221:
                        case 222:
                        case 233:
                        case 234:
                        case 326:
                        case 332:
                        case 426:
                        case 2210:
                        case 4241:
                        case 21104:
                        case 21105:
                        case 21202:
                        case 21221:
                        case 21222:
                        case 23104:
                        case 23105:
                        case 23120:
                        case 23202:
                        case 23220:
                        case 23221:
                        case 23222:
                        case 23223:
                        case 23224:

                            _BarProp = 1;
                            _BarLength = a.Segments[1].GetZ();

                            break;
                        // Like the first group, but it also reads the last segment for _BarType
                        // and _BarDiameter. _BarSecond is assigned the same array as _BarFirst, so
                        // both outputs reference one array and a write through either shows in
                        // both.
                        case 200:

                            _BarProp = 1;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw1 = new double[3];
                            sw1[0] = a.GetDirectionZ().GetX();
                            sw1[1] = a.GetDirectionZ().GetY();
                            sw1[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw1;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            // Segments[Count - 1] is the last segment. With exactly two segments
                            // it is the same segment that supplied the mode and length.
                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            _BarSecond = _BarFirst;

                            break;
                        // 201, 202, 203, 220 and 624 fill _BarFirst and _BarSecond from the same Z
                        // direction, but as two separate arrays, each normalized. 202 and 220 come
                        // from GetStateMapping and 624 from GetOutputLayout's Pin table.
                        case 201:
                        case 202:
                        case 203:
                        case 220:
                        case 624:

                            _BarProp = 1;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw2 = new double[3];
                            sw2[0] = a.GetDirectionZ().GetX();
                            sw2[1] = a.GetDirectionZ().GetY();
                            sw2[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw2;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw20 = new double[3];
                            sw20[0] = a.GetDirectionZ().GetX();
                            sw20[1] = a.GetDirectionZ().GetY();
                            sw20[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw20;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;
                        // The second vector is the Z direction negated, so the two vectors point
                        // opposite ways. _BarIsClosed is set to false explicitly, the same as its
                        // starting value.
                        case 300:

                            _BarProp = 1;
                            _BarIsClosed = false;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw3 = new double[3];
                            sw3[0] = a.GetDirectionZ().GetX();
                            sw3[1] = a.GetDirectionZ().GetY();
                            sw3[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw3;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw30 = new double[3];
                            sw30[0] = -a.GetDirectionZ().GetX();
                            sw30[1] = -a.GetDirectionZ().GetY();
                            sw30[2] = -a.GetDirectionZ().GetZ();
                            _BarSecond = sw30;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;
                        // Sets _BarProp 0, length, _BarType, _BarDiameter, spacing and _BarSecond
                        // straight from the Z direction. Mode and _BarFirst stay zero.
                        case 329:

                            _BarProp = 0;
                            _BarLength = a.Segments[1].GetZ();

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();

                            _BarSpacing = a.Segments[0].GetY();

                            double[] sw4 = new double[3];
                            sw4[0] = a.GetDirectionZ().GetX();
                            sw4[1] = a.GetDirectionZ().GetY();
                            sw4[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw4;

                            break;
                        // _BarProp 3 and length only.
                        case 330:
                        case 331:
                        case 334:
                        case 621:
                        case 22104:
                        case 22105:
                        case 22202:
                        case 22221:
                        case 22222:
                        case 24104:
                        case 24105:
                        case 24120:
                        case 24202:
                        case 24220:
                        case 24221:
                        case 24222:
                        case 24223:
                        case 24224:

                            _BarProp = 3;
                            _BarLength = a.Segments[1].GetZ();
                            break;

                        // 333, 4240 and 21000 set only the length and leave _BarProp at 0.
                        case 333:
                        case 4240:
                        case 21000:

                            _BarLength = a.Segments[1].GetZ();
                            break;

                        // _BarProp 4 and length only.
                        case 335:
                        case 6210:
                        case 6211:

                            _BarProp = 4;
                            _BarLength = a.Segments[1].GetZ();
                            break;


                        // _BarProp 2, with both vectors from the Y direction: _BarFirst as it is
                        // and _BarSecond negated, each normalized. 400 is GetOutputLayout's BA
                        // Review code for the 180 pair.
                        case 400:
                        case 420:

                            _BarProp = 2;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();

                            double[] sw5 = new double[3];
                            sw5[0] = a.GetDirectionY().GetX();
                            sw5[1] = a.GetDirectionY().GetY();
                            sw5[2] = a.GetDirectionY().GetZ();
                            _BarFirst = sw5;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw50 = new double[3];
                            sw50[0] = -a.GetDirectionY().GetX();
                            sw50[1] = -a.GetDirectionY().GetY();
                            sw50[2] = -a.GetDirectionY().GetZ();
                            _BarSecond = sw50;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // _BarProp 2 and length only. 422 and 429 are GetOutputLayout's BA Review
                        // codes for the 90 and 135 pairs.
                        case 421:
                        case 422:
                        case 428:
                        case 429:
                        case 430:
                        case 525:
                        case 526:
                        case 527:
                        case 22000:

                            _BarProp = 2;
                            _BarLength = a.Segments[1].GetZ();
                            break;

                        // Sets _BarIsClosed. The first vector comes from Y and the second from the
                        // negated Z, so the two come from different axes. 500, 520 and 522 are the
                        // Stirrup and Tie codes from GetOutputLayout.
                        case 500:
                        case 520:
                        case 521:
                        case 522:
                        case 524:

                            _BarProp = 2;
                            _BarIsClosed = true;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw6 = new double[3];
                            sw6[0] = a.GetDirectionY().GetX();
                            sw6[1] = a.GetDirectionY().GetY();
                            sw6[2] = a.GetDirectionY().GetZ();
                            _BarFirst = sw6;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw7 = new double[3];
                            sw7[0] = -a.GetDirectionZ().GetX();
                            sw7[1] = -a.GetDirectionZ().GetY();
                            sw7[2] = -a.GetDirectionZ().GetZ();
                            _BarSecond = sw7;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;
                        // _BarFirst is the negated Y direction and _BarSecond the normalized Z
                        // direction; _BarIsClosed stays false.
                        case 528:

                            _BarProp = 2;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw8 = new double[3];
                            sw8[0] = -a.GetDirectionY().GetX();
                            sw8[1] = -a.GetDirectionY().GetY();
                            sw8[2] = -a.GetDirectionY().GetZ();
                            _BarFirst = sw8;

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw9 = new double[3];
                            sw9[0] = a.GetDirectionZ().GetX();
                            sw9[1] = a.GetDirectionZ().GetY();
                            sw9[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw9;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;
                        // Same vectors as 528, both normalized, with _BarIsClosed set.
                        case 529:

                            _BarProp = 2;
                            _BarIsClosed = true;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw100 = new double[3];
                            sw100[0] = -a.GetDirectionY().GetX();
                            sw100[1] = -a.GetDirectionY().GetY();
                            sw100[2] = -a.GetDirectionY().GetZ();
                            _BarFirst = sw100;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw101 = new double[3];
                            sw101[0] = a.GetDirectionZ().GetX();
                            sw101[1] = a.GetDirectionZ().GetY();
                            sw101[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw101;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;
                        // Fills length, _BarType, _BarDiameter and the normalized Z direction in
                        // _BarSecond. Mode, spacing and _BarFirst stay zero.
                        case 533:

                            _BarProp = 2;
                            _BarLength = a.Segments[1].GetZ();
                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();

                            double[] sw11 = new double[3];
                            sw11[0] = a.GetDirectionZ().GetX();
                            sw11[1] = a.GetDirectionZ().GetY();
                            sw11[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw11;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;
                        // _BarProp 0, yet every numeric field and both vectors are filled, both
                        // vectors from the Z direction as separate normalized arrays.
                        case 534:
                        case 535:

                            _BarProp = 0;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();

                            double[] sw12 = new double[3];
                            sw12[0] = a.GetDirectionZ().GetX();
                            sw12[1] = a.GetDirectionZ().GetY();
                            sw12[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw12;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw120 = new double[3];
                            sw120[0] = a.GetDirectionZ().GetX();
                            sw120[1] = a.GetDirectionZ().GetY();
                            sw120[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw120;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;
                        // _BarProp 0 and length only.
                        case 5340:

                            _BarProp = 0;
                            _BarLength = a.Segments[1].GetZ();
                            break;
                        // _BarProp 4, with both vectors negated: Y for the first and Z for the
                        // second.
                        case 720:
                        case 7200:

                            _BarProp = 4;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw13 = new double[3];
                            sw13[0] = -a.GetDirectionY().GetX();
                            sw13[1] = -a.GetDirectionY().GetY();
                            sw13[2] = -a.GetDirectionY().GetZ();
                            _BarFirst = sw13;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw130 = new double[3];
                            sw130[0] = -a.GetDirectionZ().GetX();
                            sw130[1] = -a.GetDirectionZ().GetY();
                            sw130[2] = -a.GetDirectionZ().GetZ();
                            _BarSecond = sw130;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;
                        // Both vectors come from the negated Y direction, as two arrays. These are
                        // the codes GetTargetValues returns for 90, 135 and 180, while its 800
                        // lands in the fill-nothing case at the top.
                        case 8001:
                        case 8002:

                            _BarProp = 1;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw14 = new double[3];
                            sw14[0] = -a.GetDirectionY().GetX();
                            sw14[1] = -a.GetDirectionY().GetY();
                            sw14[2] = -a.GetDirectionY().GetZ();
                            _BarFirst = sw14;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw140 = new double[3];
                            sw140[0] = -a.GetDirectionY().GetX();
                            sw140[1] = -a.GetDirectionY().GetY();
                            sw140[2] = -a.GetDirectionY().GetZ();
                            _BarSecond = sw140;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;
                        // Any other shape code returns false at once and skips the final
                        // adjustment. The outputs still hold their starting values, since no case
                        // wrote to them.
                        default:
                            return false;
                    }
                    break;
                // BS uses its own shape numbering. Some five-digit codes also listed under BA,
                // such as 21120, 21104, 22104, 22000 and 21000, get the same treatment here as
                // there.
                case eRobotRnfCode.BS:
                    ushort forSwitch1 = a.GetShapeCode();

                    switch (forSwitch1)
                    {
                        // 20 and 9930 fill nothing. 20 is GetStateMapping's BS code for (0, 0),
                        // and 9930 is GetTargetValues' BS code for 0.
                        case 20:
                        case 9930:
                            break;

                        // Same fill as BA's first group: _BarProp 1, mode, length, spacing and the
                        // normalized Z direction in _BarFirst. 39 and 85 appear in
                        // GetStateMapping's BS table.
                        case 32:
                        case 34:
                        case 39:
                        case 85:
                        case 21120:
                        case 21220:
                        case 21223:
                        case 21224:
                        case 22120:
                        case 22220:
                        case 22223:
                        case 22224:
                            _BarProp = 1;

                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();

                            double[] sw15 = new double[3];
                            sw15[0] = a.GetDirectionZ().GetX();
                            sw15[1] = a.GetDirectionZ().GetY();
                            sw15[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw15;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            break;

                        // The only case that chooses _BarProp inside its section: 1 for 33 and 2
                        // for 74. Both vectors come from the Z direction as separate normalized
                        // arrays. 33 is the BS state code for (180, 180).
                        case 33:
                        case 74:
                            if (forSwitch1 == 33)
                            {
                                _BarProp = 1;
                            }
                            else
                            {
                                _BarProp = 2;
                            }
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw16 = new double[3];
                            sw16[0] = a.GetDirectionZ().GetX();
                            sw16[1] = a.GetDirectionZ().GetY();
                            sw16[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw16;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw160 = new double[3];
                            sw160[0] = a.GetDirectionZ().GetX();
                            sw160[1] = a.GetDirectionZ().GetY();
                            sw160[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw160;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // _BarSecond is the same array object as _BarFirst, as in BA case 200. 35
                        // is the BS state code for the diagonal pairs of 90 and 135.
                        case 35:
                            _BarProp = 1;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw17 = new double[3];
                            sw17[0] = a.GetDirectionZ().GetX();
                            sw17[1] = a.GetDirectionZ().GetY();
                            sw17[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw17;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            _BarSecond = _BarFirst;

                            break;

                        // _BarProp 1 and length only. 37 and 38 come from GetStateMapping and
                        // GetOutputLayout for BS.
                        case 37:
                        case 38:
                        case 430:
                        case 9960:
                        case 9961:
                        case 9962:
                        case 21104:
                        case 21105:
                        case 21202:
                        case 21221:
                        case 21222:
                        case 23104:
                        case 23105:
                        case 23120:
                        case 23202:
                        case 23220:
                        case 23221:
                        case 23222:
                        case 23223:
                        case 23224:
                            _BarProp = 1;
                            _BarLength = a.Segments[1].GetZ();
                            break;

                        // 43 and 21000 set the length only and keep _BarProp at 0.
                        case 43:
                        case 21000:

                            _BarLength = a.Segments[1].GetZ();
                            break;

                        // _BarProp 2 and length only. Includes 52 and 55, the BS codes produced by
                        // GetOutputLayout, GetAlternateLayout and GetMirroredLayout.
                        case 52:
                        case 53:
                        case 55:
                        case 9910:
                        case 9911:
                        case 9913:
                        case 9920:
                        case 22000:
                            _BarProp = 2;
                            _BarLength = a.Segments[1].GetZ();
                            break;
                        // Closed group for BS; 60 is the BS Stirrup and Tie code. The vectors are
                        // filled as in the BA closed group: Y first, then the negated Z.
                        case 60:
                        case 9912:
                        case 9921:

                            _BarProp = 2;
                            _BarIsClosed = true;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw18 = new double[3];
                            sw18[0] = a.GetDirectionY().GetX();
                            sw18[1] = a.GetDirectionY().GetY();
                            sw18[2] = a.GetDirectionY().GetZ();
                            _BarFirst = sw18;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw180 = new double[3];
                            sw180[0] = -a.GetDirectionZ().GetX();
                            sw180[1] = -a.GetDirectionZ().GetY();
                            sw180[2] = -a.GetDirectionZ().GetZ();
                            _BarSecond = sw180;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // The Y direction and its negation, both normalized; 72 is the BS Review
                        // and alternate code for 180.
                        case 72:

                            _BarProp = 2;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw21 = new double[3];
                            sw21[0] = a.GetDirectionY().GetX();
                            sw21[1] = a.GetDirectionY().GetY();
                            sw21[2] = a.GetDirectionY().GetZ();
                            _BarFirst = sw21;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw210 = new double[3];
                            sw210[0] = -a.GetDirectionY().GetX();
                            sw210[1] = -a.GetDirectionY().GetY();
                            sw210[2] = -a.GetDirectionY().GetZ();
                            _BarSecond = sw210;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // Fills only _BarType, _BarDiameter and the negated Y direction in
                        // _BarSecond. The length stays 0, so the final subtraction is skipped.
                        case 73:

                            _BarProp = 2;
                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();

                            double[] sw220 = new double[3];
                            sw220[0] = -a.GetDirectionY().GetX();
                            sw220[1] = -a.GetDirectionY().GetY();
                            sw220[2] = -a.GetDirectionY().GetZ();
                            _BarSecond = sw220;

                            break;

                        // _BarFirst is the normalized Z direction and _BarSecond the negated Z
                        // direction; _BarIsClosed is set to false explicitly.
                        case 81:
                            _BarProp = 1;
                            _BarIsClosed = false;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw24 = new double[3];
                            sw24[0] = a.GetDirectionZ().GetX();
                            sw24[1] = a.GetDirectionZ().GetY();
                            sw24[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw24;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw240 = new double[3];
                            sw240[0] = -a.GetDirectionZ().GetX();
                            sw240[1] = -a.GetDirectionZ().GetY();
                            sw240[2] = -a.GetDirectionZ().GetZ();
                            _BarSecond = sw240;

                            break;

                        // _BarProp 0, with both vectors from the Z direction, like BA 534 and 535.
                        case 9900:
                        case 9901:

                            _BarProp = 0;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw25 = new double[3];
                            sw25[0] = a.GetDirectionZ().GetX();
                            sw25[1] = a.GetDirectionZ().GetY();
                            sw25[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw25;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw250 = new double[3];
                            sw250[0] = a.GetDirectionZ().GetX();
                            sw250[1] = a.GetDirectionZ().GetY();
                            sw250[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw250;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // BS counterpart of BA 8001 and 8002, and the codes GetTargetValues
                        // returns for BS: both vectors from the negated Y direction.
                        case 9931:
                        case 9932:

                            _BarProp = 1;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw26 = new double[3];
                            sw26[0] = -a.GetDirectionY().GetX();
                            sw26[1] = -a.GetDirectionY().GetY();
                            sw26[2] = -a.GetDirectionY().GetZ();
                            _BarFirst = sw26;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw260 = new double[3];
                            sw260[0] = -a.GetDirectionY().GetX();
                            sw260[1] = -a.GetDirectionY().GetY();
                            sw260[2] = -a.GetDirectionY().GetZ();
                            _BarSecond = sw260;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // Counterpart of BA 720 and 7200: _BarProp 4, with the negated Y direction
                        // first and the negated Z direction second.
                        case 9950:
                        case 9951:

                            _BarProp = 4;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw27 = new double[3];
                            sw27[0] = -a.GetDirectionY().GetX();
                            sw27[1] = -a.GetDirectionY().GetY();
                            sw27[2] = -a.GetDirectionY().GetZ();
                            _BarFirst = sw27;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw270 = new double[3];
                            sw270[0] = -a.GetDirectionZ().GetX();
                            sw270[1] = -a.GetDirectionZ().GetY();
                            sw270[2] = -a.GetDirectionZ().GetZ();
                            _BarSecond = sw270;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // _BarProp 3 and length only, the same group as under BA.
                        case 22104:
                        case 22105:
                        case 22202:
                        case 22221:
                        case 22222:
                        case 24104:
                        case 24105:
                        case 24120:
                        case 24202:
                        case 24220:
                        case 24221:
                        case 24222:
                        case 24223:
                        case 24224:
                            _BarProp = 3;
                            _BarLength = a.Segments[1].GetZ();
                            break;

                        // Unlisted BS shape codes return false without the final adjustment.
                        default:
                            return false;
                    }
                    break;
                // PN switches on GetShapeCode() directly. Its lists mostly follow BA. Among codes
                // both branches list, 202 and 624 are length-only here, and 428 fills only
                // _BarType, _BarDiameter and _BarSecond.
                case eRobotRnfCode.PN:
                    switch (a.GetShapeCode())
                    {
                        // Fill nothing, as in BA; 0 is GetStateMapping's PN code for (0, 0), and
                        // 800 is GetTargetValues' PN code for 0.
                        case 0:
                        case 800:
                            break;

                        // _BarProp 1, mode, length, spacing and the normalized Z direction in
                        // _BarFirst; 120, 223 and 224 come from GetStateMapping's PN table.
                        case 101:
                        case 120:
                        case 223:
                        case 224:
                        case 21120:
                        case 21220:
                        case 21223:
                        case 21224:
                        case 22120:
                        case 22220:
                        case 22223:
                        case 22224:

                            _BarProp = 1;

                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw28 = new double[3];
                            sw28[0] = a.GetDirectionZ().GetX();
                            sw28[1] = a.GetDirectionZ().GetY();
                            sw28[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw28;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            break;

                        // Length-only group with _BarProp 1. 624, GetOutputLayout's Pin code,
                        // lands here for PN, while the BA branch fills both vectors for it.
                        case 104:
                        case 105:
                        case 202:
                        case 221:
                        case 222:
                        case 624:
                        case 2210:
                        case 4241:
                        case 21104:
                        case 21105:
                        case 21202:
                        case 21221:
                        case 21222:
                        case 23104:
                        case 23105:
                        case 23120:
                        case 23202:
                        case 23220:
                        case 23221:
                        case 23222:
                        case 23223:
                        case 23224:

                            _BarProp = 1;
                            _BarLength = a.Segments[1].GetZ();

                            break;

                        // Both vectors from the Z direction as separate normalized arrays. 220 is
                        // the PN state code for (180, 180).
                        case 220:

                            _BarProp = 1;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw29 = new double[3];
                            sw29[0] = a.GetDirectionZ().GetX();
                            sw29[1] = a.GetDirectionZ().GetY();
                            sw29[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw29;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw290 = new double[3];
                            sw290[0] = a.GetDirectionZ().GetX();
                            sw290[1] = a.GetDirectionZ().GetY();
                            sw290[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw290;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // _BarFirst is the normalized Z direction and _BarSecond the negated Z
                        // direction; _BarIsClosed stays false.
                        case 300:

                            _BarProp = 1;
                            _BarIsClosed = false;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw31 = new double[3];
                            sw31[0] = a.GetDirectionZ().GetX();
                            sw31[1] = a.GetDirectionZ().GetY();
                            sw31[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw31;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw310 = new double[3];
                            sw310[0] = -a.GetDirectionZ().GetX();
                            sw310[1] = -a.GetDirectionZ().GetY();
                            sw310[2] = -a.GetDirectionZ().GetZ();
                            _BarSecond = sw310;

                            break;

                        // The Y direction and its negation, as BA 400 and 420. 420 is PN's Review
                        // and alternate code for 180.
                        case 420:

                            _BarProp = 2;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw32 = new double[3];
                            sw32[0] = a.GetDirectionY().GetX();
                            sw32[1] = a.GetDirectionY().GetY();
                            sw32[2] = a.GetDirectionY().GetZ();
                            _BarFirst = sw32;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw320 = new double[3];
                            sw320[0] = -a.GetDirectionY().GetX();
                            sw320[1] = -a.GetDirectionY().GetY();
                            sw320[2] = -a.GetDirectionY().GetZ();
                            _BarSecond = sw320;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // _BarProp 2 and length only; 422 and 429 are PN's Review codes for the 90
                        // and 135 pairs.
                        case 421:
                        case 422:
                        case 429:
                        case 430:
                        case 525:
                        case 526:
                        case 527:
                        case 22000:

                            _BarProp = 2;
                            _BarLength = a.Segments[1].GetZ();

                            break;

                        // Only _BarType, _BarDiameter and the normalized negated Y direction in
                        // _BarSecond. Length, mode and spacing stay zero, so the final length step
                        // does nothing.
                        case 428:

                            _BarProp = 2;
                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw33 = new double[3];
                            sw33[0] = -a.GetDirectionY().GetX();
                            sw33[1] = -a.GetDirectionY().GetY();
                            sw33[2] = -a.GetDirectionY().GetZ();
                            _BarSecond = sw33;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // Closed group for PN, matching BA: Y direction first, negated Z second,
                        // with _BarIsClosed set.
                        case 500:
                        case 520:
                        case 521:
                        case 522:
                        case 524:

                            _BarProp = 2;
                            _BarIsClosed = true;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw34 = new double[3];
                            sw34[0] = a.GetDirectionY().GetX();
                            sw34[1] = a.GetDirectionY().GetY();
                            sw34[2] = a.GetDirectionY().GetZ();
                            _BarFirst = sw34;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw340 = new double[3];
                            sw340[0] = -a.GetDirectionZ().GetX();
                            sw340[1] = -a.GetDirectionZ().GetY();
                            sw340[2] = -a.GetDirectionZ().GetZ();
                            _BarSecond = sw340;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // 528 and 529 share one section, and the shape code is read again so that
                        // _BarIsClosed is set only for 529. Both fill the negated Y direction
                        // first and the Z direction second.
                        case 528:
                        case 529:

                            _BarProp = 2;
                            if (a.GetShapeCode() == 529)
                            {
                                _BarIsClosed = true;
                            }
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw35 = new double[3];
                            sw35[0] = -a.GetDirectionY().GetX();
                            sw35[1] = -a.GetDirectionY().GetY();
                            sw35[2] = -a.GetDirectionY().GetZ();
                            _BarFirst = sw35;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw350 = new double[3];
                            sw350[0] = a.GetDirectionZ().GetX();
                            sw350[1] = a.GetDirectionZ().GetY();
                            sw350[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw350;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // Length, _BarType, _BarDiameter and the normalized Z direction in
                        // _BarSecond only.
                        case 533:

                            _BarProp = 2;
                            _BarLength = a.Segments[1].GetZ();
                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();

                            double[] sw36 = new double[3];
                            sw36[0] = a.GetDirectionZ().GetX();
                            sw36[1] = a.GetDirectionZ().GetY();
                            sw36[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw36;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // _BarProp 0, with every field and both vectors from the Z direction.
                        case 534:
                        case 535:
                            _BarProp = 0;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw37 = new double[3];
                            sw37[0] = a.GetDirectionZ().GetX();
                            sw37[1] = a.GetDirectionZ().GetY();
                            sw37[2] = a.GetDirectionZ().GetZ();
                            _BarFirst = sw37;

                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw370 = new double[3];
                            sw370[0] = a.GetDirectionZ().GetX();
                            sw370[1] = a.GetDirectionZ().GetY();
                            sw370[2] = a.GetDirectionZ().GetZ();
                            _BarSecond = sw370;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // _BarProp 3 and length only.
                        case 621:
                        case 22104:
                        case 22105:
                        case 22202:
                        case 22221:
                        case 22222:
                        case 24104:
                        case 24105:
                        case 24120:
                        case 24202:
                        case 24220:
                        case 24221:
                        case 24222:
                        case 24223:
                        case 24224:

                            _BarProp = 3;
                            _BarLength = a.Segments[1].GetZ();
                            break;

                        // Length only, with _BarProp left at 0.
                        case 4240:
                        case 21000:
                            _BarLength = a.Segments[1].GetZ();
                            break;

                        // _BarProp 0 and length only.
                        case 5340:

                            _BarProp = 0;
                            _BarLength = a.Segments[1].GetZ();
                            break;

                        // _BarProp 4 and length only.
                        case 6210:
                        case 6211:

                            _BarProp = 4;
                            _BarLength = a.Segments[1].GetZ();
                            break;

                        // _BarProp 4, with the negated Y direction first and the negated Z
                        // direction second, both normalized.
                        case 720:
                        case 7200:

                            _BarProp = 4;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw38 = new double[3];
                            sw38[0] = -a.GetDirectionY().GetX();
                            sw38[1] = -a.GetDirectionY().GetY();
                            sw38[2] = -a.GetDirectionY().GetZ();
                            _BarFirst = sw38;


                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw380 = new double[3];
                            sw380[0] = -a.GetDirectionZ().GetX();
                            sw380[1] = -a.GetDirectionZ().GetY();
                            sw380[2] = -a.GetDirectionZ().GetZ();
                            _BarSecond = sw380;


                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // Both vectors from the negated Y direction; these are the PN codes
                        // GetTargetValues returns for 90, 135 and 180.
                        case 8001:
                        case 8002:

                            _BarProp = 1;
                            _BarMode = (int)(a.Segments[1].GetX() * RadToDeg);
                            _BarLength = a.Segments[1].GetZ();
                            _BarSpacing = a.Segments[0].GetY();
                            double[] sw39 = new double[3];
                            sw39[0] = -a.GetDirectionY().GetX();
                            sw39[1] = -a.GetDirectionY().GetY();
                            sw39[2] = -a.GetDirectionY().GetZ();
                            _BarFirst = sw39;


                            _BarFirst = _mathOps.Normalize(_BarFirst);

                            _BarType = (int)(a.Segments[a.Segments.Count - 1].GetX() * RadToDeg);
                            _BarDiameter = a.Segments[a.Segments.Count - 1].GetY();
                            double[] sw390 = new double[3];
                            sw390[0] = -a.GetDirectionY().GetX();
                            sw390[1] = -a.GetDirectionY().GetY();
                            sw390[2] = -a.GetDirectionY().GetZ();
                            _BarSecond = sw390;

                            _BarSecond = _mathOps.Normalize(_BarSecond);

                            break;

                        // Unlisted PN shape codes return false without the final adjustment.
                        default:
                            return false;
                    }
                    break;
            }
            // Final adjustment for every listed shape code. A positive length has the layout's
            // diameter taken off: 600 with diameter 12 becomes 588. A zero length, as left by
            // cases that never set it, stays 0.
            if (_BarLength > 0)
            {
                _BarLength = (_BarLength - a.GetDiameter());
            }
            // Truncated negative degrees become positive: a last-segment X of -1.5708 rad gives
            // -90, which becomes 90.
            if (_BarType < 0)
            {
                _BarType = Math.Abs(_BarType);
            }
            // Same for the mode from Segments[1]: -135 becomes 135, so both degree outputs are
            // never negative.
            if (_BarMode < 0)
            {
                _BarMode = Math.Abs(_BarMode);
            }
            // Reached for every listed shape code and for an unknown robot code.
            return true;
        }



    }
}
