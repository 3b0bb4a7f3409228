/*
 * Gives .NET code early-bound access to an external COM object through one imported dual
 * interface. The declaration has no managed body, and the runtime's interop layer forwards each
 * call to the COM object. The members come in a few shapes. Some take no argument and return a
 * string, bool, int or float. Getters take one int index (two for the category and fetch pair) and
 * return a float, int or string. Setters return void and take the same index plus a new value. The
 * font property is split into get, let and set accessors. The interface itself enforces no call
 * order and no index range.
 */
using stdole;

namespace BVe32XControl2
{
    /// <summary>
    /// ComImport with this Guid marks the interface as defined by the COM server. Casting the COM
    /// object to this type makes the runtime query it for exactly this interface id, so a changed
    /// Guid makes that cast fail with an invalid-cast exception. The TypeLibType flags record that
    /// the interface is dual and dispatchable. With no InterfaceType attribute, the runtime binds
    /// through the vtable in declaration order, so inserting, removing or reordering a member
    /// shifts every later slot.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.GuidAttribute("28C648C6-2649-4162-BB5B-1DB78B32F7F3")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FDual |
        global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface IBVe32X
    {
        /// <summary>
        /// PreserveSig is not set, so the runtime checks each member's HRESULT and throws a failure
        /// as a managed exception. The declared return type maps to the method's retval parameter.
        /// Version's BSTR result is converted to a managed string and then freed by the marshaler,
        /// so the caller never touches the native buffer.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string Version();

        /// <summary>
        /// The path is passed as a BSTR built for the call and released after it. The bool result
        /// uses the COM default for interface methods, a two-byte VARIANT_BOOL, which the marshaler
        /// turns into false for zero and true otherwise.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(2)]
        bool LoadSite([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string filepath);

        /// <summary>
        /// Same signature and marshaling as LoadSite. What a false result means is decided by the
        /// COM object, since no error detail comes back besides a failed HRESULT.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3)]
        bool SaveSite([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string filepath);

        /// <summary>
        /// Takes no argument and reports only a bool. Any effect it has can only be seen afterwards
        /// through the other members.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(4)]
        bool setDefaultSite();

        /// <summary>
        /// Edit returns an int rather than a bool, as Wizard and BuildSite do. Callers should
        /// compare against the server's values instead of treating the result as true or false.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(5)]
        int Edit();

        [global::System.Runtime.InteropServices.DispIdAttribute(6)]
        bool setOptions();

        [global::System.Runtime.InteropServices.DispIdAttribute(7)]
        int Wizard();

        [global::System.Runtime.InteropServices.DispIdAttribute(8)]
        bool BrowseGBR();

        [global::System.Runtime.InteropServices.DispIdAttribute(9)]
        bool BrowseIRL();

        [global::System.Runtime.InteropServices.DispIdAttribute(10)]
        int BuildSite();

        /// <summary>
        /// Both parameters are input only, so nothing is copied back. The int goes by value, and
        /// the string crosses as a BSTR that is freed after the call.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(11)]
        void showerror([global::System.Runtime.InteropServices.In] int level, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string S);

        [global::System.Runtime.InteropServices.DispIdAttribute(12)]
        bool Calculate();

        /// <summary>
        /// Select takes a string argument as a BSTR, while SelectDlg, the next member, takes none.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(13)]
        bool Select([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Site);

        [global::System.Runtime.InteropServices.DispIdAttribute(14)]
        bool SelectDlg();

        [global::System.Runtime.InteropServices.DispIdAttribute(15)]
        void QuickReport();

        [global::System.Runtime.InteropServices.DispIdAttribute(16)]
        void RTFReport();

        /// <summary>
        /// The single string argument is marshaled as a BSTR like the path arguments of LoadSite
        /// and SaveSite.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(17)]
        void RTFFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string S);

        [global::System.Runtime.InteropServices.DispIdAttribute(18)]
        void showpanel();

        [global::System.Runtime.InteropServices.DispIdAttribute(19)]
        bool authorize();

        /// <summary>
        /// Dispatch ids jump here from 19 to 22, and later skip 27, the block from 107 to 133, 135
        /// to 142, and 147. Late-bound callers find members by these numbers, so each id must equal
        /// the server's and must not be renumbered to close a gap.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(22)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string AppName();

        [global::System.Runtime.InteropServices.DispIdAttribute(23)]
        bool Developer();

        /// <summary>
        /// The int result is a signed 32-bit value on both sides of the boundary.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(24)]
        int SerialNumber();

        [global::System.Runtime.InteropServices.DispIdAttribute(25)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string SeasonStr();

        [global::System.Runtime.InteropServices.DispIdAttribute(26)]
        bool isUnlocked();

        /// <summary>
        /// Both ints are passed by value as input only. The bool result is marshaled as a
        /// VARIANT_BOOL, as with LoadSite.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(28)]
        bool setPassword([global::System.Runtime.InteropServices.In] int pass, [global::System.Runtime.InteropServices.In] int permit);

        [global::System.Runtime.InteropServices.DispIdAttribute(29)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string HelpPath();

        [global::System.Runtime.InteropServices.DispIdAttribute(30)]
        void showLicence();

        /// <summary>
        /// A float here is the COM single-precision type, so values arrive with single precision.
        /// Widening to double after the call does not recover lost digits.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(31)]
        float HH();

        [global::System.Runtime.InteropServices.DispIdAttribute(32)]
        float aa();

        [global::System.Runtime.InteropServices.DispIdAttribute(33)]
        float BSStdVal();

        /// <summary>
        /// From here on, most getters take one int index i. The interface places no bound on i:
        /// which indices are valid, and what happens outside them, is up to the COM object. A
        /// failed HRESULT for a bad index surfaces as a managed exception rather than a sentinel
        /// return value.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34)]
        float BSMean([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(35)]
        float BSTurb([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(36)]
        float BSGust([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(37)]
        float BSDirVal([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(38)]
        float ENMean([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(39)]
        float ENTurb([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(40)]
        float ENGust([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(41)]
        float BSDGMean([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(42)]
        float ENDGMean([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(43)]
        float BSDGTurb([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(44)]
        float ENDGTurb([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(45)]
        float BSDGGust([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(46)]
        float ENDGGust([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(47)]
        float BSDGVal([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(48)]
        float ENDGVal([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(49)]
        float He([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(50)]
        float BSHybCa([global::System.Runtime.InteropServices.InAttribute()] int i);

        /// <summary>
        /// A parameterless float getter placed among the indexed ones. Its position still fixes its
        /// vtable slot, so it must stay between BSHybCa and BSStdSite.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(51)]
        float BSStdCa();

        /// <summary>
        /// Returns a BSTR that the marshaler converts and frees, like Version.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(52)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string BSStdSite();

        [global::System.Runtime.InteropServices.DispIdAttribute(53)]
        float Sp();

        [global::System.Runtime.InteropServices.DispIdAttribute(54)]
        float Ss();

        [global::System.Runtime.InteropServices.DispIdAttribute(55)]
        float StdZd();

        [global::System.Runtime.InteropServices.DispIdAttribute(56)]
        float BSStdHe();

        [global::System.Runtime.InteropServices.DispIdAttribute(57)]
        float StdSa();

        [global::System.Runtime.InteropServices.DispIdAttribute(58)]
        float StdSb();

        /// <summary>
        /// The indexed float getters from DGSx through CeT share one shape: an int passed in by
        /// value and a float returned through retval. Each relies on its own DispId and slot.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(59)]
        float DGSx([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(60)]
        float Zd([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(61)]
        float Sd([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(62)]
        float Sh([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(63)]
        float Sa([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(64)]
        float Sb([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(65)]
        float Sc([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(66)]
        float St([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(67)]
        float Tc([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(68)]
        float Tt([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(69)]
        float gt([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(70)]
        float DGMeanFac([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(71)]
        float DGGustFac([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(72)]
        float DGTurbFac([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(73)]
        float BSMeanFac([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(74)]
        float BSTurbFac([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(75)]
        float DGDuration([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(76)]
        float Calt([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(77)]
        float Cr([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(78)]
        float CrT([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(79)]
        float Iv([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(80)]
        float kIT([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(81)]
        float Ce([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(82)]
        float CeT([global::System.Runtime.InteropServices.InAttribute()] int i);

        /// <summary>
        /// The only indexed getter returning a string. Its BSTR is converted and freed per call, so
        /// calling it in a loop over indices makes one native allocation per index.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(83)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string CsZone([global::System.Runtime.InteropServices.InAttribute()] int i);

        /// <summary>
        /// Each getter in this group has a setter declared further down, taking the same index:
        /// getBaseAlt with setBaseAlt, getObsHt with setObsHt, and so on through getInTown. The
        /// setters are declared in a different order from the getters, which is fine because each
        /// keeps its own slot and id.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(84)]
        float getBaseAlt([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(85)]
        float getObsHt([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(86)]
        float getObsSep([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(87)]
        float getCrestHt([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(88)]
        float getCrestX([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(89)]
        float getUpwLen([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(90)]
        float getDnwLen([global::System.Runtime.InteropServices.InAttribute()] int i);

        /// <summary>
        /// Takes two indices and returns an int, while getFetch takes the same two indices and
        /// returns a float. setCat and setFetch mirror this with an int and a float value A, so the
        /// value types must not be swapped.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(91)]
        int getCat([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] int j);

        /// <summary>
        /// With i and j both passed in, setFetch(i, j, A) addresses the same pair of indices that
        /// getFetch(i, j) reads.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(92)]
        float getFetch([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] int j);

        [global::System.Runtime.InteropServices.DispIdAttribute(93)]
        float getToSea([global::System.Runtime.InteropServices.InAttribute()] int i);

        [global::System.Runtime.InteropServices.DispIdAttribute(94)]
        float getInTown([global::System.Runtime.InteropServices.InAttribute()] int i);

        /// <summary>
        /// Returns a BSTR path string, converted to a managed string and freed by the marshaler.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(95)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string datapath();

        /// <summary>
        /// The setters return void, so the only failure signal is an exception raised from a failed
        /// HRESULT. The index and the new value both go in by value.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(96)]
        void setBaseAlt([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] float A);

        [global::System.Runtime.InteropServices.DispIdAttribute(97)]
        void setObsHt([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] float A);

        [global::System.Runtime.InteropServices.DispIdAttribute(98)]
        void setObsSep([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] float A);

        /// <summary>
        /// setCat is the only setter whose value A is an int. It pairs with getCat's int result.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(99)]
        void setCat([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] int j, [global::System.Runtime.InteropServices.In] int A);

        /// <summary>
        /// setFetch takes a float A with two indices, matching getFetch.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(100)]
        void setFetch([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] int j, [global::System.Runtime.InteropServices.In] float A);

        [global::System.Runtime.InteropServices.DispIdAttribute(101)]
        void setCrestHt([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] float A);

        [global::System.Runtime.InteropServices.DispIdAttribute(102)]
        void setCrestX([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] float A);

        [global::System.Runtime.InteropServices.DispIdAttribute(103)]
        void setUpwLen([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] float A);

        [global::System.Runtime.InteropServices.DispIdAttribute(104)]
        void setDnwLen([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] float A);

        [global::System.Runtime.InteropServices.DispIdAttribute(105)]
        void setToSea([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] float A);

        [global::System.Runtime.InteropServices.DispIdAttribute(106)]
        void setInTown([global::System.Runtime.InteropServices.InAttribute()] int i, [global::System.Runtime.InteropServices.In] float A);

        /// <summary>
        /// The id jumps from 106 to 134. Click takes no argument and returns nothing.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(134)]
        void Click();

        /// <summary>
        /// -512 is the standard OLE dispatch id for a Font property. The three members sharing it
        /// are that property's accessors written as plain methods: get_Font reads it, let_Font
        /// assigns it by value, and set_Font assigns it by reference. InternalCall with
        /// MethodCodeType.Runtime tells the runtime to supply the call itself, since there is no
        /// managed body.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(-512)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [return: global::System.Runtime.InteropServices.ComAliasName("stdole.IFontDisp")]
        stdole.IFontDisp get_Font();

        /// <summary>
        /// The font goes in as an interface pointer typed as IFontDisp. It is input only, so the
        /// caller's reference is not replaced.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(-512)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        void let_Font([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.ComAliasNameAttribute("stdole.IFontDisp")] stdole.IFontDisp Value);

        /// <summary>
        /// The ref parameter is marshaled in and back out. After the call, the caller's variable
        /// holds whatever interface pointer the server leaves in it, which may differ from the one
        /// passed.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(-512)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType = global::System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        void set_Font([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.ComAliasNameAttribute("stdole.IFontDisp")] ref stdole.IFontDisp Value);

        /// <summary>
        /// Ids 143 to 149 are declared out of numeric order, with 146 last. Dispatch calls match by
        /// id, but vtable calls match by position. So ENNAName's slot comes from being declared
        /// after UseRightToLeftScrollBar, not from its number.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(143)]
        int DrawTextBiDiModeFlagsReadingOnly();
        /// <summary>
        /// InitiateAction takes no argument and returns nothing.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(144)]
        void InitiateAction();
        /// <summary>
        /// These right-to-left queries each return a bool marshaled as a VARIANT_BOOL.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(145)]
        bool IsRightToLeft();
        [global::System.Runtime.InteropServices.DispIdAttribute(148)]
        bool UseRightToLeftReading();
        [global::System.Runtime.InteropServices.DispIdAttribute(149)]
        bool UseRightToLeftScrollBar();

        /// <summary>
        /// Although its id is 146, ENNAName occupies the final vtable slot. Any member added after
        /// it would claim the next slot, which has to exist on the server with the same signature.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(146)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string ENNAName();
    }
}
