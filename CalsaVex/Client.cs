/*
 * Holds one checkout record as strings: the user, host, feature, start and end.
 */
namespace CalsaVex
{
    public class Client
    {
        public string UserName { get; set; }
        public string Hostname { get; set; }
        public string FeatureCheckedOut { get; set; }
        public string StartTime { get; set; }
        public string EndTime { get; set; }
    }
}
