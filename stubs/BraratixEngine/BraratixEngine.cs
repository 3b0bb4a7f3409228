// Stand-in for the BVe32X wind-loading engine control (BraratixEngine), which cannot be had here.
// It keeps every value it is given and gives it back; Calculate derives its per-direction results
// from them by a few plain relations of the wind-loading method (altitude, topography, fetch,
// town, obstruction, season and risk); LoadSite and SaveSite keep a site in a text file.
// Authorization never unlocks: isUnlocked stays false whatever passwords are given.
// It serves the control's IBVe32XEvents connection point and raises the events to advised sinks.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using BVe32XControl2;

namespace FenviLio
{
    public class BraratixEngine : IConnectionPointContainer
    {
        const int Directions = 12;
        const int Positions = 19;

        // Site and options
        public string SiteID { get; set; }
        public string Title { get; set; }
        public string ShFile { get; set; }
        public int TopogMode { get; set; }
        public int Season { get; set; }
        public int StartMonth { get; set; }
        public int Units { get; set; }
        public int BrowseMap { get; set; }
        public int ENNA { get; set; }
        public int Tick { get; set; }
        public int SiteRange { get; set; }
        public int Passkey { get; set; }
        public bool UseSd { get; set; }
        public bool Obstructions { get; set; }
        public bool DGmode { get; set; }
        public bool AutoSite { get; set; }
        public bool AutoWizard { get; set; }
        public bool GoodSite { get; private set; }
        // Design values
        public float A { get; set; }
        public float H { get; set; }
        public float SiteAltitude { get; set; }
        public float Risk { get; set; }
        public float BSVb { get; set; }
        public float ENVmap { get; set; }

        // Terrain per direction, and the fetch and category grids
        private Dictionary<string, float[]> terrain;
        private float[,] fetch;
        private int[,] cat;
        private Dictionary<string, float[]> results = new Dictionary<string, float[]>();
        private float ss, sp;

        private int password, permit;

        private readonly EventConnectionPoint connectionPoint;

        public BraratixEngine()
        {
            connectionPoint = new EventConnectionPoint(this);
            setDefaultSite();
        }

        static readonly string[] TerrainNames = { "CrestHt", "CrestX", "UpwLen", "DnwLen", "BaseAlt", "ObsHt", "ObsSep", "ToSea", "InTown" };

        public bool setDefaultSite()
        {
            SiteID = "";
            Title = "";
            ShFile = "";
            Risk = 0.02f;
            terrain = TerrainNames.ToDictionary(n => n, n => new float[Directions]);
            fetch = new float[Directions, Positions];
            cat = new int[Directions, Positions];
            results.Clear();
            GoodSite = false;
            return true;
        }

        #region Authorization
        public bool setPassword(int pass, int permit)
        {
            password = pass;
            this.permit = permit;
            return true;
        }

        /// <summary>No licence can be checked here, so access is always denied.</summary>
        public void authorize()
        {
            Raise(e => e.OnAccessDenied());
        }

        public bool isUnlocked()
        {
            return false;
        }
        #endregion

        #region Terrain
        public float getCrestHt(int i) { return terrain["CrestHt"][i]; }
        public float getCrestX(int i) { return terrain["CrestX"][i]; }
        public float getUpwLen(int i) { return terrain["UpwLen"][i]; }
        public float getDnwLen(int i) { return terrain["DnwLen"][i]; }
        public float getBaseAlt(int i) { return terrain["BaseAlt"][i]; }
        public float getObsHt(int i) { return terrain["ObsHt"][i]; }
        public float getObsSep(int i) { return terrain["ObsSep"][i]; }
        public float getToSea(int i) { return terrain["ToSea"][i]; }
        public float getInTown(int i) { return terrain["InTown"][i]; }
        public void setCrestHt(int i, float A) { terrain["CrestHt"][i] = A; }
        public void setCrestX(int i, float A) { terrain["CrestX"][i] = A; }
        public void setUpwLen(int i, float A) { terrain["UpwLen"][i] = A; }
        public void setDnwLen(int i, float A) { terrain["DnwLen"][i] = A; }
        public void setBaseAlt(int i, float A) { terrain["BaseAlt"][i] = A; }
        public void setObsHt(int i, float A) { terrain["ObsHt"][i] = A; }
        public void setObsSep(int i, float A) { terrain["ObsSep"][i] = A; }
        public float getFetch(int i, int j) { return fetch[i, j]; }
        public void setFetch(int i, int j, float A) { fetch[i, j] = A; }
        public int getCat(int i, int j) { return cat[i, j]; }
        public void setCat(int i, int j, int A) { cat[i, j] = A; }
        #endregion

        #region Site
        /// <summary>
        /// Builds the site from the values held: the site is good when it has an ID, and its range
        /// counts the directions with terrain. Returns 0 when built, -1 without a site ID.
        /// </summary>
        public int BuildSite()
        {
            GoodSite = !string.IsNullOrEmpty(SiteID);
            if (!GoodSite)
                return -1;
            SiteRange = Enumerable.Range(0, Directions).Count(k => TerrainNames.Any(n => terrain[n][k] != 0));
            Raise(e => e.OnSiteBuilt());
            return 0;
        }

        /// <summary>The wizard asks nothing here: run automatically, it builds the site.</summary>
        public void Wizard()
        {
            Raise(e => e.OnWizardRun());
            if (AutoWizard)
                BuildSite();
        }

        /// <summary>Writes the site as "name=values" lines.</summary>
        public bool SaveSite(string filepath)
        {
            try
            {
                var lines = new List<string>
                {
                    "SiteID=" + SiteID, "Title=" + Title, "ShFile=" + ShFile,
                    Line("Options", TopogMode, Season, StartMonth, Units, BrowseMap, ENNA, UseSd ? 1 : 0, Obstructions ? 1 : 0, DGmode ? 1 : 0),
                    Line("Design", A, H, SiteAltitude, Risk, BSVb, ENVmap)
                };
                lines.AddRange(TerrainNames.Select(n => Line(n, terrain[n].Cast<object>().ToArray())));
                lines.Add(Line("Fetch", fetch.Cast<object>().ToArray()));
                lines.Add(Line("Cat", cat.Cast<object>().ToArray()));
                File.WriteAllLines(filepath, lines);
            }
            catch (IOException)
            {
                return false;
            }
            catch (UnauthorizedAccessException)
            {
                return false;
            }
            Raise(e => e.OnSiteSaved());
            return true;
        }

        public bool LoadSite(string filepath)
        {
            Dictionary<string, string> values;
            try
            {
                values = File.ReadAllLines(filepath).Where(l => l.Contains("="))
                    .ToDictionary(l => l.Substring(0, l.IndexOf('=')), l => l.Substring(l.IndexOf('=') + 1));
            }
            catch (IOException)
            {
                return false;
            }
            setDefaultSite();
            SiteID = values["SiteID"];
            Title = values["Title"];
            ShFile = values["ShFile"];
            float[] o = Numbers(values["Options"]);
            TopogMode = (int)o[0]; Season = (int)o[1]; StartMonth = (int)o[2]; Units = (int)o[3];
            BrowseMap = (int)o[4]; ENNA = (int)o[5]; UseSd = o[6] != 0; Obstructions = o[7] != 0; DGmode = o[8] != 0;
            float[] d = Numbers(values["Design"]);
            A = d[0]; H = d[1]; SiteAltitude = d[2]; Risk = d[3]; BSVb = d[4]; ENVmap = d[5];
            foreach (string n in TerrainNames)
                terrain[n] = Numbers(values[n]);
            float[] f = Numbers(values["Fetch"]), c = Numbers(values["Cat"]);
            for (int i = 0; i < Directions; i++)
                for (int j = 0; j < Positions; j++)
                {
                    fetch[i, j] = f[i * Positions + j];
                    cat[i, j] = (int)c[i * Positions + j];
                }
            Raise(e => e.OnSiteLoaded());
            return true;
        }

        static string Line(string name, params object[] values)
        {
            return name + "=" + string.Join(" ", values.Select(v => Convert.ToString(v, CultureInfo.InvariantCulture)));
        }

        static float[] Numbers(string text)
        {
            return text.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(s => float.Parse(s, CultureInfo.InvariantCulture)).ToArray();
        }
        #endregion

        #region Calculation
        /// <summary>
        /// Works out every direction's factors and wind speeds from the values held, and raises
        /// OnCalculated. Returns false when there is no basic wind speed to work from.
        /// </summary>
        public bool Calculate()
        {
            if (BSVb <= 0 && ENVmap <= 0)
                return false;
            float sa = 1 + 0.001f * SiteAltitude;
            ss = Season == 0 ? 1 : (float)(0.92 + 0.08 * Math.Cos((StartMonth - 1) * Math.PI / 6));
            sp = Risk > 0 && Risk < 1 ? (float)Math.Sqrt((1 - 0.2 * Math.Log(-Math.Log(1 - Risk))) / (1 - 0.2 * Math.Log(-Math.Log(0.98)))) : 1;
            results.Clear();
            for (int k = 0; k < Directions; k++)
            {
                float upw = getUpwLen(k), obs = Obstructions ? getObsHt(k) : 0;
                float he = Math.Max(H - 0.8f * obs, 0.4f * H);
                float psi = upw > 0 ? Math.Min(getCrestHt(k) / upw, 0.3f) : 0;
                float sh = TopogMode > 0 ? 1.2f * psi / (1 + Math.Abs(getCrestX(k)) / Math.Max(upw, 1)) : 0;
                float sd = UseSd ? (float)(0.85 + 0.15 * Math.Cos((k - 8) * Math.PI / 6)) : 1;
                float sc = (float)(Math.Pow(Math.Max(he, 2) / 10, 0.17) * (1 - 0.02 * Math.Log(1 + getToSea(k))));
                float st = (float)(0.15 / Math.Pow(Math.Max(he, 2) / 10, 0.2));
                float tc = (float)(1 - 0.05 * Math.Log(1 + getInTown(k)));
                float tt = (float)(1 + 0.1 * Math.Log(1 + getInTown(k)));
                float gt = (float)(3.44 - 0.3 * Math.Log(1 + A / Math.Max(he, 1)));
                float ca = (float)Math.Max(1 - 0.1 * Math.Log(1 + A / 5), 0.5);
                float meanFac = sc * tc * (1 + sh), turbFac = st * tt;
                float bsMean = BSVb * sa * sd * meanFac, bsTurb = turbFac;
                float dgMean = bsMean * ss * sp;
                float calt = sa, iv = turbFac, cr = sc;
                float enMean = ENVmap * calt * sd * cr * tc * (1 + sh);
                Set(k, "Sa", sa); Set(k, "Sd", sd); Set(k, "Sh", sh); Set(k, "Sc", sc); Set(k, "St", st);
                Set(k, "Tc", tc); Set(k, "Tt", tt); Set(k, "gt", gt); Set(k, "He", he); Set(k, "Zd", 0.8f * obs);
                Set(k, "Sb", sc * tc * (1 + gt * st * tt + sh));
                Set(k, "BSMean", bsMean); Set(k, "BSTurb", bsTurb); Set(k, "BSGust", bsMean * (1 + gt * bsTurb));
                Set(k, "BSMeanFac", meanFac); Set(k, "BSTurbFac", turbFac); Set(k, "BSHybCa", ca);
                Set(k, "BSDGMean", dgMean); Set(k, "BSDGTurb", bsTurb); Set(k, "BSDGGust", dgMean * (1 + gt * bsTurb));
                Set(k, "BSDGVal", dgMean * (1 + gt * bsTurb) * ca); Set(k, "BSDirVal", bsMean * (1 + gt * bsTurb));
                Set(k, "DGDuration", bsMean > 0 ? 4.5f * A / bsMean : 0); Set(k, "DGGustFac", 1 + gt * bsTurb);
                Set(k, "DGMeanFac", meanFac * ss * sp); Set(k, "DGTurbFac", turbFac); Set(k, "DGSx", sc * (1 + sh));
                Set(k, "Calt", calt); Set(k, "Cr", cr); Set(k, "CrT", cr * tc); Set(k, "Iv", iv); Set(k, "kIT", tt);
                Set(k, "Ce", cr * cr * (1 + 7 * iv)); Set(k, "CeT", cr * cr * tc * tc * (1 + 7 * iv));
                Set(k, "ENMean", enMean); Set(k, "ENTurb", iv); Set(k, "ENGust", enMean * (float)Math.Sqrt(1 + 7 * iv));
                Set(k, "ENDGMean", enMean * ss * sp); Set(k, "ENDGTurb", iv); Set(k, "ENDGGust", enMean * ss * sp * (float)Math.Sqrt(1 + 7 * iv));
            }
            Raise(e => e.OnCalculated());
            return true;
        }

        void Set(int k, string name, float value)
        {
            float[] values;
            if (!results.TryGetValue(name, out values))
                results[name] = values = new float[Directions];
            values[k] = value;
        }

        /// <summary>A result of the last calculation; 0 before any.</summary>
        float Result(string name, int k)
        {
            float[] values;
            return results.TryGetValue(name, out values) ? values[k] : 0;
        }

        public float Ss() { return ss; }
        public float Sp() { return sp; }
        public float HH() { return H; }
        public float aa() { return A; }
        public float StdSa() { return Result("Sa", 0); }
        public float StdSb() { return Enumerable.Range(0, Directions).Max(k => Result("Sb", k)); }
        public float BSStdHe() { return Enumerable.Range(0, Directions).Min(k => Result("He", k)); }
        public float BSStdCa() { return Result("BSHybCa", 0); }
        public float BSStdVal() { return BSVb * StdSa() * ss * sp * StdSb() * BSStdCa(); }
        public string BSStdSite() { return terrain["InTown"].Any(d => d > 0) ? "Town" : "Country"; }
        public string ENNAName() { return ENNA == 1 ? "UK National Annex" : ENNA == 2 ? "Irish National Annex" : "Recommended values"; }

        public float Sa(int i) { return Result("Sa", i); }
        public float Sb(int i) { return Result("Sb", i); }
        public float Sc(int i) { return Result("Sc", i); }
        public float Sd(int i) { return Result("Sd", i); }
        public float Sh(int i) { return Result("Sh", i); }
        public float St(int i) { return Result("St", i); }
        public float Tc(int i) { return Result("Tc", i); }
        public float Tt(int i) { return Result("Tt", i); }
        public float Zd(int i) { return Result("Zd", i); }
        public float gt(int i) { return Result("gt", i); }
        public float He(int i) { return Result("He", i); }
        public float BSMean(int i) { return Result("BSMean", i); }
        public float BSTurb(int i) { return Result("BSTurb", i); }
        public float BSGust(int i) { return Result("BSGust", i); }
        public float BSMeanFac(int i) { return Result("BSMeanFac", i); }
        public float BSTurbFac(int i) { return Result("BSTurbFac", i); }
        public float BSHybCa(int i) { return Result("BSHybCa", i); }
        public float BSDGMean(int i) { return Result("BSDGMean", i); }
        public float BSDGTurb(int i) { return Result("BSDGTurb", i); }
        public float BSDGGust(int i) { return Result("BSDGGust", i); }
        public float BSDGVal(int i) { return Result("BSDGVal", i); }
        public float BSDirVal(int i) { return Result("BSDirVal", i); }
        public float DGDuration(int i) { return Result("DGDuration", i); }
        public float DGGustFac(int i) { return Result("DGGustFac", i); }
        public float DGMeanFac(int i) { return Result("DGMeanFac", i); }
        public float DGTurbFac(int i) { return Result("DGTurbFac", i); }
        public float DGSx(int i) { return Result("DGSx", i); }
        public float ENMean(int i) { return Result("ENMean", i); }
        public float ENTurb(int i) { return Result("ENTurb", i); }
        public float ENGust(int i) { return Result("ENGust", i); }
        public float ENDGMean(int i) { return Result("ENDGMean", i); }
        public float ENDGTurb(int i) { return Result("ENDGTurb", i); }
        public float ENDGGust(int i) { return Result("ENDGGust", i); }
        public float Calt(int i) { return Result("Calt", i); }
        public float Ce(int i) { return Result("Ce", i); }
        public float CeT(int i) { return Result("CeT", i); }
        public float Cr(int i) { return Result("Cr", i); }
        public float CrT(int i) { return Result("CrT", i); }
        public float Iv(int i) { return Result("Iv", i); }
        public float kIT(int i) { return Result("kIT", i); }
        #endregion

        #region Events
        void Raise(Action<IBVe32XEvents> raise)
        {
            foreach (IBVe32XEvents sink in connectionPoint.Sinks)
                raise(sink);
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
        {
            // This stub refuses to list its connection points, whereas a COM connection point
            // container is expected to return an enumerator of them here, so a caller must instead
            // ask FindConnectionPoint for the IBVe32XEvents interface.
            throw new COMException("The engine lists no connection points.", unchecked((int)0x80004001));
        }

        /// <summary>The engine has one connection point, for IBVe32XEvents.</summary>
        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != typeof(IBVe32XEvents).GUID)
                throw new COMException("No connection point for " + riid, unchecked((int)0x80040200));
            ppCP = connectionPoint;
        }

        class EventConnectionPoint : IConnectionPoint
        {
            private readonly BraratixEngine container;
            private readonly Dictionary<int, IBVe32XEvents> sinks = new Dictionary<int, IBVe32XEvents>();
            private int lastCookie;

            public EventConnectionPoint(BraratixEngine container)
            {
                this.container = container;
            }

            public IEnumerable<IBVe32XEvents> Sinks
            {
                get { return sinks.Values.ToList(); }
            }

            public void GetConnectionInterface(out Guid pIID)
            {
                pIID = typeof(IBVe32XEvents).GUID;
            }

            public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
            {
                ppCPC = container;
            }

            public void Advise(object pUnkSink, out int pdwCookie)
            {
                pdwCookie = ++lastCookie;
                sinks.Add(pdwCookie, (IBVe32XEvents)pUnkSink);
            }

            public void Unadvise(int dwCookie)
            {
                if (!sinks.Remove(dwCookie))
                    throw new COMException("No connection for cookie " + dwCookie, unchecked((int)0x80040200));
            }

            public void EnumConnections(out IEnumConnections ppEnum)
            {
                throw new COMException("The engine lists no connections.", unchecked((int)0x80004001));
            }
        }
        #endregion
    }
}
