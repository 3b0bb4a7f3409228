/*
 * Holds one licensed feature's details, with seat counts and dates kept as strings and an integer
 * sort position. The constructors set the name and version, and optionally the entitlement id. All
 * other properties keep their defaults until assigned: null for strings, zero for the order.
 */
using System;

namespace CalsaVex
{
    public class CloudFeature
    {
        public string Name { get; set; }
        public string Version { get; set; }
        public string EntitlementId { get; set; }
        public string TotalSeats { get; set; }
        public string SeatsInUse { get; set; }
        public string SeatsCheckedOut { get; set; }
        public string LeaseExpiryDate { get; set; }
        public string FeatureActivationDate { get; set; }
        public string FeatureExpiryDate { get; set; }
        /// <summary>
        /// Unlike the other fields this is an int, so it sorts numerically rather than as text.
        /// </summary>
        public int DisplayOrder { get; set; }

        public CloudFeature(string name,string version, string entitlementId)
        {
            Name = name;
            Version = version;
            EntitlementId = entitlementId;
        }

        /// <summary>
        /// Leaves EntitlementId null.
        /// </summary>
        public CloudFeature(string name, string version)
        {
            Name = name;
            Version = version;
        }

        public CloudFeature()
        {
        }
    }
}
