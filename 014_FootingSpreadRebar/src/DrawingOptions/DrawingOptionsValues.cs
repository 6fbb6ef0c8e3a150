/*
 * Plain value bundle of four drawing option fields, copied whenever passed or assigned.
 */
using REX.Common;
 
namespace DrawingOptions {
    struct DrawingOptionsValues {

        public bool IsEnabled;

        public int Mode;

        public double Scale;

        public double Tolerance;
    }
}
