/*
 * Gives managed code a typed handle on a COM control. Every method and event is declared without a
 * body, and the runtime forwards each call to the control object activated under the class GUID.
 * Some methods act on the control as a whole and take a file path, a site string or no argument.
 * Others read or write single values, most of them floats chosen by one int index or by an (i, j)
 * pair. Subscriptions to the events go through IBVe32XEvents_Event to the add_ and remove_ methods
 * of IBVe32XEvents_EventProvider. No managed fields exist here, so every value read comes from the
 * control's own state at the moment of the call.
 */
namespace BVe32XControl2 {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using stdole;

    /// <summary>
    /// This class is only a runtime-created wrapper around the COM control. Instances are activated
    /// through the class GUID, and every member forwards to the control's interface. The GUID must
    /// match the registered control, or creating the object fails at run time.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
    [Guid("422A1D15-08A0-4259-8E5A-FDA3CC3AFE71")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("BVe32XControl2.IBVe32XEvents\0\0")]
    public class BVe32XClass : BVe32X, IBVe32X, IBVe32XEvents_Event {
        /// <summary>
        /// The seventeen events are extern like the methods. ComSourceInterfaces above names
        /// BVe32XControl2.IBVe32XEvents by its full name in a null-separated list ended by two
        /// nulls, so that string must change along with any rename of the interface or its
        /// namespace.
        /// </summary>
        public virtual extern event IBVe32XEvents_OnHchangedEventHandler OnHchanged;
        public virtual extern event IBVe32XEvents_OnAchangedEventHandler OnAchanged;
        public virtual extern event IBVe32XEvents_OnIDChangedEventHandler OnIDChanged;
        public virtual extern event IBVe32XEvents_OnBrowsedEventHandler OnBrowsed;
        public virtual extern event IBVe32XEvents_OnSelectedEventHandler OnSelected;
        public virtual extern event IBVe32XEvents_OnSiteLoadedEventHandler OnSiteLoaded;
        public virtual extern event IBVe32XEvents_OnSiteSavedEventHandler OnSiteSaved;
        public virtual extern event IBVe32XEvents_OnEditedEventHandler OnEdited;
        public virtual extern event IBVe32XEvents_OnCalculatedEventHandler OnCalculated;
        public virtual extern event IBVe32XEvents_OnOptionsSetEventHandler OnOptionsSet;
        public virtual extern event IBVe32XEvents_OnSiteBuiltEventHandler OnSiteBuilt;
        public virtual extern event IBVe32XEvents_OnWizardRunEventHandler OnWizardRun;
        public virtual extern event IBVe32XEvents_OnIDUnknownEventHandler OnIDUnknown;
        public virtual extern event IBVe32XEvents_OnAccessDeniedEventHandler OnAccessDenied;
        public virtual extern event IBVe32XEvents_OnAuthorizedEventHandler OnAuthorized;
        /// <summary>
        /// OnClick is an event the control raises toward the host. It is separate from the Click
        /// method at DispId 0x86, which the host calls on the control.
        /// </summary>
        public virtual extern event IBVe32XEvents_OnClickEventHandler OnClick;
        public virtual extern event IBVe32XEvents_OnKeyPressEventHandler OnKeyPress;
        /// <summary>
        /// Every member has no managed body. MethodImplOptions.InternalCall with
        /// MethodCodeType.Runtime tells the CLR to supply the call through the COM interface, so
        /// adding a body or dropping these attributes breaks the call. Each DispId must match the
        /// control's type library because late-bound callers go through IDispatch by that number.
        /// The numbers are not contiguous, so never renumber them to close gaps.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string Version();
        /// <summary>
        /// filepath is marked [In] and sent as a BSTR, so nothing the control changes comes back
        /// through it, and the bool is the only result. A failing HRESULT from the control becomes
        /// a COMException, so a false return and a thrown exception are two separate failure paths
        /// for every member here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        public virtual extern bool LoadSite([In, MarshalAs(UnmanagedType.BStr)] string filepath);
        /// <summary>
        /// SaveSite takes the same [In] BSTR path as LoadSite. A null string crosses as a null
        /// BSTR, and what happens then is left to the control.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool SaveSite([In, MarshalAs(UnmanagedType.BStr)] string filepath);
        /// <summary>
        /// Unlike LoadSite and SaveSite it takes no path, but it reports through the same bool
        /// form.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(4)]
        public virtual extern bool setDefaultSite();
        /// <summary>
        /// Edit, Wizard and BuildSite return an int rather than a bool. The control decides what
        /// each number means, so callers should not read nonzero as success without knowing those
        /// values.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(5)]
        public virtual extern int Edit();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(6)]
        public virtual extern bool setOptions();
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int Wizard();
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool BrowseGBR();
        /// <summary>
        /// BrowseGBR and BrowseIRL take no argument and report only through their bool result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(9)]
        public virtual extern bool BrowseIRL();
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int BuildSite();
        /// <summary>
        /// Both level and S go in only, and the method returns void. The caller learns of a failure
        /// only through an exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(11)]
        public virtual extern void showerror([In] int level, [In, MarshalAs(UnmanagedType.BStr)] string S);
        [DispId(12)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool Calculate();
        /// <summary>
        /// Select is given the site as a BSTR, while SelectDlg at 0x0e takes no argument. Both
        /// report through a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(13)]
        public virtual extern bool Select([In, MarshalAs(UnmanagedType.BStr)] string Site);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(14)]
        public virtual extern bool SelectDlg();
        /// <summary>
        /// QuickReport, RTFReport and RTFFile all return void. RTFFile is the only one of the three
        /// that takes an argument, a BSTR S.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(15)]
        public virtual extern void QuickReport();
        /// <summary>
        /// 0x10 is 16, so the ids continue from QuickReport's 15 even though the notation switches
        /// from decimal to hex.
        /// </summary>
        [DispId(0x10)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RTFReport();
        [DispId(0x11)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RTFFile([In, MarshalAs(UnmanagedType.BStr)] string S);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x12)]
        public virtual extern void showpanel();
        /// <summary>
        /// 0x13 is 19 and AppName below is 0x16, which is 22, so ids 20 and 21 are not used by any
        /// member here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x13)]
        public virtual extern bool authorize();
        [DispId(0x16)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string AppName();
        [DispId(0x17)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool Developer();
        /// <summary>
        /// SerialNumber returns a 32-bit int, so any value the control sends must fit between
        /// -2,147,483,648 and 2,147,483,647.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x18)]
        public virtual extern int SerialNumber();
        /// <summary>
        /// SeasonStr, like Version, AppName and HelpPath, returns a BSTR that the marshaller turns
        /// into a managed string and then frees, so callers hold only the managed copy.
        /// </summary>
        [DispId(0x19)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string SeasonStr();
        /// <summary>
        /// 0x1a is 26 and setPassword below is 0x1c, which is 28, so 27 is not used by any member
        /// here.
        /// </summary>
        [DispId(0x1a)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool isUnlocked();
        /// <summary>
        /// Both arguments are plain ints passed by value. Only the bool result reports whether the
        /// control accepted them.
        /// </summary>
        [DispId(0x1c)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool setPassword([In] int pass, [In] int permit);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x1d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string HelpPath();
        /// <summary>
        /// DispId 30 is written in decimal and equals 0x1e. It fills the step between HelpPath at
        /// 0x1d and the next member at 0x1f.
        /// </summary>
        [DispId(30)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void showLicence();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x1f)]
        public virtual extern float HH();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x20)]
        public virtual extern float aa();
        /// <summary>
        /// Results are single-precision floats. Widened to double they show float rounding, for
        /// example 0.1f reads as 0.10000000149011612, so compare them with a tolerance rather than
        /// exact equality.
        /// </summary>
        [DispId(0x21)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float BSStdVal();
        /// <summary>
        /// The per-index getters from here on take an index i that the control interprets. No range
        /// check happens on the managed side, so an out-of-range index is handled, or not, entirely
        /// by the control.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x22)]
        public virtual extern float BSMean([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x23)]
        public virtual extern float BSTurb([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x24)]
        public virtual extern float BSGust([In] int i);
        /// <summary>
        /// The four BS getters at 0x22 to 0x25 take the same single index. The EN getters that
        /// follow at 0x26 to 0x28 share that signature but stop at three, with no counterpart to
        /// BSDirVal.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x25)]
        public virtual extern float BSDirVal([In] int i);
        [DispId(0x26)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float ENMean([In] int i);
        [DispId(0x27)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float ENTurb([In] int i);
        [DispId(0x28)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float ENGust([In] int i);
        /// <summary>
        /// From 0x29 to 0x30 the BS and EN getters alternate ids for Mean, Turb, Gust and Val. BS
        /// takes the odd id and EN the even one, for example BSDGGust 0x2d and ENDGGust 0x2e.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x29)]
        public virtual extern float BSDGMean([In] int i);
        [DispId(0x2a)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float ENDGMean([In] int i);
        [DispId(0x2b)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float BSDGTurb([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x2c)]
        public virtual extern float ENDGTurb([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x2d)]
        public virtual extern float BSDGGust([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x2e)]
        public virtual extern float ENDGGust([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x2f)]
        public virtual extern float BSDGVal([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x30)]
        public virtual extern float ENDGVal([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x31)]
        public virtual extern float He([In] int i);
        /// <summary>
        /// DispId 50 is decimal and equals 0x32, which sits between the ids 0x31 and 0x33 on either
        /// side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(50)]
        public virtual extern float BSHybCa([In] int i);
        /// <summary>
        /// The members from BSStdCa at 0x33 through 0x3a take no index and return one value each.
        /// BSStdSite at 0x34 among them returns a BSTR, so a null from the control arrives as a
        /// null string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x33)]
        public virtual extern float BSStdCa();
        [DispId(0x34)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string BSStdSite();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x35)]
        public virtual extern float Sp();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x36)]
        public virtual extern float Ss();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x37)]
        public virtual extern float StdZd();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x38)]
        public virtual extern float BSStdHe();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x39)]
        public virtual extern float StdSa();
        [DispId(0x3a)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float StdSb();
        /// <summary>
        /// From here to setInTown at 0x6a every id is taken in turn, so no id in that range is
        /// free. The decimal ids 60, 80 and 90 within it are 0x3c, 0x50 and 0x5a.
        /// </summary>
        [DispId(0x3b)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float DGSx([In] int i);
        [DispId(60)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float Zd([In] int i);
        [DispId(0x3d)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float Sd([In] int i);
        [DispId(0x3e)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float Sh([In] int i);
        [DispId(0x3f)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float Sa([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x40)]
        public virtual extern float Sb([In] int i);
        [DispId(0x41)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float Sc([In] int i);
        [DispId(0x42)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float St([In] int i);
        [DispId(0x43)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float Tc([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x44)]
        public virtual extern float Tt([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x45)]
        public virtual extern float gt([In] int i);
        /// <summary>
        /// The five getters ending in Fac, at 0x46 to 0x4a, share the single-index form. The DG
        /// group has Mean, Gust and Turb, while the BS group has only Mean and Turb.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x46)]
        public virtual extern float DGMeanFac([In] int i);
        [DispId(0x47)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float DGGustFac([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x48)]
        public virtual extern float DGTurbFac([In] int i);
        [DispId(0x49)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float BSMeanFac([In] int i);
        [DispId(0x4a)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float BSTurbFac([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x4b)]
        public virtual extern float DGDuration([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x4c)]
        public virtual extern float Calt([In] int i);
        [DispId(0x4d)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float Cr([In] int i);
        [DispId(0x4e)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float CrT([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x4f)]
        public virtual extern float Iv([In] int i);
        [DispId(80)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float kIT([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x51)]
        public virtual extern float Ce([In] int i);
        [DispId(0x52)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float CeT([In] int i);
        /// <summary>
        /// CsZone is the only indexed getter that returns a BSTR. A null BSTR from the control
        /// arrives as a null string, so check for null before using the result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x53)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string CsZone([In] int i);
        /// <summary>
        /// The eleven get getters at 0x54 to 0x5e pair with eleven set setters at 0x60 to 0x6a, but
        /// in another order, so no fixed offset maps one to the other. For example, getBaseAlt 0x54
        /// pairs with 0x60, a step of 12, while getCrestHt 0x57 pairs with 0x65, a step of 14.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x54)]
        public virtual extern float getBaseAlt([In] int i);
        [DispId(0x55)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float getObsHt([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x56)]
        public virtual extern float getObsSep([In] int i);
        [DispId(0x57)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float getCrestHt([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x58)]
        public virtual extern float getCrestX([In] int i);
        [DispId(0x59)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float getUpwLen([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(90)]
        public virtual extern float getDnwLen([In] int i);
        /// <summary>
        /// This lookup is keyed by two indexes, i and j. Keep the argument order as declared,
        /// because both are plain ints and swapping them compiles without error.
        /// </summary>
        [DispId(0x5b)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int getCat([In] int i, [In] int j);
        /// <summary>
        /// getFetch takes the same (i, j) pair as getCat but returns a float where getCat returns
        /// an int. setCat and setFetch keep that same split in their value types.
        /// </summary>
        [DispId(0x5c)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float getFetch([In] int i, [In] int j);
        [DispId(0x5d)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float getToSea([In] int i);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x5e)]
        public virtual extern float getInTown([In] int i);
        /// <summary>
        /// datapath sits at 0x5f, between the getters and the setters, and returns a BSTR, so a
        /// null from the control arrives as a null string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x5f)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string datapath();
        /// <summary>
        /// Each setter writes a value into the control's current site. The matching getter reads
        /// back the same field for the same index i.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x60)]
        public virtual extern void setBaseAlt([In] int i, [In] float A);
        /// <summary>
        /// The value A is a float, and C# does not convert a double to float implicitly.
        /// setObsHt(0, 2.5) fails to compile, while setObsHt(0, 2.5f) passes 2.5 as a single.
        /// </summary>
        [DispId(0x61)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void setObsHt([In] int i, [In] float A);
        [DispId(0x62)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void setObsSep([In] int i, [In] float A);
        /// <summary>
        /// The parameter order is i, j, then the value, and it mirrors getCat. Because all three
        /// are ints, a swapped value and index still compile.
        /// </summary>
        [DispId(0x63)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void setCat([In] int i, [In] int j, [In] int A);
        /// <summary>
        /// This mirrors getFetch with the same (i, j) order; the float value comes last.
        /// </summary>
        [DispId(100)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void setFetch([In] int i, [In] int j, [In] float A);
        /// <summary>
        /// 0x65 follows setFetch at DispId 100, which is 0x64.
        /// </summary>
        [DispId(0x65)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void setCrestHt([In] int i, [In] float A);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x66)]
        public virtual extern void setCrestX([In] int i, [In] float A);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x67)]
        public virtual extern void setUpwLen([In] int i, [In] float A);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x68)]
        public virtual extern void setDnwLen([In] int i, [In] float A);
        /// <summary>
        /// These setters return void, so the call gives no sign of whether the control kept the
        /// value. Only an exception from a failing HRESULT reports a problem.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x69)]
        public virtual extern void setToSea([In] int i, [In] float A);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x6a)]
        public virtual extern void setInTown([In] int i, [In] float A);
        /// <summary>
        /// 0x86 is 134, a jump from setInTown at 0x6a, which is 106. Ids 107 to 133 are not used by
        /// any member here.
        /// </summary>
        [DispId(0x86)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Click();
        /// <summary>
        /// The stock Font property uses one negative DispId for three accessors. The get accessor
        /// reads the property, let_Font assigns by value, and set_Font assigns by reference
        /// (property-put-ref). All three must keep the same id, and set_Font must keep its ref
        /// parameter, or it no longer maps to the by-reference put.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(-512)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [return: ComAliasName("stdole.IFontDisp")]
        public virtual extern IFontDisp get_Font();
        /// <summary>
        /// This is the by-value put for the same Font property as get_Font.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(-512)]
        public virtual extern void let_Font([In, MarshalAs(UnmanagedType.Interface), ComAliasName("stdole.IFontDisp")] IFontDisp Value);
        /// <summary>
        /// This is the by-reference put. The ref parameter is needed for the interface slot to line
        /// up with the type library.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(-512)]
        public virtual extern void set_Font([In, MarshalAs(UnmanagedType.Interface), ComAliasName("stdole.IFontDisp")] ref IFontDisp Value);
        /// <summary>
        /// These display members come from the control's hosting interface rather than from the
        /// wind-loading functions. They keep their own ids and must stay in line with the type
        /// library like every other member.
        /// </summary>
        [DispId(0x8f)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int DrawTextBiDiModeFlagsReadingOnly();
        /// <summary>
        /// 0x8f to 0x91 run in order for DrawTextBiDiModeFlagsReadingOnly, InitiateAction and
        /// IsRightToLeft, after the gap that follows Click's 0x86.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x90)]
        public virtual extern void InitiateAction();
        [DispId(0x91)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsRightToLeft();
        /// <summary>
        /// 0x94 follows IsRightToLeft at 0x91. 0x92 belongs to ENNAName, which is declared last,
        /// and 0x93 is not used by any member here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x94)]
        public virtual extern bool UseRightToLeftReading();
        [DispId(0x95)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool UseRightToLeftScrollBar();
        /// <summary>
        /// ENNAName is declared after 0x95 but numbered 0x92. IDispatch finds members by id, so
        /// source order here has no effect on late-bound calls.
        /// </summary>
        [DispId(0x92)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ENNAName();
    }
}
