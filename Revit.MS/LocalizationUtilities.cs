/*
 * Supplies display strings for load natures and structural categories, section category names in
 * several languages, and fixed family parameter names. setUICulturePerRegistrySetting sets the
 * calling thread's UI culture from a registry value. initializeRevitString then picks a resource
 * DLL name from that culture. It replaces the English defaults with strings read, through
 * LoadLibrary and LoadString, from that DLL in the running executable's folder. The DLL handle is
 * loaded on the first lookup and reused, so the culture must be settled before
 * initializeRevitString first runs.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Win32;
using System.Diagnostics;
using System.Globalization;
using System.Threading;

namespace Revit.MS
{
    /// <summary>
    /// This class will be utilized to standardize the localization efforts for Norbevia-Revit.
    /// </summary>
    public class LocalizationUtilities
    {
        /// <summary>
        /// String resource ids passed to LoadString; their meaning comes from the resource DLL, not
        /// from this class.
        /// </summary>
        private const int IDS_LOAD_NATURE_SNOW = 42602;
        private const int IDS_LOAD_NATURE_DEAD = 42599;
        private const int IDS_LOAD_NATURE_LIVE = 42600;
        private const int IDS_LOAD_NATURE_SEISMIC = 42606;
        private const int IDS_LOAD_NATURE_TEMP = 42605;
        private const int IDS_LOAD_NATURE_WIND = 42601;
        private const int IDS_LOAD_NATURE_ROOF_LIVE = 42603;
        private const int IDS_LOAD_NATURE_ACCIDENTAL = 42604;
        private const int IDS_STRUCTURAL_FRAMING = 10830;
        private const int IDS_STRUCTURAL_COLUMNS = 39970;

        #region Import From Windows API
        /// <summary>
        /// Returns IntPtr.Zero when the library cannot be loaded.
        /// </summary>
        [DllImport("KERNEL32.DLL", SetLastError = true)]
        private static extern IntPtr LoadLibrary(String libPath);

        /// <summary>
        /// Copies at most size - 1 characters plus a terminator into the buffer and returns the
        /// number copied, or 0 when the id has no string.
        /// </summary>
        [DllImport("user32.dll", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern int LoadString(IntPtr module,
            int resourceId, StringBuilder strResource, int size);
        #endregion

        #region Miscellenous Strings
        /// <summary>
        /// English defaults used until initializeRevitString runs; after that, a failed lookup
        /// leaves the field null rather than the default.
        /// </summary>
        public static String csAccidental = "Accidental";
        public static String csDead = "Dead";
        public static String csLive = "Live";
        public static String csRoofLive = "Roof Live";
        public static String csSeismic = "Seismic";
        public static String csSnow = "Snow";
        public static String csTemperature = "Temperature";
        public static String csWind = "Wind";
        public static String csStructuralFraming = "Structural Framing";
        public static String csStructuralColumns = "Structural Columns";
        #endregion

        #region Revit family parameters
        /// <summary>
        /// Fixed names that nothing in this class localizes.
        /// </summary>
        public static String bFamilyParameter = "b";
        public static String hFamilyParameter = "h";
        public static String h1FamilyParameter = "h1";
        public static String seatFamilyParameter = "Seat";
        public static String widthFamilyParameter = "Width";
        public static String depthFamilyParameter = "Depth";
        public static String dFamilyParameter = "d";
        public static String stemWidthFamilyParameter = "Stem Width";
        public static String slabDepthFamilyParameter = "Slab Depth"; 
        #endregion

        #region Private Members
        /// <summary>
        /// Becomes true only after a successful read, so a failed attempt is retried on the next
        /// call.
        /// </summary>
        private static bool m_cultureIsSet = false;
        /// <summary>
        /// Set on the first lookup. While it stays IntPtr.Zero, each lookup tries LoadLibrary
        /// again. Once it is non-zero, the library is not reloaded, even if csRevitResourcePath
        /// changes.
        /// </summary>
        private static IntPtr m_moduleRes = IntPtr.Zero;
        /// <summary>
        /// A file name only; getResourcePath joins it to the executable's folder. The default stays
        /// for cultures the switch does not list.
        /// </summary>
        private static String csRevitResourcePath = "RevitENU.dll";
        #endregion
        #region general
        public LocalizationUtilities()
        {
        }

        public static bool setUICulturePerRegistrySetting()
        {
            // Later calls return at once without reading the registry again.
            if (m_cultureIsSet)
                return true;

            try
            {
                // A missing key makes OpenSubKey return null and the next call throw
                // NullReferenceException, which the catch turns into false.
                RegistryKey rk = Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Autodesk").OpenSubKey("Revit").OpenSubKey("Norbevia Link 2008");
                int cultureId = Convert.ToInt32(rk.GetValue("CultureId"));

                // Only the calling thread's UI culture changes; the CultureInfo constructor throws
                // for an unknown culture id, which is also reported as false.
                Thread.CurrentThread.CurrentUICulture = new CultureInfo(cultureId);
                m_cultureIsSet = true;
                
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        #endregion

        #region Revit Localized String result Startup
        /// <summary>
        /// initialize the localized resource string
        /// this function should be invoked after the culture setting changed
        /// </summary>
        public static void initializeRevitString()
        {
            CultureInfo ci = Thread.CurrentThread.CurrentUICulture;
            // The tag must match exactly: "ko" selects RevitKOR.dll, but "ko-KR" matches no case.
            // There is no default branch, so an unlisted tag keeps the previous path, RevitENU.dll
            // at first.
            switch (ci.IetfLanguageTag)
            {
                case "ko":
                    csRevitResourcePath = "RevitKOR.dll";
                    break;
                case "ja":
                    csRevitResourcePath = "RevitJPN.dll";
                    break;
                case "it":
                    csRevitResourcePath = "RevitITA.dll";
                    break;
                case "fr":
                    csRevitResourcePath = "RevitFRA.dll";
                    break;
                case "zh-CN":
                    csRevitResourcePath = "RevitCHS.dll";
                    break;
            }

            #region Miscellaneous strings
            // The path chosen above takes effect only if the library has not been loaded by an
            // earlier lookup.
            csStructuralColumns = getStringFromRevitResource(IDS_STRUCTURAL_COLUMNS);
            csStructuralFraming = getStringFromRevitResource(IDS_STRUCTURAL_FRAMING);
            #endregion

            #region Load Nature strings
            csAccidental = getStringFromRevitResource(IDS_LOAD_NATURE_ACCIDENTAL);
            csDead = getStringFromRevitResource(IDS_LOAD_NATURE_DEAD);
            csLive = getStringFromRevitResource(IDS_LOAD_NATURE_LIVE);
            csRoofLive = getStringFromRevitResource(IDS_LOAD_NATURE_ROOF_LIVE);
            csSeismic = getStringFromRevitResource(IDS_LOAD_NATURE_SEISMIC);
            csSnow = getStringFromRevitResource(IDS_LOAD_NATURE_SNOW);
            csTemperature = getStringFromRevitResource(IDS_LOAD_NATURE_TEMP);
            csWind = getStringFromRevitResource(IDS_LOAD_NATURE_WIND);
            #endregion
        }
        #endregion

        #region Helper functions to access resource strings inside RevitXXX.dll
        /// <summary>
        /// Return the path of the localized resource string in the revit application
        /// </summary>
        /// <returns>the path of the resource</returns>
        private static String getResourcePath()
        {
            // Get the revit.exe process info, especially the revit.exe path
            Process currentProcess = Process.GetCurrentProcess();
            // Full path of the running process's main module, whose folder is used as the
            // application folder.
            string appPath = currentProcess.MainModule.FileName;

            // Extract the localization resource dll (RevitXXX.dll)
            string revitDir = appPath.Substring(0, appPath.LastIndexOf('\\') + 1);
            // The folder part runs up to and including the last backslash; for example, a module
            // path X\app.exe gives X\RevitENU.dll with the default name.
            String retVal = revitDir + csRevitResourcePath;

            return retVal;
        }

        /// <summary>
        /// Return the localized string from the revitXXX.dll by its resource id
        /// </summary>
        /// <param name="resId">the resource id of the localized string</param>
        /// <returns>the localized string of the resource id</returns>
        private static String getStringFromRevitResource(int resId)
        {
            try
            {
                if (m_moduleRes == IntPtr.Zero)
                {
                    String retPath = getResourcePath();
                    // On failure the handle stays IntPtr.Zero, so the next lookup tries to load
                    // again.
                    m_moduleRes = LoadLibrary(retPath);
                }


                // With a 256-character buffer, at most 255 characters come back; a longer resource
                // string is cut short.
                StringBuilder sb = new StringBuilder(256);
                int retCode = LoadString(m_moduleRes, resId, sb, sb.Capacity);

                // A return of 0 means no string was found, and null is handed back to the caller,
                // which stores it.
                if (retCode > 0)
                    return sb.ToString();
                else
                    return null;
            }
            catch (Exception)
            {
                // Any exception, such as one from reading the process module, also yields null.
                return null;
            }
        }
        #endregion
        #region Section Category Localization"

        #region Concrete

        /// <summary>
        /// Names of one section category in several languages; each array in this region ends with
        /// "UserDefined".
        /// </summary>
        public static String[] csConcreteRectangularBeam =
        {
            "Concrete - Rectangular Beam",
            "콘크리트-직사각형 보",
            "コンクリート - 長方形梁",
            "Cemento - Trave rettangolare",
            "Cemento-Trave rettangolare",
            "コンクリート-長方形-梁",
            "콘크리트-직사각형 보",
            "UserDefined"
        };

        public static String[] csPrecastRectangularBeam =
        {
            "Precast - Rectangular Beam",
            "프리캐스트-직사각형 보",
            "プレキャスト - 長方形梁",
            "Prefabbricato - Trave rettangolare",
            "UserDefined"
        };

        public static String[] csConcreteRectangularColumn =
        {
            "Concrete Rectangular",
	        "Concrete - Rectangular-Column",
	        "콘크리트-직사각형-기둥",
            "コンクリート - 長方形 - 柱",
            "Pialstro Cemento - Rettangolare",
            "Cemento-Pilastro rettangolare",
            "コンクリート-長方形-柱",
            "콘트리트-직사각형-기둥",
            "UserDefined"
        };

        public static String[] csPrecastRectangularColumn =
        {
            "Precast - Rectangular Column",
            "프리캐스트-직사각형 기둥",
            "プレキャスト - 長方形柱",
            "Pilastro Prefabbricato - Rettangolare",
            "UserDefined"
        };

        public static String[] csConcreteSquareBeam =
        {
            "Concrete - Square Beam",
            "UserDefined"
        };

        public static String[] csConcreteSquareColumn =
        {
            "Concrete Square",
	        "Concrete - Square-Column",
	        "콘크리트-정사각형-기둥",
            "コンクリート - 正方形 - 柱",
            "Pialstro Cemento - Quadrato",
            "UserDefined"
        };

        public static String[] csPrecastLShapedBeam =
        {
            "Precast - L Shaped Beam",
            "프리캐스트-L자형 보",
            "プレキャスト - L 字型梁",
            "Prefabbricato - Trave a L",
            "UserDefined"
        };

        public static String[] csPrecastSingleTee =
        {
            "Precast - Single Tee",
            "프리캐스트-단일 T",
            "프리캐스트 - 단일 T자형",
            "プレキャスト - 一重 T 型",
            "Prefabbricato - Raccordo a T singolo",
            "UserDefined"
        };

        public static String[] csPrecastInvertedTee =
        {
            "Precast - Inverted Tee",
            "프리캐스트-반전된 T",
            "プレキャスト - 逆T字型",
            "Prefabbricato - Raccordo a T invertita",
            "UserDefined"
        };

        public static String[] csConcreteRoundColumn =
        {
            "Concrete Round",
            "Concrete - Round-Column",
            "콘크리트-둥근-기둥",
            "コンクリート - 円形 - 柱",
            "Pialstro Cemento - Circolare",
            "UserDefined"
        };

        public static String[] csPrecastDoubleTee =
        {
            "Precast - Double Tee",
            "프리캐스트-이중 T자형",
            "프리캐스트 - 이중 T자형",
            "プレキャスト - 二重逆T字型",
            "プレキャスト - 二重 T 型",
            "Prefabbricato - Doppio raccordo a T",
            "UserDefined"
        };     

        #endregion
        #region Steel
        /// <summary>
        /// The steel categories list only the English name and "UserDefined".
        /// </summary>
        public static String[] ssPlate =
        {
            "Plate",
            "UserDefined"
        };

        public static String[] ssCellular =
        {
            "Cellular Beam",
            "UserDefined"
        };

        public static String[] ssWRF =
        {
            "Welded Reduced Flange",
            "UserDefined"
        };

        public static String[] ssWWF =
        {
            "Welded Wide Flange",
            "UserDefined"
        };

        public static String[] ssRoundBar =
        {
            "Round Bar",
            "UserDefined"
        };

        public static String[] ssWRFCol =
        {
            "WRF-Welded Reduced Flange-Column",
            "UserDefined"
        };

        public static String[] ssWWFCol =
        {
            "WWF-Welded Wide Flange-Column",
            "UserDefined"
        };
        #endregion

        #endregion
    }
}
