// Stand-in for the commercial licensing library's evaluation monitors (not served). It holds no key
// to sign or verify an evaluation record, so every monitor reports its record invalid and its
// evaluation period over: no evaluation check passes. Only the members the suite calls.
using System;

namespace GaldeLio.Licensing6
{
    public abstract class EvaluationMonitor
    {
        /// <summary>Whether usage is counted once a day, so UsageCount reads as days.</summary>
        public bool CountUsageOncePerDay { get; set; }

        /// <summary>Days since the evaluation began: past any evaluation period.</summary>
        public virtual int DaysInUse => int.MaxValue;

        /// <summary>Uses counted so far: past any evaluation period.</summary>
        public virtual int UsageCount => int.MaxValue;

        /// <summary>True when the evaluation record cannot be verified: always, without a key.</summary>
        public virtual bool Invalid => true;
    }

    /// <summary>An evaluation monitor whose record is kept in the registry under the given password.</summary>
    public class RegistryEvaluationMonitor : EvaluationMonitor
    {
        public RegistryEvaluationMonitor(string password)
        {
            if (string.IsNullOrEmpty(password)) throw new ArgumentException("A password is required.", nameof(password));
        }
    }
}
