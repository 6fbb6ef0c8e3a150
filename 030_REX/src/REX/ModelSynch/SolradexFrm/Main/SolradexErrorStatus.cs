using System;
using System.Collections.Generic;

namespace REX.ModelSynch.SolradexFrm.Main
{
    #region class SolradexErrorStatus

    /// <summary>
    /// Collects error flags and exceptions for one load or update run of the formwork module
    /// (the twin of the analysis-program module's RsaErrorStatus).
    /// </summary>
    public class SolradexErrorStatus
    {
        #region enums

        /// <summary>
        /// Codes are bit flags, so several can be set at once.
        /// </summary>
        [Flags]
        public enum ErrorCodes
        {
            NoError = 0,
            ExceptionWasThrown = 1,
            ActualizerError = 1 << 1,
            UnableToGetRelevantDataFromSolradex = 1 << 2,
            RcIData_ValueImproperlyGet = 1 << 3,
            RcIData_ValueImproperlySet = 1 << 4,
            RefModelDoNotSupportThisKindOfElement = 1 << 5,
            SolradexModelDoNotSupportThisKindOfElement = 1 << 6,
            UnableToConvertElementFromRefModelToSolradex = 1 << 7,
            UnableToConvertGeometryFromRefModelToSolradex = 1 << 8,
            UnableToConvertGeometryFromSolradexToRefModel = 1 << 9,
            LossyConvertionFromRefModelToSolradex = 1 << 10,
            UnreachablePartOfCode = 1 << 16,
        };

        #endregion enums

        #region member variables

        private ErrorCodes m_errorCodes;
        private readonly List<Exception> m_exceptions = new List<Exception>();

        #endregion

        #region constructors

        public SolradexErrorStatus()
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

        #endregion
    }

    #endregion class SolradexErrorStatus
}
