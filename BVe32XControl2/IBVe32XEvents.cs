/*
 * Declares a COM IDispatch interface of notification methods, each tied to a fixed dispatch ID,
 * and one delegate type per method with a matching signature. Callers reach the methods through
 * IDispatch::Invoke by ID, so the IDs bind a call to its method and the declaration order does
 * not. All methods but OnKeyPress take no arguments.
 */
namespace BVe32XControl2
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;


    /// <summary>
    /// ComImport with this Guid marks an interface defined on the COM side. The runtime uses the
    /// Guid as the interface ID when it queries a COM object for this interface, so changing the
    /// Guid breaks that match.
    /// </summary>
    [ComImport()]
    [Guid("851D823A-9D6D-4FFA-974E-80FF29CAA2AE")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IBVe32XEvents
    {
        /// <summary>
        /// The DispId is the number passed to Invoke for this method. PreserveSig keeps the
        /// declared void signature instead of turning failure HRESULTs into exceptions.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnHchanged();

        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnAchanged();

        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnIDChanged();

        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnBrowsed();

        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnSelected();

        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnSiteLoaded();

        [DispId(7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnSiteSaved();

        [DispId(8)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnEdited();

        [DispId(9)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnCalculated();

        [DispId(10)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnOptionsSet();

        [DispId(11)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnSiteBuilt();

        [DispId(12)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnWizardRun();

        [DispId(13)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnIDUnknown();

        [DispId(14)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnAccessDenied();

        [DispId(15)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnAuthorized();

        [DispId(16)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnClick();

        /// <summary>
        /// IDs 17 to 22 are not declared in this interface, so Invoke with those IDs finds no
        /// member here. Key is marshalled by reference in both directions, so a value the handler
        /// writes goes back to the caller.
        /// </summary>
        [DispId(23)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnKeyPress([In] [Out] ref short Key);
    }

    /// <summary>
    /// ComVisible(false) keeps each delegate out of what COM sees. The delegates give managed code
    /// handler types that match the interface methods one to one.
    /// </summary>
    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnHchangedEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnAchangedEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnIDChangedEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnBrowsedEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnSelectedEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnSiteLoadedEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnSiteSavedEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnEditedEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnCalculatedEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnOptionsSetEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnSiteBuiltEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnWizardRunEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnIDUnknownEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnAccessDeniedEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnAuthorizedEventHandler();

    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnClickEventHandler();

    /// <summary>
    /// Like OnKeyPress, this takes Key by reference, so a handler can replace the value the caller
    /// gets back.
    /// </summary>
    [ComVisible(false)]
    public delegate void IBVe32XEvents_OnKeyPressEventHandler([In] [Out] ref short Key);
}
