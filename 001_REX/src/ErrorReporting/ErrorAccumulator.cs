/*
 * Gathers exceptions and a combined set of bit flags for one operation. AddError stores the
 * exception and sets Flag1; every add returns the flags gathered so far, and nothing here clears
 * them.
 */
using System;
using System.Collections.Generic;

namespace ErrorReporting
{
    internal class ErrorAccumulator
    {
        private ErrorFlags flags;
        private List<Exception> errors = new List<Exception>();

        public ErrorAccumulator()
        {
            flags = ErrorFlags.None;
        }

        public ErrorFlags AddFlags(ErrorFlags e)
        {
            flags |= e;
            return flags;
        }

        public ErrorFlags AddError(Exception e)
        {
            errors.Add(e);
            return AddFlags(ErrorFlags.Flag1);
        }

        public ErrorFlags GetFlags()
        {
            return flags;
        }

        public List<Exception> GetErrors()
        {
            // Returns a copy of the list, so callers cannot add or remove stored errors, though
            // the exception objects themselves are shared.
            return new List<Exception>(errors);
        }

        /// <summary>
        /// Each member is a separate bit, so any mix of them can be OR-ed together; MissingSection
        /// is bit 21.
        /// </summary>
        [Flags]
        public enum ErrorFlags : int
        {
            None = 0,
            Flag1 = 1,
            Flag2 = 2,
            Flag4 = 4,
            Flag8 = 8,
            Flag16 = 16,
            Flag32 = 32,
            Flag64 = 64,
            Flag128 = 128,
            Flag256 = 256,
            Flag512 = 512,
            Flag1024 = 1024,
            Flag2048 = 2048,
            Flag4096 = 4096,
            Flag8192 = 8192,
            Flag16384 = 16384,
            Flag32768 = 32768,
            Flag65536 = 65536,
            Flag131072 = 131072,
            Flag262144 = 262144,
            Flag524288 = 524288,
            Flag1048576 = 1048576,
            MissingSection = 2097152,
        }
    }
}
