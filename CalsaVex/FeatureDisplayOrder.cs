/*
 * Maps a feature name and version to a fixed position so features can be listed in a consistent
 * order. A static table gives positions 1 to 34. Lookup uses the default case-sensitive comparer,
 * and any name not in the table gets 99, which places it after every listed entry.
 */
using System.Collections.Generic;

namespace CalsaVex
{
    public static class FeatureDisplayOrder
    {
        /// <summary>
        /// Keys must match exactly, including separators and the trailing "plus" of upgraded
        /// editions.
        /// </summary>
        private static Dictionary<string, int> featureDisplayDictionary = new Dictionary<string, int>()
        {
            { "MainRenleDor",1 },
            { "PowerPad",2 },
            { "PowerPadplus",3 },
            { "MasterFrame",4 },
            { "MF:DynamicAnalysis",5 },
            { "MF:SeismicAnalysis",6 },
            { "MF:FiniteElements",7 },
            { "MF:Pro",8 },
            { "MK:WindLoading",9 },
            { "MC:GeneralFrames",10 },
            { "MP:PortalFrameAnalysis",11 },
            { "MP:PortalFrameAnalysisplus",12 },
            { "MC:PortalFrames",13 },
            { "MK:I-Sections",14 },
            { "MK:HollowSections",15 },
            { "MK:AnglesChannelsandTees",16 },
            { "MK:ConcreteBeamsandSlabs",17 },
            { "MK:ConcreteColumns",18 },
            { "MK:ConcretePads",19 },
            { "MB:ConcreteBeamAnalysis",20 },
            { "MB:SteelBeamAnalysis",21 },
            { "MKandMB:TimberDesign",22 },
            { "MK:MomentConnections",23 },
            { "MK:SimpleConnections",24 },
            { "MB:CompositeDesign",25 },
            { "MB:CompositeDesignplus",26 },
            { "MK:MasonryDesign",27 },
            { "MK:RetainingWalls",28 },
            { "MasterRC:PileCap",29 },
            { "MF:FlatSlabConstruction",30 },
            { "OfficeTools(CalcWizard)",31 },
            { "MasterRC:RCDetailing",32 },
            { "MasterRC:Scheduler",33 },
            { "DCSAfrica",34 }
        };

        public static int DisplayOrder(string feature, string version)
        {
            // Only the exact version "plus" is appended. For example, feature "X" with version
            // "plus" looks up "Xplus", while "Plus" or any other version looks up "X" alone.
            string FeatureNameVersion = version == "plus" ? feature + version : feature ;
            int rtn;
            // A null feature with a version other than "plus" makes TryGetValue throw
            // ArgumentNullException.
            if (!featureDisplayDictionary.TryGetValue(FeatureNameVersion,out rtn)) { return 99; }
            return rtn;
        }
    }
}
