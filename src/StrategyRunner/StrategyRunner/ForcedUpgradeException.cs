using System;

namespace StrategyRunner
{
    #region ForcedUpgradeException class

    /// <summary>
    /// Throw when we want to force a client to upgrade.
    /// </summary>
    public class ForcedUpgradeException : ApplicationException
    {
        /// <summary>
        /// Carries only a message. Callers detect the upgrade case by catching this type.
        /// </summary>
        public ForcedUpgradeException(string message)
            : base(message)
        {
        }
    }

    #endregion
}
