using System;


using System.Linq;




namespace RebarSpans

{
  /// <summary>
  /// A bar piece along the beam axis, described by its start and end positions and a diameter.
  /// </summary>
  class RebarSpan

  {

    public RebarType BarType;

    public double Diameter;  // Size of barpiece

    public double Start;    // Begin of barpiece

    public double End;  // End of barpiece

    public double Force;

    public double Stress;

    public int Id;

    private int sequenceNumber;

    private static int spanCount;  // Pieces made so far, numbering each new one



    public RebarSpan(  RebarType _BarType,

                                          double _Diam,

                                          double _Start,

                                          double _End,

                                          int _ID)

    {

      // Each piece takes the next number in the order the pieces are made: 1, 2, 3 ...
      this.sequenceNumber = ++spanCount;

      this.BarType = _BarType;

      this.Diameter = _Diam;

      this.Start = _Start;

      this.End = _End;

      this.Force = 0;

      this.Stress = 0;

      this.Id = _ID;

    }



    public int SequenceNumber()

    {

      return this.sequenceNumber;

    }



    public double Center()

    {

      // Midpoint of the piece, e.g. Start 2.0 and End 6.0 give 4.0.
      return this.Start + 0.5 * (this.End - this.Start);

    }



    /// <summary>
    /// Closed intervals, so pieces that only touch end to end count as overlapping.
    /// </summary>
    public bool Overlaps(RebarSpan  other)

    {

      return !((other.Start > this.End) ||

               (other.End < this.Start));

    }



    public double OverlapLength(RebarSpan  other) 
    {
      // Bedingung für einen Schnitt der Intervalle
      if ((other.Start > this.End) ||

          (other.End < this.Start))

      {

        return 0.0;

      }



      // The overlap starts at the later of the two starts, e.g. [1,5] and [3,8] give 5 - 3 = 2.
      if(other.Start < this.Start) 
        return Math.Min(other.End, this.End)-this.Start;
      else
        return Math.Min(other.End, this.End)-other.Start;

    }

  }



}
