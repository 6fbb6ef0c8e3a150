using System;

namespace REX.Common.Math
{
    /// <summary>
    /// Counts loop steps and throws once the count exceeds max, so a loop allowed max steps fails
    /// on step max + 1.
    /// </summary>
    class REXGeomInfiniteLoopBreaker
    {
         public int max;
         public int count;
         /// <summary>
         /// Initializes a new instance of the <see cref="REXGeomInfiniteLoopBreaker"/> class.
         /// </summary>
         /// <param name="in_max">The in_max.</param>
         public REXGeomInfiniteLoopBreaker(int in_max)
         {
             max = in_max;
             count = 0;
         }

        /// <summary>
        /// Steps the plus.
        /// </summary>
         public void StepPlus()
         {
             count++;
             if (count > max)
             {
                 // The caller is expected to catch ExceptionGeomAnalyzer and read its error code
                 // rather than see a hang.
                 throw new ExceptionGeomAnalyzer(EGeomResult.InfiniteLoop);
             }
         }
    }

    /// <summary>
    /// Carries an EGeomResult so that geometry failures can be told apart by code instead of by
    /// message.
    /// </summary>
    class ExceptionGeomAnalyzer : Exception
    {
        public EGeomResult error;
        public ExceptionGeomAnalyzer(EGeomResult in_error)
        {
            error = in_error;
        }
    }
}
