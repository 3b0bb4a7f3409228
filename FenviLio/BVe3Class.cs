/*
 * Exposes a per-session WCF service that wraps a single BraratixEngine. A client first passes a
 * string through method and an integer through state1, which slice them into three hex strings. It
 * then calls AutorizeBve or StartMe, which creates the engine, feeds it the parsed values and
 * records whether it unlocked. After that, the other operations forward site settings, 12-by-19
 * fetch and category grids and per-index values to the engine, run Calculate, and read results
 * back by text key, with the design code choosing between BS- and EN-prefixed engine members where
 * both exist. A service behavior defined alongside attaches a handler to the channel dispatchers
 * so exceptions reach the client as faults naming the method and message.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ServiceModel;
using System.ServiceModel.Description;
using System.ServiceModel.Channels;
using System.ServiceModel.Dispatcher;
namespace FenviLio
{
    /// <summary>
    /// PerSession gives each client session its own instance, so the engine, the authorization
    /// flag, the design code and the hex strings are all kept per session and are not shared
    /// between clients.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.PerSession)]
    [GlobalErrorBehavior(typeof(GlobalErrorHandler))]
    public class BVe3Class : IBVe3Class
    {
        /// <summary>
        /// The session's only engine. It stays null until AutorizeBve runs, so every method that
        /// forwards to it throws NullReferenceException if called before AutorizeBve or StartMe.
        /// </summary>
        private BraratixEngine Bve3Xfrm_BVe3X1;
        /// <summary>
        /// The parameters named val1 in method and state1 hide this field, so neither of those
        /// methods reads or writes it.
        /// </summary>
        private int val1 = 4;

        /// <summary>
        /// Three-state flag: -1 means no attempt yet, 0 means an attempt began but the engine did
        /// not unlock or parsing threw, 1 means unlocked. AutorizeBve does its work only while the
        /// flag is -1.
        /// </summary>
        private int Authorised = -1;
        
        /// <summary>
        /// 2 selects the EN-prefixed engine members for base velocity and the DG results, and any
        /// other value selects the BS-prefixed ones. It starts at 0, and setDesignCode keeps it
        /// within 0 to 2.
        /// </summary>
        private int mDesignCode;
        
        /// <summary>
        /// Raw string from method. state1 reads characters 0 to 11 of it, so it must be set first
        /// and must hold at least 12 characters.
        /// </summary>
        private string method_1;
        
        /// <summary>
        /// Decimal text of the integer given to state1. Its first eight characters are spliced into
        /// str1 and str2.
        /// </summary>
        private string mstate_1;

        // password stuff associated with method and state
        private string str1;
        /// <summary>
        /// Second hex string. AutorizeBve parses it and assigns it to the engine's Passkey rather
        /// than passing it to setPassword.
        /// </summary>
        private string str2;
        /// <summary>
        /// Third hex string, always "0004" followed by characters 8 to 11 of method_1. It is parsed
        /// and passed as the second argument of setPassword.
        /// </summary>
        private string str3;
        
        // Type Compatible convenience variables
        private bool IrishSite;

        /// <summary>
        /// Touches neither the engine nor the authorization state, so it answers even before
        /// AutorizeBve. For example, "x" yields "x, Welcome to BraraTix32".
        /// </summary>
        public string WelComeMessage(string name)
        {
            //this one provides a method to ping the webservice and test access
            return string.Format("{0}, Welcome to BraraTix32", name);
        }
        
        /// <summary>
        /// Runs the unlock sequence at most once per session and returns true only on the call that
        /// unlocks the engine. Every later call falls through and returns false, even after
        /// success, so callers wanting the current status should use IsAuthorised. method and
        /// state1 must already have filled str1 to str3.
        /// </summary>
        public bool AutorizeBve()
        {
            //this does the bve32x authentication and should be done at least once during
            // a single user environment
            try
            {
                // Guard so that engine creation and password parsing happen only on the first call
                // in a session.
                if (Authorised < 0)
                {
                    // Keeps an existing engine rather than replacing it. Since this block runs
                    // once, the engine is null here unless something else created it.
                    if (Bve3Xfrm_BVe3X1 == null)
                    {
                        // Created here and nowhere else in this class, which is why authorization
                        // has to come before any other engine call.
                        Bve3Xfrm_BVe3X1 = new BraratixEngine();
                    }
                    // Set before parsing, so a FormatException, an ArgumentException or a null
                    // string below still leaves the flag at 0 and blocks any retry in this
                    // session.
                    Authorised = 0;
                    
                    // convert them into ints
                    int po = Convert.ToInt32(str1, 16);
                    // Each string is read as base 16, and eight digits above 7FFFFFFF parse to
                    // negative ints. A non-hex character from the method string makes the parse
                    // throw, and so does a minus sign carried in from a negative state value.
                    int pp = Convert.ToInt32(str2, 16);
                    int pi = Convert.ToInt32(str3, 16);

                    // The first and third parsed values go to setPassword and the second becomes
                    // Passkey. Both are in place before authorize is called.
                    Bve3Xfrm_BVe3X1.setPassword(po, pi);
                    // Passkey receives the value parsed from str2, the one built from method_1
                    // characters 4 to 7 followed by state characters 4 to 7.
                    Bve3Xfrm_BVe3X1.Passkey = pp;
                    
                    // now authorize it
                    Bve3Xfrm_BVe3X1.authorize();
                    
                    // test now if authorised
                    if (Bve3Xfrm_BVe3X1.isUnlocked())
                    {
                        // Only an engine that reports itself unlocked raises the flag to 1.
                        // Otherwise the flag stays 0 for the rest of the session.
                        Authorised = 1;
                    }
                    // True only when this attempt unlocked the engine.
                    return Authorised > 0;
                }
            }
            catch (Exception)
            {
                // Rethrows with the original stack trace, so parsing and engine exceptions reach
                // GlobalErrorHandler and return to the client as a fault.
                throw;
            }
            // Reached on every call after the first, whether or not the first call succeeded.
            return false;
        }

        /// <summary>
        /// Reports the outcome of the single unlock attempt. It is false both before any attempt
        /// and after a failed one.
        /// </summary>
        public bool IsAuthorised()
        {
            return Authorised > 0;
        }

        /// <summary>
        /// Shares the run-once behavior, so it likewise returns true only on the call that performs
        /// the unlock.
        /// </summary>
        public bool StartMe()
        {
            // Same as autorizeBve - but typecompatible with vb6 code

            return AutorizeBve();
        }
        
        /// <summary>
        /// Copies the engine's 12-by-19 fetch grid into a flat array in row-major order, so cell
        /// (i, j) lands at index i*19 + j. For example, (2, 5) goes to index 43. setFetchArray
        /// reads the array back with the same layout.
        /// </summary>
        public float[] Fetch()
        {
            //Implementation of IBVe3Class.Fetch
            const int n = 12;
            const int mm = 19;

            // Holds 12 * 19 = 228 values.
            float[] farr = new float[n * mm];
            
            // load it with the values
            int m1 = 0;
            for (int i = 0; i < n; i++)
            {
                for (int j = 0; j < mm; j++)
                {
                    // value at here
                    farr[m1] = Bve3Xfrm_BVe3X1.getFetch(i, j);
                    // m1 advances in step with the inner loop, so it always equals i*19 + j.
                    m1++;
                }
            }

            return farr;
        }

        /// <summary>
        /// Same row-major flattening as Fetch, applied to the integer category grid. setCatArray is
        /// its inverse.
        /// </summary>
        public int[] GetCatArray()
        {
            const int n = 12;
            const int mm = 19;

            int m1 = 0;
            // Also 228 entries, index i*19 + j.
            int[] arr = new int[n * mm];
            for (int i = 0; i < n; i++)
            {
                for (int j = 0; j < mm; j++)
                {
                    // value at here
                    arr[m1] = Bve3Xfrm_BVe3X1.getCat(i, j);
                    m1++;
                }
            }

            return arr;
        }

        /// <summary>
        /// Stores the string for state1 to slice and always returns 0. Calling it again replaces
        /// the stored string, but str1 to str3 change only when state1 runs.
        /// </summary>
        public int method(string val1)
        {
            //Implementation of IBVe3Class.method
            method_1 = val1;
            return 0;
        }

        /// <summary>
        /// Builds the three hex strings from the stored method string and the decimal text of val1,
        /// so method must be called first. With method_1 "AAAABBBBCCCC" and val1 11112222, str1
        /// becomes "1111AAAA", str2 "BBBB2222" and str3 "0004CCCC". A method_1 shorter than 12
        /// characters, or a val1 whose text is shorter than eight characters, throws
        /// ArgumentOutOfRangeException. A null method_1 throws NullReferenceException.
        /// </summary>
        public int state1(int val1)
        {
            //Implementation of IBVe3Class.state
            mstate_1 = val1.ToString();
            // now maniplulate these - to obtain the 3 passwords
            str1 = mstate_1.Substring(0, 4) + method_1.Substring(0, 4);
            // Here the method characters come first and the state characters second, the reverse
            // of the order used for str1.
            str2 = method_1.Substring(4, 4) + mstate_1.Substring(4, 4);
            str3 = "0004" + method_1.Substring(8, 4);
            return 0;
        }

        /// <summary>
        /// Writes a flat array back into the engine's fetch grid using index i*19 + j. The array
        /// needs at least 228 elements, and any extra elements are ignored. A shorter array throws
        /// IndexOutOfRangeException after the cells before it have already been written. A null
        /// array throws before any cell is written.
        /// </summary>
        public void setFetchArray(float[] fetcharray)
        {
            //Implementation of IBVe3Class.setFetchArray
            int m1 = 0;
            for (int i = 0; i < 12; i++)
            {
                for (int j = 0; j < 19; j++)
                {
                    // value at here
                    Bve3Xfrm_BVe3X1.setFetch(i, j, fetcharray[m1]);
                    m1++;
                }
            }
        }

        /// <summary>
        /// Category counterpart of setFetchArray, with the same 228-element requirement, the same
        /// layout and the same partial-write behavior on a short array.
        /// </summary>
        public void setCatArray(int[] catarray)
        {
            //Implementation of IBVe3Class.setCatArray
            int m1 = 0;
            for (int i = 0; i < 12; i++)
            {
                for (int j = 0; j < 19; j++)
                {
                    // value at here
                    Bve3Xfrm_BVe3X1.setCat(i, j, catarray[m1]);
                    m1++;
                }
            }
        }

        /// <summary>
        /// Sets both inputs before a single Calculate and returns whatever bool the engine reports.
        /// </summary>
        public bool CalculateAH(float A, float H)
        {
            //Implementation of IBVe3Class.CalculateAH
            Bve3Xfrm_BVe3X1.A = A;
            Bve3Xfrm_BVe3X1.H = H;
            return Bve3Xfrm_BVe3X1.Calculate();
        }

        /// <summary>
        /// H keeps its previous engine value.
        /// </summary>
        public bool CalculateA(float A)
        {
            //Implementation of IBVe3Class.CalculateA
            Bve3Xfrm_BVe3X1.A = A;
            return Bve3Xfrm_BVe3X1.Calculate();
        }

        /// <summary>
        /// Changes only UseSd, then recalculates with all other inputs as they stand.
        /// </summary>
        public bool CalculateUKSd(bool UKSd)
        {
            //Implementation of IBVe3Class.CalculateUKSd
            Bve3Xfrm_BVe3X1.UseSd = UKSd;
            return Bve3Xfrm_BVe3X1.Calculate();
        }

        /// <summary>
        /// Does not run Calculate, so the values take effect on the next calculation or site build.
        /// </summary>
        public void SetSiteID(string SiteID, bool UKSd, int TopogMode)
        {
            //Implementation of IBVe3Class.SetSiteID
            Bve3Xfrm_BVe3X1.SiteID = SiteID;
            // Case-sensitive, culture-aware prefix test. A null SiteID throws here, after the
            // engine has already received it.
            IrishSite = SiteID.StartsWith("I");
            Bve3Xfrm_BVe3X1.UseSd = UKSd;
            Bve3Xfrm_BVe3X1.TopogMode = TopogMode;
        }

        /// <summary>
        /// Only "TopogMode" is recognised. Any other key, including null, falls to the default
        /// branch and yields 0.
        /// </summary>
        public int GetIntegerValue(string DefText)
        {
            //Implementation of IBVe3Class.GetIntegerValue
            int i;
            switch (DefText)
            {
                case "TopogMode":
                    i = Bve3Xfrm_BVe3X1.TopogMode;
                    break;
                default:
                    i = 0;
                    break;
            }
            return i;
        }

        /// <summary>
        /// Keys must match exactly, including case. Unknown keys give false, so false alone does
        /// not tell a real value from a mistyped key.
        /// </summary>
        public bool GetBooleanValue(string DefText)
        {
            //Implementation of IBVe3Class.GetBooleanValue
            bool value;
            switch (DefText)
            {
                case "Obstructions":
                    value = Bve3Xfrm_BVe3X1.Obstructions;
                    break;
                case "GoodSite":
                    value = Bve3Xfrm_BVe3X1.GoodSite;
                    break;
                default:
                    value = false;
                    break;
            }
            return value;
        }

        /// <summary>
        /// Scalar lookup by exact key, with 0f for unknown or null keys.
        /// </summary>
        public float GetSingleValue(string DefText)
        {
            //Implementation of IBVe3Class.GetSingleValue
            float f;
            switch (DefText)
            {
                case "BaseV":
                    // Goes through getBaseV, so the value returned depends on the current design
                    // code.
                    f = getBaseV();
                    break;
                case "SiteAltitude":
                    f = Bve3Xfrm_BVe3X1.SiteAltitude;
                    break;
                case "SS":
                    f = Bve3Xfrm_BVe3X1.Ss();
                    break;
                case "SP":
                    f = Bve3Xfrm_BVe3X1.Sp();
                    break;
                case "Risk":
                    f = Bve3Xfrm_BVe3X1.Risk;
                    break;
                case "StdVal":
                    f = Bve3Xfrm_BVe3X1.BSStdVal();
                    break;
                case "StdCa":
                    f = Bve3Xfrm_BVe3X1.BSStdCa();
                    break;
                case "StdHe":
                    f = Bve3Xfrm_BVe3X1.BSStdHe();
                    break;
                case "StdSa":
                    f = Bve3Xfrm_BVe3X1.StdSa();
                    break;
                case "StdSb":
                    f = Bve3Xfrm_BVe3X1.StdSb();
                    break;
                case "HH":
                    f = Bve3Xfrm_BVe3X1.HH();
                    break;
                case "aa":
                    f = Bve3Xfrm_BVe3X1.aa();
                    break;
                case "SiteRange":
                    // The engine's SiteRange is an int, as SiteRange() shows, and is widened to
                    // float here.
                    f = Bve3Xfrm_BVe3X1.SiteRange;
                    break;
                default:
                    f = 0f;
                    break;
            }
            return f;

        }

        /// <summary>
        /// Returns the engine value as an int, without the float conversion that GetSingleValue
        /// applies.
        /// </summary>
        public int SiteRange()
        {
            //Implementation of IBVe3Class.SiteRange
            return Bve3Xfrm_BVe3X1.SiteRange;
        }

        /// <summary>
        /// Unknown or null keys return an empty string. Recognised keys return whatever the engine
        /// holds.
        /// </summary>
        public string GetStringValue(string DefText)
        {
            //Implementation of IBVe3Class.GetStringValue
            string str;
            switch (DefText)
            {
                case "SiteID":
                    str = Bve3Xfrm_BVe3X1.SiteID;
                    break;
                case "ShFile":
                    str = Bve3Xfrm_BVe3X1.ShFile;
                    break;
                case "Title":
                    str = Bve3Xfrm_BVe3X1.Title;
                    break;
                case "StdSite":
                    str = Bve3Xfrm_BVe3X1.BSStdSite();
                    break;
                default:
                    str = "";
                    break;
            }
            return str;

        }

        /// <summary>
        /// Per-index lookup. K goes to the engine unchecked, and each Q-prefixed key returns
        /// exactly the same value as its plain name. Unknown keys give 0f.
        /// </summary>
        public float GetArrayValue(string DefText, short K)
        {
            //Implementation of IBVe3Class.GetArrayValue
            float f;
            switch (DefText)
            {
                case "SD":
                    f = Bve3Xfrm_BVe3X1.Sd(K);
                    break;
                case "CrestHt":
                    f = Bve3Xfrm_BVe3X1.getCrestHt(K);
                    break;
                case "CrestX":
                    f = Bve3Xfrm_BVe3X1.getCrestX(K);
                    break;
                case "UpwLen":
                    f = Bve3Xfrm_BVe3X1.getUpwLen(K);
                    break;
                case "DnwLen":
                    f = Bve3Xfrm_BVe3X1.getDnwLen(K);
                    break;
                case "BaseAlt":
                    f = Bve3Xfrm_BVe3X1.getBaseAlt(K);
                    break;
                case "ToSea":
                    f = Bve3Xfrm_BVe3X1.getToSea(K);
                    break;
                case "InTown":
                    f = Bve3Xfrm_BVe3X1.getInTown(K);
                    break;
                case "ObsHt":
                    f = Bve3Xfrm_BVe3X1.getObsHt(K);
                    break;
                case "ObsSep":
                    f = Bve3Xfrm_BVe3X1.getObsSep(K);
                    break;
                case "CrestHt/UpwLen":
                    // Guards the division. A zero upwind length returns the crest height itself:
                    // crest 30 with upwind 600 gives 0.05, while upwind 0 gives 30.
                    if (Bve3Xfrm_BVe3X1.getUpwLen(K) == 0f)
                    {
                        f = Bve3Xfrm_BVe3X1.getCrestHt(K);
                    }
                    else
                    {
                        f = Bve3Xfrm_BVe3X1.getCrestHt(K) / Bve3Xfrm_BVe3X1.getUpwLen(K); 
                    }
                    break;
                case "0.8*ObsHt":
                    // A derived value, not an engine member: an obstruction height of 10 returns
                    // 8.
                    f = 0.8f * Bve3Xfrm_BVe3X1.getObsHt(K);
                    break;
                case "BSGust":
                case "QBSGust":
                    f = Bve3Xfrm_BVe3X1.BSGust(K);
                    break;
                case "BSMean":
                case "QBSMean":
                    f = Bve3Xfrm_BVe3X1.BSMean(K);
                    break;
                case "BSTurb":
                case "QBSTurb":
                    f = Bve3Xfrm_BVe3X1.BSTurb(K);
                    break;
                case "DGGust":
                case "QDGGust":
                    // Design code 2 selects the EN form, and codes 0 and 1 both use BS.
                    f = mDesignCode != 2 ? Bve3Xfrm_BVe3X1.BSDGGust(K) : Bve3Xfrm_BVe3X1.ENDGGust(K);
                    break;
                case "DGMean":
                case "QDGMean":
                    f = mDesignCode != 2 ? Bve3Xfrm_BVe3X1.BSDGMean(K) : Bve3Xfrm_BVe3X1.ENDGMean(K);
                    break;
                case "DGTurb":
                case "QDGTurb":
                    f = mDesignCode != 2 ? Bve3Xfrm_BVe3X1.BSDGTurb(K) : Bve3Xfrm_BVe3X1.ENDGTurb(K);
                    break;
                case "DGVal":
                case "QDGVal":
                    // Unlike the three DG cases above, DGVal and DirVal always use the BS engine
                    // members, whatever the design code.
                    f = Bve3Xfrm_BVe3X1.BSDGVal(K);
                    break;
                case "DirVal":
                case "QDirVal":
                    f = Bve3Xfrm_BVe3X1.BSDirVal(K);
                    break;
                case "He":
                    f = Bve3Xfrm_BVe3X1.He(K);
                    break;
                case "HybridCa":
                    f = Bve3Xfrm_BVe3X1.BSHybCa(K);
                    break;
                case "BSMeanFac":
                    f = Bve3Xfrm_BVe3X1.BSMeanFac(K);
                    break;
                case "BSTurbFac":
                    f = Bve3Xfrm_BVe3X1.BSTurbFac(K);
                    break;
                case "DGDuration":
                    f = Bve3Xfrm_BVe3X1.DGDuration(K);
                    break;
                case "DGGustFac":
                    f = Bve3Xfrm_BVe3X1.DGGustFac(K);
                    break;
                case "DGMeanFac":
                    f = Bve3Xfrm_BVe3X1.DGMeanFac(K);
                    break;
                case "DGSx":
                    f = Bve3Xfrm_BVe3X1.DGSx(K);
                    break;
                case "DGTurbFac":
                    f = Bve3Xfrm_BVe3X1.DGTurbFac(K);
                    break;
                case "gt":
                    f = Bve3Xfrm_BVe3X1.gt(K);
                    break;
                case "SA":
                    f = Bve3Xfrm_BVe3X1.Sa(K);
                    break;
                case "SB":
                    f = Bve3Xfrm_BVe3X1.Sb(K);
                    break;
                case "SC":
                    f = Bve3Xfrm_BVe3X1.Sc(K);
                    break;
                case "Sh":
                    f = Bve3Xfrm_BVe3X1.Sh(K);
                    break;
                case "ST":
                    f = Bve3Xfrm_BVe3X1.St(K);
                    break;
                case "Tc":
                    f = Bve3Xfrm_BVe3X1.Tc(K);
                    break;
                case "Tt":
                    f = Bve3Xfrm_BVe3X1.Tt(K);
                    break;
                case "Zd":
                    f = Bve3Xfrm_BVe3X1.Zd(K);
                    break;
                case "ENGust":
                case "QENGust":
                    f = Bve3Xfrm_BVe3X1.ENGust(K);
                    break;
                case "ENMean":
                case "QENMean":
                    f = Bve3Xfrm_BVe3X1.ENMean(K);
                    break;
                case "ENTurb":
                case "QENTurb":
                    f = Bve3Xfrm_BVe3X1.ENTurb(K);
                    break;
                case "Calt":
                    f = Bve3Xfrm_BVe3X1.Calt(K);
                    break;
                case "Ce":
                    f = Bve3Xfrm_BVe3X1.Ce(K);
                    break;
                case "CrT":
                    f = Bve3Xfrm_BVe3X1.CrT(K);
                    break;
                case "Cr":
                    f = Bve3Xfrm_BVe3X1.Cr(K);
                    break;
                case "CeT":
                    f = Bve3Xfrm_BVe3X1.CeT(K);
                    break;
                case "Iv":
                    f = Bve3Xfrm_BVe3X1.Iv(K);
                    break;
                case "kIT":
                    f = Bve3Xfrm_BVe3X1.kIT(K);
                    break;
                default:
                    f = 0f;
                    break;
            }
            return f;
        }

        /// <summary>
        /// Returns the same value as GetArrayValue with "InTown".
        /// </summary>
        public float GetInTown(short K)
        {
            //Implementation of IBVe3Class.GetInTown
            return Bve3Xfrm_BVe3X1.getInTown(K);
        }

        /// <summary>
        /// Returns the same value as GetArrayValue with "ToSea".
        /// </summary>
        public float GetToSea(short K)
        {
            //Implementation of IBVe3Class.GetToSea
            return Bve3Xfrm_BVe3X1.getToSea(K);
        }

        /// <summary>
        /// Builds a list by calling the matching engine accessor for indices 0 to 11, with the same
        /// keys, aliases, zero-length guard and design-code choices as GetArrayValue. A recognised
        /// key always gives exactly 12 entries. An unknown or null key gives an empty list rather
        /// than zeros, unlike GetArrayValue.
        /// </summary>
        public List<float> GetSingleList(string DefText)
        {
            //Implementation of IBVe3Class.GetSingleList
            List<float> list = new List<float>();
            for (int i = 0; i < 12; i++)
            {
                // With a null key none of the tests below run, so no entry is added on any pass.
                if (DefText != null)
                {
                    if (DefText == "SD")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Sd(i));
                        continue;
                    }
                    if (DefText == "CrestHt")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.getCrestHt(i));
                        continue;
                    }
                    if (DefText == "CrestX")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.getCrestX(i));
                        continue;
                    }
                    if (DefText == "UpwLen")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.getUpwLen(i));
                        continue;
                    }
                    if (DefText == "DnwLen")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.getDnwLen(i));
                        continue;
                    }
                    if (DefText == "BaseAlt")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.getBaseAlt(i));
                        continue;
                    }
                    if (DefText == "ToSea")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.getToSea(i));
                        continue;
                    }
                    if (DefText == "InTown")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.getInTown(i));
                        continue;
                    }
                    if (DefText == "ObsHt")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.getObsHt(i));
                        continue;
                    }
                    if (DefText == "ObsSep")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.getObsSep(i));
                        continue;
                    }
                    if (DefText == "CrestHt/UpwLen")
                    {
                        // Same zero-length guard as in GetArrayValue, applied to each index
                        // separately.
                        if (Bve3Xfrm_BVe3X1.getUpwLen(i) == 0f)
                        {
                            list.Add(Bve3Xfrm_BVe3X1.getCrestHt(i));
                        }
                        else
                        {
                            list.Add(Bve3Xfrm_BVe3X1.getCrestHt(i) / Bve3Xfrm_BVe3X1.getUpwLen(i));
                        }
                        continue;
                    }
                    if (DefText == "0.8*ObsHt")
                    {
                        list.Add(0.8f * Bve3Xfrm_BVe3X1.getObsHt(i));
                        continue;
                    }
                    if (DefText == "BSGust" || DefText == "QBSGust")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.BSGust(i));
                        continue;
                    }
                    if (DefText == "BSMean" || DefText == "QBSMean")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.BSMean(i));
                        continue;
                    }
                    if (DefText == "BSTurb" || DefText == "QBSTurb")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.BSTurb(i));
                        continue;
                    }
                    if (DefText == "DGGust" || DefText == "QDGGust")
                    {
                        // Same choice as GetArrayValue: only design code 2 reads the EN variant.
                        if (mDesignCode == 2)
                        {
                            list.Add(Bve3Xfrm_BVe3X1.ENDGGust(i));
                        }
                        else
                        {
                            list.Add(Bve3Xfrm_BVe3X1.BSDGGust(i));
                        }
                        continue;
                    }
                    if (DefText == "DGMean" || DefText == "QDGMean")
                    {
                        if (mDesignCode == 2)
                        {
                            list.Add(Bve3Xfrm_BVe3X1.ENDGMean(i));
                        }
                        else
                        {
                            list.Add(Bve3Xfrm_BVe3X1.BSDGMean(i));
                        }
                        continue;
                    }
                    if (DefText == "DGTurb" || DefText == "QDGTurb")
                    {
                        if (mDesignCode == 2)
                        {
                            list.Add(Bve3Xfrm_BVe3X1.ENDGTurb(i));
                        }
                        else
                        {
                            list.Add(Bve3Xfrm_BVe3X1.BSDGTurb(i));
                        }
                        continue;
                    }
                    // Like GetArrayValue, DGVal and DirVal ignore the design code.
                    if (DefText == "DGVal" || DefText == "QDGVal")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.BSDGVal(i));
                        continue;
                    }
                    if (DefText == "DirVal" || DefText == "QDirVal")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.BSDirVal(i));
                        continue;
                    }
                    if (DefText == "He")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.He(i));
                        continue;
                    }
                    if (DefText == "HybridCa")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.BSHybCa(i));
                        continue;
                    }
                    if (DefText == "BSMeanFac")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.BSMeanFac(i));
                        continue;
                    }
                    if (DefText == "BSTurbFac")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.BSTurbFac(i));
                        continue;
                    }
                    if (DefText == "DGDuration")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.DGDuration(i));
                        continue;
                    }
                    if (DefText == "DGGustFac")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.DGGustFac(i));
                        continue;
                    }
                    if (DefText == "DGMeanFac")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.DGMeanFac(i));
                        continue;
                    }
                    if (DefText == "DGSx")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.DGSx(i));
                        continue;
                    }
                    if (DefText == "DGTurbFac")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.DGTurbFac(i));
                        continue;
                    }
                    if (DefText == "gt")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.gt(i));
                        continue;
                    }
                    if (DefText == "SA")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Sa(i));
                        continue;
                    }
                    if (DefText == "SB")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Sb(i));
                        continue;
                    }
                    if (DefText == "SC")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Sc(i));
                        continue;
                    }
                    if (DefText == "Sh")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Sh(i));
                        continue;
                    }
                    if (DefText == "ST")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.St(i));
                        continue;
                    }
                    if (DefText == "Tc")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Tc(i));
                        continue;
                    }
                    if (DefText == "Tt")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Tt(i));
                        continue;
                    }
                    if (DefText == "Zd")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Zd(i));
                        continue;
                    }
                    if (DefText == "ENGust" || DefText == "QENGust")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.ENGust(i));
                        continue;
                    }
                    if (DefText == "ENMean" || DefText == "QENMean")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.ENMean(i));
                        continue;
                    }
                    if (DefText == "ENTurb" || DefText == "QENTurb")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.ENTurb(i));
                        continue;
                    }
                    if (DefText == "Calt")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Calt(i));
                        continue;
                    }
                    if (DefText == "Ce")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Ce(i));
                        continue;
                    }
                    if (DefText == "CrT")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.CrT(i));
                        continue;
                    }
                    if (DefText == "Cr")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Cr(i));
                        continue;
                    }
                    if (DefText == "CeT")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.CeT(i));
                        continue;
                    }
                    if (DefText == "Iv")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.Iv(i));
                        continue;
                    }
                    if (DefText == "kIT")
                    {
                        list.Add(Bve3Xfrm_BVe3X1.kIT(i));
                        continue;
                    }
                }
            }
            return list;
        }

        public bool SaveMap2(string NGR, string OvrDir)
        {
            //Implementation of IBVe3Class.SaveMap2
            return false;
        }

        public bool SaveMap2MapOf(string NGR, string OvrDir, int MapOf)
        {
            //Implementation of IBVe3Class.SaveMap2MapOf
            return false;
        }

        public bool SaveMap1MapOf(string NGR, string BMPFileName, int MapOf)
        {
            //Implementation of IBVe3Class.SaveMap1MapOf
            return false;
        }

        /// <summary>
        /// Passes the text to the engine unchanged and returns the engine's result.
        /// </summary>
        public bool LoadSite(string MyText)
        {
            //Implementation of IBVe3Class.LoadSite
            return Bve3Xfrm_BVe3X1.LoadSite(MyText);
        }

        /// <summary>
        /// Mirror of LoadSite, returning the engine's result unchanged.
        /// </summary>
        public bool SaveSite(string MyText)
        {
            //Implementation of IBVe3Class.SaveSite
            return Bve3Xfrm_BVe3X1.SaveSite(MyText);
        }

        /// <summary>
        /// Resets through the engine only. The design code, the authorization flag and IrishSite in
        /// this class are left as they are.
        /// </summary>
        public bool setDefaultSite()
        {
            //Implementation of IBVe3Class.setDefaultSite
            return Bve3Xfrm_BVe3X1.setDefaultSite();
        }

        /// <summary>
        /// Only assigns the value; nothing is recalculated until Calculate or a build runs.
        /// </summary>
        public void SiteAltitude(float mSiteAltitude)
        {
            //Implementation of IBVe3Class.SiteAltitude
            Bve3Xfrm_BVe3X1.SiteAltitude = mSiteAltitude;

        }

        public void ShFile(string mShFile)
        {
            //Implementation of IBVe3Class.ShFile
            Bve3Xfrm_BVe3X1.ShFile = mShFile;
        }

        public void Title(string mTitle)
        {
            //Implementation of IBVe3Class.Title
            Bve3Xfrm_BVe3X1.Title = mTitle;
        }

        /// <summary>
        /// SetBasicData later forces this back to true, whatever is set here.
        /// </summary>
        public void DGmode(bool mDGMode)
        {
            //Implementation of IBVe3Class.DGmode
            Bve3Xfrm_BVe3X1.DGmode = mDGMode;
        }

        /// <summary>
        /// Reads the engine's ENNA value directly, with no check against the design code.
        /// </summary>
        public int getEuroCodeNA()
        {
            //Implementation of IBVe3Class.getEuroCodeNA
            return Bve3Xfrm_BVe3X1.ENNA;
        }



        /// <summary>
        /// Stores the value with no range check; ECNAName reports the engine's name for it.
        /// </summary>
        public void setEuroCodeNA(int mEcNA)
        {
            //Implementation of IBVe3Class.setEuroCodeNA
            Bve3Xfrm_BVe3X1.ENNA = mEcNA;
        }

        /// <summary>
        /// Reads ENVmap when the design code is 2 and BSVb otherwise. setBaseV writes the same
        /// pair, so changing the design code between a set and a get makes the get read the other
        /// field.
        /// </summary>
        public float getBaseV()
        {
            //Implementation of IBVe3Class.getBaseV
            return mDesignCode == 2 ? Bve3Xfrm_BVe3X1.ENVmap : Bve3Xfrm_BVe3X1.BSVb;
        }

        /// <summary>
        /// The target field depends on the design code at the moment of the call. Set the design
        /// code first.
        /// </summary>
        public void setBaseV(float mBaseV)
        {
            //Implementation of IBVe3Class.setBaseV
            if (mDesignCode == 2)
            {
                Bve3Xfrm_BVe3X1.ENVmap = mBaseV;
            }
            else
            {
                Bve3Xfrm_BVe3X1.BSVb = mBaseV;
            }
        }

        /// <summary>
        /// Same effect as the UseSd assignment in SetSiteID and CalculateUKSd, but without
        /// recalculating.
        /// </summary>
        public void UKSd(bool mUKSd)
        {
            //Implementation of IBVe3Class.UKSd
            Bve3Xfrm_BVe3X1.UseSd = mUKSd;
        }

        public void BrowseMap(int mBM)
        {
            //Implementation of IBVe3Class.BrowseMap
            Bve3Xfrm_BVe3X1.BrowseMap = mBM;
        }

        /// <summary>
        /// Also settable through SetSiteID and SetBasicData; each call overwrites the engine value.
        /// </summary>
        public void TopogMode(int mTopogMode)
        {
            //Implementation of IBVe3Class.TopogMode
            Bve3Xfrm_BVe3X1.TopogMode = mTopogMode;
        }


        /// <summary>
        /// Applies a batch of site inputs without calculating. Units is always set to 0 and DGmode
        /// always to true, overriding earlier calls. setDesignCode should come first, because the
        /// base velocity is routed according to the design code in force.
        /// </summary>
        public void SetBasicData(int Season, int StartMonth, bool Obstructions, float risk, int BrowseMap, bool UKSd,
            int TopogMode, float mBaseV, float SiteAltitude)
        {
            //Implementation of IBVe3Class.SetBasicData
            Bve3Xfrm_BVe3X1.Season = Season;
            Bve3Xfrm_BVe3X1.StartMonth = StartMonth;
            Bve3Xfrm_BVe3X1.Obstructions = Obstructions;
            Bve3Xfrm_BVe3X1.Units = 0;
            Bve3Xfrm_BVe3X1.Risk = risk;
            Bve3Xfrm_BVe3X1.BrowseMap = BrowseMap;
            Bve3Xfrm_BVe3X1.DGmode = true;
            Bve3Xfrm_BVe3X1.TopogMode = TopogMode;
            // now conditional user
            this.setBaseV(mBaseV);
            Bve3Xfrm_BVe3X1.SiteAltitude = SiteAltitude;
            Bve3Xfrm_BVe3X1.UseSd = UKSd;

        }

        /// <summary>
        /// Builds without the resets that BuildSite performs, so Tick, SiteRange, AutoSite and
        /// SiteID keep whatever values the engine already holds.
        /// </summary>
        public int GBSite()
        {
            //Implementation of IBVe3Class.GBSite
            return Bve3Xfrm_BVe3X1.BuildSite();
        }

        /// <summary>
        /// Sets Tick and SiteRange to 0 and turns AutoSite on before building, so every call starts
        /// from the same engine settings except SiteID. Returns the engine's integer result
        /// unchanged.
        /// </summary>
        public int BuildSite(string SiteID)
        {
            // a sequence of methods for specifying the site
            
            //Implementation of IBVe3Class.BuildSite
            Bve3Xfrm_BVe3X1.Tick = 0;
            Bve3Xfrm_BVe3X1.SiteID = SiteID;
            Bve3Xfrm_BVe3X1.SiteRange = 0;
            Bve3Xfrm_BVe3X1.AutoSite = true;

            return Bve3Xfrm_BVe3X1.BuildSite();
        }

        public void SetNewSite(string SiteID, bool ManualWiz)
        {
            //Implementation of IBVe3Class.SetNewSite
            Bve3Xfrm_BVe3X1.SiteID = SiteID;
            // ManualWiz true turns AutoWizard off. The wizard then runs inside this service call
            // before it returns.
            Bve3Xfrm_BVe3X1.AutoWizard = !ManualWiz;
            Bve3Xfrm_BVe3X1.Wizard();

        }

        public void setFetch(int I, int J, float A)
        {
            //Implementation of IBVe3Class.setFetch
            Bve3Xfrm_BVe3X1.setFetch(I, J, A);
        }



        public void setCat(int I, int J, int A)
        {
            //Implementation of IBVe3Class.setCat
            Bve3Xfrm_BVe3X1.setCat(I, J, A);
        }

        /// <summary>
        /// Sets one obstruction height, the value GetArrayValue returns for "ObsHt" and scales for
        /// "0.8*ObsHt".
        /// </summary>
        public void setObsHt(int I, float A)
        {
            //Implementation of IBVe3Class.setObsHt
            Bve3Xfrm_BVe3X1.setObsHt(I, A);
        }

        /// <summary>
        /// Sets one obstruction separation, the value read back under "ObsSep".
        /// </summary>
        public void setObsSep(int I, float A)
        {
            //Implementation of IBVe3Class.setObsSep
            Bve3Xfrm_BVe3X1.setObsSep(I, A);
        }

        /// <summary>
        /// A1 to A5 map in order to crest height, crest X, upwind length, downwind length and base
        /// altitude for index K. These are the values GetArrayValue reads back under "CrestHt",
        /// "CrestX", "UpwLen", "DnwLen" and "BaseAlt".
        /// </summary>
        public void setFromGrid3(int K, float A1, float A2, float A3, float A4, float A5)
        {
            //Implementation of IBVe3Class.setFromGrid3
            Bve3Xfrm_BVe3X1.setCrestHt(K, A1);
            Bve3Xfrm_BVe3X1.setCrestX(K, A2);
            Bve3Xfrm_BVe3X1.setUpwLen(K, A3);
            Bve3Xfrm_BVe3X1.setDnwLen(K, A4);
            Bve3Xfrm_BVe3X1.setBaseAlt(K, A5);
        }

        /// <summary>
        /// Returns the stored code, 0 unless setDesignCode set it, and always within 0 to 2.
        /// </summary>
        public int getDesignCode()
        {
            //Implementation of IBVe3Class.getDesignCode
            return mDesignCode;
        }

        /// <summary>
        /// Accepts 0, 1 or 2, and any other value, such as 5 or -1, becomes 0, which selects the BS
        /// variants. Neither path recalculates or moves an existing base velocity between ENVmap
        /// and BSVb.
        /// </summary>
        public void setDesignCode(int dc)
        {
            //Implementation of IBVe3Class.setDesignCode
            if (dc > -1 && dc < 3)
            {
                mDesignCode = dc;
            }
            else
            {
                mDesignCode = 0;
            }
        }

        public string ECNAName()
        {
            //Implementation of IBVe3Class.ECNAName
            return Bve3Xfrm_BVe3X1.ENNAName();
        }

    }

    #region This is where the WCF Service Error Handling Code Block goes
 
    #region <Helper classes>

    /// <summary>
    /// When applied to a service, WCF calls ApplyDispatchBehavior while the host opens. That method
    /// creates one instance of the given handler type and adds that instance to the channel
    /// dispatchers, so all endpoints share it. Validate and AddBindingParameters contribute
    /// nothing.
    /// </summary>
    public class GlobalErrorBehaviorAttribute : Attribute, IServiceBehavior
    {
        /// <summary>
        /// Stored by the constructor and instantiated only when the dispatch behavior is applied.
        /// </summary>
        readonly Type errorHandlerType;

        public GlobalErrorBehaviorAttribute(Type errorHandlerType)
        {
            this.errorHandlerType = errorHandlerType;

        }

        void IServiceBehavior.Validate(ServiceDescription description, ServiceHostBase serviceHostBase)
        {
        }

        void IServiceBehavior.AddBindingParameters(ServiceDescription description, ServiceHostBase serviceHostBase, Collection<ServiceEndpoint> endpoints, BindingParameterCollection parameters)
        {
        }

        /// <summary>
        /// Runs once per host, after the channel dispatchers exist, so a bad handler type stops the
        /// host from opening rather than failing on a request.
        /// </summary>
        void IServiceBehavior.ApplyDispatchBehavior(ServiceDescription description, ServiceHostBase serviceHostBase)
        {
            IErrorHandler errorHandler;

            try
            {
                // Needs a public parameterless constructor and an IErrorHandler implementation.
                // Either failure is rethrown below as an ArgumentException stating the
                // requirement, with the original exception as inner exception.
                errorHandler = (IErrorHandler)Activator.CreateInstance(errorHandlerType);
            }
            catch (MissingMethodException e)
            {
                throw new ArgumentException("The errorHandlerType specified in the ErrorBehaviorAttribute constructor must have a public empty constructor.", e);
            }
            catch (InvalidCastException e)
            {
                throw new ArgumentException("The errorHandlerType specified in the ErrorBehaviorAttribute constructor must implement System.ServiceModel.Dispatcher.IErrorHandler.", e);
            }

            // The same handler object is added to each dispatcher, so it must not keep per-request
            // state.
            foreach (ChannelDispatcherBase channelDispatcherBase in serviceHostBase.ChannelDispatchers)
            {
                var channelDispatcher = channelDispatcherBase as ChannelDispatcher;
                channelDispatcher.ErrorHandlers.Add(errorHandler);
            }
        }
    }


    /// <summary>
    /// Turns any exception that reaches WCF into a fault carrying the name of the throwing method
    /// and the exception message. Returning true from HandleError tells WCF the error has been
    /// dealt with, so for this per-session service the session and instance are not aborted.
    /// </summary>
    public class GlobalErrorHandler : IErrorHandler
    {
        public void ProvideFault(Exception error, MessageVersion version, ref Message fault)
        {
            // Slots 0 and 2 take newlines, slot 1 takes the method name from TargetSite and slot 3
            // takes the message. For an exception thrown in state1 the result reads "Method:
            // state1" on the second line.
            const string detailStr = @"Exception caught at GlobalErrorHandler{0}Method: {1}{2}Message:{3}";
            // The Sender code is given outright: Mono's FaultException has no default code and
            // cannot write a fault without one.
            FaultException serviceError = new FaultException(string.Format(detailStr, Environment.NewLine, error.TargetSite.Name,
                 Environment.NewLine, error.Message), new FaultCode("Sender"));

            // Converts the FaultException into the message fault body that is sent back.
            MessageFault faultMessage = serviceError.CreateMessageFault();
            // Replaces the outgoing fault through the ref parameter, using the message version WCF
            // supplies so the fault matches the channel's envelope.
            fault = Message.CreateMessage(version, faultMessage, serviceError.Action);
        }

        public bool HandleError(Exception error)
        {
            // Performs no logging or other work and only reports the error as handled.
            return true;
        }
    }

    #endregion <Helper_Classes>
    
    #endregion <WCF Service Error Handling Code Block>

}
