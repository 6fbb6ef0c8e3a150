/*
 * Accumulates the error state of one synchronization run as a bit set of ErrorCodes plus a list of
 * caught exceptions. Each AddError call ORs its code into the set, and adding an exception also
 * sets ExceptionWasThrown. Flags therefore only grow, and nothing here resets them.
 */
using System;
using System.Collections.Generic;
using System.Windows;

namespace REX.ModelSynch.Rsa.Main
{
    #region class RsaErrorStatus

    public class RsaErrorStatus
    {
        #region enums

        /// <summary>
        /// Each code is a separate bit, so several failures can be held at once; NodesError and
        /// LoaderError together read as 24.
        /// </summary>
        [Flags]
        public enum ErrorCodes
        {
            NoError = 0,
            ExceptionWasThrown = 1,
            NotImplementedYet = 2,
            ActualizerError = 4,
            LoaderError = 8,
            NodesError = 16,
            NodesProblem = 32,
            UnableToGetRelevantDataFromRsa = 64,
            UnableToGetRelevantDataFromRefModel = 128,
            UnreachablePartOfCode = 1 << 16,
        };

        #endregion enums

        #region member variables

        private ErrorCodes m_errorCodes;
        private List<Exception> m_exceptions = new List<Exception>();

        #endregion

        #region constructors

        public RsaErrorStatus()
        {
            m_errorCodes = ErrorCodes.NoError;
        }

        #endregion

        #region public interface

        public ErrorCodes AddError(ErrorCodes A_Error)
        {
            m_errorCodes |= A_Error;
            return m_errorCodes;
        }

        public ErrorCodes AddError(Exception A_Exception)
        {
            m_exceptions.Add(A_Exception);

            return AddError(ErrorCodes.ExceptionWasThrown);
        }

        public ErrorCodes GetCurrentErrorStatus()
        {
            return m_errorCodes;
        }

        public List<Exception> GetCurrentExceptionList()
        {
            // A new list is returned, so callers adding to or clearing it do not change the stored
            // exceptions.
            return new List<Exception>(m_exceptions);
        }
        #endregion

    }

    #endregion class RsaErrorStatus
}
