/*
 * Maps a reinforcement shape standard, fixed when the object is built, onto shape lookups and
 * bar-end geometry. The TryGet methods answer from that standard, and in one case also from a step
 * kind and the two end angles. Each returns a shape name string, a variant number, an index map
 * and a two-entry factor array. Every one of them returns true on every path, so a miss shows only
 * as an empty name and a null map. ComputeBarDimensions instead reads a RebarShape2: it switches
 * on the standard and then on the shape's numeric code, copying hook angles, lengths, a bend
 * radius and Y- or Z-based direction vectors out of the shape's segments. After the switch it
 * reduces the radius by half the bar diameter and makes both angles non-negative. No state is
 * shared apart from the standard, so calls can come in any order.
 */
using System;

namespace RebarShapeRules
{
    /// <summary>
    /// Holds one shape standard for its lifetime and answers every query by branching on it first.
    /// No method writes to that field after construction, so one instance gives stable answers, and
    /// a different standard needs a separate instance.
    /// </summary>
    internal class RebarShapeCalculator
    {
        /// <summary>
        /// 180 divided by pi, rounded to ten decimals. ComputeBarDimensions multiplies the radian
        /// value stored in a segment's X component by it to get degrees: 0.7853981634 rad times
        /// 57.2957795131 gives about 45.0000000003, which the int cast truncates to 45.
        /// </summary>
        private const double RadiansToDegrees = 57.2957795131;
        /// <summary>
        /// Selects the branch, name set and code table each method uses. ACI_2009 takes its own
        /// path in every TryGet method. ComputeBarDimensions has tables only for NF, BS and ISO,
        /// and returns true with default outputs for any other standard, ACI_2009 included.
        /// </summary>
        private REX.Common.Robot.Reinforcement.eRobotRnfShapeCode shapeCode;
        /// <summary>
        /// Stores the standard as given without checking it. A value that no method names
        /// explicitly ends up in the non-ACI or default branches of each method.
        /// </summary>
        public RebarShapeCalculator(REX.Common.Robot.Reinforcement.eRobotRnfShapeCode _Code)
        {
            shapeCode = _Code;
        }

        /// <summary>
        /// Picks a shape for a step kind. Under ACI_2009 both the kind and the exact pair of end
        /// angles decide the name; under any other standard only the kind matters and the angles
        /// are not read. The result is true on every path, so a caller can detect that no shape was
        /// found only by an empty shapeName and a null segmentMap. variant stays 0 except for
        /// ClosedStirrup outside ACI_2009.
        /// </summary>
        public bool TryGetShapeDetails(
          int startAngle,
          int endAngle,
          App.Steps.StepKind kind,
          bool option,
          out string shapeName,
          out int variant,
          out int[] segmentMap,
          out double[] factors)
        {
          // All outputs first get their miss values: empty name, no map, variant 0 and neutral
          // factors {1.0, 1.0}. A kind or angle pair that no branch matches returns these
          // unchanged. For example, ACI_2009 with Tie and angles 90 and 135 matches no pair and
          // comes back with shapeName empty.
          variant = 0;
          shapeName = "";
          segmentMap = null;
          // In this method factors is created once with two entries and only its first entry is
          // ever changed, to -1.0. Callers can therefore read indices 0 and 1 without checking the
          // length.
          factors = new double[2] { 1.0, 1.0 };
          // A local copy of kind; the ACI_2009 tests below read this copy, and the non-ACI branch
          // takes its own copy further down.
          App.Steps.StepKind stepKind = kind;
          // ACI_2009 path. The nested tests split the kind into ClosedStirrup, Tie or Hoop, and
          // Review, and only the last two groups look at the angles. ClosedStirrup and any kind
          // outside these four leave the miss values in place.
          if (shapeCode == REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.ACI_2009)
          {
            // ClosedStirrup fails this test and skips the whole block, so under ACI_2009 it gets
            // an empty name. The non-ACI path below gives the same kind "41".
            if (stepKind != App.Steps.StepKind.ClosedStirrup)
            {
              // Tie and Hoop go to the else branch below; any other kind goes on to the Review
              // test.
              if (stepKind != App.Steps.StepKind.Tie && stepKind != App.Steps.StepKind.Hoop)
              {
                // Review is the only kind handled on this side of the test. Kinds outside Review,
                // Tie, Hoop and ClosedStirrup fall through with the miss values.
                if (stepKind == App.Steps.StepKind.Review)
                {
                  // The angles must match exactly and both ends must be equal. The four accepted
                  // pairs are (0,0), (90,90), (135,135) and (180,180), so a pair such as (0,90) or
                  // (45,45) leaves shapeName empty and segmentMap null.
                  if (startAngle == 0 && endAngle == 0)
                  {
                    shapeName = "17";
                    segmentMap = new int[3] { 0, 1, 2 };
                  }
                  else if (startAngle == 90 && endAngle == 90)
                  {
                    // Every Review match under ACI_2009 uses the same three-entry map {0, 1, 2}
                    // and leaves factors at {1.0, 1.0}; only the name differs between the angle
                    // pairs.
                    shapeName = "S6";
                    segmentMap = new int[3] { 0, 1, 2 };
                  }
                  else if (startAngle == 135 && endAngle == 135)
                  {
                    // The 135 and 180 degree pairs both give "S3" with identical map and factors,
                    // so the outputs alone cannot tell these two inputs apart.
                    shapeName = "S3";
                    segmentMap = new int[3] { 0, 1, 2 };
                  }
                  else if (startAngle == 180 && endAngle == 180)
                  {
                    shapeName = "S3";
                    segmentMap = new int[3] { 0, 1, 2 };
                  }
                }
              }
              else
              {
                // Tie and Hoop accept the same four equal angle pairs. They give "T2" for 0 and 90
                // degrees and "T1" for 135 and 180 degrees, each with the four-entry map {0,1,2,3}
                // and the first factor negated. For example, Hoop with (135,135) gives "T1",
                // {0,1,2,3}, factors {-1.0, 1.0} and variant 0.
                if (startAngle == 0 && endAngle == 0)
                {
                  shapeName = "T2";
                  segmentMap = new int[4] { 0, 1, 2, 3 };
                  factors[0] = -1.0;
                }
                else if (startAngle == 90 && endAngle == 90)
                {
                  shapeName = "T2";
                  segmentMap = new int[4] { 0, 1, 2, 3 };
                  factors[0] = -1.0;
                }
                else if (startAngle == 135 && endAngle == 135)
                {
                  shapeName = "T1";
                  segmentMap = new int[4] { 0, 1, 2, 3 };
                  factors[0] = -1.0;
                }
                else if (startAngle == 180 && endAngle == 180)
                {
                  shapeName = "T1";
                  segmentMap = new int[4] { 0, 1, 2, 3 };
                  factors[0] = -1.0;
                }
              }
            }
          }
          else
          {
            // Non-ACI path: a plain switch on the step kind. The angles play no part here, so for
            // a given kind every angle pair gives the same result.
            App.Steps.StepKind selectedKind = kind;
            switch (selectedKind)
            {
              // Review gets "21" with the three-entry map {0, 1, 2}, neutral factors and variant
              // 0.
              case App.Steps.StepKind.Review:
                shapeName = "21";
                segmentMap = new int[3] { 0, 1, 2 };
                break;
              // Tie and Hoop share one case: name "31", the four-entry map {0,1,2,3} and factors
              // {-1.0, 1.0}. This has the same map length and sign as the Tie/Hoop matches under
              // ACI_2009.
              case App.Steps.StepKind.Tie:
              case App.Steps.StepKind.Hoop:
                shapeName = "31";
                segmentMap = new int[4] { 0, 1, 2, 3 };
                factors[0] = -1.0;
                break;
              // ClosedStirrup is the only case in this method that sets variant, to 1, and the
              // only one that returns the five-entry map {0,1,2,3,4}. A kind not listed in this
              // switch leaves it with the miss values.
              case App.Steps.StepKind.ClosedStirrup:
                shapeName = "41";
                segmentMap = new int[5] { 0, 1, 2, 3, 4 };
                variant = 1;
                break;
            }
          }
          // Reached from every branch, matched or not, so the returned value carries no success
          // information.
          return true;
        }

        /// <summary>
        /// Returns the first and last lengths as given as the factor pair: firstLength 0.3 and
        /// lastLength 0.45 give factors {0.3, 0.45}. shapeName is empty and the result is true on
        /// every call; shapeType and middleLength play no part in the outputs.
        /// </summary>
        public bool GetLengthFactors(int shapeType, double firstLength, double middleLength, double lastLength, out string shapeName, out double[] factors)
        {
          shapeName = "";
          // A new two-entry array is built each call, so callers can change it without affecting
          // the values they passed in.
          factors = new double[2] { firstLength, lastLength };
          return true;
        }

        /// <summary>
        /// Under ACI_2009 returns the miss values: empty name, null map, variant 0 and factors
        /// {1.0, 1.0}. Under any other standard returns name "00", a one-entry map and variant 1,
        /// with the factors unchanged. The angles are not read.
        /// </summary>
        public bool TryGetAlternateShape(int startAngle, int endAngle, out string shapeName, out int variant, out int[] segmentMap, out double[] factors)
        {
          variant = 0;
          shapeName = "";
          segmentMap = null;
          factors = new double[2] { 1.0, 1.0 };
          // The early return leaves the outputs exactly as initialised just above.
          if (this.shapeCode == REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.ACI_2009)
            return true;
          shapeName = "00";
          // A new int[1] holds a single zero, so the map returned is {0}.
          segmentMap = new int[1];
          variant = 1;
          return true;
        }

        /// <summary>
        /// Gives the same name and map as TryGetStandardShape for each standard, but with both
        /// factors negated: ACI_2009 gives "17", others give "21", each with map {0,1,2}, variant 0
        /// and factors {-1.0, -1.0}. The angles are not read.
        /// </summary>
        public bool TryGetNegatedShape(int startAngle, int endAngle, out string shapeName, out int variant, out int[] segmentMap, out double[] factors)
        {
          variant = 0;
          shapeName = "";
          segmentMap = null;
          factors = new double[2] { 1.0, 1.0 };
          // Both branches negate factors[0] and factors[1], whereas TryGetShapeDetails only
          // negates factors[0]. A caller that reads the sign of the second factor sees this
          // difference.
          if (this.shapeCode == REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.ACI_2009)
          {
            shapeName = "17";
            segmentMap = new int[3] { 0, 1, 2 };
            variant = 0;
            factors[0] = -1.0;
            factors[1] = -1.0;
          }
          else
          {
            shapeName = "21";
            segmentMap = new int[3] { 0, 1, 2 };
            variant = 0;
            factors[0] = -1.0;
            factors[1] = -1.0;
          }
          return true;
        }

        /// <summary>
        /// Returns "17" under ACI_2009 and "21" otherwise, with map {0,1,2}, variant 0 and factors
        /// {1.0, 1.0}. Both branches set a name, so unlike the other TryGet methods this one never
        /// leaves shapeName empty. The angles are not read.
        /// </summary>
        public bool TryGetStandardShape(
          int startAngle,
          int endAngle,
          out string shapeName,
          out int variant,
          out int[] segmentMap,
          out double[] factors)
        {
          variant = 0;
          shapeName = "";
          segmentMap = null;
          factors = new double[2] { 1.0, 1.0 };
          // The names are the ones TryGetNegatedShape uses for the same standard; the two methods
          // differ only in the signs of the factors.
          if (this.shapeCode == REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.ACI_2009)
          {
            shapeName = "17";
            segmentMap = new int[3] { 0, 1, 2 };
            variant = 0;
          }
          else
          {
            shapeName = "21";
            segmentMap = new int[3] { 0, 1, 2 };
            variant = 0;
          }
          return true;
        }

        /// <summary>
        /// Under ACI_2009 the name and map stay empty and only the second factor flips, giving
        /// {1.0, -1.0}, so a caller still has to treat the empty name as a miss. Under any other
        /// standard it returns "26", a four-entry map, variant 0 and factors {-1.0, -1.0}. The
        /// angles are not read.
        /// </summary>
        public bool TryGetShapeWithCode26(int startAngle, int endAngle, out string shapeName, out int variant, out int[] segmentMap, out double[] factors)
        {
          variant = 0;
          shapeName = "";
          segmentMap = null;
          factors = new double[2] { 1.0, 1.0 };
          // This is the only place in the class where factors[1] is negated without factors[0].
          if (this.shapeCode == REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.ACI_2009)
            factors[1] = -1.0;
          else
          {
            shapeName = "26";
            segmentMap = new int[4] { 0, 1, 2, 110 };
            variant = 0;
            factors[0] = -1.0;
            factors[1] = -1.0;
          }
          return true;
        }

        /// <summary>
        /// The only TryGet method that chooses by a switch on the standard: BS, ACI_2009 and all
        /// remaining standards each have a branch. The isClosed flag is applied after the switch
        /// and overrides variant for every standard.
        /// </summary>
        public bool TryGetSpecialShape(
          int startAngle,
          int endAngle,
          bool isClosed,
          out string shapeName,
          out int variant,
          out int[] segmentMap,
          out double[] factors)
        {
          variant = 0;
          shapeName = "";
          segmentMap = null;
          factors = new double[2] { 1.0, 1.0 };
          // BS and the default branch give the same name and factors and differ only in the order
          // of the map.
          switch (this.shapeCode)
          {
            // BS gives "11" with map {0, 1}, variant 0 and factors {-1.0, 1.0}.
            case REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.BS:
              shapeName = "11";
              segmentMap = new int[2] { 0, 1 };
              variant = 0;
              factors[0] = -1.0;
              break;
            // ACI_2009 keeps the miss values: empty name, null map and factors {1.0, 1.0}.
            case REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.ACI_2009:
              break;
            // Any other standard, NF and ISO included, also gives "11" and factors {-1.0, 1.0},
            // but with the map reversed to {1, 0}.
            default:
              shapeName = "11";
              segmentMap = new int[2] { 1, 0 };
              variant = 0;
              factors[0] = -1.0;
              break;
          }
          // Applied last, so it wins over the branch value. isClosed set to true yields variant 2
          // even under ACI_2009, where the name is still empty: that call returns "", null,
          // variant 2 and {1.0, 1.0}.
          if (isClosed)
            variant = 2;
          return true;
        }

        /// <summary>
        /// Reads hook data from a shape according to the standard and the shape's numeric code.
        /// Most codes set pointGroup and the bend radius from Segments[1].Z. Fuller cases also take
        /// the start angle from Segments[1].X, the start length from Segments[0].Y, and the end
        /// angle and length from the last segment, plus directions from ReadDirectionY or
        /// ReadDirectionZ, sometimes negated. The method returns false only for a code missing from
        /// the NF, BS or ISO table.
        /// </summary>
        public bool ComputeBarDimensions(RebarShapeLoad.RebarShape2 shape, out int startAngle, out int endAngle, out double startLength, out double endLength, out double bendRadius, out double[] startDirection, out double[] endDirection, out int pointGroup, out bool reversed)
        {
          // Used only for its Normalize method, applied to the direction arrays built in the cases
          // below.
          Geometry.AngleMath angleMath = new Geometry.AngleMath();
          new VectorMath.VectorOps();
          // Every output is assigned before the switch. C# requires this because the default cases
          // return early, and it gives defined values to cases that set only some outputs. For
          // example, NF code 104 leaves both angles at 0, both lengths at 0.0, both directions at
          // {0,0,0} and reversed false.
          pointGroup = 0;
          startAngle = 0;
          endAngle = 0;
          startLength = 0.0;
          endLength = 0.0;
          bendRadius = 0.0;
          startDirection = new double[3];
          endDirection = new double[3];
          reversed = false;
          // Outer switch on the standard. NF, BS and ISO each carry their own code table; any
          // other standard breaks out with nothing read and still goes through the common
          // post-processing, which then has nothing to change.
          switch (this.shapeCode)
          {
            case REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.NF:
              // The code returned by GetShapeCode picks the case. Cases fall into three kinds:
              // radius only, start hook plus radius, or both hooks with directions.
              switch (shape.GetShapeCode())
              {
                // Code 0 is accepted but reads nothing, so the method returns true with every
                // output at its initial value; an unknown code returns false instead.
                case 0:
                  break;
                // Start-hook pattern: pointGroup 1, the start angle from Segments[1].X in degrees,
                // the bend radius from Segments[1].Z, the start length from Segments[0].Y, and the
                // start direction copied from ReadDirectionY and normalised. These reads assume at
                // least two segments. The end values keep their defaults.
                case 101:
                  pointGroup = 1;
                  // The int cast truncates toward zero: 1.5707963268 rad times the constant is
                  // about 90.00000000003, giving 90. A negative value such as -1.5707963268 gives
                  // -90, which Math.Abs after the switch turns into 90.
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  // This is the raw radius from the segment; after the switch it is reduced by
                  // half the bar diameter when it is positive.
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  // ReadDirectionY is called once per component to fill the array, and the array
                  // is then replaced by whatever angleMath.Normalize returns.
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Codes 102 and 103 repeat the code 101 assignments exactly: a start hook along +Y
                // with pointGroup 1.
                case 102:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                case 103:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Codes 104 and 105 read only the radius and set pointGroup 1; angles, lengths and
                // directions stay at their defaults.
                case 104:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 105:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 120 follows the start-hook pattern of 101, with the end left at its
                // defaults.
                case 120:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Code 200 adds the end hook: endAngle from the last segment's X and endLength
                // from its Y. Both hooks use the Y direction.
                case 200:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  // Segments.Count - 1 indexes the last segment. With exactly two segments this is
                  // Segments[1], the same segment that gave the start angle and the radius.
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  // endDirection is given the same array object as startDirection, not a copy, so
                  // a caller that changes one in place changes the other. Code 201 below builds a
                  // separate array for the end instead.
                  endDirection = startDirection;
                  break;
                // Codes 201, 202, 203 and 220 share this pattern: pointGroup 1 and both hooks
                // along +Y, each built from its own call to ReadDirectionY and normalised
                // separately.
                case 201:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 202:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 203:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 220:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Codes 221 and 2210 share a case: radius only, with pointGroup 1.
                case 221:
                case 2210:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 222 reads only the radius and sets pointGroup 1.
                case 222:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Codes 223 and 224 follow the start-hook pattern along +Y; the end hook is not
                // read.
                case 223:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                case 224:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Codes 233 and 234 read only the radius, with pointGroup 1.
                case 233:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 234:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 300 points the start along +Y and the end along -Y, each normalised.
                // reversed is set to false explicitly, which matches its initial value.
                case 300:
                  pointGroup = 1;
                  reversed = false;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  // Each component is negated before normalising, so the end points opposite to
                  // the start: a Y direction of (0, 2, 0) becomes {0, -2, 0} before it reaches
                  // Normalize.
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 326 reads only the radius, with pointGroup 1.
                case 326:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 329 sets pointGroup 0 explicitly and reads the radius, startLength and the
                // end hook along +Y. It does not read startAngle or startDirection, which stay at
                // 0 and {0,0,0}.
                case 329:
                  pointGroup = 0;
                  bendRadius = shape.Segments[1].GetZ();
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  startLength = shape.Segments[0].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  break;
                // Codes 330, 331 and 334 read only the radius and set pointGroup 3.
                case 330:
                  pointGroup = 3;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 331:
                  pointGroup = 3;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 332 reads only the radius, with pointGroup 1.
                case 332:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 333 reads only the radius and does not assign pointGroup, so pointGroup
                // stays 0.
                case 333:
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 334:
                  pointGroup = 3;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 335 reads only the radius and sets pointGroup 4.
                case 335:
                  pointGroup = 4;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 400 takes its directions from ReadDirectionZ instead: start along +Z, end
                // along -Z, pointGroup 2. Code 420 below repeats this pattern.
                case 400:
                  pointGroup = 2;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 420:
                  pointGroup = 2;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Codes 421, 422, 428, 429 and 430 read only the radius, with pointGroup 2; code
                // 426 between them uses pointGroup 1.
                case 421:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 422:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 426:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 428:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 429:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 430:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Codes 500, 520, 521, 522 and 524 share one pattern: pointGroup 2, reversed true,
                // start along +Z and end along -Y, so the two hooks take different axes of the
                // shape.
                case 500:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 520:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 521:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 522:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 524:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Codes 525, 526 and 527 read only the radius, with pointGroup 2.
                case 525:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 526:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 527:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 528 starts along -Z and ends along +Y, with pointGroup 2, and does not set
                // reversed, so reversed stays false.
                case 528:
                  pointGroup = 2;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 529 uses the same -Z start and +Y end as 528 but sets reversed to true.
                case 529:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 533 reads the radius and the end hook along +Y with pointGroup 2; the start
                // values stay at their defaults.
                case 533:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 534:
                  // Codes 534 and 535 set pointGroup 0 explicitly but still read both hooks along
                  // +Y, with separate arrays for start and end.
                  pointGroup = 0;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 535:
                  pointGroup = 0;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 621 reads only the radius and sets pointGroup 3.
                case 621:
                  pointGroup = 3;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 624 reads both hooks along +Y with pointGroup 1. The ISO table treats 624
                // as radius only.
                case 624:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Codes 720 and 7200 share a case: pointGroup 4, start along -Z and end along -Y,
                // without setting reversed.
                case 720:
                case 7200:
                  pointGroup = 4;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 800, like code 0, is accepted without reading anything and returns true
                // with default outputs.
                case 800:
                  break;
                // Codes 4240 and 5340 read only the radius and set pointGroup 0 explicitly; 4241
                // uses pointGroup 1.
                case 4240:
                  pointGroup = 0;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 4241:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 5340:
                  pointGroup = 0;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Codes 6210 and 6211 read only the radius and set pointGroup 4.
                case 6210:
                case 6211:
                  pointGroup = 4;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Codes 8001 and 8002 set pointGroup 1 with both hooks along -Z, so start and end
                // hold equal values in separate arrays.
                case 8001:
                case 8002:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // From 21000 upward the codes are grouped by shared assignments. The BS and ISO
                // tables repeat this block with identical values, so a change here needs the same
                // change in both of them to keep the three standards matching. Code 21000 itself
                // reads only the radius and leaves pointGroup at 0.
                case 21000:
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // These five codes read only the radius, with pointGroup 1.
                case 21104:
                case 21105:
                case 21202:
                case 21221:
                case 21222:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // These four codes take a start hook along +Y with pointGroup 1; the end values
                // stay at their defaults.
                case 21120:
                case 21220:
                case 21223:
                case 21224:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Code 22000 reads only the radius with pointGroup 2. The next group uses
                // pointGroup 3, and the group after it goes back to pointGroup 1 with a start
                // hook.
                case 22000:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 22104:
                case 22105:
                case 22202:
                case 22221:
                case 22222:
                  pointGroup = 3;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 22120:
                case 22220:
                case 22223:
                case 22224:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // The nine codes from 23104 to 23224 read only the radius with pointGroup 1; the
                // matching nine from 24104 to 24224 below use pointGroup 3.
                case 23104:
                case 23105:
                case 23120:
                case 23202:
                case 23220:
                case 23221:
                case 23222:
                case 23223:
                case 23224:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 24104:
                case 24105:
                case 24120:
                case 24202:
                case 24220:
                case 24221:
                case 24222:
                case 24223:
                case 24224:
                  pointGroup = 3;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // A code missing from the NF table ends the method with false. Every output was
                // set before the switch, so callers still receive the initial zero values, and the
                // radius and angle adjustments below do not run.
                default:
                  return false;
              }
              // Leaves the outer switch after a matched NF code so that the common post-processing
              // runs.
              break;
            // BS table: two- and three-digit codes, codes from 9900 upward, and then the block
            // from 21000 shared with NF and ISO.
            case REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.BS:
              switch (shape.GetShapeCode())
              {
                // Code 20 is accepted without reading anything, like NF code 0.
                case 20:
                  break;
                // Codes 32, 34, 39 and 85 follow the start-hook pattern along +Y with pointGroup
                // 1.
                case 32:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Code 33 reads both hooks along +Y with separate arrays and pointGroup 1, like NF
                // 201.
                case 33:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 34:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Code 35 matches NF 200: a start hook along +Y, with the end hook assigned the
                // same array object as the start.
                case 35:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = startDirection;
                  break;
                // Codes 37 and 38 read only the radius, with pointGroup 1.
                case 37:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 38:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 39:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Code 43 reads only the radius and leaves pointGroup at 0; code 430 below does
                // the same with pointGroup 1.
                case 43:
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 430:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Codes 52, 53 and 55 share one case: radius only, with pointGroup 2.
                case 52:
                case 53:
                case 55:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 60 follows NF 500: pointGroup 2, reversed true, start along +Z and end
                // along -Y.
                case 60:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 72 follows NF 400: start along +Z, end along -Z, pointGroup 2.
                case 72:
                  pointGroup = 2;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 73 reads only the end hook, along -Z. The radius is not read, so bendRadius
                // stays 0.0 and the diameter adjustment after the switch does not apply;
                // startAngle and startLength also stay 0.
                case 73:
                  pointGroup = 2;
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  break;
                // Code 74 reads both hooks along +Y with pointGroup 2, in separate arrays.
                case 74:
                  pointGroup = 2;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 81 starts along +Y and ends along -Y with pointGroup 1 and reversed false,
                // as NF 300 does.
                case 81:
                  pointGroup = 1;
                  reversed = false;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  break;
                case 85:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Codes 9900 and 9901 carry identical assignments: pointGroup 0 with both hooks
                // along +Y.
                case 9900:
                  pointGroup = 0;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 9901:
                  pointGroup = 0;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Codes 9910, 9911, 9913 and 9920 read only the radius, with pointGroup 2.
                case 9910:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 9911:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Codes 9912 and 9921 take the reversed pattern of NF 500: start along +Z, end
                // along -Y, pointGroup 2.
                case 9912:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 9913:
                case 9920:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 9921:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 9930 is accepted without reading anything and returns true with default
                // outputs.
                case 9930:
                  break;
                // Codes 9931 and 9932 set both hooks along -Z with pointGroup 1, like NF 8001.
                case 9931:
                case 9932:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Codes 9950 and 9951 set pointGroup 4 with start along -Z and end along -Y, like
                // NF 720.
                case 9950:
                case 9951:
                  pointGroup = 4;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Codes 9960, 9961 and 9962 read only the radius, with pointGroup 1.
                case 9960:
                case 9961:
                case 9962:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // From here the block from 21000 upward repeats the NF assignments exactly.
                case 21000:
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 21104:
                case 21105:
                case 21202:
                case 21221:
                case 21222:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 21120:
                case 21220:
                case 21223:
                case 21224:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                case 22000:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 22104:
                case 22105:
                case 22202:
                case 22221:
                case 22222:
                  pointGroup = 3;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 22120:
                case 22220:
                case 22223:
                case 22224:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                case 23104:
                case 23105:
                case 23120:
                case 23202:
                case 23220:
                case 23221:
                case 23222:
                case 23223:
                case 23224:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 24104:
                case 24105:
                case 24120:
                case 24202:
                case 24220:
                case 24221:
                case 24222:
                case 24223:
                case 24224:
                  pointGroup = 3;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // An unknown BS code returns false with the outputs at their initial values.
                default:
                  return false;
              }
              break;
            // ISO table: largely the NF codes and patterns. Codes 102, 103, 200, 201, 203, 326,
            // 329 to 335, 400 and 426 are absent and return false here, and codes 202, 428 and 624
            // are handled differently from NF.
            case REX.Common.Robot.Reinforcement.eRobotRnfShapeCode.ISO:
              switch (shape.GetShapeCode())
              {
                // Code 0 is accepted without reading anything, as in NF.
                case 0:
                  break;
                // Codes 101, 120, 223 and 224 follow the start-hook pattern along +Y with
                // pointGroup 1.
                case 101:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Codes 104 and 105 read only the radius, with pointGroup 1.
                case 104:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 105:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 120:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Code 202 reads only the radius with pointGroup 1, whereas NF 202 also reads both
                // hooks.
                case 202:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 220 reads both hooks along +Y, as in NF.
                case 220:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Codes 221, 2210 and 222 read only the radius, with pointGroup 1.
                case 221:
                case 2210:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 222:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 223:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                case 224:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                // Code 300 starts along +Y and ends along -Y with reversed false, as in NF.
                case 300:
                  pointGroup = 1;
                  reversed = false;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  break;
                // Code 420 starts along +Z and ends along -Z with pointGroup 2.
                case 420:
                  pointGroup = 2;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Codes 421, 422, 429 and 430 read only the radius, with pointGroup 2.
                case 421:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 422:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 4240 reads only the radius and does not assign pointGroup, so pointGroup
                // stays 0, the same result as NF 4240; code 4241 sets pointGroup 1.
                case 4240:
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 4241:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 428 reads the end hook along -Z with pointGroup 2 but not the radius, so
                // bendRadius stays 0.0. NF 428 reads only the radius.
                case 428:
                  pointGroup = 2;
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 429:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 430:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Codes 500, 520, 521, 522 and 524 set reversed true with start along +Z and end
                // along -Y, as in NF.
                case 500:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 520:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 521:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 522:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 524:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionZ().GetX(),
                    shape.ReadDirectionZ().GetY(),
                    shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Codes 525, 526 and 527 read only the radius, with pointGroup 2.
                case 525:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 526:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 527:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 528 starts along -Z and ends along +Y without setting reversed; code 529
                // uses the same directions with reversed true.
                case 528:
                  pointGroup = 2;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 529:
                  pointGroup = 2;
                  reversed = true;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 533 reads the radius and the end hook along +Y, with pointGroup 2.
                case 533:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Codes 534 and 535 set pointGroup 0 and read both hooks along +Y.
                case 534:
                  pointGroup = 0;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                case 535:
                  pointGroup = 0;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 621 reads only the radius and sets pointGroup 3.
                case 621:
                  pointGroup = 3;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Code 624 reads only the radius with pointGroup 1, whereas NF 624 also reads both
                // hooks along +Y.
                case 624:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Codes 720 and 7200 set pointGroup 4 with start along -Z and end along -Y.
                case 720:
                case 7200:
                  pointGroup = 4;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionY().GetX(),
                    -shape.ReadDirectionY().GetY(),
                    -shape.ReadDirectionY().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // Code 800 is accepted without reading anything.
                case 800:
                  break;
                // Code 5340 reads only the radius with pointGroup 0, and codes 6210 and 6211 read
                // only the radius with pointGroup 4.
                case 5340:
                  pointGroup = 0;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 6210:
                case 6211:
                  pointGroup = 4;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // Codes 8001 and 8002 set both hooks along -Z with pointGroup 1.
                case 8001:
                case 8002:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  endAngle = (int) ((shape.Segments[shape.Segments.Count - 1].GetX() * RadiansToDegrees));
                  endLength = shape.Segments[shape.Segments.Count - 1].GetY();
                  endDirection = new double[3]
                  {
                    -shape.ReadDirectionZ().GetX(),
                    -shape.ReadDirectionZ().GetY(),
                    -shape.ReadDirectionZ().GetZ()
                  };
                  endDirection = angleMath.Normalize(endDirection);
                  break;
                // The block from 21000 upward repeats the NF and BS assignments exactly.
                case 21000:
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 21104:
                case 21105:
                case 21202:
                case 21221:
                case 21222:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 21120:
                case 21220:
                case 21223:
                case 21224:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                case 22000:
                  pointGroup = 2;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 22104:
                case 22105:
                case 22202:
                case 22221:
                case 22222:
                  pointGroup = 3;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 22120:
                case 22220:
                case 22223:
                case 22224:
                  pointGroup = 1;
                  startAngle = (int) ((shape.Segments[1].GetX() * RadiansToDegrees));
                  bendRadius = shape.Segments[1].GetZ();
                  startLength = shape.Segments[0].GetY();
                  startDirection = new double[3]
                  {
                    shape.ReadDirectionY().GetX(),
                    shape.ReadDirectionY().GetY(),
                    shape.ReadDirectionY().GetZ()
                  };
                  startDirection = angleMath.Normalize(startDirection);
                  break;
                case 23104:
                case 23105:
                case 23120:
                case 23202:
                case 23220:
                case 23221:
                case 23222:
                case 23223:
                case 23224:
                  pointGroup = 1;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                case 24104:
                case 24105:
                case 24120:
                case 24202:
                case 24220:
                case 24221:
                case 24222:
                case 24223:
                case 24224:
                  pointGroup = 3;
                  bendRadius = shape.Segments[1].GetZ();
                  break;
                // An unknown ISO code returns false with the outputs at their initial values.
                default:
                  return false;
              }
              break;
            // Any other standard, ACI_2009 included, matches no table. Every output keeps its
            // initial value and the method still returns true.
            default:
              break;
          }
          // Takes half the bar diameter from shape.GetDiameter() off the radius read from
          // Segments[1].Z: 0.05 with a diameter of 0.016 gives 0.05 - 0.008 = 0.042. Only positive
          // radii are changed, so 0.0 from codes that read no radius passes through. A radius
          // below half the diameter turns negative: 0.005 with 0.016 gives -0.003.
          if (bendRadius > 0.0)
            bendRadius = bendRadius - shape.GetDiameter() / 2.0;
          // Angles come out negative when the stored radians are negative: -1.5707963268 rad casts
          // to -90, and Math.Abs reports 90, so only the size of the bend is returned, not its
          // sign. Math.Abs throws OverflowException for int.MinValue.
          if (startAngle < 0)
            startAngle = Math.Abs(startAngle);
          // The end angle gets the same treatment, so both angle outputs are zero or positive
          // whenever this line is reached.
          if (endAngle < 0)
            endAngle = Math.Abs(endAngle);
          // Reached for every matched code and for standards without a table. The only false
          // results come from the default cases inside the NF, BS and ISO tables.
          return true;
        }
    }
}
